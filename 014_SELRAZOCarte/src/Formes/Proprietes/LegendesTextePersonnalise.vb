' Dialog for giving each legend entry a custom text. The constructor receives the legends and,
' when their layer is a MyCoucheFactory with a table, lists that table's attribute variables in
' MyListe2 and records the index of the legend's own variable. On load, Panel4 is filled with one
' MyLegendePersoCtrl per legend. Checking a second variable maps each value of the legend variable
' to the matching value of the checked variable and pushes those texts into the controls, while
' Button2 does the same with a map built over another table.
Option Explicit On

Imports System.Data.SqlClient
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Formes.ProprietesCarte
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Carte.Couches
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Formes.Proprietes
Public Class LegendesTextePersonnalise
    Inherits MyToolBoxStyle

    Public mLegends As MyLegends
    Public mTa As MyTable
    Public mVars As MyVariables
    ''' <summary>
    ''' Both indexes use -1 for "no variable"; SetCorrespondance needs both set.
    ''' </summary>
    Public mVarIndex1 As Integer = -1
    Public mVarIndex2 As Integer = -1
    ''' <summary>
    ''' Maps a value of the legend variable to the value of the checked variable in the same row.
    ''' </summary>
    Public Hash As New Hashtable


    Public Sub New(ByVal mLegends As MyLegends)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        If Not mLegends Is Nothing Then
            Me.mLegends = mLegends.Clone
            If Not mLegends.oIL Is Nothing Then
                If TypeOf mLegends.oIL Is MyCoucheFactory Then
                    mTa = CType(mLegends.oIL, MyCoucheFactory).TableSELRAZO
                    If Not mTa Is Nothing Then
                        mVars = mTa.VariablesAttributs
                        MyListe2.Open(mVars)
                        If Not mLegends.Var Is Nothing Then
                            mVarIndex1 = mVars.IndiceVariable(mLegends.Var.Nom)
                        End If
                    End If
                End If
            End If
        End If

    End Sub


    Private Sub LegendesTextePersonnalise_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChargeControls()

    End Sub

    Private Sub ChargeControls()
        Panel4.Controls.Clear()
        If Not mLegends Is Nothing Then
            Me.SuspendLayout()
            ' Scrolling is turned off while the controls are added and turned back on once the
            ' list is complete.
            Panel4.AutoScroll = False
            ' The loop runs backwards because, with DockStyle.Top, the last control added sits on
            ' top, so the first legend ends up first.
            For j As Integer = mLegends.Count - 1 To 0 Step -1
                Dim lg As MyLegend = mLegends.Item(j)
                Dim lgc As New MyLegendePersoCtrl(lg)
                lgc.Dock = DockStyle.Top
                Panel4.Controls.Add(lgc)
            Next
            Panel4.AutoScroll = True
            Me.ResumeLayout()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub MyListe2_CheckChanged(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe2.CheckChanged
        If Sender.Checked = True Then
            mVarIndex2 = Me.mVars.IndiceVariable(Sender.mVar.Nom)
            If Me.mVarIndex1 > -1 Then
                SetCorrespondance()
            End If
        Else
            ' Unchecking empties the map but leaves texts already written into the controls.
            Hash.Clear()
            mVarIndex2 = -1
        End If
    End Sub

    Private Sub SetCorrespondance()
        Hash.Clear()
        ' Rows run from 1 to N. For a duplicate key the first row wins: rows (A,x) then (A,y) map
        ' A to x.
        For i As Integer = 1 To Me.mTa.N
            Dim ch() As String = mTa.RecupLigneTexte(i)
            Dim val1 As String = ch(mVarIndex1)
            Dim val2 As String = ch(mVarIndex2)
            If Not Hash.Contains(val1) Then
                Hash.Add(val1, val2)
            End If
        Next
        ' The table is closed once every row has been read.
        mTa.CloseTable()

        For Each c As Control In Me.Panel4.Controls
            If TypeOf (c) Is MyLegendePersoCtrl Then
                Dim ct As MyLegendePersoCtrl = CType(c, MyLegendePersoCtrl)
                ' A control whose item text has no entry keeps its current custom text.
                If Hash.Contains(ct.TexteItem) Then
                    ct.TexteItemPerso = CStr(Hash(ct.TexteItem))
                End If
            End If
        Next

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ta As MyTable = MyTable.Open
        ' If no table is opened, nothing happens.
        If Not ta Is Nothing Then
            Dim frm As New MMTChoixCorrespondance(ta)
            If frm.ShowDialog = DialogResult.OK Then
                For Each c As Control In Me.Panel4.Controls
                    If TypeOf (c) Is MyLegendePersoCtrl Then
                        Dim ct As MyLegendePersoCtrl = CType(c, MyLegendePersoCtrl)
                        If frm.Hash.Contains(ct.TexteItem) Then
                            ct.TexteItemPerso = CStr(frm.Hash(ct.TexteItem))
                        End If
                    End If
                Next
            End If
            ' The form is disposed whether or not the user confirmed it.
            frm.Dispose()
        End If
    End Sub

End Class
End Namespace
