' Edits one row of a MyTable as a stack of per-variable check controls and writes the checked
' values back to the table file. Open clones the table's variable definitions into mVars and
' reloads only when the file or those definitions change. StructureVars_Load then calls
' ChargeLigne, which copies the row's text into mVars and rebuilds Panel1. Enregistrer reads the
' controls back and applies the changes through Modifs. It then reports the same Modifs to mDC, so
' mDC must be assigned before saving.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports System.Math


Namespace Formes

    Partial Public Class MyLigneChangeCheck
        Friend mSelectedIDs As New List(Of Integer)
        Friend mVars As MyVariables
        ''' <summary>
        ''' Row number being edited; -1 means no row, and ChargeLigne only reads values when it lies
        ''' between 0 and mTa.N.
        ''' </summary>
        Friend mLigne As Integer = -1
        Friend mTa As MyTable
        Friend IsNewLigne As Boolean = False
        Private HasBeenSave As Boolean = False
        Private IsLock As Boolean = True
        Private IsFond As Boolean = False
        Private IndexID As Integer = -1
        Private Fichier As String = ""
        Public LockEventChargement As Boolean = False
        Public mDC As DonneeControl

        Public Sub New()
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' The row opened is the first selected ID plus one, so SelectedIDs(0) = 4 edits row 5; an
        ''' empty list throws here.
        ''' </summary>
        Public Sub New(ByVal Ta As MyTable, ByVal SelectedIDs As List(Of Integer))
            InitializeComponent()
            Open(Ta, SelectedIDs(0) + 1)
        End Sub

        ''' <summary>
        ''' Also called directly by Open, so a form without a table shows an empty, hidden panel
        ''' instead of failing.
        ''' </summary>
        Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If Not mTa Is Nothing Then
                ChargeLigne()
            Else
                Panel1.Visible = False
            End If
            IsLock = False
        End Sub

        ''' <summary>
        ''' A reload happens on the first open, when no file name was kept, or when the file differs
        ''' ignoring case; for the same file it happens only if the cloned definitions are not Equal
        ''' to mVars.
        ''' </summary>
        Private Sub Open(ByVal Ta As MyTable, ByVal Numligne As Integer)
            mLigne = Numligne
            If mTa Is Nothing Then 'Premier Load
                mVars = CType(Ta.VariablesAttributs.Clone, MyVariables)
                mTa = Ta
                Fichier = mTa.Fichier
                StructureVars_Load(Nothing, Nothing)
            Else
                If Fichier = Nothing Then
                    mVars = CType(Ta.VariablesAttributs.Clone, MyVariables)
                    mTa = Ta
                    Fichier = mTa.Fichier
                    StructureVars_Load(Nothing, Nothing)
                ElseIf Fichier.ToUpper <> Ta.Fichier.ToUpper Then
                    mVars = CType(Ta.VariablesAttributs.Clone, MyVariables)
                    mTa = Ta
                    Fichier = mTa.Fichier
                    StructureVars_Load(Nothing, Nothing)
                Else
                    Dim tmpVar As MyVariables = CType(Ta.VariablesAttributs.Clone, MyVariables)
                    If Not tmpVar.Equals(mVars) Then
                        mVars = tmpVar
                        StructureVars_Load(Nothing, Nothing)
                    End If
                End If
            End If
            Panel1.Visible = True
        End Sub
        Private Sub ChargeLigne()
            ' The old controls are copied to an array before Clear, so that they can be disposed
            ' without changing the collection being walked.
            Dim oldCtrls(Me.Panel1.Controls.Count - 1) As Control
            Me.Panel1.Controls.CopyTo(oldCtrls, 0)
            Me.Panel1.Controls.Clear()
            For Each oldCtrl As Control In oldCtrls
                oldCtrl.Dispose()
            Next
            If Me.mVars Is Nothing Then
                Exit Sub
            End If
            Me.SuspendLayout()
            Me.Panel1.AutoScroll = False
            Dim i As Integer
            If mLigne > -1 And mLigne <= mTa.N Then
                Dim s As String() = mTa.RecupLigneTexte(mLigne)
                ' The table is closed right after reading the row, so no handle stays open while
                ' the user edits.
                mTa.CloseTable()
                mVars.SetValues(s)
            End If
            i = 0
            ' Walked from the last variable to the first because a control docked Top that is
            ' added later sits above the earlier ones, so variable 0 ends up at the top.
            For iVar As Integer = mVars.Count - 1 To 0 Step -1
                'nom, val
                Dim ctrlvar As MyVariableValeurCheckCtrl
                Dim var As MyVariable = mVars(iVar)
                If IndexID = iVar Then
                    ctrlvar = New MyVariableValeurCheckCtrl(var, var.Valeur, True)
                Else
                    ctrlvar = New MyVariableValeurCheckCtrl(var, var.Valeur, False)
                End If


                ctrlvar.Dock = DockStyle.Top
                Me.Panel1.Controls.Add(ctrlvar)
            Next iVar
            Me.Panel1.AutoScroll = True
            Me.ResumeLayout()
        End Sub
        ''' <summary>
        ''' Returns the first control whose variable name equals Nom, or Nothing when none matches.
        ''' </summary>
        Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableValeurCheckCtrl
            For Each ctrl As Control In Panel1.Controls
                If TypeOf ctrl Is MyVariableValeurCheckCtrl AndAlso DirectCast(ctrl, MyVariableValeurCheckCtrl).mVar.Nom = Nom Then
                    Return DirectCast(ctrl, MyVariableValeurCheckCtrl)
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Only controls whose check button is selected are sent; unchecked edits are ignored even
        ''' though they make HasChanges true. Returns True when nothing changed or the save went
        ''' through.
        ''' </summary>
        Public Function Enregistrer(ByVal msg As Boolean) As Boolean
            If Me.HasChanges Then
                Dim RetourRequete As String
                Dim ModifsFromControl As New Modifs
                For Each ctrl As Control In Panel1.Controls
                    If TypeOf ctrl Is MyVariableValeurCheckCtrl Then
                        If DirectCast(ctrl, MyVariableValeurCheckCtrl).btnCheck.Selected Then
                            DirectCast(ctrl, MyVariableValeurCheckCtrl).Valide()
                            If Not ModifsFromControl.AddChangeValeur(Me.mTa, DirectCast(ctrl, MyVariableValeurCtrl).mVar.Nom, Me.mLigne, DirectCast(ctrl, MyVariableValeurCtrl).mVar.mType, DirectCast(ctrl, MyVariableValeurCtrl).VValue.Text) Then
                                ' One rejected value aborts the whole save and reloads the row,
                                ' which drops every pending edit.
                                LANGMESSAGES.GetAvertissement("Data.8") : Me.ChargeLigne() : Return False
                            End If
                        End If
                    End If
                Next
                ' Cancelling the confirmation returns before the table is touched.
                If msg AndAlso LANGMESSAGES.GetOkCancel("Data.13") = DialogResult.Cancel Then Return False

                mTa.CloseTable()
                'CONSTRUCTION RequeteSQL

                RetourRequete = ModifsFromControl.AppliqueChangeValeurs(Me.mTa, mLigne)

                ' A Nothing result means the changes were applied in place; otherwise the result
                ' is a path whose file replaces the table file and is then deleted.
                If RetourRequete = Nothing Then
                    Me.mDC.SetModificationsFromEditeurLigne(ModifsFromControl)
                Else
                    If System.IO.File.Exists(RetourRequete) Then
                        System.IO.File.Copy(RetourRequete, Me.mTa.Fichier, True)
                        System.IO.File.Delete(RetourRequete)
                        Me.mDC.SetModificationsFromEditeurLigne(ModifsFromControl)


                    End If
                End If
                'See ta update sur form'
                mTa.Fichier = mTa.Fichier
                HasBeenSave = True
                Return True
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' True as soon as any value control reports a change.
        ''' </summary>
        Private Function HasChanges() As Boolean
            For Each ctrl As Control In Panel1.Controls
                If TypeOf ctrl Is MyVariableValeurCtrl AndAlso DirectCast(ctrl, MyVariableValeurCtrl).HasChange Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
