' A WinForms user control that shows a MyDatabaseTable as a scrolling grid and lets the user
' select and edit cells, add, delete and search rows, and change the table structure. OuvreDonnees
' builds mTabs, which holds the mObs and mCols column sets, from the table. ReDrawAll composes
' everything into the off-screen bitmap mBMP, and P_Paint copies that bitmap onto Pold and draws
' the selection over it. VS and HS set the first shown row and column through GestionDuVS and
' HS_ValueChanged. Typed edits go through TEdit into mModif and the cells, and
' AppliquerModifications writes them to the table one row at a time when the active row changes.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ScrollEventType

Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Formes.Variables

Namespace Formes.Database
''' <summary>
''' Five members carry an Implements clause: the three searches, VerticalScroll and IsFondDeCarte.
''' </summary>
Public Class DatabaseDonneeControl
    Inherits System.Windows.Forms.UserControl
    Implements IDonneesControl
    ''' <summary>
    ''' Nom du fichier
    ''' </summary>
    Public mFile As String
    ''' <summary>
    ''' Path du fichier
    ''' </summary>
    Public mPath As String
    ''' <summary>
    ''' Directory part of the table path, set by PathEtFile; Fichier() joins it back to mFile.
    ''' </summary>
    Public mLib As String
    ''' <summary>
    ''' Position of the last mouse press on Pold. Pold_DoubleClick hit-tests with it because its
    ''' EventArgs carry no coordinates.
    ''' </summary>
    Private mPoint As Point
    ''' <summary>
    ''' Pending cell edits that have not yet been written to the table. HasChanges reports on it,
    ''' and AppliquerModifications writes the edits that belong to the active row.
    ''' </summary>
    Private mModif As New Modifs()
    ''' <summary>
    ''' Off-screen image of the whole grid. ReDrawAll builds it, RedrawCell patches it one cell at a
    ''' time, and P_Paint only copies it.
    ''' </summary>
    Private mBMP As Bitmap
    ''' <summary>
    ''' Column sets of the open table: mObs, whose first column is drawn first and whose width
    ''' becomes mCols.OffSet, and mCols, the data columns. It is Nothing when no grid is shown, and
    ''' P_Paint then draws the empty-table text.
    ''' </summary>
    Public mTabs As Tableaux
    ''' <summary>
    ''' Table given to OuvreDonnees. Rows are added, updated and deleted through it, and the grid is
    ''' then rebuilt from it.
    ''' </summary>
    Private mDTTable As MyDatabaseTable

    ''' <summary>
    ''' Table used for row text, variable lists and searches; OuvreDonnees points it at
    ''' mDTTable.Table.
    ''' </summary>
    Private mta As MyTable = New MyTable()

    Private mNom As String()
    ''' <summary>
    ''' Count of T1 ticks since the last thumb drag on VS; T1_Tick hides Label1 when the count
    ''' reaches 200.
    ''' </summary>
    Private mTick As Integer = 0
    ''' <summary>
    ''' Column that holds the selection. Its name is the key for every change that TEdit writes into
    ''' mModif.
    ''' </summary>
    Private mSelectedCol As Colonne
    ''' <summary>
    ''' Selected cells in click order. The keyboard and TEdit handlers move only the last entry,
    ''' while DeleteRow and EditerLigne use the first.
    ''' </summary>
    Private mSelectedIJCells As MyIJArray = New MyIJArray()
    ''' <summary>
    ''' True while the VS thumb is being dragged, so that each intermediate value does not rebuild
    ''' the grid.
    ''' </summary>
    Private IsVSLocked As Boolean = False
    Private LockGestionVS As Boolean = False
    ''' <summary>
    ''' One-based row whose pending edits are written when another row is entered. It stays -1 until
    ''' ChangeRow is first called.
    ''' </summary>
    Private ActiveRow As Integer = -1
    Private IsControlPressed As Boolean = False
    ''' <summary>
    ''' Keeps a menu command from starting while another one is still running.
    ''' </summary>
    Private IsOperationEnCours As Boolean = False
    ''' <summary>
    ''' Search window opened by Rechercher; each call creates a new one.
    ''' </summary>
    Private DRech As Rechercher

    ''' <summary>
    ''' Shift state inside TEdit. While Shift is held, Enter is not taken as validation and passes
    ''' on to TEdit.
    ''' </summary>
    Private IsTEditShiftPressed As Boolean = False
    ''' <summary>
    ''' Set by an arrow KeyDown inside TEdit. TEdit_KeyUp moves the editor only when this is set,
    ''' and resets it at its end.
    ''' </summary>
    Private IsOKChangeCellTedit As Boolean = False

    ''' <summary>
    ''' Public flag, true from the start of OuvreDonnees until after its Open event.
    ''' </summary>
    Public IsInLoad As Boolean = False


    ''' <summary>
    ''' Contract for grid parts that can be hit-tested at a point and drawn on a Graphics.
    ''' </summary>
    Private Interface IGrille
        Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        Sub Draw(ByVal g As Graphics)
    End Interface


    Public Sub New()

        ' Requis pour la prise en charge du Concepteur Windows Forms
        InitializeComponent()

        ' Resizing repaints the whole control.
        Me.ResizeRedraw = True
        Me.SetStyle(CType(0, ControlStyles), True)
        ' P_MouseDown has no Handles clause, so this line is its only wiring; without it, clicks
        ' select nothing.
        AddHandler Pold.MouseDown, AddressOf P_MouseDown
    End Sub

    Private Sub DonneeControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Rebuilds the full table path from the two parts split by PathEtFile. After Close both parts
    ''' are empty, so this returns only the separator.
    ''' </summary>
    Public Function Fichier() As String
        Return mLib & System.IO.Path.DirectorySeparatorChar & mFile
    End Function

    Public ReadOnly Property HasChanges() As Boolean
        Get
            ' Any pending change in mModif counts, whatever its row.
            If mModif.Count > 0 Then Return True
            Return False
        End Get
    End Property

    Public Sub OuvreDonnees(ByVal DT As MyDatabaseTable)

        ' A Nothing table is ignored: the current view is left as it is and Open is not raised.
        If DT Is Nothing Then Exit Sub
        IsInLoad = True
        mDTTable = DT
        ' Pending edits of the previous table are dropped, not written.
        mModif.Clear()
        ' The old grid and bitmap are released first. Any failure while disposing is ignored, so
        ' the new table still loads.
        Try
            If mBMP IsNot Nothing Then mBMP.Dispose()
            mBMP = Nothing
            mSelectedCol = Nothing
            mSelectedIJCells.Clear()
            If mTabs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mCols.Dispose()
            End If
            mTabs = Nothing
        Catch ex As Exception

        End Try
        ' Splits the table path into mLib and mFile before anything reads Fichier().
        PathEtFile(mDTTable.Table.Fichier)
        mta = mDTTable.Table
        ' The grid is built only when the table has a variable list and at least one row or one
        ' variable. Otherwise mTabs stays Nothing and P_Paint shows the empty-table text.
        If mta.VariablesAttributs() IsNot Nothing AndAlso (mta.N > 0 Or mta.VariablesAttributs.Count > 0) Then
            mTabs = New Tableaux(mta, Pold)
            ' With LargeChange 10, user scrolling reaches at most Maximum - LargeChange + 1 = N +
            ' 9 - 10 + 1 = N, so the last row can become the top row. For N = 50 the range is 1 to
            ' 59, and dragging stops at 50.
            VS.Maximum = (mta.N) + 9
            VS.LargeChange = 10
            ' Rows are one-based; the view starts again at the first row and the first column.
            VS.Value = 1
            HS.Maximum = mta.P
            HS.Value = 1
            ' The grid is composed here because assigning VS.Value raises ValueChanged only when
            ' the value actually changes, and it may already have been 1.
            If mTabs.mCols.Count > 0 Then ReDrawAll()
            Pold.Invalidate()
        End If
        ' Open is raised whether or not a grid was built.
        RaiseEvent Open()
        IsInLoad = False
    End Sub

    Private Sub PathEtFile(ByVal Chemin As String)
        Dim C As String
        ' Index of the last separator. For "ab", separator, "c.tab" it is 2, so mFile becomes
        ' c.tab and mLib ab. With no separator the index is -1: mFile gets the whole path and
        ' Substring(0, -1) throws.
        C = Chemin.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
        mFile = Chemin.Substring(C + 1)
        mLib = Chemin.Substring(0, C)
    End Sub

    ''' <summary>
    ''' The steps run in order inside one Try with an empty Catch. With no table open or nothing
    ''' drawn, only that release is skipped.
    ''' </summary>
    Public Sub Close()
        Try
            If mTabs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mObs.Clear()
                mTabs.mCols.Dispose()
                mTabs.mCols.Clear()
            End If
            mTabs = Nothing
            If mBMP IsNot Nothing Then mBMP.Dispose()

            If mta IsNot Nothing Then
                ' Only the table is closed; mDTTable is kept, so DatabaseTable still returns it.
                mta.CloseTable()
            End If

            mFile = "" : mLib = ""

            ' With mTabs gone, the next paint shows the empty-table text.
            Pold.Invalidate()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Table last given to OuvreDonnees; Close does not clear it.
    ''' </summary>
    Public ReadOnly Property DatabaseTable() As MyDatabaseTable
        Get
            Return mDTTable

        End Get

    End Property

    ''' <summary>
    ''' Reapplies column settings and widths after a property change. The mObs widths are computed
    ''' first because mCols.OffSet is read from the width of the first mObs column. The mObs title
    ''' height is then matched to the mCols header, so both header rows line up. mTabs must be set
    ''' before this is called.
    ''' </summary>
    Public Sub ChangePropriete()
        mTabs.mObs.PassageParametresAuxColonnes()
        mTabs.mObs.InitLargeurCellules()
        mTabs.mObs.IsObservation = True
        mTabs.mCols.OffSet = mTabs.mObs.Item(0).Width
        mTabs.mCols.PassageParametresAuxColonnes()
        mTabs.mCols.InitLargeurCellules()
        mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Pushes the column's format into each of its cells and redraws them before composing, so that
    ''' a format change becomes visible.
    ''' </summary>
    Private Sub ReDrawCol(ByVal C As Colonne)
        For Each Cx As Cellule In C.cells
            Cx.Forma = C.Forma
            Cx.ReDraw()
        Next
        ReDrawAll()
    End Sub


    ''' <summary>
    ''' Same as ReDrawCol, but for every data column, followed by a single composition at the end.
    ''' </summary>
    Private Sub ReDrawColonnes()
        For Each C As Colonne In mTabs.mCols
            For Each Cx As Cellule In C.cells
                Cx.Forma = C.Forma
                Cx.ReDraw()
            Next
        Next

        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Rebuilds mBMP from scratch in this order: a vertical gradient between the two configured
    ''' colours, the first mObs column with its cells, then each data column with its cells starting
    ''' from the current first row. mTabs is used without a check, so it must be set. The size check
    ''' skips composing at zero size, where a Bitmap cannot be created.
    ''' </summary>
    Private Sub ReDrawAll()
        If Me.Height > 0 And Me.Width > 0 Then
            If mTabs.mCols.Count > 0 Then

                If mBMP IsNot Nothing Then mBMP.Dispose()

                ' The mObs title and row heights are copied from mCols before drawing, so both
                ' sets draw on the same rows.
                mTabs.mObs.IsObservation = True
                mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
                mTabs.mObs.SetHauteurLignes(mTabs.mCols.mHeightLignes)
                ' The previous image has just been released; the new one covers the whole control.
                mBMP = New Bitmap(Me.Width, Me.Height)
                Dim gr As Graphics = Graphics.FromImage(mBMP)
                Dim DeepColor As Color
                Dim LightColor As Color
                DeepColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
                LightColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
                Dim BrushRect As RectangleF = New RectangleF(0, 0, CInt(Me.Width), CInt(Me.Height))
                Dim br As New LinearGradientBrush(BrushRect, DeepColor, LightColor, LinearGradientMode.Vertical)
                gr.FillRectangle(br, BrushRect)
                br.Dispose()
                mTabs.mObs(0).Draw(gr)
                mTabs.mObs(0).cells.Draw(gr, mTabs.mObs.PremiereLigne)

                For Each C As Colonne In mTabs.mCols
                    ' Each column re-renders itself before drawing. Its cells are drawn from
                    ' mCols.PremiereLigne, which GestionDuVS sets.
                    C.ReDraw()
                    C.Draw(gr)
                    C.cells.Draw(gr, mTabs.mCols.PremiereLigne)
                Next
                gr.Dispose()
            End If

        End If

        ' Pold is invalidated even when nothing was composed; P_Paint then decides what to show.
        Pold.Invalidate()
    End Sub

    ''' <summary>
    ''' Text drawn at the top left of Pold while no grid exists.
    ''' </summary>
    Private Sub DrawVide(ByVal g As Graphics)
        Dim Texte As String
        Texte = "Aucune donnée n'est disponible" & vbCrLf & "Chargez une table Cynorel valide"
        g.DrawString(Texte, Me.Font, Brushes.Black, 0, 0)
    End Sub

    ''' <summary>
    ''' Copies mBMP onto Pold and draws the selection on the screen only. Changing the selection
    ''' therefore needs just an Invalidate, not a rebuild of mBMP.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint
        If mTabs Is Nothing Then
            DrawVide(e.Graphics)
            Exit Sub
        End If

        If Me.Height > 0 And Me.Width > 0 Then
            If mTabs.mCols.Count > 0 Then

                ' Nothing is drawn until ReDrawAll has produced a first image, for example while
                ' the control has zero size.
                If mBMP Is Nothing Then
                    Exit Sub
                End If
                Try
                    e.Graphics.DrawImage(mBMP, 0, 0)
                    Dim MaGri As Graphics
                    MaGri = e.Graphics
                    DessinObjetTemporaire(MaGri)


                Catch ex As Exception
                End Try

            End If
        End If
    End Sub


    ''' <summary>
    ''' Any repaint of the control itself is passed on to Pold.
    ''' </summary>
    Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Pold.Invalidate()
    End Sub

#Region "Gestion des dessins temporaires, des menus et de TEdit"

    ''' <summary>
    ''' Selection overlay. It highlights the selected column's cells from DebutPlage on, outlines
    ''' the column, then marks each selected cell. When exactly one cell is selected, its whole row
    ''' is highlighted in every data column and in the first mObs column.
    ''' </summary>
    Private Sub DessinObjetTemporaire(ByVal g As Graphics)
        If mSelectedCol Is Nothing Then Exit Sub

        If mSelectedCol.IsDrawable Then

            For i As Integer = 0 To mSelectedCol.cells.Count - 1
                ' Cells are looked up from DebutPlage onward; entries that come back Nothing are
                ' skipped.
                Dim c As Cellule = mSelectedCol.cells(mSelectedCol.cells.DebutPlage + i)
                If Not c Is Nothing Then
                    If c.IsDrawable Then
                        c.DrawSelectedColonne(g)
                    End If
                End If

            Next i
            mSelectedCol.DrawSelected(g)
            Dim C1 As Cellule
            Dim IJ As MyIJ
            Dim CX2 As Colonne
            Dim CX3 As Cellule

            For i As Integer = 0 To mSelectedIJCells.Count - 1
                IJ = mSelectedIJCells(i)
                C1 = IJ.Cell
                ' Selected cells above DebutPlage are outside the shown range and are not drawn.
                If IJ.I < mSelectedCol.cells.DebutPlage Then Continue For
                If mSelectedIJCells.Count = 1 Then
                    For Each CX2 In mTabs.mCols
                        CX3 = CX2.cells(IJ.I)
                        CX3.DrawSelectedLigne(g)
                    Next
                End If
                C1.DrawSelected(g)
                If mSelectedIJCells.Count = 1 Then
                    CX3 = mTabs.mObs(0).cells(IJ.I)
                    CX3.DrawSelectedLigne(g)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the Pold menu so that the second item names the selected column. MenuDonnees_Click
    ''' acts on the item's position: 0 search, 1 variable properties, 2 the separator, 3 edit line,
    ''' 4 add row, 5 delete row. Adding or moving an item means changing that Select Case as well.
    ''' </summary>
    Public Sub ContexteMenu()

        Dim subM As System.EventHandler = AddressOf MenuDonnees_Click
        Dim ContextMenu1 As New ContextMenuStrip
        ContextMenu1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.1"), subM, Keys.None))
        If Not mSelectedCol Is Nothing Then
            ContextMenu1.Items.Add(New MyToolStripMenuItem("Variable " & mSelectedCol.Nom, subM, Keys.None))
        Else
            ContextMenu1.Items.Add(New MyToolStripMenuItem("Variable ", subM, Keys.None))
        End If
        ContextMenu1.Items.Add(New ToolStripSeparator)
        ContextMenu1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.2"), subM, Keys.None))
        ContextMenu1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.3"), subM, Keys.None))
        ContextMenu1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.4"), subM, Keys.None))
        Pold.ContextMenuStrip = ContextMenu1

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's position within its menu, as laid out by ContexteMenu.
    ''' </summary>
    Public Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A second command started while one is running only shows a warning.
        If IsOperationEnCours Then
            LANGMESSAGES.GetAvertissement("Data.1")
            Exit Sub
        End If

        ' The flag is set before the Try and reset in Finally, so an exception in a command cannot
        ' leave the menu blocked.
        IsOperationEnCours = True
        Try
        Dim MenuClique As ToolStripMenuItem = sender
        Dim Index As Integer = MenuClique.GetCurrentParent.Items.IndexOf(MenuClique)
        Select Case Index
            Case 0
                RaiseEvent Recherche()
            Case 1
                ChangeProprieteVar()
            Case 3
                EditerLigne()
            Case 4
                AddRow()
            Case 5
                DeleteRow()
        End Select
        Finally
            IsOperationEnCours = False
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the row of the first selected cell once the user confirms; with nothing selected it
    ''' does nothing.
    ''' </summary>
    Public Sub DeleteRow()
        If mSelectedIJCells.Count <= 0 Then Exit Sub
        If LANGMESSAGES.GetOkCancel("Data.9", "TABLE", Fichier) = DialogResult.OK Then
            DeleteRow(mSelectedIJCells(0).I)
        End If
    End Sub

    ''' <summary>
    ''' Opens the row editor on the row of the first selected cell, or on row 1 when nothing is
    ''' selected.
    ''' </summary>
    Public Sub EditerLigne()
        If mSelectedIJCells.Count < 1 Then
            onEditerLigne(1)
            Exit Sub
        End If
        Dim NumLigne As Integer
        NumLigne = mSelectedIJCells(0).I
        onEditerLigne(NumLigne)

    End Sub

    Public Sub onEditerLigne(ByVal NumLigne As Integer)
        RaiseEvent EditeurDeLigne(NumLigne)
    End Sub

    ''' <summary>
    ''' Applies values sent back by the row editor. For each change it scrolls VS to that row, looks
    ''' up the cell, sets its text and marks it unmodified with TextAvantModif equal to the new
    ''' text, so AnnulerModifications will not revert it. Changes for an unknown column or a row
    ''' without a cell are skipped.
    ''' </summary>
    Public Sub SetModificationsFromEditeurLigne(ByVal Modifs As Modifs)
        ' Top row before the loop scrolls away; it is restored at the end.
        Dim CurrentRow As Integer = mTabs.mCols.PremiereLigne

        For Each M As Modif In Modifs
            Dim VarName As String = M.mNom
            GestionDuVS(M.NumLigne, False)
            Dim C As Colonne = mTabs.mCols.GetColonne(VarName)
            If C Is Nothing Then Continue For
            Dim Ce As Cellule = C.item(M.mNumLigne)
            If Ce Is Nothing Then Continue For
            Ce.Text = M.mValue
            Ce.TextAvantModif = Ce.Text
            Ce.Modified = False
            Ce.ReDraw()
        Next
        ' Assigning the same value raises no ValueChanged, so when VS already sits on the saved
        ' row the grid is composed here. Otherwise the assignment below redraws it through
        ' GestionDuVS.
        If VS.Value = CurrentRow Then ReDrawAll()
        VS.Value = CurrentRow

        ' Both events are raised: the cells now show the new values and none of them is pending.
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub

    ''' <summary>
    ''' Scrolls to a line chosen in the row editor and reports it through SelectedCellules once for
    ''' each ID column. The event carries the line number and that column's text on the line, under
    ''' the selected column's name when there is one, otherwise the ID column's name.
    ''' </summary>
    Public Sub SelectLigneEditeurLigne(ByVal NumLigne As Integer)
        If mTabs Is Nothing Then Exit Sub
        GestionDuVS(NumLigne, True)
        For Each C As Colonne In mTabs.mCols
            If C.IsID Then
                Dim lst1, lst2 As ArrayList
                lst1 = New ArrayList()
                lst1.Add(NumLigne)

                lst2 = New ArrayList()
                Dim X As Integer
                Dim Cell As Cellule
                For X = 0 To lst1.Count - 1
                    ' lst1 holds only NumLigne, so each list has at most one entry; a line without
                    ' a cell sends an empty ID list.
                    Cell = C.item(lst1(X))
                    If Not Cell Is Nothing Then
                        lst2.Add(Cell.Text)
                    End If
                Next
                If Not mSelectedCol Is Nothing Then
                    RaiseEvent SelectedCellules(mSelectedCol.Nom, lst1, lst2)
                Else
                    RaiseEvent SelectedCellules(C.Nom, lst1, lst2)
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Accepts the current cell texts. Each modified cell takes its text as the new TextAvantModif,
    ''' so a later cancel keeps it. AppliquerModifications calls this after the row has been
    ''' written.
    ''' </summary>
    Public Sub ClearModifications()
        mModif.Clear()
        For Each C As Colonne In mTabs.mCols
            For Each Ce As Cellule In C.cells
                If Ce.Modified = True Then
                    Ce.TextAvantModif = Ce.Text
                    Ce.Modified = False
                    Ce.ReDraw()
                End If
            Next
        Next

        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Puts each modified cell back to the text it had before its first edit and drops all pending
    ''' changes; nothing is written to the table.
    ''' </summary>
    Public Sub AnnulerModifications()
        mModif.Clear()
        For Each C As Colonne In mTabs.mCols
            For Each Ce As Cellule In C.cells
                If Ce.Modified = True Then
                    Ce.Text = Ce.TextAvantModif
                    Ce.Modified = False
                    Ce.ReDraw()
                End If
            Next
        Next

        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Makes i the active row and reports whether the caller may move there. Leaving a row first
    ''' writes its pending edits; if the table refuses them, the function returns False and
    ''' ActiveRow stays. Moving past the last row appends an empty row instead: with N = 20, i = 21
    ''' adds a row, sets ActiveRow to 21 and returns False, because AddRow has reopened the whole
    ''' grid.
    ''' </summary>
    Public Function ChangeRow(ByVal i As Integer) As Boolean
        ' Nothing is written on the first call, or when the row stays the same.
        If ActiveRow > -1 Then
            If i <> ActiveRow Then
                If Not AppliquerModifications() Then Return False
            End If
        End If
        If i > mta.N Then
            Me.AddRow()
            ActiveRow = i
            Return False
        Else
            ActiveRow = i
            Return True
        End If
    End Function

    Public Sub ChangeProprieteVar()
        If mTabs Is Nothing Then Exit Sub
        ' Structure changes are made on a temporary copy, once the pending row is written. The
        ' table file is overwritten only on OK, and the copy is deleted in every case. The table
        ' is then reopened, which clears the selection.
        AppliquerModifications()
        Dim Tab As String = GetFreeFile("TEMP", "ChangeProprietes", ".selrazo")
        System.IO.File.Copy(Fichier(), Tab, True)
        Dim mtatabtmp As New MyTable
        mtatabtmp.Fichier = Tab
        Dim D As New StructureTable(mtatabtmp)
        If D.ShowDialog() = DialogResult.OK Then
            System.IO.File.Copy(mtatabtmp.Fichier, Fichier(), True)
            IO.File.Delete(mtatabtmp.Fichier)
            ' The table path is set back to the original file before reopening, so OuvreDonnees
            ' splits that same path again.
            mDTTable.Table.Fichier = Fichier()
            OuvreDonnees(mDTTable)
            RaiseEvent Modified()
            RaiseEvent Saved()
        Else
            IO.File.Delete(Tab)
        End If
        D.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Opens a non-modal search window over this control and its table; nothing happens when there
    ''' is no table or no rows.
    ''' </summary>
    Public Sub Rechercher(ByVal Appliform As Form)
        If mta Is Nothing Then Exit Sub
        If mta.N <= 0 Then Exit Sub
        DRech = New Rechercher(Appliform, Me, mta, mta.VariablesAttributs)
        DRech.Show()
    End Sub

    ''' <summary>
    ''' Returns every matching line and scrolls to the first one. A database table with a numeric
    ''' variable, or an exact case-sensitive search, is answered by a WHERE clause; every other
    ''' search goes through mta.Where. An unknown variable returns an empty list and leaves VS
    ''' alone.
    ''' </summary>
    Public Function RechercheTout(ByVal Variable As String, ByVal Valeur As String, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Selrazo.Config.Index.MyRowIDArray Implements IDonneesControl.RechercheTout
        Dim VARS As MyVariables = mta.VariablesAttributs()
        Dim Liste As New Selrazo.Config.Index.MyRowIDArray()
        If VARS.VariableExiste(Variable) Then
            Dim Var As MyVariable = VARS.Variable(Variable)
            If mta.IsDataBaseTable And ((MyVariable.IsTypeNumeric(Var.mType)) Or (Not Partielle And CaseSensitive)) Then
                Dim strWhere As String
                ' The clause has the form VARIABLE=value, with the name in upper case.
                strWhere = Var.Nom.ToUpper & "="
                If Var.mType = MyVariable.TypeDeVariable.C Then
                    ' Text values are quoted with inner quotes doubled: l'eau becomes 'l''eau'.
                    strWhere += "'" & Replace(Valeur, "'", "''") & "'"
                ElseIf IsNumeric(Valeur) Then
                    strWhere += Valeur
                Else
                    ' A non-numeric value for a numeric variable gives VARIABLE=NULL.
                    strWhere += "NULL"
                End If
                Dim ListeTmp As New Selrazo.Config.Index.MyRowIDArray
                ListeTmp = mta.DataBaseTable.GetRowIDsFromWhereClause(strWhere).toConfigIndex
                For i As Integer = 0 To ListeTmp.Count - 1
                    Liste.Add(ListeTmp(i) + 1)
                Next
            Else
                Liste = mta.Where(Variable, Valeur, CaseSensitive, Partielle, -1)
            End If



            ' Scrolls the first hit to the top. VS.Value accepts only Minimum to Maximum, which is
            ' 1 to N + 9 after OuvreDonnees.
            If Liste.Count > 0 Then VS.Value = Liste(0)
        End If
        Return Liste
    End Function

    ''' <summary>
    ''' Returns the one-based line found, or -1 when the variable is unknown or no row matches.
    ''' </summary>
    Public Function RechercheUnElement(ByVal Variable As String, ByVal Valeur As String, ByVal iDeb As Integer, ByVal VersLeBas As Boolean, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Integer Implements IDonneesControl.RechercheUnElement
        Dim VARS As MyVariables = mta.VariablesAttributs()
        Dim I As Integer = -1
        If VARS.VariableExiste(Variable) Then
            Dim IndVar As Integer = VARS.IndiceVariable(Variable)
            Dim Var As MyVariable = VARS.Variable(Variable)
            ' Same choice as in RechercheTout: a WHERE clause for database tables when the
            ' variable is numeric or the search is exact and case-sensitive, otherwise a
            ' line-by-line scan starting at iDeb.
            If mta.IsDataBaseTable And ((MyVariable.IsTypeNumeric(Var.mType)) Or (Not Partielle And CaseSensitive)) Then
                Dim strWhere As String
                strWhere = Var.Nom.ToUpper & "="
                If Var.mType = MyVariable.TypeDeVariable.C Then
                    strWhere += "'" & Replace(Valeur, "'", "''") & "'"
                ElseIf IsNumeric(Valeur) Then
                    strWhere += Valeur
                Else
                    strWhere += "NULL"
                End If
                Dim Liste As MyRowIDArray
                Liste = mta.DataBaseTable.GetRowIDsFromWhereClause(strWhere)
                If Not VersLeBas Then
                    For i = Liste.Count - 1 To 0 Step -1
                        If Liste(i) + 1 <= iDeb Then
                            VS.Value = Liste(i) + 1
                            Return Liste(i) + 1

                        End If
                    Next
                ElseIf VersLeBas = True Then
                    For i = 0 To Liste.Count - 1
                        If Liste(i) + 1 >= iDeb Then
                            VS.Value = Liste(i) + 1
                            Return Liste(i) + 1
                        End If
                    Next
                Else
                    Exit Function
                End If


            Else
                ' The scan includes iDeb itself, so a search repeated from the line just found
                ' returns that line again. Upwards the lines are iDeb, iDeb - 1 and so on down to
                ' 1.
                If Not VersLeBas Then
                    For i = iDeb To 1 Step -1
                        ' Column IndVar of the line's text is compared. Without case sensitivity
                        ' both sides are upper-cased, and a partial search accepts the value
                        ' anywhere in the text.
                        Dim ListeRes() As String = mta.RecupLigneTexte(i)
                        If Not CaseSensitive Then
                            If Not Partielle Then
                                If ListeRes(IndVar).ToUpper = Valeur.ToUpper Then
                                    VS.Value = i
                                    Return i
                                End If
                            ElseIf Partielle = True Then
                                If ListeRes(IndVar).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    VS.Value = i
                                    Return i
                                End If
                            End If
                        ElseIf CaseSensitive = True Then
                            If Not Partielle Then
                                If ListeRes(IndVar) = Valeur Then
                                    VS.Value = i
                                    Return i
                                End If
                            ElseIf Partielle = True Then
                                If ListeRes(IndVar).IndexOf(Valeur) > -1 Then
                                    VS.Value = i
                                    Return i
                                End If
                            End If
                        End If

                    Next
                    Return -1
                ElseIf VersLeBas = True Then
                    ' Downwards the lines run from iDeb to N; each hit is scrolled to the top
                    ' before it is returned.
                    For i = iDeb To mta.N
                        Dim ListeRes() As String = mta.RecupLigneTexte(i)
                        If Not CaseSensitive Then
                            If Not Partielle Then
                                If ListeRes(IndVar).ToUpper = Valeur.ToUpper Then
                                    VS.Value = i
                                    Return i
                                End If
                            ElseIf Partielle = True Then
                                If ListeRes(IndVar).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    VS.Value = i
                                    Return i
                                End If
                            End If
                        ElseIf CaseSensitive = True Then
                            If Not Partielle Then
                                If ListeRes(IndVar) = Valeur Then
                                    VS.Value = i
                                    Return i
                                End If
                            ElseIf Partielle = True Then
                                If ListeRes(IndVar).IndexOf(Valeur) > -1 Then
                                    VS.Value = i
                                    Return i
                                End If
                            End If
                        End If

                    Next
                    Return -1

                End If
            End If
        End If

        Return -1
    End Function


    ''' <summary>
    ''' Runs Phrase unchanged as the WHERE clause and returns the matches as lines shifted by one;
    ''' unlike RechercheTout it does not scroll. mta.DataBaseTable is used without the
    ''' IsDataBaseTable check that the other searches make.
    ''' </summary>
    Public Function RechercheMultiCriteres(ByVal Phrase As String) As Selrazo.Config.Index.MyRowIDArray Implements IDonneesControl.RechercheMultiCriteres
        Dim ListeUnique As New Selrazo.Config.Index.MyRowIDArray
        Dim Liste As New Selrazo.Config.Index.MyRowIDArray
        Liste = mta.DataBaseTable.GetRowIDsFromWhereClause(Phrase).toConfigIndex
        For i As Integer = 0 To Liste.Count - 1
            ListeUnique.Add(Liste(i) + 1)
        Next
        Return ListeUnique
    End Function

    ''' <summary>
    ''' Writes the pending values of the active row through the database table, which checks the
    ''' keys, defaults and constraints. False when it refuses them; the changes then stay pending.
    ''' </summary>
    Public Function AppliquerModifications() As Boolean
        ' Having nothing to write counts as success: no pending change, or no active row within 1
        ' to N.
        If mModif.Count = 0 Or ActiveRow < 1 Or ActiveRow > mta.N Then Return True
        ' Starts from the row as stored, so columns without a pending change keep their values.
        Dim Ligne() As String = mta.RecupLigneTexte(ActiveRow)
        For Each M As Modif In mModif
            ' IndiceVar is offset by one here: a variable at index 3 fills Ligne(2). Changes of
            ' other rows or other kinds are skipped.
            If M.TypeDeModif = Modif.ModifTyp.ChangeValeur AndAlso M.mNumLigne = ActiveRow Then Ligne(mta.IndiceVar(M.mNom) - 1) = M.mValue
        Next
        ' The full line is passed together with the list of columns changed on ActiveRow; a
        ' refusal leaves mModif untouched.
        If Not mDTTable.UpdateRow(ActiveRow, Ligne, GetListeColonnesChanged()) Then Return False
        ' On success every pending change is dropped and the edited cells accept their texts.
        ClearModifications()
        Return True
    End Function

    ''' <summary>
    ''' Adds an empty row, which takes the defaults of the database table, and shows it.
    ''' </summary>
    Public Sub AddRow()
        ' One element per variable, all Nothing: 5 variables give R(0) to R(4).
        Dim R(mta.mVariables.Count - 1) As String
        ' On success OuvreDonnees rebuilds the grid, which scrolls back to row 1 and clears the
        ' selection.
        If mDTTable.AddRow(R) Then OuvreDonnees(mDTTable)
    End Sub

    Public Sub DeleteRow(ByVal i As Integer)
        ' i is passed as given; DeleteRow() supplies the selected cell's line. On success the grid
        ' is reloaded, as in AddRow.
        If mDTTable.DeleteRow(i) Then OuvreDonnees(mDTTable)
    End Sub

    Public Function GetListeColonnesChanged() As MyRowIDArray
        ' Columns changed on the active row, according to mModif.
        Return mModif.GetListeColonnesChanged(mta, ActiveRow)
    End Function

#Region "Gestion du resize, des scrollbars et du pointeur de la souris"

    ''' <summary>
    ''' Lays out the three child controls using 15-pixel strips, then rebuilds mBMP at the new size.
    ''' For a 400 by 300 control, Pold gets 385 by 285, VS the strip at x 385 and HS the strip at y
    ''' 285. Errors while redrawing are ignored.
    ''' </summary>
    Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize


        Dim ScrollBarUP As Short = 15
        Pold.SetBounds(0, 0, Me.Width - ScrollBarUP, Me.Height - ScrollBarUP)
        VS.SetBounds(Me.Width - ScrollBarUP, 0, ScrollBarUP, Me.Height - ScrollBarUP)
        HS.SetBounds(0, Me.Height - ScrollBarUP, Me.Width - ScrollBarUP, ScrollBarUP)
        If mTabs Is Nothing Then Exit Sub
        Try
            ReDrawAll()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Skipped while the thumb is being dragged. Otherwise Label1 shows the row grouped by
    ''' thousands, for example 12,345, and the view moves to the new top row.
    ''' </summary>
    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        If IsVSLocked Then Exit Sub
        Label1.Text = Microsoft.VisualBasic.Strings.Format(VS.Value, "#,##0")
        GestionDuVS()
    End Sub




    ''' <summary>
    ''' While the thumb moves, VS is locked, T1 starts counting again and Label1 follows the pointer
    ''' 80 pixels to the left of VS, showing the candidate row. On EndScroll the lock is lifted and
    ''' the view moves once, to the final value.
    ''' </summary>
    Private Sub VS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll
        Dim Pointeur As Point

        If e.Type = ThumbTrack Then
            IsVSLocked = True
            mTick = 0
            T1.Start()
            Pointeur = VS.PointToClient(Control.MousePosition)

            ' The font is replaced only when it differs, so a new Font is not created on every
            ' thumb event.
            If Label1.Font.Name <> "Arial" OrElse Not Label1.Font.Bold OrElse Label1.Font.Size <> 9 Then Label1.Font = New Drawing.Font("Arial", 9, FontStyle.Bold)
            Label1.Left = VS.Left - 80
            Label1.Top = Pointeur.Y
            Label1.Width = 60
            Label1.Text = Microsoft.VisualBasic.Strings.Format(e.NewValue, "#,##0.00")
            Label1.Visible = True

        ElseIf e.Type = EndScroll Then
            IsVSLocked = False
            ' Called directly because ValueChanged fired while the lock was on and was ignored.
            VS_ValueChanged(sender, Nothing)

        End If

    End Sub
    ''' <summary>
    ''' Each wheel event moves VS by one row, or by five when Delta is beyond 500 in either
    ''' direction; a standard notch is 120, so only a large combined delta jumps five. A five-row
    ''' step down needs Value below Maximum - 4: with Maximum 59 it works from 54, reaching 59, but
    ''' not from 55. The wheel can reach Maximum, N + 9, beyond the N that dragging reaches.
    ''' </summary>
    Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseWheel
        If e.Delta < 0 Then
            If e.Delta < -500 Then
                'Molette vers le bas. Delta négatif
                If VS.Value < VS.Maximum - 4 Then
                    VS.Value += 5
                End If

            Else
                If VS.Value < VS.Maximum Then
                    VS.Value += 1
                End If
            End If

        ElseIf e.Delta > 0 Then
            'Molette vers le haut. Delta positif
            If e.Delta > 500 Then
                If VS.Value > VS.Minimum + 4 Then
                    VS.Value -= 5
                End If

            Else
                If VS.Value > VS.Minimum Then
                    VS.Value -= 1
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Pold takes focus on hover so that wheel and key events reach it, except while TEdit is
    ''' shown, which keeps the focus for typing.
    ''' </summary>
    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
        If TEdit.Visible = True Then Exit Sub
        Pold.Focus()
    End Sub

    ''' <summary>
    ''' Hides the drag label once 200 ticks have passed since the last thumb movement reset mTick.
    ''' </summary>
    Private Sub T1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1.Tick
        mTick += 1
        If mTick >= 200 Then Label1.Visible = False
    End Sub
    ''' <summary>
    ''' Sets both column sets to the top row VS.Value and the data columns to the first column
    ''' HS.Value, then composes mBMP again. SelectTableau receives the new top row before the first
    ''' lines are set.
    ''' </summary>
    Private Sub GestionDuVS()

        If mTabs Is Nothing Then Exit Sub
        If LockGestionVS Then Exit Sub

        mTabs.SelectTableau(VS.Value)
        mTabs.mObs.PremiereLigne = VS.Value
        mTabs.mCols.PremiereLigne = VS.Value
        mTabs.mCols.PremiereColonne = HS.Value

        ReDrawAll()

    End Sub

    ''' <summary>
    ''' Scrolls so that Numligne becomes the top row. The view follows through VS_ValueChanged, and
    ''' only when the value changes. Numligne must lie between Minimum and Maximum of VS, or the
    ''' assignment throws.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)

        If mTabs Is Nothing Then Exit Sub
        VS.Value = Numligne

    End Sub

    ''' <summary>
    ''' Horizontal moves change only the first data column shown; the top row stays.
    ''' </summary>
    Private Sub HS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HS.ValueChanged
        If mTabs Is Nothing Then Exit Sub

        mTabs.mCols.PremiereColonne = HS.Value
        ReDrawAll()
    End Sub

    Private Sub HS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HS.Scroll

    End Sub

    ''' <summary>
    ''' The hit test uses mPoint, so it must hold the position of the last mouse press.
    ''' </summary>
    ''' <summary>
    ''' Keeps the click position for the double-click and keyboard handlers, selects the column or
    ''' the cell under it (Ctrl adds the cell to the selection) and opens the menu on a right click.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mPoint = e.Location
        Pold.Focus()
        If mTabs Is Nothing Then Return
        ' The hit test marks the column or cell under the point; the loop below reads that back
        ' through IsSelected and SelectedCell.
        mTabs.mCols.IsOnObject(e.X, e.Y)
        If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then mSelectedIJCells.Clear()
        For Each Col As Colonne In mTabs.mCols
            If Col.IsSelected Then
                mSelectedCol = Col
                RaiseEvent SelectedColonne(Col.Nom)
            ElseIf Col.SelectedCell IsNot Nothing Then
                mSelectedCol = Col
                mSelectedIJCells.Add(New MyIJ(Col.SelectedCell))
            End If
        Next
        ' The menu is built after the loop, so its second item names the column this click
        ' selected.
        If e.Button = MouseButtons.Right Then ContexteMenu()
        Pold.Invalidate()
    End Sub

    ''' <summary>
    ''' A double click hit-tests at mPoint. A hit on the first mObs column opens the row editor on
    ''' that line. A hit on a data cell makes it the only selection and opens TEdit over it,
    ''' single-line for numeric columns and multiline otherwise. A selected column only raises
    ''' DoubleClickOnColonne.
    ''' </summary>
    Private Sub Pold_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pold.DoubleClick
        If mTabs Is Nothing Then Exit Sub
        mTabs.mObs.IsOnObject(mPoint.X, mPoint.Y)
        Dim CObs As Colonne
        CObs = mTabs.mObs(0)
        If Not CObs.SelectedCell Is Nothing Then
            onEditerLigne(CObs.SelectedCell.NumLigne)
        End If
        mTabs.mCols.IsOnObject(mPoint.X, mPoint.Y)
        ' The editor is hidden before any new placement, including when the double click misses
        ' every cell.
        TEdit.Visible = False

        For Each c As Colonne In mTabs.mCols
            If c.IsSelected Then
                RaiseEvent DoubleClickOnColonne(c.Nom)

            ElseIf Not c.SelectedCell Is Nothing Then
                RaiseEvent DoubleClickOnCell(c.Nom, c.SelectedCell.NumLigne)
                mSelectedCol = c
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(c.SelectedCell)
                If MyVariable.IsTypeNumeric(mSelectedIJCells(0).Cell.Typ) Then
                    TEdit.Multiline = False
                Else
                    TEdit.Multiline = True
                End If
                AfficheTEditOnCell(mSelectedIJCells(0).Cell)

            End If

        Next


    End Sub


    ''' <summary>
    ''' Tracks the Ctrl key; arrow navigation happens in Pold_KeyUp.
    ''' </summary>
    Private Sub Pold_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyDown

        Select Case e.KeyCode
            Case Keys.ControlKey, Keys.RControlKey
                IsControlPressed = True
                Exit Sub


        End Select
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim Mid As MyIJ = mSelectedIJCells(mSelectedIJCells.Count - 1)
        Dim C As Cellule = Mid.Cell
        If C Is Nothing Then Exit Sub
        If C.BMP Is Nothing Then Exit Sub
        Select Case e.KeyCode

            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down, Keys.Select, Keys.Print, Keys.Execute, Keys.Snapshot, Keys.Insert, Keys.Delete

        End Select
    End Sub

    ''' <summary>
    ''' Arrow keys move the last selected cell. The old cell's bitmap is drawn straight onto Pold to
    ''' remove its highlight, and the neighbour becomes the selection. When that neighbour is not
    ''' drawable, VS or HS moves by one to bring it into view, and mBMP is then composed again. An
    ''' exception during the move is swallowed.
    ''' </summary>
    Private Sub Pold_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyUp

        Select Case e.KeyCode
            Case Keys.ControlKey, Keys.RControlKey
                IsControlPressed = False
                Exit Sub
        End Select

        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim Mid As MyIJ = mSelectedIJCells(mSelectedIJCells.Count - 1)
        Dim C As Cellule = Mid.Cell
        If C Is Nothing Then Exit Sub
        If C.BMP Is Nothing Then Exit Sub
        Dim gr As Graphics
        Select Case e.KeyCode
            Case Keys.Up
                C.Selected = False
                gr = Pold.CreateGraphics
                mTabs.mCols.PremiereLigne = VS.Value
                gr.DrawImage(C.BMP, C.Rect)
                gr.Dispose()
                Try
                    ' The new cell replaces the last entry in place, so with several Ctrl
                    ' selections only the most recent one moves.
                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne - 1))
                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                        VS.Value -= 1
                    End If
                Catch ex As Exception

                End Try

                ReDrawAll()


            Case Keys.Down
                C.Selected = False
                gr = Pold.CreateGraphics
                mTabs.mCols.PremiereLigne = VS.Value
                gr.DrawImage(C.BMP, C.Rect)
                gr.Dispose()
                Try
                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne + 1))
                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                        VS.Value += 1
                    End If
                Catch ex As Exception

                End Try

                ReDrawAll()


            Case Keys.Left
                C.Selected = False
                gr = Pold.CreateGraphics
                gr.DrawImage(C.BMP, C.Rect)
                gr.Dispose()
                Try
                    ' SelectCol receives the current column name with -1 for Left or 1 for Right;
                    ' the line number stays the same.
                    Me.mSelectedCol = mTabs.mCols.SelectCol(Me.mSelectedCol.Nom, -1)
                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne))
                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                        HS.Value -= 1
                    End If
                Catch ex As Exception

                End Try

                ReDrawAll()

            Case Keys.Right
                C.Selected = False
                gr = Pold.CreateGraphics
                gr.DrawImage(C.BMP, C.Rect)
                gr.Dispose()
                Try
                    Me.mSelectedCol = mTabs.mCols.SelectCol(Me.mSelectedCol.Nom, 1)
                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne))
                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                        HS.Value += 1
                    End If
                Catch ex As Exception

                End Try

                ReDrawAll()

        End Select

    End Sub

#End Region

#Region "Gestion de la modif du contenu d'une cellule via TEdit"

    ''' <summary>
    ''' Records Shift for Enter handling, and marks that an arrow was pressed inside TEdit, which
    ''' TEdit_KeyUp requires before it moves.
    ''' </summary>
    Private Sub TEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyDown

        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.RShiftKey
                IsTEditShiftPressed = True


            Case Keys.Down, Keys.Up, Keys.Left, Keys.Right
                IsOKChangeCellTedit = True

        End Select

    End Sub

    ''' <summary>
    ''' Arrow keys validate the typed value and move the editor to the neighbouring cell. Up and
    ''' Down go through ChangeRow, which writes the row being left; when it returns False, because
    ''' the write was refused or a row was appended past the end, the editor stays put. Left and
    ''' Right stay on the same row and only validate. Any other key records the text typed so far as
    ''' a pending change.
    ''' </summary>
    Private Sub TEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyUp

        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim C As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If C Is Nothing Then Exit Sub
        If C.BMP Is Nothing Then Exit Sub
        Dim gr As Graphics

        Select Case e.KeyCode

            Case Keys.ShiftKey, Keys.RShiftKey
                IsTEditShiftPressed = False

            Case Keys.Up
                If IsOKChangeCellTedit Then
                    SetModifTEditValidate(C)
                    C.Selected = False
                    ' ChangeRow runs before the move so that leaving the row writes it; on False
                    ' the handler stops here.
                    If Not ChangeRow(C.NumLigne - 1) Then Exit Sub
                    gr = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    gr.DrawImage(C.BMP, C.Rect)
                    gr.Dispose()
                    ' The old cell is drawn onto Pold and mBMP is composed again before the new
                    ' cell is chosen.
                    ReDrawAll()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne - 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value -= 1
                        End If
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                End If

            Case Keys.Down

                If IsOKChangeCellTedit Then
                    SetModifTEditValidate(C)
                    C.Selected = False
                    If Not ChangeRow(C.NumLigne + 1) Then Exit Sub
                    gr = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    gr.DrawImage(C.BMP, C.Rect)
                    gr.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne + 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value += 1
                        End If
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                End If

            Case Keys.Left
                If IsOKChangeCellTedit Then
                    SetModifTEditValidate(C)
                    C.Selected = False
                    gr = Pold.CreateGraphics
                    gr.DrawImage(C.BMP, C.Rect)
                    gr.Dispose()
                    ReDrawAll()
                    Try
                        Me.mSelectedCol = mTabs.mCols.SelectCol(Me.mSelectedCol.Nom, -1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value -= 1
                        End If
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                End If

            Case Keys.Right
                If IsOKChangeCellTedit Then
                    SetModifTEditValidate(C)
                    C.Selected = False
                    gr = Pold.CreateGraphics
                    gr.DrawImage(C.BMP, C.Rect)
                    gr.Dispose()
                    ReDrawAll()
                    Try
                        Me.mSelectedCol = mTabs.mCols.SelectCol(Me.mSelectedCol.Nom, 1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(Me.mSelectedCol.SelectCell(C.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value += 1
                        End If
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                End If
            Case Keys.Escape
                ' Escape was handled on KeyPress, which dropped the change.
            Case Else
                SetModifTEdit(C)

        End Select
        IsOKChangeCellTedit = False

    End Sub


    ''' <summary>
    ''' Enter without Shift validates the cell and raises Modified, and Handled keeps TEdit from
    ''' inserting a line break. Shift+Enter returns early, so TEdit receives it.
    ''' </summary>
    Private Sub TEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TEdit.KeyPress

        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim C As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If C Is Nothing Then Exit Sub
        If TEdit.Visible = False Then Exit Sub
        Select Case e.KeyChar
            Case System.Convert.ToChar(Keys.Enter)
                If IsTEditShiftPressed Then
                    Exit Sub
                Else
                    IsTEditShiftPressed = False
                End If
                SetModifTEditValidate(C)
                e.Handled = True
                RaiseEvent Modified()
                Exit Sub
            ' Escape puts back the text from before editing, drops the cell's pending change and hides
            ' the editor.
            Case System.Convert.ToChar(Keys.Escape)
                C.Text = C.TextAvantModif
                C.Modified = False
                mModif.Remove(mModif.GetModif(mSelectedCol.Nom, C.NumLigne))
                TEdit.Text = C.Text
                RedrawCell(C)
                TEdit.Visible = False
        End Select


    End Sub


    ''' <summary>
    ''' Records the text typed so far, but only when mModif accepts it. Dates that parse become
    ''' their OLE Automation number as text. Other date text and numbers have dots turned into
    ''' commas, so 3.14 becomes 3,14. Plain text is cut to Longueur: with Longueur 5, abcdefg
    ''' becomes abcde. mModif itself receives TEdit.Text unconverted.
    ''' </summary>
    Private Sub SetModifTEdit(ByVal mSelectedCell As Cellule)

        If mModif.AddChangeValeur(mta, mSelectedCol.Nom, (mSelectedCell.NumLigne), mSelectedCell.Typ, TEdit.Text) = True Then
            ' TextAvantModif is set only on the first edit, so Escape and AnnulerModifications go
            ' back to the value from before editing began, not to the previous keystroke.
            If Not mSelectedCell.Modified Then mSelectedCell.TextAvantModif = mSelectedCell.Text
            If MyVariable.IsTypeDate(mSelectedCell.Typ) Then
                If Not IsDate(TEdit.Text) Then
                    mSelectedCell.Text = TEdit.Text.Replace(".", ",")
                Else
                    Dim ddd As Date
                    ddd = Date.Parse(TEdit.Text)
                    mSelectedCell.Text = ddd.ToOADate.ToString()
                End If
            ElseIf MyVariable.IsTypeNumeric(mSelectedCell.Typ) Then
                mSelectedCell.Text = TEdit.Text.Replace(".", ",")
            Else
                If TEdit.Text.Length > mSelectedCell.Longueur Then
                    mSelectedCell.Text = TEdit.Text.Substring(0, mSelectedCell.Longueur)
                Else
                    mSelectedCell.Text = TEdit.Text
                End If
            End If
            mSelectedCell.Modified = True
            mSelectedCell.Selected = False
            RedrawCell(mSelectedCell)
        End If

    End Sub

    ''' <summary>
    ''' Final check when leaving a cell. For numeric columns, and date columns whose text is not a
    ''' date, the text with dots turned into commas must be numeric or a lone comma. Otherwise a
    ''' lone comma is recorded in mModif, a warning is shown and the cell text is left as it was:
    ''' typing abc in a numeric column records ",". When the check passes, the value is recorded and
    ''' the cell is updated as in SetModifTEdit.
    ''' </summary>
    Private Sub SetModifTEditValidate(ByVal mSelectedCell As Cellule)

        If MyVariable.IsTypeDate(mSelectedCell.Typ) Then
            If Not IsDate(TEdit.Text) Then
                Dim TypCorrigee As String
                TypCorrigee = TEdit.Text.Replace(".", ",")
                If Not IsNumeric(TypCorrigee) And Not TypCorrigee = "," Then
                    mModif.AddChangeValeur(mta, mSelectedCol.Nom, (mSelectedCell.NumLigne), mSelectedCell.Typ, ",")
                    LANGMESSAGES.GetAvertissement("Data.6")
                    Exit Sub 'Faire une alerte
                End If
            End If
        ElseIf MyVariable.IsTypeNumeric(mSelectedCell.Typ) Then
            Dim TypCorrigee As String
            TypCorrigee = TEdit.Text.Replace(".", ",")
            If Not IsNumeric(TypCorrigee) And Not TypCorrigee = "," Then
                mModif.AddChangeValeur(mta, mSelectedCol.Nom, (mSelectedCell.NumLigne), mSelectedCell.Typ, ",")
                LANGMESSAGES.GetAvertissement("Data.7")
                Exit Sub 'Faire une alerte
            End If

        End If

        mModif.AddChangeValeur(mta, mSelectedCol.Nom, (mSelectedCell.NumLigne), mSelectedCell.Typ, TEdit.Text)

        If Not mSelectedCell.Modified Then mSelectedCell.TextAvantModif = mSelectedCell.Text
        If MyVariable.IsTypeDate(mSelectedCell.Typ) Then
            If Not IsDate(TEdit.Text) Then
                mSelectedCell.Text = TEdit.Text.Replace(".", ",")
            Else
                Dim ddd As Date
                ddd = Date.Parse(TEdit.Text)
                mSelectedCell.Text = ddd.ToOADate.ToString()
            End If
        ElseIf MyVariable.IsTypeNumeric(mSelectedCell.Typ) Then
            mSelectedCell.Text = TEdit.Text.Replace(".", ",")
        Else
            If TEdit.Text.Length > mSelectedCell.Longueur Then
                mSelectedCell.Text = TEdit.Text.Substring(0, mSelectedCell.Longueur)
            Else
                mSelectedCell.Text = TEdit.Text
            End If
        End If
        mSelectedCell.Modified = True
        mSelectedCell.Selected = False
        RedrawCell(mSelectedCell)

    End Sub

    ''' <summary>
    ''' Patches a single cell into mBMP at its rectangle instead of composing the whole grid; mBMP
    ''' must exist, since Graphics.FromImage rejects Nothing. Both Pold and the control are
    ''' invalidated.
    ''' </summary>
    Private Sub RedrawCell(ByVal C As Cellule)
        C.ReDraw()

        If Not C.BMP Is Nothing Then
            Dim gr As Graphics = Graphics.FromImage(mBMP)
            gr.DrawImage(C.BMP, C.Rect)
            gr.Dispose()
        End If
        Pold.Invalidate()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Places TEdit over the cell, cut at the control's right edge: with Width 400, Left 350 and a
    ''' cell width of 100, it gets width 50. Date cells show their formatted text when they have
    ''' one, other cells their raw text. The text is selected so that typing replaces it, and the
    ''' focus moves to TEdit.
    ''' </summary>
    Private Sub AfficheTEditOnCell(ByVal C As Cellule)
        TEdit.Visible = False
        If C.Width + C.Left <= Me.Width Then
            TEdit.SetBounds(C.Left, C.Top, C.Width, C.Height)
        Else
            TEdit.SetBounds(C.Left, C.Top, Me.Width - C.Left, C.Height)
        End If
        TEdit.Font = Selrazo.Config.Déclarations.CONFIG.DONNEES.Font
        If MyVariable.IsTypeDate(C.Typ) Then
            If C.TextF <> "" Then
                TEdit.Text = C.TextF
            Else
                TEdit.Text = C.Text
            End If
        Else
            TEdit.Text = C.Text
        End If

        TEdit.SelectAll()
        TEdit.Visible = True
        TEdit.Focus()

    End Sub

#End Region


    ''' <summary>
    ''' Let the host raise Modified and Saved from outside the control.
    ''' </summary>
    Public Sub onModified()
        RaiseEvent Modified()
    End Sub
    Public Sub onSaved()
        RaiseEvent Saved()
    End Sub

    ''' <summary>
    ''' Exposes VS. Because VS is named in Handles clauses it is a WithEvents field, so setting it
    ''' moves those handlers to the new bar.
    ''' </summary>
    Public Property VerticalScroll() As VScrollBar Implements IDonneesControl.VerticalScroll
        Get
            Return Me.VS
        End Get
        Set(ByVal value As VScrollBar)
            Me.VS = value
        End Set
    End Property

    Public ReadOnly Property IsFondDeCarte() As Boolean Implements IDonneesControl.IsFondDeCarte
        Get
            ' Always False for this control.
            Return False
        End Get
    End Property

#Region "Events"
    ''' <summary>
    ''' Raised with the column name and the cell's NumLigne when a data cell is double-clicked.
    ''' </summary>
    Public Event DoubleClickOnCell(ByVal NomCol As String, ByVal Ligne As Integer)
    Public Event DoubleClickOnColonne(ByVal NomCol As String)
    Public Event CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event Exporter(ByVal Path As String)
    Public Event Proprietes(ByVal Path As String)


#Region "Modifications Variables"
    ''' <summary>
    ''' Raised on Enter validation, after a structure change, after row-editor values are applied,
    ''' and by onModified.
    ''' </summary>
    Public Event Modified()
    Public Event ModifiedVariable(ByVal NomVar As String)
    Public Event ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
    ''' <summary>
    ''' Raised after a structure change, after row-editor values are applied, and by onSaved.
    ''' </summary>
    Public Event Saved()
    Public Event SupprimeVariable(ByVal NomVar As String)
#End Region

#Region "Selection sur ligne courante"
    ''' <summary>
    ''' Raised by SelectLigneEditeurLigne with one-entry lists: the line number and the ID column
    ''' text.
    ''' </summary>
    Public Event SelectedCellules(ByVal NomVar As String, ByVal Numlignes As ArrayList, ByVal IDValues As ArrayList)
    ''' <summary>
    ''' Raised by P_MouseDown for each column that the click selects.
    ''' </summary>
    Public Event SelectedColonne(ByVal NomVar As String)
#End Region

#Region "Recherche"
    Public Event ResultatRechercheMultiple(ByVal A As ArrayList)
    Public Event ResultatRechercheSimple(ByVal Id As String)
    ''' <summary>
    ''' Raised by the first item of the context menu.
    ''' </summary>
    Public Event Recherche()
    Public Event Trier()
#End Region

    ''' <summary>
    ''' Raised at the end of every OuvreDonnees call that receives a table.
    ''' </summary>
    Public Event Open()
    ''' <summary>
    ''' Carries the line for the row editor: the first selected cell's line, row 1, or the line of a
    ''' double-clicked mObs cell.
    ''' </summary>
    Public Event EditeurDeLigne(ByVal NumLigne As Integer)
#End Region

End Class
End Namespace
