' Edits a table's variable list on a working copy and writes it back to the table only when Apply
' is pressed. Each variable gets a row control stacked in Panel1. Add, delete, up and down
' handlers change the copy and the panel's child order, record deleted names in AVarsToDrop and
' set IsReOrder on a move. The list can also be replaced from a structure or XML file, or saved to
' one. Apply drops, adds and alters the table's variables, copies every row through a temporary
' table, and then overwrites the table's file with it.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports System.IO

Namespace Formes.Variables
Public Class StructureTable
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Working copy that the row controls edit. It stays Nothing when no table was given, and then
    ''' the add, save and fill steps do nothing.
    ''' </summary>
    Friend Vars As MyVariables
    ''' <summary>
    ''' Holds the path of the last .miv structure opened, or the file path returned by
    ''' SaveStructure.
    ''' </summary>
    Friend mFic As String
    Private mTa As MyTable
    ''' <summary>
    ''' Names of variables deleted in the dialog, kept so they can be dropped from the table on
    ''' Apply.
    ''' </summary>
    Private AVarsToDrop As New MyStringArray
    Private AVarsToAdd As Integer = 0
    ''' <summary>
    ''' Set by any successful up or down move, so Apply writes the columns in panel order.
    ''' </summary>
    Private IsReOrder As Boolean = False
    Public Sub New(ByVal Ta As MyTable)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        mTa = Ta
        If Not mTa Is Nothing Then
            ' Cloned so edits stay off the table's own list until Apply.
            Vars = CType(mTa.mVariables.Clone, Parseur.MyVariables)
        End If
        ' Add any initialization after the InitializeComponent() call
    End Sub
    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialise()
    End Sub

    Private Sub Initialise()
        ' Cleared first so a reload from file replaces the old rows instead of stacking new rows
        ' under them.
        Me.Panel1.Controls.Clear()
        If Vars Is Nothing Then Exit Sub
        Me.SuspendLayout()
        Me.Panel1.AutoScroll = False
        Dim Ctrl As MyVariableCtrl
        Dim i As Integer
        Dim Var As Selrazo.Parseur.MyVariable
        For i = 0 To Vars.Count - 1
            Var = Vars.Item(i)
            Ctrl = New MyVariableCtrl(Var, Vars)
            AddHandler Ctrl.Suppression, AddressOf SuppressionVariable
            AddHandler Ctrl.Up, AddressOf UpVariable
            AddHandler Ctrl.Down, AddressOf DownVariable
            ' Row i sits at y = i * Height; with 30-pixel rows the third row (i = 2) is at 60.
            Ctrl.Location = New Point(0, i * Ctrl.Height)
            Me.Panel1.Controls.Add(Ctrl)
        Next
        ' AutoScroll stays off while rows are placed, so the scroll range is recomputed once on
        ' the final layout.
        Me.Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub
    Private Sub RedrawControls()
        Me.SuspendLayout()
        Me.Panel1.AutoScroll = False
        Dim Ctrl As MyVariableCtrl
        Dim i As Integer
        ' Positions follow the panel's child order, which is also the column order Apply uses when
        ' IsReOrder is set.
        For i = 0 To Me.Panel1.Controls.Count - 1
            Ctrl = CType(Panel1.Controls.Item(i), MyVariableCtrl)
            Ctrl.Location = New Point(0, i * Ctrl.Height)
        Next
        Me.Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Vars Is Nothing Then Exit Sub
        Me.SuspendLayout()
        Dim Var As New Selrazo.Parseur.MyVariable
        ' A new variable gets a free name built on "VAR", type C and length 64. It is appended to
        ' Vars and shown as the last row at y = count * Height.
        Var.Nom = Vars.GetFreeName("VAR")
        Var.mType = Parseur.MyVariable.TypeDeVariable.C
        Var.Longueur = 64
        Vars.Add(Var)
        Dim Ctrl As New MyVariableCtrl(Var, Vars)
        Ctrl.Location = New Point(0, Me.Panel1.Controls.Count * Ctrl.Height)
        AddHandler Ctrl.Suppression, AddressOf SuppressionVariable
        AddHandler Ctrl.Up, AddressOf UpVariable
        AddHandler Ctrl.Down, AddressOf DownVariable
        Me.Panel1.Controls.Add(Ctrl)
        Me.ResumeLayout()
    End Sub
    Private Sub SuppressionVariable(ByVal sender As Object)
        Dim Ctrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        RemoveHandler Ctrl.Suppression, AddressOf SuppressionVariable
        ' Records the name the row was created with, not its edited name, because that is the name
        ' the table knows.
        Me.AVarsToDrop.Add(Ctrl.OriginalVar.Nom)
        Vars.Remove(Ctrl.OriginalVar.Nom)
        Me.Panel1.Controls.Remove(Ctrl)
        Me.SuspendLayout()
        Me.Panel1.AutoScroll = False
        RedrawControls()
        Me.Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub
    Private Sub UpVariable(ByVal sender As Object)
        Dim Ctrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        ' Moving up swaps the row with the previous child and does nothing on the first row. For
        ' example, index 2 becomes 1 and the rows are redrawn.
        Dim index As Integer = Me.Panel1.Controls.GetChildIndex(Ctrl)
        If index > 0 Then
            Dim CtrlOther As MyVariableCtrl = CType(Panel1.Controls.Item(index - 1), MyVariableCtrl)
            Me.Panel1.Controls.SetChildIndex(Ctrl, index - 1)
            RedrawControls()
            IsReOrder = True
        End If
    End Sub
    Private Sub DownVariable(ByVal sender As Object)
        Dim Ctrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        Dim index As Integer = Me.Panel1.Controls.GetChildIndex(Ctrl)
        ' The last row cannot move down.
        If index < Me.Panel1.Controls.Count - 1 Then
            Me.Panel1.Controls.SetChildIndex(Ctrl, index + 1)
            RedrawControls()
            IsReOrder = True
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreMIVMIG()
    End Sub
    Public Sub OuvreMIVMIG()
        Dim [Of] As New Selrazo.Windows.Forms.Librairies.OpenFile
        [Of].Filter = "Structure Cynorel (*.selrazo;*.miv)|*.selrazo;*.miv"
        If [Of].ShowDialog() = DialogResult.OK Then
            ' The list is replaced before opening. A failed open leaves an empty list rather than
            ' a partial one, and the panel is rebuilt either way.
            Vars = New MyVariables()
            Try
                Vars.OpenStructure([Of].FileName)
                ' Only a .miv path is kept in mFic. Opening a .selrazo clears it.
                If [Of].FileName.ToUpper.EndsWith(".MIV") Then
                    Me.mFic = [Of].FileName
                Else
                    Me.mFic = ""
                End If
            Catch ex As Exception
                Vars = New Selrazo.Parseur.MyVariables
            End Try
            Initialise()
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Vars Is Nothing Then Exit Sub
        Dim Fic As String
        ' An empty list is not saved. A non-empty returned path becomes mFic.
        If Vars.Count > 0 Then
            Fic = Vars.SaveStructure
            If Fic <> "" Then
                Me.mFic = Fic
            End If
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' If LoadStructureXML returns Nothing, the current list and rows stay as they are.
        Dim Vars2 As MyVariables = MyVariables.LoadStructureXML()
        If Not Vars2 Is Nothing Then
            Vars = CType(Vars2.Clone(), MyVariables)
            Initialise()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Vars Is Nothing Then Exit Sub
        If Vars.Count > 0 Then
            Vars.SaveStructureXML()
        End If
    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        Me.AppliquerChangements()
        ' OK is set only after AppliquerChangements has rewritten the table file.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub AppliquerChangements()
        Dim i As Integer
        If Not Me.mTa Is Nothing Then
            'Verifie si les colonnes concernes existent bien quand meme
            For i = Me.AVarsToDrop.Count - 1 To 0 Step -1
                If Not mTa.mVariables.VariableExiste(Me.AVarsToDrop.Item(i)) Then
                    Me.AVarsToDrop.RemoveAt(i)
                    Me.AVarsToAdd -= 1
                End If
            Next
            For i = 0 To Me.AVarsToDrop.Count - 1
                mTa.DropVariable(Me.AVarsToDrop.Item(i))
            Next
            'Trie les nouveles variables
            Dim AAddVars As New MyVariablesArray
            Dim ANewVariables As New MyVariablesArray
            Dim AOldVariables As New MyVariablesArray
            Dim Ctrl As Control
            For Each Ctrl In Me.Panel1.Controls
                If TypeOf Ctrl Is MyVariableCtrl Then
                    ' A row whose original name the table lacks is new and is added with its
                    ' current settings. Other rows count only if HasChange, stored as a pair at
                    ' the same index: original variable, then edited variable.
                    If Not Me.mTa.mVariables.VariableExiste(CType(Ctrl, MyVariableCtrl).OriginalVar.Nom) Then
                        AAddVars.Add(CType(Ctrl, MyVariableCtrl).Var)
                    Else
                        If CType(Ctrl, MyVariableCtrl).HasChange Then
                            ANewVariables.Add(CType(Ctrl, MyVariableCtrl).OriginalVar)
                            AOldVariables.Add(CType(Ctrl, MyVariableCtrl).Var)
                        End If
                    End If
                End If
            Next
            For i = 0 To AAddVars.Count - 1
                mTa.AddVariable(AAddVars.Item(i), False, "")
            Next
            ' Edits go into a clone of the table's list taken after the drops and adds. Each
            ' changed variable is found by its original name and takes the edited name, format,
            ' type, label and length.
            Dim NewVars As MyVariables = CType(mTa.mVariables.Clone, MyVariables)
            For i = 0 To ANewVariables.Count - 1
                If NewVars.VariableExiste(ANewVariables.Item(i).Nom) Then
                    Dim v As MyVariable = NewVars.Variable(ANewVariables.Item(i).Nom)
                    v.Nom = AOldVariables.Item(i).Nom
                    v.mFormat = AOldVariables.Item(i).mFormat
                    v.mType = AOldVariables.Item(i).mType
                    v.Label = AOldVariables.Item(i).Label
                    v.Longueur = AOldVariables.Item(i).Longueur
                End If
            Next
            'Cree une table temporaire
            Dim NewTa As New MyTable()
            ' Rows are written to a temporary file in TEMP, because the table's own file is still
            ' read row by row during the copy.
            NewTa.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
            Dim j As Integer
            If Me.IsReOrder Then
                Dim VarOrdre As New MyVariables
                ' Every child is cast to MyVariableCtrl, so the panel must hold only rows of that
                ' type.
                For j = 0 To Me.Panel1.Controls.Count - 1
                    Dim ctrlvariable As MyVariableCtrl = CType(Me.Panel1.Controls.Item(j), MyVariableCtrl)
                    VarOrdre.Add(ctrlvariable.Var)
                Next
                NewTa.InitTab(VarOrdre)
                Dim Ligne() As String
                ' Rows are numbered 1 to N. Each line is read into NewVars in the table's column
                ' order and then passed to VarOrdre, whose variables are the rows' edited ones in
                ' panel order.
                For j = 1 To Me.mTa.N
                    Ligne = Me.mTa.RecupLigneTexte(j)
                    NewVars.SetValues(Ligne)
                    VarOrdre.SetValues(NewVars)
                    NewTa.RempliTab(VarOrdre, False)
                Next
            Else
                ' Without a move, the table's column order is kept, with the edits from NewVars
                ' applied.
                NewTa.InitTab(NewVars)
                Dim Ligne() As String
                For j = 1 To Me.mTa.N
                    Ligne = Me.mTa.RecupLigneTexte(j)
                    NewVars.SetValues(Ligne)
                    NewTa.RempliTab(NewVars, False)
                Next
            End If

            ' The temporary table is finished and closed, and then the table is closed, so both
            ' files are released before the copy overwrites the table's file and the temporary
            ' file is deleted.
            NewTa.RempliFin()
            NewTa.CloseTable()
            mTa.CloseTable()
            File.Copy(NewTa.Fichier, mTa.Fichier, True)
            File.Delete(NewTa.Fichier)
            mTa.Fichier = mTa.Fichier
        End If
    End Sub

End Class
End Namespace
