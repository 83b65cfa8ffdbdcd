' Hosts a scrollable grid that shows one table file and lets the user edit cell values, add or
' delete rows and variables, and save. The table (mta) is wrapped in Tableaux (mTabs), whose
' column and observation lists ReDrawAll paints into one cached bitmap (mBMP); each Paint copies
' that bitmap to the screen and draws the current selection over it. Cell edits only collect in
' mModif until Enregistrer or a structural action writes them through AppliquerModifications. That
' method either patches values directly or builds a script that it hands out through
' CompileSilent, and files are copied through CopieFicSansDecomp. Every structural change then
' reloads the file with OuvreDonnees, which clears pending edits and the selection and rebuilds
' the grid, so pending edits must be applied before any step that rewrites the file.
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Windows.Forms
Imports Selrazo.Editeur.Macro
Imports Selrazo.Data.Formes
Imports Selrazo.Data.Formes.Variables
Imports Selrazo.Data.Formes.Colonnes
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index

Partial Public Class DonneeControlLight

    ''' <summary>
    ''' True only while OuvreDonnees runs, from the start of loading until after the Open event has
    ''' been raised.
    ''' </summary>
    Public IsInLoad As Boolean = False

    ''' <summary>
    ''' mFile holds the file name of the open table and mLib its directory; PathEtFile sets both and
    ''' Fichier joins them again.
    ''' </summary>
    Public mFile, mPath As String
    Public mLib As String
    ''' <summary>
    ''' Last mouse-down location on the grid; the double-click handler hit-tests with it because
    ''' DoubleClick carries no coordinates.
    ''' </summary>
    Private mPoint As Point
    ''' <summary>
    ''' Pending edits not yet written to the file; HasChanges tests its count, and OuvreDonnees
    ''' clears it on every load.
    ''' </summary>
    Private mModif As New Modifs

    ''' <summary>
    ''' Off-screen image of the whole grid, rebuilt by ReDrawAll and copied to the screen in
    ''' P_Paint.
    ''' </summary>
    Private mBMP As Bitmap
    ''' <summary>
    ''' Set while the vertical thumb is dragged, so that ValueChanged does not scroll and redraw for
    ''' every intermediate value.
    ''' </summary>
    Private IsVSLocked As Boolean = False
    Private LockGestionVS As Boolean = False

    ''' <summary>
    ''' Drawing model of the open table: mCols holds the data columns and mObs an observation column
    ''' read at index 0. It is Nothing when no grid is shown.
    ''' </summary>
    Public mTabs As Tableaux

    ''' <summary>
    ''' Table object kept across loads; OuvreDonnees points it at each file, and the row-rebuild
    ''' methods close it before they overwrite its file.
    ''' </summary>
    Private mta As New MyTable

    Private mNom() As String
    Private mTick As Integer = 0

    ''' <summary>
    ''' Column that owns the current selection; the arrow keys move from it and the paint overlay
    ''' highlights it.
    ''' </summary>
    Private mSelectedCol As Colonne


    ''' <summary>
    ''' Selected cells; the last entry is the active cell that keys and the in-place editor act on,
    ''' and Ctrl+click appends more entries.
    ''' </summary>
    Private mSelectedIJCells As New MyIJArray()

    Private IsControlPressed As Boolean = False
    Private IsShiftPressed As Boolean = False
    ''' <summary>
    ''' True while one typed value is written into all selected cells at once; TextMultiple holds
    ''' that typed text.
    ''' </summary>
    Private IsMultipleSaisie As Boolean = False
    Private TextMultiple As String = ""
    ''' <summary>
    ''' Stops the menu handlers from starting a second action while one, possibly showing a dialog,
    ''' is still running.
    ''' </summary>
    Private IsOperationEnCours As Boolean

    Private DRech As Rechercher
    Private IsTEditShiftPressed As Boolean = False
    ''' <summary>
    ''' Set on an arrow KeyDown in the editor only when all its text is selected, so the following
    ''' KeyUp moves to the neighbouring cell instead of only moving the caret.
    ''' </summary>
    Private IsOKChangeCellTedit As Boolean = False


    Public Event DoubleClickOnCell(ByVal NomCol As String, ByVal Ligne As Integer)
    Public Event DoubleClickOnColonne(ByVal NomCol As String)
    ''' <summary>
    ''' Raised with script text for the host to compile. AppliquerModifications copies the result
    ''' back right after raising it, so it relies on the handler finishing first, which holds
    ''' because RaiseEvent calls handlers synchronously.
    ''' </summary>
    Public Event CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean)
    ''' <summary>
    ''' Raised so the host copies table file TabIn to TabOut; the code deletes or reopens files
    ''' right afterwards, so the copy must be complete when the handler returns.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event Exporter(ByVal Path As String)
    Public Event Proprietes(ByVal Path As String)
    Public Event Modified()
    Public Event ModifiedVariable(ByVal NomVar As String)
    Event ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
    Public Event Saved()
    Public Event ChangeValeur(ByVal NomVar As String)
    Public Event ChangeCategorie(ByVal NomVar As String)
    Public Event SupprimeVariable(ByVal NomVar As String)
    Public Event SelectedCellules(ByVal NomVar As String, ByVal Numlignes As MyRowIDArray)
    Public Event SelectedColonne(ByVal NomVar As String)
    Public Event ResultatRechercheMultiple(A As MyRowIDArray)
    Public Event ResultatRechercheSimple(Index As Integer)
    Public Event Recherche()
    Public Event Trier()
    Public Event Open()

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        ResizeRedraw = True
        SetStyle(0, True)
        ' Pold's MouseDown is wired here with AddHandler instead of a Handles clause; P_MouseDown
        ' is where mPoint and the selection get recorded.
        AddHandler Pold.MouseDown, AddressOf P_MouseDown
    End Sub


    Private Sub DonneeControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Full path of the open table, rebuilt from the directory and the file name kept by
    ''' PathEtFile.
    ''' </summary>
    Public Function Fichier() As String
        Return System.IO.Path.Combine(mLib, mFile)
    End Function

    Public ReadOnly Property HasChanges As Boolean
        Get
            If mModif.Count > 0 Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads a table file into the grid: it clears pending edits and the selection, points mta at
    ''' the file and rebuilds mTabs and the scroll ranges. It serves both for first opening and for
    ''' refreshing after every write to disk.
    ''' </summary>
    Public Sub OuvreDonnees(ByVal Path As String)
        IsInLoad = True

        mModif.Clear()

        ' The resets are wrapped so a failure here does not stop the load; with mTabs set to
        ' Nothing, painting shows the empty message until the grid is rebuilt.
        Try
            mBMP = Nothing
            mSelectedCol = Nothing
            mSelectedIJCells.Clear()
            mTabs = Nothing
        Catch ex As Exception

        End Try

        PathEtFile(Path)
        mta.Fichier = Path

        ' The grid is built only when the table has rows or declared variables; otherwise mTabs
        ' stays Nothing and P_Paint shows the empty message.
        If (mta.VariablesAttributs IsNot Nothing AndAlso (mta.N > 0 Or mta.VariablesAttributs.Count > 0)) Then
            mTabs = New Tableaux(mta, Pold)
            ' With LargeChange 10 the user can scroll a ScrollBar only up to Maximum minus 9, so
            ' Maximum N + 9 makes N the highest reachable top row: for 100 rows Maximum is 109 and
            ' the thumb stops at 100.
            VS.Maximum = mta.N + 9
            VS.LargeChange = 10
            VS.Value = 1
            ' The horizontal bar counts data columns; HS_ValueChanged uses its value as the first
            ' visible column.
            HS.Maximum = mta.P
            HS.Value = 1

            If (mTabs.mCols.Count > 0) Then ReDrawAll()
            Pold.Invalidate()
        End If
        ' Open is raised even when nothing could be displayed.
        RaiseEvent Open()
        IsInLoad = False
    End Sub

    Private Sub PathEtFile(ByVal Chemin As String)
        ' Fichier rebuilds the path from the two parts.
        mFile = System.IO.Path.GetFileName(Chemin)
        mLib = System.IO.Path.GetDirectoryName(Chemin)
    End Sub

    Public Sub Close()
        Try
            ' Everything runs in one Try. With no table open or nothing drawn, only that release
            ' is skipped.
            If mTabs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mObs.Clear()
                mTabs.mCols.Dispose()
                mTabs.mCols.Clear()
            End If
            mTabs = Nothing
            If mBMP IsNot Nothing Then mBMP.Dispose()
            If mta IsNot Nothing Then mta.CloseTable()
            mFile = "" : mLib = ""
            Pold.Invalidate()
        Catch ex As Exception
        End Try

    End Sub
    Public ReadOnly Property Table As MyTable
        Get
            Return mta
        End Get
    End Property

    ''' <summary>
    ''' Re-applies display settings after properties change. The observation column is sized first
    ''' because its width becomes the horizontal offset of the data columns. The data columns are
    ''' sized next, and then the observation title height is matched to the data header.
    ''' </summary>
    Public Sub ChangePropriete()
        mTabs.mObs.PassageParametresAuxColonnes()
        mTabs.mObs.InitLargeurCellules()
        mTabs.mObs.IsObservation = True
        mTabs.mCols.OffSet = mTabs.mObs(0).Width
        mTabs.mCols.PassageParametresAuxColonnes()
        mTabs.mCols.InitLargeurCellules()
        mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Pushes the column's format to each of its cells and re-renders them, then rebuilds the whole
    ''' bitmap.
    ''' </summary>
    Private Sub ReDrawCol(ByVal C As Colonne)
        Dim Cellule As Cellule
        For Each Cellule In C.cells
            Cellule.Forma = C.Forma
            Cellule.ReDraw()
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Does the same as ReDrawCol for all columns, with a single ReDrawAll at the end.
    ''' </summary>
    Private Sub ReDrawColonnes()
        Dim Colonne As Colonne, Cellule As Cellule
        For Each Colonne In mTabs.mCols
            For Each Cellule In Colonne.cells
                Cellule.Forma = Colonne.Forma
                Cellule.ReDraw()
            Next
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Rebuilds the cached bitmap at the control's size. It paints the gradient background, then
    ''' the observation column and its cells from its first visible row, then each data column's
    ''' header and visible cells. mTabs must be set, since it is read without a Nothing check. Pold
    ''' is invalidated in every case so the screen picks up the new image.
    ''' </summary>
    Private Sub ReDrawAll()
        If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
            ' The previous image is released before a new one is created at the current size.
            If mBMP IsNot Nothing Then mBMP.Dispose()
            ' Title and row heights of the observation column are copied from the data columns on
            ' every rebuild, so both stay aligned.
            mTabs.mObs.IsObservation = True
            mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
            mTabs.mObs.SetHauteurLignes(mTabs.mCols.mHeightLignes)
            mBMP = New Bitmap(Me.Width, Me.Height)
            Dim G As Graphics = Graphics.FromImage(mBMP)

            Dim C1 As Color = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
            Dim C2 As Color = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
            Dim R As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim LGB As New System.Drawing.Drawing2D.LinearGradientBrush(R, C1, C2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            G.FillRectangle(LGB, R)
            LGB.Dispose()


            ' Index 0 of mObs is the single observation column, drawn before the data columns.
            mTabs.mObs(0).Draw(G)
            mTabs.mObs(0).cells.Draw(G, mTabs.mObs.PremiereLigne)

            Dim C_ As Colonne
            For Each C_ In mTabs.mCols
                C_.ReDraw()
                C_.Draw(G)
                C_.cells.Draw(G, mTabs.mCols.PremiereLigne)
            Next
            G.Dispose()
        End If
        Pold.Invalidate()
    End Sub

    Private Sub DrawVide(ByVal g As Graphics)
        Dim s As String = "Aucune donnée n'est disponible" & vbCrLf & "Chargez une table Cynorel valide"
        g.DrawString(s, Me.Font, Brushes.Black, 0, 0)
    End Sub

    ''' <summary>
    ''' Copies only the cached bitmap and draws the selection over it; all full drawing happens in
    ''' ReDrawAll.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint
        If mTabs Is Nothing Then
            DrawVide(e.Graphics)
            Exit Sub
        End If

        If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
            ' Nothing is drawn until ReDrawAll has produced the first image.
            If mBMP Is Nothing Then Exit Sub
            Try
                e.Graphics.DrawImage(mBMP, 0, 0)
                DessinObjetTemporaire(e.Graphics)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Any repaint of the control forces Pold to repaint too, so the grid follows its container.
    ''' </summary>
    Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Pold.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the selection over the cached bitmap on each paint of Pold: the selected column's
    ''' visible cells and header, then each selected cell. When exactly one cell is selected, its
    ''' whole row is also highlighted in every data column and in the observation column.
    ''' </summary>
    Private Sub DessinObjetTemporaire(ByVal g As Graphics)

        If mSelectedCol IsNot Nothing AndAlso mSelectedCol.IsDrawable Then

            ' Cell indexes start at the column's first visible row, DebutPlage, and are offset by
            ' i.
            For i As Integer = 0 To mSelectedCol.cells.Count - 1
                Dim Cell As Cellule = mSelectedCol.cells(mSelectedCol.cells.DebutPlage + i)
                If Cell IsNot Nothing AndAlso Cell.IsDrawable Then Cell.DrawSelectedColonne(g)
            Next

            mSelectedCol.DrawSelected(g)

            For i As Integer = 0 To mSelectedIJCells.Count - 1

                Dim mMyIJ As MyIJ = mSelectedIJCells(i)

                ' Cells above the first visible row are skipped; the comparison uses the selected
                ' column's range for every selected cell.
                If mMyIJ.I >= mSelectedCol.cells.DebutPlage Then
                    If mSelectedIJCells.Count = 1 Then
                        For Each Col As Colonne In mTabs.mCols
                            Dim mCol As Colonne = Col
                            Dim Cell As Cellule = mCol.cells(mMyIJ.I)
                            Cell.DrawSelectedLigne(g)
                        Next
                    End If

                    mMyIJ.Cell.DrawSelected(g)
                    If mSelectedIJCells.Count = 1 Then
                        Dim CellObs As Cellule = mTabs.mObs(0).cells(mMyIJ.I)
                        CellObs.DrawSelectedLigne(g)
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds a fresh context menu on each right click. Positions matter because MenuDonnees_Click
    ''' dispatches on item index: 0 save, 1 cancel edits, 2 save as, 3 separator, 4 search, 5
    ''' properties, 6 add variable, 7 variable submenu, 8 separator, 9 add row, 10 delete row.
    ''' Adding an item means renumbering those cases.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim MenuFiles As EventHandler = AddressOf MenuDonnees_Click
        Dim MenuVars As EventHandler = AddressOf MenuVariable_Click

        Dim menu As New ContextMenuStrip
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2"), MenuFiles, Keys.None))
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2.2"), MenuFiles, Keys.None))
        ' Both statements after Then belong to the single-line If, so save and cancel are greyed
        ' out together when nothing is pending.
        If Not HasChanges Then menu.Items(0).Enabled = False : menu.Items(1).Enabled = False
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.3"), MenuFiles, Keys.None))
        menu.Items.Add(New ToolStripSeparator)
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.1"), MenuFiles, Keys.None))
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.2"), MenuFiles, Keys.None))
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.3"), MenuFiles, Keys.None))
        ' Item 7 is always added so later indexes stay fixed. It is disabled when no column is
        ' selected; otherwise it is a submenu whose two entries go to MenuVariable_Click.
        If mSelectedCol Is Nothing Then
            menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3"), MenuFiles, Keys.None))
            menu.Items(menu.Items.Count - 1).Enabled = False
        Else
            menu.Items.Add(New MyToolStripMenuItem("Variable " & mSelectedCol.Nom, MenuFiles, Keys.None))
            CType(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.1"), MenuVars, Keys.None))
            CType(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.2"), MenuVars, Keys.None))
        End If
        menu.Items.Add(New ToolStripSeparator)
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.5"), MenuFiles, Keys.None))
        menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.6"), MenuFiles, Keys.None))
        Pold.ContextMenuStrip = menu
    End Sub

    ''' <summary>
    ''' Handles the two submenu entries by their position inside the submenu: 0 opens the structure
    ''' dialog and 1 drops the variable.
    ''' </summary>
    Public Sub MenuVariable_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' A second action while one is running only shows a warning; Finally clears the flag even
        ' when the action throws.
        If IsOperationEnCours Then

            LANGMESSAGES.GetAvertissement("Data.1")
            Exit Sub
        End If
        IsOperationEnCours = True
        Try

        Dim item As ToolStripMenuItem = sender
        Select Case item.GetCurrentParent.Items.IndexOf(item)
            Case 0 : ChangeProprieteVar()
            Case 1 : SupprimeVar()
        End Select

        Finally
            IsOperationEnCours = False
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the main menu by item index as laid out in ContexteMenu; the separators and the
    ''' variable item at 7 match no case and do nothing.
    ''' </summary>
    Public Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As EventArgs)
        If IsOperationEnCours Then

            LANGMESSAGES.GetAvertissement("Data.1")
            Exit Sub
        End If
        IsOperationEnCours = True
        Try
        Dim item As ToolStripMenuItem = sender, Index As Integer
        Index = item.GetCurrentParent.Items.IndexOf(item)
        Select Case Index
            Case 0 : Enregistrer()
            Case 1 : AnnulerModifications()
            Case 2 : EnregistrerSous()
            Case 4 : RaiseEvent Recherche()
            Case 5 : RaiseEvent Proprietes(Fichier)
            Case 6 : AjouteVar()
            Case 9 : AjouteLigne()
            Case 10 : SupprimeLigne()
        End Select

        Finally
            IsOperationEnCours = False
        End Try

    End Sub

    ''' <summary>
    ''' Writes pending edits, then reloads the file, which clears mModif and the selection; with no
    ''' pending edit it does nothing.
    ''' </summary>
    Public Sub Enregistrer()

        If mModif.Count > 0 Then
            AppliquerModifications()
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If

    End Sub

    ''' <summary>
    ''' Saves to a new file chosen in the dialog and switches the control to that file. Pending
    ''' edits are applied to a temporary copy, which is then written to the target; with no pending
    ''' edits the current file is copied unchanged.
    ''' </summary>
    Public Sub EnregistrerSous()
        Dim Dial As New Windows.Forms.Librairies.SaveFile
        Dial.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("WORK")
        Dial.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        Dial.IsValideNameCouche = True
        If Dial.ShowDialog = DialogResult.OK AndAlso IsValidePathMSHorSELRAZO(Dial.FileName) Then

            If HasChanges Then
                AppliquerModificationsSaveAs(Dial.FileName)
            Else
                RaiseEvent CopieFicSansDecomp(Fichier, Dial.FileName, "")
            End If
            OuvreDonnees(Dial.FileName)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a copy of the first selected cell's row just after it; with no selection, a row is
    ''' added only to an empty table. Pending edits are written first because InsererLigne rebuilds
    ''' the table from the file on disk.
    ''' </summary>
    Public Sub AjouteLigne()
        If mSelectedIJCells.Count > 0 Then

            Dim mMyIJ As MyIJ = mSelectedIJCells(0)
            AppliquerModifications()
            InsererLigne(mMyIJ.I)
        Else
            If mta.N = 0 Then

                AppliquerModifications()
                InsererLigne(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every row that holds a selected cell, after writing pending edits for the same
    ''' reason as AjouteLigne.
    ''' </summary>
    Public Sub SupprimeLigne()
        If mSelectedIJCells.Count > 0 Then
            AppliquerModifications()
            SupprimerLigne(mSelectedIJCells)
        End If
    End Sub

    ''' <summary>
    ''' Declares a new variable from the dialog, using the dialog's length only when it was changed
    ''' and 64 otherwise. Label, format and syntax changes are queued as separate edits, then all
    ''' pending edits are applied and the file is reloaded.
    ''' </summary>
    Public Sub AjouteVar()
        Dim Aj As New AjouterVariable(mTabs.Variables, True)
        If Aj.ShowDialog = DialogResult.OK Then
            If Aj.ChangeLongueur Then
                mModif.AddDeclareType(Aj.Nom.Text, MyVariable.GetTypeVariable(Aj.VType.Text), CInt(Aj.L.Text), Aj.Label.Text, Aj.F.Text)
            Else
                mModif.AddDeclareType(Aj.Nom.Text, MyVariable.GetTypeVariable(Aj.VType.Text), 64, Aj.Label.Text, Aj.F.Text)
            End If
            If Aj.ChangeLabel Then mModif.AddChangeLabel(Aj.Nom.Text, Aj.Label.Text)
            If Aj.ChangeFormat Then mModif.AddChangeFormat(Aj.Nom.Text, Aj.F.Text)
            If Aj.ChangeSynt Then mModif.AddSyntaxe(Aj.Nom.Text, Aj.Synt.Text)
            AppliquerModifications()

            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If
    End Sub

    ''' <summary>
    ''' Finds the column to drop from the grid's own selection flags; when several columns match,
    ''' the last one in column order wins. After confirmation the drop is applied at once, together
    ''' with any other pending edits.
    ''' </summary>
    Public Sub SupprimeVar()


        For Each Col As Colonne In mTabs.mCols
            If Col.IsSelected Then
                mSelectedCol = Col
            ElseIf Col.SelectedCell IsNot Nothing Then
                mSelectedCol = Col
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(Col.SelectedCell)
            End If
        Next

        ' The confirmation text comes from message Data.11, filled with the column name and, in
        ' place of ##TABLE##, the file path.
        If mSelectedCol IsNot Nothing AndAlso LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Data.11", "COL", mSelectedCol.Nom).Replace("##TABLE##", Fichier)) = DialogResult.OK Then
            ' The name is kept because OuvreDonnees clears mSelectedCol before SupprimeVariable is
            ' raised.
            Dim oldvar As String = mSelectedCol.Nom
            mModif.AddDrop(mSelectedCol.Nom)
            AppliquerModifications()

            OuvreDonnees(Fichier)
            RaiseEvent SupprimeVariable(oldvar)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If

    End Sub


    ''' <summary>
    ''' Applies pending edits to a temporary copy and writes the result to Path, leaving the open
    ''' file as it is. Value-only edits are applied directly to the copy and produce an output file.
    ''' Any other edit goes through a script that opens the copy in the TEMP library, applies
    ''' mModif's statements and closes it.
    ''' </summary>
    Public Sub AppliquerModificationsSaveAs(ByVal Path As String)
        Dim tmp As String = GetFreeFile("TEMP", "_TempModif", ".selrazo")
        RaiseEvent CopieFicSansDecomp(Fichier, tmp, "")
        Dim F As New IO.FileInfo(tmp)
        Dim mtmp As New MyTable
        mtmp.Fichier = tmp

        If mModif.IsOnlyChangeValeurs Then

            Dim tabOut As String = mModif.AppliqueChangeValeurs(mtmp)
            ' Visual Basic treats a string compared with Nothing as empty, so both Nothing and an
            ' empty name skip the copy.
            If tabOut <> Nothing Then

                RaiseEvent CopieFicSansDecomp(tabOut, Path, "")
                IO.File.Delete(tabOut)
            End If


        Else

            ' If the temporary copy were named _TempModif.selrazo, the script would start "Tab
            ' TEMP._TempModif ;  Ouvre TEMP._TempModif ;", followed by the edit statements and
            ' "Fintab ;".
            Dim SCode As String = "Tab TEMP." & IO.Path.GetFileNameWithoutExtension(F.Name) & " ;"
            SCode = SCode & "  Ouvre TEMP." & IO.Path.GetFileNameWithoutExtension(F.Name) & " ;"
            SCode = SCode & mModif.GetSyntaxe()
            SCode = SCode & "Fintab ;"

            RaiseEvent CompileSilent(SCode, True)
            RaiseEvent CopieFicSansDecomp(tmp, Path, "")
            IO.File.Delete(tmp)

        End If

    End Sub
    ''' <summary>
    ''' Writes pending edits into the open table file. Value-only edits go straight to mta, and the
    ''' file they produce is copied over the table. Otherwise a database-backed table gets a
    ''' Database … FinDatabase script, while a file table is copied to a temporary file, edited
    ''' there by a script and copied back over mta.Fichier.
    ''' </summary>
    Public Sub AppliquerModifications()

        If mModif.IsOnlyChangeValeurs Then
            Dim tabOut As String = mModif.AppliqueChangeValeurs(mta)
            If tabOut <> Nothing Then
                RaiseEvent CopieFicSansDecomp(tabOut, mta.Fichier, "")
                IO.File.Delete(tabOut)
            End If
        Else

            Dim SCode As String = ""
            ' Database tables are changed through the script alone, with no temporary copy.
            If mta.IsDataBaseTable Then
                SCode = "Database " & mta.DataBaseTable.DataBase.DatabaseName & " ;"
                SCode = SCode & mModif.GetDatabaseSyntaxe(mta.DataBaseTable)
                SCode = SCode & "FinDatabase ;"
                RaiseEvent CompileSilent(SCode, True)
            Else
                Dim tmp As String = GetFreeFile("TEMP", "_TempModif", ".selrazo")
                RaiseEvent CopieFicSansDecomp(Fichier, tmp, "")
                Dim F As New IO.FileInfo(tmp)

                SCode = "Tab TEMP." & IO.Path.GetFileNameWithoutExtension(F.Name) & " ;"
                SCode = SCode & "  Ouvre TEMP." & IO.Path.GetFileNameWithoutExtension(F.Name) & " ;"
                SCode = SCode & mModif.GetSyntaxe()
                SCode = SCode & "Fintab ;"

                ' The copy back follows right after raising CompileSilent, so the compile must
                ' have finished writing the temporary file when the handler returns.
                RaiseEvent CompileSilent(SCode, True)
                RaiseEvent CopieFicSansDecomp(tmp, mta.Fichier, "")
                IO.File.Delete(tmp)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Discards pending edits in memory only: each modified cell gets back the text it had before
    ''' its first change, and nothing is written to disk.
    ''' </summary>
    Public Sub AnnulerModifications()
        mModif.Clear()
        For Each Col As Colonne In mTabs.mCols
            For Each Cellule As Cellule In Col.cells
                If Cellule.Modified Then
                    Cellule.Text = Cellule.TextAvantModif
                    Cellule.Modified = False
                    Cellule.ReDraw()
                End If
            Next
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Opens the structure dialog on a temporary copy, so cancelling leaves the table file
    ''' unchanged; on OK the edited copy replaces the file and the grid is reloaded.
    ''' </summary>
    Public Sub ChangeProprieteVar()

        If mTabs Is Nothing Then Exit Sub

        '**** Copie du fichier selrazo dans le fichier Temp

        ' Pending cell edits are saved first, so the copy holds them.
        Enregistrer()
        Dim tmp As String = GetFreeFile("TEMP", "ChangeProprietes", ".selrazo")

        IO.File.Copy(Fichier, tmp, True)
        Dim m As New MyTable
        m.Fichier = tmp
        Dim Dial As New StructureTable(m)
        If Dial.ShowDialog = DialogResult.OK Then
            IO.File.Copy(m.Fichier, Fichier, True)
            IO.File.Delete(m.Fichier)
            OuvreDonnees(Fichier)

            RaiseEvent Modified()
            RaiseEvent Saved()
        Else
            ' The copy's table is closed before its file is deleted.
            m.CloseTable()
            IO.File.Delete(tmp)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the table with row i written twice, so a copy of row i appears right after it: for
    ''' 3 rows and i = 2 the new file holds rows 1, 2, 2, 3. Rows are read one by one from mta into
    ''' a new file, which then replaces the table file before the grid is reloaded.
    ''' </summary>
    Public Sub InsererLigne(ByVal i As Integer)

        Dim tmp As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")

        Dim m As New MyTable
        m.NouveauFichier = tmp
        m.InitTab(mta.VariablesAttributs)

        Dim vars As MyVariables = mta.VariablesAttributs
        ' An empty table gets a single row written from the variable attributes.
        If mta.N = 0 Then

            Dim Nomvar(mta.VariablesAttributs.Count - 1) As String
            m.RempliTab(mta.VariablesAttributs, True)

        ElseIf mta.EncodeIN.Equals(m.EncodeOUT) Then

            ' When the input and output encodings match, each stored row is copied raw, without
            ' decoding.
            For j As Integer = 1 To mta.N
                m.RempliBrut(mta.RecupLigne(j))
                If j = i Then m.RempliBrut(mta.RecupLigne(j))
            Next j
        Else

            ' When the encodings differ, each row is decoded to text values, set into vars and
            ' written again, so the new file holds it in its own encoding.
            Dim ss() As String
            For j As Integer = 1 To mta.N
                ss = mta.RecupLigneTexte(j)
                vars.SetValues(ss)
                m.RempliTab(vars, False)
                If j = i Then m.RempliTab(vars, False)
            Next j
        End If
        ' The source table is closed before the copy below overwrites its file; RempliFin
        ' completes the new file first.
        mta.CloseTable()
        m.RempliFin()

        RaiseEvent CopieFicSansDecomp(tmp, Fichier, "")

        IO.File.Delete(tmp)

        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub

    ''' <summary>
    ''' Rebuilds the table without row i, using the same raw or decoded copy as InsererLigne.
    ''' </summary>
    Public Sub SupprimerLigne(ByVal i As Integer)
        Dim tmp As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")

        Dim m As New MyTable
        m.NouveauFichier = tmp
        m.InitTab(mta.VariablesAttributs)

        Dim vars As MyVariables = mta.VariablesAttributs
        Dim ss() As String
        If mta.EncodeIN.Equals(m.EncodeOUT) Then
            For j As Integer = 1 To mta.N
                If j <> i Then m.RempliBrut(mta.RecupLigne(j))
            Next j
        Else
            For j As Integer = 1 To mta.N
                If j <> i Then
                    ss = mta.RecupLigneTexte(j)
                    vars.SetValues(ss)
                    m.RempliTab(vars, False)
                End If
            Next j
        End If

        mta.CloseTable()
        m.RempliFin()

        RaiseEvent CopieFicSansDecomp(tmp, Fichier, "")


        IO.File.Delete(tmp)

        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub

    ''' <summary>
    ''' Rebuilds the table keeping only the rows that hold no selected cell: for rows 1 to 5 with
    ''' selected cells on rows 2 and 4, the new file holds rows 1, 3 and 5.
    ''' </summary>
    Public Sub SupprimerLigne(ByVal A As MyIJArray)
        Dim tmp As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")

        Dim m As New MyTable
        m.NouveauFichier = tmp
        m.InitTab(mta.VariablesAttributs)

        Dim vars As MyVariables = mta.VariablesAttributs
        Dim ss() As String
        If mta.EncodeIN.Equals(m.EncodeOUT) Then
            For j As Integer = 1 To mta.N
                If Not A.ContainsLigne(j) Then m.RempliBrut(mta.RecupLigne(j))
            Next j
        Else
            For j As Integer = 1 To mta.N
                If Not A.ContainsLigne(j) Then
                    ss = mta.RecupLigneTexte(j)
                    vars.SetValues(ss)
                    m.RempliTab(vars, False)
                End If
            Next j
        End If


        ' As in InsererLigne, mta is closed before its file is replaced.
        mta.CloseTable()
        m.RempliFin()

        RaiseEvent CopieFicSansDecomp(tmp, Fichier, "")


        IO.File.Delete(tmp)

        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub


    ''' <summary>
    ''' Lays out the grid area with a 15-pixel scroll-bar strip on the right and at the bottom, then
    ''' rebuilds the bitmap at the new size; failures during the redraw are swallowed.
    ''' </summary>
    Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim TailleH As Short = 15

        Pold.SetBounds(0, 0, Me.Width - TailleH, Me.Height - TailleH)
        VS.SetBounds(Me.Width - TailleH, 0, TailleH, Me.Height - TailleH)
        HS.SetBounds(0, Me.Height - TailleH, Me.Width - TailleH, TailleH)

        If mTabs Is Nothing Then Exit Sub
        Try
            ReDrawAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while the thumb is dragged; otherwise it shows the row number in Label1 and
    ''' scrolls the grid.
    ''' </summary>
    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VS.ValueChanged
        If Me.IsVSLocked Then Exit Sub
        Label1.Text = Format(CDbl(VS.Value), "#,##0")
        GestionDuVS()
    End Sub

    ''' <summary>
    ''' While the thumb is dragged, its value is only shown in a label beside the pointer and the
    ''' timer count restarts. The real scroll happens once, at EndScroll, by calling the
    ''' ValueChanged handler with the bar's final value.
    ''' </summary>
    Private Sub VS_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles VS.Scroll
        If e.Type = ScrollEventType.ThumbTrack Then

            Me.IsVSLocked = True
            mTick = 0
            T1.Start()
            Dim P As Point = VS.PointToClient(MousePosition)
            Me.Label1.Font = New System.Drawing.Font("Arial", 9, System.Drawing.FontStyle.Bold)
            Me.Label1.Left = VS.Left - 80
            Me.Label1.Top = P.Y
            Me.Label1.Width = 60
            Me.Label1.Text = Format(e.NewValue, "#,##0.00")
            Me.Label1.Visible = True

        ElseIf e.Type = ScrollEventType.EndScroll Then

            Me.IsVSLocked = False
            VS_ValueChanged(sender, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Small wheel deltas scroll one row and deltas beyond 500 in either direction scroll five. The
    ''' guards keep Value in range: with Value at Maximum - 4, a large downward turn does nothing.
    ''' </summary>
    Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseWheel
        If e.Delta < 0 Then
            If e.Delta < -500 Then
                If VS.Value < VS.Maximum - 4 Then VS.Value += 5
            Else
                If VS.Value < VS.Maximum Then VS.Value += 1
            End If
        ElseIf e.Delta > 0 Then
            If e.Delta > 500 Then
                If VS.Value > VS.Minimum + 4 Then VS.Value -= 5
            Else
                If VS.Value > VS.Minimum Then VS.Value -= 1
            End If
        End If
    End Sub

    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
        ' Focus is taken on mouse entry so wheel and keys reach the grid, except while the cell
        ' editor is visible, so typing there is not interrupted.
        If Not TEdit.Visible Then Pold.Focus()
    End Sub

    ''' <summary>
    ''' Hides the thumb label once 200 ticks have counted since the last drag update reset the
    ''' counter.
    ''' </summary>
    Private Sub T1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles T1.Tick
        mTick = mTick + 1
        If mTick >= 200 Then Label1.Visible = False
    End Sub

    ''' <summary>
    ''' Scrolls the grid to the bar values: both column lists start at the vertical value and the
    ''' data columns at the horizontal value, then the bitmap is rebuilt.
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
    ''' Moves the vertical bar to the given row; the change then reaches GestionDuVS through
    ''' ValueChanged unless the thumb is locked.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
        If mTabs Is Nothing Then Exit Sub

        VS.Value = Numligne
    End Sub

    ''' <summary>
    ''' Horizontal scrolling changes only the first visible data column; the observation column
    ''' stays in place.
    ''' </summary>
    Private Sub HS_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HS.ValueChanged
        If mTabs Is Nothing Then Exit Sub
        mTabs.mCols.PremiereColonne = HS.Value
        ReDrawAll()
    End Sub

    Private Sub HS_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HS.Scroll

    End Sub

    ''' <summary>
    ''' Keeps the click position for the double-click and keyboard handlers, selects the column or
    ''' the cell under it (Ctrl adds the cell to the selection) and opens the menu on a right click.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mPoint = e.Location
        Pold.Focus()
        If mTabs Is Nothing Then Return
        ' The loop below reads the IsSelected and SelectedCell flags that this hit-test leaves on
        ' the columns.
        mTabs.mCols.IsOnObject(e.X, e.Y)
        ' Without Ctrl the previous cell selection is dropped; with Ctrl the new cell is added to
        ' it.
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
        If e.Button = MouseButtons.Right Then ContexteMenu()
        Pold.Invalidate()
    End Sub

    ''' <summary>
    ''' A double-click on a column header opens the structure dialog. On a cell, it makes that cell
    ''' the only selection and opens the in-place editor, single-line for numeric types and
    ''' multi-line otherwise.
    ''' </summary>
    Private Sub Pold_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Pold.DoubleClick

        If mTabs Is Nothing Then Exit Sub

        ' Remise en question du click simple exit qui stoppe la saisie multiple
        If IsMultipleSaisie Then IsMultipleSaisie = False

        ' Both lists are hit-tested at the stored mouse-down point.
        mTabs.mObs.IsOnObject(mPoint.X, mPoint.Y)
        Dim Obs As Colonne = mTabs.mObs(0)
        mTabs.mCols.IsOnObject(mPoint.X, mPoint.Y)

        TEdit.Visible = False

        For Each mCol As Colonne In mTabs.mCols

            If mCol.IsSelected Then
                RaiseEvent DoubleClickOnColonne(mCol.Nom)
                ChangeProprieteVar()
            ElseIf mCol.SelectedCell IsNot Nothing Then
                RaiseEvent DoubleClickOnCell(mCol.Nom, mCol.SelectedCell.NumLigne)
                mSelectedCol = mCol
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(mCol.SelectedCell)
                If MyVariable.IsTypeNumeric(mSelectedIJCells(0).Cell.Typ) Then TEdit.Multiline = False Else TEdit.Multiline = True
                AfficheTEditOnCell(mSelectedIJCells(0).Cell)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Tracks Ctrl and Shift outside multi-entry. For a character key with more than one cell
    ''' selected, it asks whether to start multi-entry; accepting first empties all selected cells.
    ''' </summary>
    Private Sub Pold_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Pold.KeyDown
        If Not IsMultipleSaisie Then
            If e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.RControlKey Then
                IsControlPressed = True : Exit Sub
            ElseIf e.KeyCode = Keys.RShiftKey Or e.KeyCode = Keys.ShiftKey Then
                IsShiftPressed = True : Exit Sub
            End If
        End If

        If mSelectedIJCells.Count = 0 Then Exit Sub

        Dim mCell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If mCell Is Nothing Then Exit Sub
        ' Only an active cell that already has a rendered image is handled.
        If mCell.BMP Is Nothing Then Exit Sub
        If Not IsMultipleSaisie Then

            Select Case e.KeyCode
                Case Keys.Delete, Keys.Left, Keys.Right, Keys.Up, Keys.Down

                Case Else

                    If mSelectedIJCells.Count > 1 AndAlso LANGMESSAGES.GetOkCancel("Data.4") = DialogResult.OK Then
                        ClearSaisieMultiple()
                        IsMultipleSaisie = True
                    End If

            End Select
        End If


    End Sub

    ''' <summary>
    ''' Acts on key release: Delete empties the selected cells after confirmation, the arrows move
    ''' the active cell, and other keys may start multi-entry. During multi-entry only Enter, which
    ''' ends it, and Escape, which discards edits, are handled.
    ''' </summary>
    Private Sub Pold_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Pold.KeyUp

        If Not IsMultipleSaisie Then
            If e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.RControlKey Then
                IsControlPressed = False : Exit Sub
            ElseIf e.KeyCode = Keys.RShiftKey Or e.KeyCode = Keys.ShiftKey Then
                IsShiftPressed = False : Exit Sub
            End If
        End If

        If mSelectedIJCells.Count = 0 Then Exit Sub

        Dim mCell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If mCell Is Nothing Then Exit Sub
        If mCell.BMP Is Nothing Then Exit Sub
        If Not IsMultipleSaisie Then

            Select Case e.KeyCode
                Case Keys.Delete

                    If LANGMESSAGES.GetOkCancel("Data.5") = DialogResult.OK Then
                        ClearSaisieMultiple()
                    End If
                ' The old cell's image is painted straight to the screen unselected, then the cell
                ' above is selected. If that cell lies outside the visible rows, the bar moves one
                ' step, which scrolls through ValueChanged. Any exception while selecting the
                ' neighbour is swallowed and the move is dropped.
                Case Keys.Up
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne - 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value = VS.Value - 1
                        End If
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                ' Down works like Up, one row lower.
                Case Keys.Down
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne + 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value = VS.Value + 1
                        End If
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                ' Left and Right change the selected column through SelectCol with an offset of -1
                ' or 1 and keep the row; the horizontal bar follows when the new cell is hidden.
                Case Keys.Left
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value = HS.Value - 1
                        End If
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                Case Keys.Right
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value = HS.Value + 1
                        End If
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                Case Else
                    If mSelectedIJCells.Count > 1 AndAlso LANGMESSAGES.GetOkCancel("Data.4") = DialogResult.OK Then
                        ClearSaisieMultiple()
                        IsMultipleSaisie = True
                    End If
            End Select
        Else
            Select Case e.KeyCode
                Case Keys.Enter
                    IsMultipleSaisie = False
                Case Keys.Escape
                    ' Escape undoes all pending edits, not only those typed during this
                    ' multi-entry.
                    AnnulerModifications()
                    IsMultipleSaisie = False
            End Select
        End If

    End Sub


    ''' <summary>
    ''' During multi-entry, each printable character (code 32 or more) extends TextMultiple and is
    ''' written to every selected cell. Backspace (code 8) removes the last character only while at
    ''' least two remain: "12" becomes "1", but "1" stays.
    ''' </summary>
    Private Sub Pold_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Pold.KeyPress
        If IsMultipleSaisie Then
            If Asc(e.KeyChar) >= 32 Then
                TextMultiple &= e.KeyChar
                GestionSaisieMultiple()

            ElseIf Asc(e.KeyChar) = 8 AndAlso TextMultiple.Length > 1 Then
                TextMultiple = TextMultiple.Substring(0, TextMultiple.Length - 1)
                GestionSaisieMultiple()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Queues an empty value for each selected cell and shows it. TextAvantModif is kept only at a
    ''' cell's first change, so cancelling restores the text from before any edit. Cells whose
    ''' change mModif refuses are left as they are.
    ''' </summary>
    Private Sub ClearSaisieMultiple()

        TEdit.Text = ""
        TextMultiple = ""
        For i As Integer = 0 To mSelectedIJCells.Count - 1
            Dim mCell As Cellule = mSelectedIJCells(i).Cell
            If mModif.AddChangeValeur(mta, mCell.mCol.Nom, mCell.NumLigne, mCell.Typ, "") Then
                If Not mCell.Modified Then mCell.TextAvantModif = mCell.Text
                mCell.Modified = True

                mCell.Text = ""

                mCell.ReDraw()
                If mCell.BMP IsNot Nothing Then
                    ' The cell image is drawn into the cached bitmap so the change shows before
                    ' the full rebuild at the end.
                    Dim G As Graphics = Graphics.FromImage(mBMP)
                    G.DrawImage(mCell.BMP, mCell.Rect)
                    G.Dispose()
                End If
            End If

        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Writes the current multi-entry text to every selected cell. For numeric cells, dots become
    ''' commas in TextMultiple itself, so typing "3.5" stores "3,5"; text that is not numeric is
    ''' recorded as ",". A cell's displayed text changes only when mModif accepts the value.
    ''' </summary>
    Private Sub GestionSaisieMultiple()
        For i As Integer = 0 To mSelectedIJCells.Count - 1
            Dim mCell As Cellule = mSelectedIJCells(i).Cell
            If MyVariable.IsTypeNumeric(mCell.Typ) Then
                TextMultiple = TextMultiple.Replace(".", ",")
                If IsNumeric(TextMultiple) Then
                    If mModif.AddChangeValeur(mta, mCell.mCol.Nom, mCell.NumLigne, mCell.Typ, TextMultiple) Then mCell.Text = TextMultiple
                Else
                    If mModif.AddChangeValeur(mta, mCell.mCol.Nom, mCell.NumLigne, mCell.Typ, ",") Then mCell.Text = ","
                End If
            Else
                If mModif.AddChangeValeur(mta, mCell.mCol.Nom, mCell.NumLigne, mCell.Typ, TextMultiple) Then mCell.Text = TextMultiple
            End If

            mCell.ReDraw()
            If mCell.BMP IsNot Nothing Then
                Dim G As Graphics = Graphics.FromImage(mBMP)
                G.DrawImage(mCell.BMP, mCell.Rect)
                G.Dispose()
            End If

        Next
        ReDrawAll()
    End Sub
    ''' <summary>
    ''' Shift is tracked so that Enter with Shift is left to the text box.
    ''' </summary>
    Private Sub TEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TEdit.KeyDown
        Select Case e.KeyCode
            Case Keys.RShiftKey, Keys.ShiftKey : IsTEditShiftPressed = True : Exit Sub

            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                If TEdit.SelectionLength = TEdit.Text.Length Then IsOKChangeCellTedit = True
        End Select
    End Sub
    ''' <summary>
    ''' Moves the editor to the neighbouring cell when an arrow is released, but only if KeyDown saw
    ''' all the text selected; the flag is cleared at the end, whatever the key.
    ''' </summary>
    Private Sub TEdit_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TEdit.KeyUp

        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim mCell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If mCell Is Nothing Then Exit Sub
        If mCell.BMP Is Nothing Then Exit Sub


        Select Case e.KeyCode
            Case Keys.RShiftKey, Keys.ShiftKey : IsTEditShiftPressed = False

            Case Keys.Up
                If IsOKChangeCellTedit Then
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    ' The old cell is drawn unselected and the bitmap rebuilt before the editor
                    ' moves.
                    ReDrawAll()
                    Try

                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne - 1))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value = VS.Value - 1
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try
                End If
            Case Keys.Down
                If IsOKChangeCellTedit Then
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    ReDrawAll()

                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne + 1))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value = VS.Value + 1
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try

                End If
            Case Keys.Left
                If IsOKChangeCellTedit Then
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value = HS.Value - 1
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try

                End If
            Case Keys.Right
                If IsOKChangeCellTedit Then
                    mCell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(mCell.BMP, mCell.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value = HS.Value + 1
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try

                End If
        End Select
        IsOKChangeCellTedit = False
    End Sub

    ''' <summary>
    ''' Enter commits the editor text to the active cell and moves down one row; Escape hides the
    ''' editor without recording anything.
    ''' </summary>
    Private Sub TEdit_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TEdit.KeyPress
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim mCell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If mCell Is Nothing Then Exit Sub
        If TEdit.Visible = False Then Exit Sub

        Select Case e.KeyChar
            Case ChrW(Keys.Enter) ' ENTER
                ' Shift+Enter returns before Handled is set, so the text box still receives the
                ' key.
                If IsTEditShiftPressed Then Exit Sub
                IsTEditShiftPressed = False
                e.Handled = True
                ' Pas de changement de cellule
                If mCell.Text = TEdit.Text Then

                    ' Unchanged text records nothing and only moves to the next row.
                    Try

                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne + 1))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value = VS.Value + 1

                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)

                    Catch ex As Exception

                    End Try
                    Pold.Invalidate()
                    Me.Invalidate()
                    Exit Sub
                End If

                ' Validation comes before queuing. A date must parse as a date or, after dots
                ' become commas, as a number, and a numeric value must be a number after the same
                ' change. A rejected value shows a warning and the editor stays on the cell.
                If MyVariable.IsTypeDate(mCell.Typ) Then
                    ' Si ce n'est pas une date valide
                    If Not IsDate(TEdit.Text) Then

                        ' on verifie quand meme si ce n'est pas un chiffre
                        Dim Test As String = TEdit.Text.Replace(".", ",")
                        ' Si ce n'est pas un chiffre
                        If Not IsNumeric(Test) Then

                            LANGMESSAGES.GetAvertissement("Data.6")
                            Exit Sub
                        End If

                    End If
                ElseIf MyVariable.IsTypeNumeric(mCell.Typ) Then

                    Dim Test As String = TEdit.Text.Replace(".", ",")
                    ' Si ce n'est pas un chiffre
                    If Not IsNumeric(Test) Then

                        LANGMESSAGES.GetAvertissement("Data.7")
                        Exit Sub
                    End If

                End If

                ' If mModif refuses the change, a warning is shown and the cell keeps its text.
                If Not mModif.AddChangeValeur(mta, mSelectedCol.Nom, mCell.NumLigne, mCell.Typ, TEdit.Text) Then

                    LANGMESSAGES.GetAvertissement("Data.8")
                    Exit Sub
                End If
                ' The original text is captured only at the first edit, for AnnulerModifications
                ' to restore.
                If Not mCell.Modified Then mCell.TextAvantModif = mCell.Text
                If MyVariable.IsTypeDate(mCell.Typ) Then
                    ' Si ce n'est pas une date valide
                    If Not IsDate(TEdit.Text) Then
                        mCell.Text = TEdit.Text.Replace(".", ",")
                    Else
                        ' A valid date is stored as its OLE Automation day number, as returned by
                        ' ToOADate.
                        Dim D As Date = Date.Parse(TEdit.Text)
                        mCell.Text = D.ToOADate.ToString
                    End If
                ElseIf MyVariable.IsTypeNumeric(mCell.Typ) Then
                    mCell.Text = TEdit.Text.Replace(".", ",")
                Else
                    ' Text values are cut to the variable length: with Longueur 5, "Bonjour" is
                    ' shown as "Bonjo".
                    If TEdit.Text.Length > mCell.Longueur Then
                        mCell.Text = TEdit.Text.Substring(0, mCell.Longueur)
                    Else
                        mCell.Text = TEdit.Text
                    End If
                End If
                mCell.Modified = True

                mCell.Selected = False
                mCell.ReDraw()

                If mCell.BMP IsNot Nothing Then
                    Dim G As Graphics = Graphics.FromImage(mBMP)
                    G.DrawImage(mCell.BMP, mCell.Rect)
                    G.Dispose()
                End If
                ' The editor then moves one row down and scrolls one step if that row is hidden;
                ' errors while selecting the next row are swallowed.
                Try

                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(mCell.NumLigne + 1))


                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value = VS.Value + 1
                    AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                Catch ex As Exception
                End Try
                Pold.Invalidate()
                Me.Invalidate()

                RaiseEvent Modified()

            Case ChrW(Keys.Escape) ' ESC
                TEdit.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Places the editor over the cell, clipped at the control's right edge: in a 500-pixel
    ''' control, a 100-wide cell at Left 450 gets an editor 50 wide. Dates show their formatted text
    ''' when there is one, other types the raw text. All of it is selected, so typing replaces it.
    ''' </summary>
    Private Sub AfficheTEditOnCell(ByVal C As Cellule)

        TEdit.Visible = False
        If C.Width + C.Left <= Me.Width Then
            TEdit.SetBounds(C.Left, C.Top, C.Width, C.Height)
        Else
            TEdit.SetBounds(C.Left, C.Top, Me.Width - C.Left, C.Height)
        End If
        TEdit.Font = Global.SELRAZO.Config.Déclarations.CONFIG.DONNEES.Font
        If MyVariable.IsTypeDate(C.Typ) Then
            If C.TextF <> "" Then
                TEdit.Text = C.TextF
            Else
                TEdit.Text = C.Text
            End If

        Else
            TEdit.Text = C.Text
        End If


        ' Selection de tout le texte
        TEdit.SelectAll()
        TEdit.Visible = True
        TEdit.Focus()
    End Sub


    ''' <summary>
    ''' Lets outside code raise Modified and Saved on this control.
    ''' </summary>
    Public Sub onModified()
        RaiseEvent Modified()
    End Sub

    Public Sub onSaved()
        RaiseEvent Saved()
    End Sub


    ''' <summary>
    ''' Private contract for grid elements: hit-test at a point and draw into a Graphics.
    ''' </summary>
    Private Interface IGrille
        Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        Sub Draw(ByVal g As Graphics)
    End Interface

End Class
