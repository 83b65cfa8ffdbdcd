' A dialog for editing a list of variables (table columns), with one DatabaseVariableCtrl row per
' variable stacked in Panel1. Delete, Up and Down events from each row update Vars, the list of
' names to drop and the reorder flag. The Panel1 child order is the display order and, on apply,
' the new column order. When the dialog edits an existing table (mDT set), Appliquer drops, adds
' and changes columns, rewrites every row into a temporary file, copies that file over the table's
' file and reorders the indices. Structures can also be loaded from or saved to .selrazo/.miv
' files or XML, and each load rebuilds the rows.
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms

Namespace Formes.Database
Partial Public Class CreateStructure
    Inherits MyToolBoxStyle
#Region " Construction et destruction  "
    ''' <summary>
    ''' mDT stays Nothing here, so AppliquerChangements changes no table and just returns True; the
    ''' edits remain in Vars.
    ''' </summary>
    Public Sub New(ByVal DB As MyDatabase)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Vars = New Selrazo.Parseur.MyVariables
        mDB = DB
    End Sub
    ''' <summary>
    ''' Setting mDT makes AppliquerChangements apply the edits to this table, and Initialise uses it
    ''' to flag primary and foreign key columns.
    ''' </summary>
    Public Sub New(ByVal DB As MyDatabase, ByVal DT As MyDatabaseTable)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Vars = DT.Table.mVariables.Clone
        mDT = DT
    End Sub
    ''' <summary>
    ''' Neither mDB nor mDT is set, so applying changes touches no table.
    ''' </summary>
    Public Sub New(ByVal DB As MyDatabase, ByVal Vs As MyVariables)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Vars = Vs.Clone
    End Sub
#End Region

    ''' <summary>
    ''' The working list that every row control receives and edits.
    ''' </summary>
    Friend Vars As MyVariables
    ''' <summary>
    ''' The path of the last .miv file opened, or of the last structure saved through SaveStructure.
    ''' </summary>
    Friend mFic As String
    Dim mDB As MyDatabase
    Dim mDT As MyDatabaseTable

    ''' <summary>
    ''' Original names of the rows deleted in the dialog, which become the columns to drop on apply.
    ''' </summary>
    Private AVarsToDrop As New MyStringArray
    ''' <summary>
    ''' Incremented for each variable added and decremented for each dropped name that is not in the
    ''' table.
    ''' </summary>
    Private AVarsToAdd As Integer = 0
    ''' <summary>
    ''' Set by any successful Up or Down move; it selects the reordering rewrite path and the index
    ''' reorder.
    ''' </summary>
    Dim IsReOrder As Boolean = False

    Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialise()
    End Sub
    ''' <summary>
    ''' Rows are placed at y = i * Height, so the third row with a height of 30 sits at 60.
    ''' AutoScroll is off while they are placed, so the positions are not shifted by a scroll
    ''' offset.
    ''' </summary>
    Private Sub Initialise()
        Me.Panel1.Controls.Clear()
        If Not Vars Is Nothing Then
            Me.SuspendLayout()
            Me.Panel1.AutoScroll = False
            Dim i As Integer
            For i = 0 To Vars.Count - 1
                Dim Var As MyVariable = Vars(i)
                Dim IsPrimaryKey As Boolean = False
                Dim IsForeignKey As Boolean = False
                If Not mDT Is Nothing Then
                    IsPrimaryKey = mDT.IsPrimaryKeyColumn(Var.Nom)
                    IsForeignKey = mDT.IsForeignKeyColumn(Var.Nom)
                End If
                Dim Ctl As New DatabaseVariableCtrl(Var, Vars, IsPrimaryKey, IsForeignKey)
                AddHandler Ctl.Suppression, AddressOf SuppressionVariable
                AddHandler Ctl.Up, AddressOf UpVariable
                AddHandler Ctl.Down, AddressOf DownVariable
                Ctl.Location = New System.Drawing.Point(0, i * Ctl.Height)
                Me.Panel1.Controls.Add(Ctl)
            Next
            Me.Panel1.AutoScroll = True
            Me.ResumeLayout()
        End If
    End Sub
    ''' <summary>
    ''' This casts every Panel1 child to DatabaseVariableCtrl and restacks the rows in collection
    ''' order.
    ''' </summary>
    Private Sub RedrawControls()
        Me.SuspendLayout()
        Me.Panel1.AutoScroll = False
        Dim i As Integer
        For i = 0 To Panel1.Controls.Count - 1
            Dim Ctl As DatabaseVariableCtrl = Panel1.Controls(i)
            Ctl.Location = New System.Drawing.Point(0, i * Ctl.Height)
        Next
        Me.Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub Appliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If AppliquerChangements() Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when CanDropColumns refuses the drops, which keeps the dialog open. In
    ''' every other case it returns True.
    ''' </summary>
    Private Function AppliquerChangements() As Boolean
        If Not mDT Is Nothing Then
            ' Retirer les variables qui sont plus dans la table
            Dim group As Integer
            ' The loop runs backwards so RemoveAt does not shift entries not yet visited. A name
            ' that is not in the table belonged to a row added and then deleted in this session,
            ' so there is no column to drop.
            For group = AVarsToDrop.Count - 1 To 0 Step -1
                If Not mDT.Table.mVariables.VariableExiste(AVarsToDrop(group)) Then
                    AVarsToDrop.RemoveAt(group)
                    AVarsToAdd -= 1
                End If
            Next
            Dim i As Integer
            ' All drops are checked together. If they are refused, nothing is dropped, added or
            ' rewritten.
            If mDT.CanDropColumns(AVarsToDrop) Then
                For i = 0 To AVarsToDrop.Count - 1
                    mDT.DropColumn(AVarsToDrop(i))
                Next
            Else
                Return False
            End If


            Dim ColAdd As New MyVariablesArray
            Dim ColMod As New MyVariablesArray, ColModOld As New MyVariablesArray

            Dim Ctl As Control
            ' Rows are sorted by their original name. A name not in the table means a new column.
            ' Changed existing rows go into two parallel arrays, so ColModOld(i) and ColMod(i)
            ' describe the same column.
            For Each Ctl In Panel1.Controls
                If TypeOf Ctl Is DatabaseVariableCtrl Then
                    If Not mDT.Table.mVariables.VariableExiste(CType(Ctl, DatabaseVariableCtrl).OriginalVar.Nom) Then
                        ' La variable n'existe pas encore dans la table : on l'ajoutera
                        ColAdd.Add(CType(Ctl, DatabaseVariableCtrl).Var)
                    Else
                        If CType(Ctl, DatabaseVariableCtrl).HasChange Then
                            ColModOld.Add(CType(Ctl, DatabaseVariableCtrl).OriginalVar)
                            ColMod.Add(CType(Ctl, DatabaseVariableCtrl).Var)
                        End If
                    End If
                End If
            Next

            ' On rajoute les nouveaux
            For i = 0 To ColAdd.Count - 1
                ' New columns are added before VarSource is cloned, so VarSource already contains
                ' them.
                mDT.AddColumn(ColAdd(i), False, "")
            Next

            ' The renames and type changes go to the clone, matched by old name. The table's own
            ' variables keep the old names, which lets the reorder lookup below still find them.
            Dim VarSource As MyVariables = mDT.Table.mVariables.Clone
            For i = 0 To ColModOld.Count - 1
                If VarSource.VariableExiste(ColModOld(i).Nom) Then
                    With VarSource.Variable(ColModOld(i).Nom)
                        .Nom = ColMod(i).Nom
                        .mFormat = ColMod(i).mFormat
                        .mType = ColMod(i).mType
                        .Label = ColMod(i).Label
                        .Longueur = ColMod(i).Longueur
                    End With
                End If
            Next
            Dim Table1 As New MyTable
            Table1.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
            Dim Indices As New MyRowIDArray

            ' Indices(i) receives the table position of the column now shown at row i. For
            ' example, with columns A, B, C and B moved up, the panel holds B, A, C and Indices
            ' holds the positions of B, A and C.
            If IsReOrder Then
                Dim VarsFinale As New MyVariables
                For i = 0 To Panel1.Controls.Count - 1
                    Dim Ctl1 As DatabaseVariableCtrl = Panel1.Controls(i)
                    Indices.Add(mDT.Table.mVariables.IndiceVariable(Ctl1.OriginalVar.Nom))
                    VarsFinale.Add(Ctl1.Var)
                Next
                Table1.InitTab(VarsFinale)
                ' Rows are numbered from 1 to N. Each row is read as text into VarSource and then
                ' passed to VarsFinale before it is written.
                For DonneeASauvegarder As Integer = 1 To mDT.Table.N
                    Dim ValeursW() As String = mDT.Table.RecupLigneTexte(DonneeASauvegarder)
                    VarSource.SetValues(ValeursW)
                    VarsFinale.SetValues(VarSource)
                    Table1.RempliTab(VarsFinale, False)
                Next
            Else
                Table1.InitTab(VarSource)
                For DonneeASauvegarder As Integer = 1 To mDT.Table.N
                    Dim ValeursW() As String = mDT.Table.RecupLigneTexte(DonneeASauvegarder)
                    VarSource.SetValues(ValeursW)
                    Table1.RempliTab(VarSource, False)
                Next
            End If
            ' Both tables are finished and closed before the temporary file is copied over the
            ' table's file.
            Table1.RempliFin()
            Table1.CloseTable()
            mDT.Table.CloseTable()

            ' Overwrite is True, so the table's file is replaced; the temporary file is then
            ' deleted.
            System.IO.File.Copy(Table1.Fichier, mDT.Table.Fichier, True)
            System.IO.File.Delete(Table1.Fichier)
            mDT.Table.Fichier = mDT.Table.Fichier

            If IsReOrder Then
                If Indices.Count > 0 Then
                    ' The indices are reordered only after the data file has been rewritten in the
                    ' new column order.
                    mDT.ReorderIndices(Indices)
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' A new variable gets a free name based on "VAR", type C and length 64. Adding
    ''' AutoScrollPosition.Y, which is zero or negative, places the row below the last one while
    ''' scrolled: with 4 rows of height 30 scrolled by 50, y = 120 - 50 = 70.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.SuspendLayout()
        Dim NouvelleVariable As New MyVariable
        NouvelleVariable.Nom = Vars.GetFreeName("VAR")
        NouvelleVariable.mType = MyVariable.TypeDeVariable.C
        NouvelleVariable.Longueur = 64
        Vars.Add(NouvelleVariable)

        Dim Ctl As New DatabaseVariableCtrl(NouvelleVariable, Vars, False, False)
        Ctl.Location = New System.Drawing.Point(0, Me.Panel1.Controls.Count * Ctl.Height + Me.Panel1.AutoScrollPosition.Y)
        AddHandler Ctl.Suppression, AddressOf SuppressionVariable
        AddHandler Ctl.Up, AddressOf UpVariable
        AddHandler Ctl.Down, AddressOf DownVariable
        Me.Panel1.Controls.Add(Ctl)
        AVarsToAdd += 1
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' The original name is recorded for dropping, the variable is removed from Vars by that name,
    ''' and the remaining rows are restacked.
    ''' </summary>
    Private Sub SuppressionVariable(ByVal sender As Object)
        Dim Ctl As DatabaseVariableCtrl = sender
        RemoveHandler Ctl.Suppression, AddressOf SuppressionVariable
        AVarsToDrop.Add(Ctl.OriginalVar.Nom)
        Vars.Remove(Ctl.OriginalVar.Nom)
        Me.Panel1.Controls.Remove(Ctl)
        Me.RedrawControls()

    End Sub
    ''' <summary>
    ''' The row moves one place earlier in the child collection. The first row (index 0) does
    ''' nothing and leaves IsReOrder unchanged.
    ''' </summary>
    Private Sub UpVariable(ByVal sender As Object)
        Dim Ctl As DatabaseVariableCtrl = sender
        Dim Index As Integer = Panel1.Controls.GetChildIndex(Ctl)
        If Index > 0 Then
            Dim Ctl1 As DatabaseVariableCtrl = Panel1.Controls(Index - 1)
            Panel1.Controls.SetChildIndex(Ctl, Index - 1)
            RedrawControls()
            IsReOrder = True
        End If

    End Sub
    ''' <summary>
    ''' The row moves one place later. The last row does nothing.
    ''' </summary>
    Private Sub DownVariable(ByVal sender As Object)
        Dim Ctl As DatabaseVariableCtrl = sender
        Dim Index As Integer = Panel1.Controls.GetChildIndex(Ctl)
        If Index < Panel1.Controls.Count - 1 Then
            Panel1.Controls.SetChildIndex(Ctl, Index + 1)
            RedrawControls()
            IsReOrder = True
        End If

    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreMIVMIG()

    End Sub
    ''' <summary>
    ''' A load that throws leaves an empty list and keeps the previous mFic. Either way Initialise
    ''' rebuilds the rows, and the key flags still come from mDT.
    ''' </summary>
    Public Sub OuvreMIVMIG()
        Dim P As New Selrazo.Windows.Forms.Librairies.OpenFile
        P.Filter = "Structure Cynorel (*.selrazo;*.miv)|*.selrazo;*.miv"
        If P.ShowDialog() = DialogResult.OK Then
            Me.Vars = New MyVariables
            Try
                Vars.OpenStructure(P.FileName)
                ' Only a .miv path is kept; opening a .selrazo file clears mFic.
                If P.FileName.ToUpper.EndsWith(".MIV") Then
                    mFic = P.FileName
                Else
                    mFic = ""
                End If
            Catch ex As Exception
                Vars = New MyVariables
            End Try
            Me.Initialise()

        End If
    End Sub
    ''' <summary>
    ''' An empty list is not saved, and an empty returned path leaves mFic unchanged.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Vars Is Nothing Then Exit Sub
        If Vars.Count > 0 Then
            Dim Fic As String = Vars.SaveStructure()
            If Fic <> "" Then
                mFic = Fic
            End If
        End If


    End Sub

    ''' <summary>
    ''' A Nothing result keeps the current variables and rows.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim VTemp As MyVariables = MyVariables.LoadStructureXML
        If Not VTemp Is Nothing Then
            Me.Vars = VTemp.Clone
            Initialise()
        End If
    End Sub

    ''' <summary>
    ''' The XML save runs only when there is at least one variable.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not Vars Is Nothing AndAlso Vars.Count > 0 Then
            Vars.SaveStructureXML()
        End If
    End Sub
End Class
End Namespace
