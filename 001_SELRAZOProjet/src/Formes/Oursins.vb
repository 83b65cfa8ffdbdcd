' A dialog that collects an origin and a destination, each made of a variable name, a parent type
' and a layer group, and closes with OK only when all four of them resolve. On load, both parent
' combos are filled from the TypeDeParent enum names and both variable combos from mVars. Choosing
' a parent type rebuilds the matching group list from the mDico entries, looked up through oO.
' Button1 then runs IsValide before accepting.
Option Strict On

Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Dico

Namespace Formes
Public Class Oursins
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Lock As Boolean = False
    Private mDico As MyDicoFonds
    Private mVars As MyVariables
    ''' <summary>
    ''' Declared Friend, so code in the same assembly can read the arrow setting made here; Button3
    ''' switches it to a simple arrow.
    ''' </summary>
    Friend mFleche As New MyFleche
    Private oO As Outils.MyOutils

    Public Sub New(ByVal oParent As Outils.MyOutils, ByVal Dico As MyDicoFonds, ByVal Vars As MyVariables)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mDico = Dico
        mVars = Vars
        oO = oParent

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mFleche.SetFlecheSimple()
    End Sub

    ''' <summary>
    ''' Checks that both variable names exist in mVars and that both parent/group pairs resolve to a
    ''' fond in mDico; the first failed lookup returns False.
    ''' </summary>
    Private Function IsValide() As Boolean
        If mVars.VariableExiste(IDOri.Text) = False Then
            Return False
        End If
        If mVars.VariableExiste(IDDest.Text) = False Then
            Return False
        End If
        If mDico.GetIOFond(ParentORI.Text, GRORI.Text) Is Nothing Then
            Return False
        End If
        If mDico.GetIOFond(ParentDEST.Text, GRDest.Text) Is Nothing Then
            Return False
        End If
        Return True
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When validation fails nothing is set, so the dialog stays open without any message.
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Oursins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ParentORI.Items.Clear()
        ParentDEST.Items.Clear()
        Dim sT As String
        ' Both parent combos get the same enum names, so any item picked from them parses back in
        ' the BindNomGroupes methods.
        For Each sT In [Enum].GetNames(GetType(TypeDeParent))
            ParentORI.Items.Add(sT)
            ParentDEST.Items.Add(sT)
        Next
        IDOri.Items.Clear()
        IDDest.Items.Clear()

        Dim Ind As Integer
        Dim mVar As MyVariable

        ' Variable names are added in index order, identically to origin and destination.
        For Ind = 0 To mVars.Count - 1 Step 1
            mVar = mVars.Item(Ind)
            IDOri.Items.Add(mVar.Nom)
            IDDest.Items.Add(mVar.Nom)
        Next
    End Sub
    Private Sub ParentDEST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentDEST.SelectedIndexChanged
        BindNomGroupesDEST()
    End Sub

    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        BindNomGroupesORI()
    End Sub

    Public Sub BindNomGroupes()
        BindNomGroupesORI()
        BindNomGroupesDEST()
    End Sub

    Public Sub BindNomGroupesORI()
        Dim lTypeDecoration As TypeDeParent
        ' ParentORI.Text must hold an enum name, or Enum.Parse throws; a caller of BindNomGroupes
        ' therefore needs both parent combos set first.
        lTypeDecoration = CType([Enum].Parse(GetType(TypeDeParent), ParentORI.Text), TypeDeParent)
        GRORI.Items.Clear()
        Dim i As Integer
        Dim oCurentIDiscretisable As IDiscretisable
        ' For Carte the group combo and its label are hidden, and the loop below adds nothing.
        Select Case lTypeDecoration
            Case TypeDeParent.Carte
                GRORI.Visible = False
                LORI.Visible = False
            Case Else
                GRORI.Visible = True
                LORI.Visible = True
        End Select
        Select Case lTypeDecoration
            Case Is <> TypeDeParent.Carte
                ' Ajouter toutes les couches
                For i = 0 To mDico.Count - 1 Step 1
                    ' Each mDico item is used as a string key into oO and cast to IDiscretisable.
                    ' Only layers whose TP equals the chosen type are listed, so three entries
                    ' with two matches give two names.
                    oCurentIDiscretisable = CType(oO(CType(mDico.Item(i), String)), IDiscretisable)
                    If oCurentIDiscretisable.TP = lTypeDecoration Then
                        GRORI.Items.Add(oCurentIDiscretisable.NomCouche)
                    End If
                Next
        End Select
        ' Preselects the first matching layer; with no match the list stays empty.
        If GRORI.Items.Count > 0 Then GRORI.Text = CType(GRORI.Items(0), String)

    End Sub
    ''' <summary>
    ''' Mirrors BindNomGroupesORI for the destination controls and has the same requirement on
    ''' ParentDEST.Text.
    ''' </summary>
    Public Sub BindNomGroupesDEST()
        Dim lTypeDecoration As TypeDeParent
        lTypeDecoration = CType([Enum].Parse(GetType(TypeDeParent), ParentDEST.Text), TypeDeParent)
        GRDest.Items.Clear()
        Dim i As Integer
        Dim oCurentIDiscretisable As IDiscretisable
        Select Case lTypeDecoration
            Case TypeDeParent.Carte
                GRDest.Visible = False
                LDest.Visible = False
            Case Else
                GRDest.Visible = True
                LDest.Visible = True
        End Select
        Select Case lTypeDecoration
            Case Is <> TypeDeParent.Carte
                ' Ajouter toutes les couches
                For i = 0 To mDico.Count - 1 Step 1
                    oCurentIDiscretisable = CType(oO(CType(mDico.Item(i), String)), IDiscretisable)
                    If oCurentIDiscretisable.TP = lTypeDecoration Then
                        GRDest.Items.Add(oCurentIDiscretisable.NomCouche)
                    End If
                Next
        End Select
        ' Preselects the first destination layer, if any, so the pair can pass IsValide without a
        ' further choice.
        If GRDest.Items.Count > 0 Then GRDest.Text = CType(GRDest.Items(0), String)
    End Sub
End Class
End Namespace
