' Shows a table file as a scrollable, owner-drawn grid and lets the user edit it. OuvreDonnees
' loads the file into mta and builds the column and row-header views in mTabs. ReDrawAll paints
' those views into the mBMP bitmap, and the Pold paint handler copies it to screen and draws the
' current selection on top. Mouse and keyboard handlers keep mSelectedCol and mSelectedIJCells up
' to date, and edits typed in TEdit or in multiple-entry mode are queued in mModif instead of
' being written at once. Saving either applies the queued values directly or raises a generated
' script through CompileSilent, and the table is then reopened from disk; row insertion and
' deletion rewrite the whole file through a temporary copy.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Formes.Variables
Imports Selrazo.Data.Formes.Filtres
Imports Selrazo.Windows.Forms.Librairies

Partial Public Class DonneeControl
    Implements IDonneesControl

    Private Interface IGrille
        Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        Sub Draw(ByVal g As Graphics)
    End Interface
    ''' <summary>
    ''' When true, the table is treated as a map background: ID lookups in IDIndex and the searches
    ''' are enabled, the Variable submenu gets its extra items, and adding or deleting rows from the
    ''' menu is blocked.
    ''' </summary>
    Public IsFond As Boolean = False
    ''' <summary>
    ''' IsFlux, IsReseaux and IsCercle decide which extra items ContexteMenu appends to the Variable
    ''' submenu. IsCercle also routes submenu position 10 to DefinirRayonVar instead of
    ''' DefinirIdentifiantORI.
    ''' </summary>
    Public IsFlux As Boolean = False
    Public IsReseaux As Boolean = False
    Public IsCercle As Boolean = False
    ''' <summary>
    ''' True only while OuvreDonnees is running.
    ''' </summary>
    Public IsInLoad As Boolean = False

    ''' <summary>
    ''' File name and folder of the open table, set by PathEtFile and recombined by Fichier. Close
    ''' resets both to empty.
    ''' </summary>
    Public mFile As String = ""
    Public mPath As String
    Public mLib As String = ""
    ''' <summary>
    ''' Location of the last mouse-down on Pold. Pold_DoubleClick hit-tests with it because the
    ''' DoubleClick event carries no coordinates.
    ''' </summary>
    Dim mPoint As Point
    ''' <summary>
    ''' Queue of edits not yet written. HasChanges reports whether it is non-empty. OuvreDonnees and
    ''' AnnulerModifications clear it, and applying it does not, so every save path reopens the
    ''' table to empty the queue.
    ''' </summary>
    Dim mModif As New Modifs
    ''' <summary>
    ''' Off-screen image of the whole grid. ReDrawAll disposes and rebuilds it, and single-cell
    ''' edits patch a cell image into it before the next full redraw.
    ''' </summary>
    Dim mBMP As Bitmap

    ''' <summary>
    ''' Set while the vertical thumb is being dragged, so that ValueChanged skips the redraw for
    ''' every intermediate value. EndScroll clears it and applies the final position once.
    ''' </summary>
    Dim IsVSLocked As Boolean = False
    ''' <summary>
    ''' When true, GestionDuVS leaves the views untouched.
    ''' </summary>
    Dim LockGestionVS As Boolean = False

    ''' <summary>
    ''' Column views (mCols) and row-number view (mObs) built from mta. The field is Nothing until a
    ''' table with rows or variables is loaded, and after Close; most UI entry points return early
    ''' in that case.
    ''' </summary>
    Public mTabs As Tableaux
    ''' <summary>
    ''' Reader for the table file. It is created once and re-pointed by assigning Fichier in
    ''' OuvreDonnees.
    ''' </summary>
    Dim mta As New MyTable
    Dim mNom() As String
    ''' <summary>
    ''' Counts T1 ticks since the last thumb drag. T1_Tick hides the floating row label once the
    ''' count reaches 200.
    ''' </summary>
    Dim mTick As Integer = 0

    ''' <summary>
    ''' Column of the last click or arrow move. The Variable menu commands act on this column, and
    ''' keyboard navigation moves from it.
    ''' </summary>
    Dim mSelectedCol As Colonne
    ''' <summary>
    ''' Selected cells. The last entry is the cursor moved by the arrow keys and by Enter in TEdit.
    ''' More than one entry allows multiple entry, and only a single entry highlights a whole row.
    ''' </summary>
    Dim mSelectedIJCells As New MyIJArray

    Dim IsControlPressed As Boolean = False
    Dim IsShiftPressed As Boolean = False
    ''' <summary>
    ''' While IsMultipleSaisie is true, characters typed on the grid go into TextMultiple, and
    ''' TextMultiple is written to every selected cell after each keystroke.
    ''' </summary>
    Dim IsMultipleSaisie As Boolean = False
    Dim TextMultiple As String = ""
    ''' <summary>
    ''' Reentrancy guard shared by MenuDonnees_Click and MenuVariable_Click. A second command
    ''' started while one runs only shows a warning.
    ''' </summary>
    Dim IsOperationEnCours As Boolean = False
    Dim DRech As Rechercher

    ''' <summary>
    ''' Shift held in TEdit lets Enter reach a multiline editor as a new line instead of committing
    ''' the value.
    ''' </summary>
    Dim IsTEditShiftPressed As Boolean = False
    ''' <summary>
    ''' Set at KeyDown when an arrow is pressed with the whole TEdit text selected. Only then does
    ''' KeyUp move to a neighbouring cell. It is reset after every KeyUp.
    ''' </summary>
    Dim IsOKChangeCellTedit As Boolean = False

#Region "Evènements"
    ''' <summary>
    ''' The control reports user actions through these events and leaves the work to the host.
    ''' Handlers run synchronously during RaiseEvent, so the file operations that follow a raise in
    ''' this file rely on the handler having finished.
    ''' </summary>
    Public Event DoubleClickOnCell(ByVal NomCol As String, ByVal Ligne As Integer)
    Public Event DoubleClickOnColonne(ByVal NomCol As String)

    ''' <summary>
    ''' Carries generated script text for the host to compile. It is used for clipboard import and
    ''' for applying structural modifications.
    ''' </summary>
    Public Event CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean)
    ''' <summary>
    ''' Asks the host to copy a table file from TabIn to TabOut. Saves and row rewrites use it to
    ''' put a temporary file in place of the table.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event Exporter(ByVal Path As String)
    Public Event Proprietes(ByVal Path As String)
    Public Event Modified()
    Public Event ModifiedVariable(ByVal NomVar As String)
    Public Event ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
    Public Event Saved()
    Public Event ChangeID(ByVal NomVar As String)
    Public Event ChangeIDORI(ByVal NomVar As String)
    Public Event ChangeRayonCercleVar(ByVal NomVar As String)
    Public Event ChangeIDDEST(ByVal NomVar As String)
    Public Event ChangeValeur(ByVal NomVar As String)
    Public Event ChangeCategorie(ByVal NomVar As String)
    Public Event ChangeDiagrammes(ByVal NomVar As String)
    Public Event SupprimeVariable(ByVal NomVar As String)
    Public Event SetEtiquettes(ByVal Var As MyVariable)
    Public Event CreerRapportStatistique(ByVal Var As MyVariable)

    Public Event SelectedCellules(ByVal NomVar As String, ByVal Numlignes As MyRowIDArray)
    Public Event SelectedColonne(ByVal NomVar As String)
    'Rechercher
    Public Event ResultatRechercheMultiple(ByVal A As Selrazo.Config.Index.MyRowIDArray)
    Public Event ResultatRechercheSimple(ByVal Index As Integer)
    Public Event Recherche()
    Public Event Trier()
    Public Event Open()
    Public Event EditeurDeLigne(ByVal NumLigne As Integer)
#End Region

    ''' <summary>
    ''' Pold's MouseDown handler is attached here by hand, while the other Pold handlers are
    ''' declared with Handles. ResizeRedraw makes the control repaint fully when resized.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.ResizeRedraw = True
        Me.SetStyle(CType(0, ControlStyles), True)
        AddHandler Pold.MouseDown, AddressOf P_MouseDown
    End Sub

#Region "Propriétés"



    Private Sub DonneeControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Renvoie le fichier dans lequel les données sont stockées
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Fichier() As String
        Return System.IO.Path.Combine(mLib, mFile)
    End Function
    ''' <summary>
    ''' Indique qu'il y a des modifications en attente d'enregistrement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasChanges() As Boolean
        Get
            ' Any queued modification counts as a change, including one that would restore a
            ' cell's previous value.
            If mModif.Count > 0 Then
                Return True
            End If
            Return False
        End Get
    End Property

#End Region

#Region "Gestion des fichiers"

    ''' <summary>
    ''' Resets all state tied to the previous table before loading, so that no selection, image or
    ''' pending edit survives. The grid views are built only when the file provides variables and at
    ''' least one row or variable.
    ''' </summary>
    Public Sub OuvreDonnees(ByVal Path As String)
        IsInLoad = True

        ' Discards unsaved edits. Callers that want to keep them call AppliquerModifications
        ' before reopening.
        mModif.Clear()
        Try
            mBMP = Nothing
            mSelectedCol = Nothing
            mSelectedIJCells.Clear()
            mTabs = Nothing
        Catch ex As Exception

        End Try

        PathEtFile(Path)
        ' If VariablesAttributs is Nothing after this assignment, mTabs stays Nothing, and P_Paint
        ' then shows the no-data message instead of a grid.
        mta.Fichier = Path
        If Not mta.VariablesAttributs Is Nothing Then
            If mta.N > 0 Or mta.VariablesAttributs.Count > 0 Then
                mTabs = New Tableaux(mta, Pold)
                ' With LargeChange 10 the largest value a user can scroll to is Maximum -
                ' LargeChange + 1. For N = 500, Maximum is 509 and the reachable maximum is 500,
                ' so the last row can become the first visible row.
                VS.Maximum = mta.N + 9
                VS.LargeChange = 10
                ' Rows are numbered from 1. If VS was already at 1, setting it raises no
                ' ValueChanged, which is why ReDrawAll is called explicitly just after.
                VS.Value = 1
                ' One horizontal step per variable. HS.Value feeds PremiereColonne, the first
                ' column drawn.
                HS.Maximum = mta.P
                HS.Value = 1
                If mTabs.mCols.Count > 0 Then
                    ReDrawAll()
                End If
                Pold.Invalidate()
            End If
        End If
        ' Raised whether or not a grid was built, so listeners also hear about a table that opened
        ' empty.
        RaiseEvent Open()
        IsInLoad = False
    End Sub
    ''' <summary>
    ''' Extrait le chemin complet et le nom de la table
    ''' </summary>
    ''' <param name="Chemin"></param>
    ''' <remarks></remarks>
    Private Sub PathEtFile(ByVal Chemin As String)

        ' Splits into folder and file name: "C:\Libs\Work\flux.selrazo" gives mLib "C:\Libs\Work" and
        ' mFile "flux.selrazo".
        mFile = System.IO.Path.GetFileName(Chemin)
        mLib = System.IO.Path.GetDirectoryName(Chemin)
    End Sub
    ''' <summary>
    ''' Ferme la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        ' With no grid built, only the grid's release is skipped. Errors while releasing are
        ' ignored.
        Try
            ' The mObs check also guards the mCols release, so mCols is not disposed when mObs is
            ' missing.
            If mTabs IsNot Nothing AndAlso mTabs.mObs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mObs.Clear()


                mTabs.mCols.Dispose()
                mTabs.mCols.Clear()
            End If
            mTabs = Nothing
            If Not mBMP Is Nothing Then
                mBMP.Dispose()
            End If
            If Not mta Is Nothing Then
                ' Releases the table file held by mta.
                mta.CloseTable()
            End If
            ' Afterwards Fichier returns an empty path, as before any table was opened.
            mFile = ""
            mLib = ""
            Pold.Invalidate()

        Catch ex As Exception

        End Try

    End Sub
#Region "Copier > Coller"
    ''' <summary>
    ''' Builds tab-separated text: a header line of column names, then rows MinL to MaxL of the
    ''' selected block. Every field, including the last one on a line, is followed by a tab.
    ''' SetDataObject with True keeps the text on the clipboard after the application exits.
    ''' </summary>
    Public Sub CopierDansLePressePapier()
        If mTabs Is Nothing Then Return
        If mTabs.mCols Is Nothing Then Return

        Dim T As String
        For Each i As Colonne In mTabs.mCols
            T += i.Nom + vbTab
        Next
        T += vbCrLf
        For iL As Integer = mTabs.SelectedTab.MinL To mTabs.SelectedTab.MaxL
            For Each i As Colonne In mTabs.mCols
                ' A column that has no cell for row iL ends that row early, and the columns after
                ' it are left out of that line.
                Try
                    T += i.cells(iL).Text + vbTab
                Catch ex As Exception
                    Exit For
                End Try
            Next
            T += vbCrLf
        Next
        Clipboard.SetDataObject(T, True)

    End Sub
    ''' <summary>
    ''' Turns clipboard text into a CreationTable script and compiles it into
    ''' TEMP\ImportCopierColler.SELRAZO, which is then opened in place of the current table. The first
    ''' line gives the variable names, and each later line is a row of tab-separated fields.
    ''' </summary>
    Public Sub CollerDuPressePapier()
        Dim T, Entete, C(), Champs() As String
        Dim i As Short
        ' Space is a separator too, so a header cell "CODE COMMUNE" yields two variable names,
        ' CODE and COMMUNE.
        Dim Sep() As Char = New Char() {" ", vbTab, vbLf}
        ' The clipboard must hold text; anything else pastes nothing.
        Dim Donnee As Object = Clipboard.GetDataObject.GetData("System.String", True)
        If Donnee Is Nothing Then Exit Sub
        T = Donnee.ToString
        ' Semicolons become spaces because " ;" ends each statement of the generated script, and a
        ' semicolon inside the data would cut a statement short.
        T = T.Replace("%", "µ").Replace(";", " ")
        ' Splitting on LF alone leaves any CR at the end of a line. Later steps strip the CR
        ' before writing names and rows.
        C = T.Split(vbLf)
        Champs = C(0).Split(Sep)
        Entete = "Proc CreationTable ;" + vbNewLine
        Entete += "  Nom ImportCopierColler ;" + vbNewLine
        Entete += "  Lib TEMP ;" + vbNewLine
        Entete += "  SeparateurVar § ;" + vbNewLine
        Entete += "  ListeVars "

        ' Names are uppercased. For example, "Nom\tPop" gives "ListeVars NOM POP".
        For i = 0 To CType(Champs.Length - 1, Short)
            Entete += Champs(i).ToUpper.Replace(vbLf, "").Replace(vbCr, "") + " "
        Next
        Entete += ";" + vbNewLine + "  Tableau ;" + vbNewLine
        Dim Types() As String
        Dim j, k, l As Integer

        If C.Length > 1 Then
            ' First pass: every column is typed over all non-empty rows before any row is written.
            For j = 1 To C.Length - 1
                Dim T1() As String = C(j).Replace(vbLf, "").Split(vbTab)
                If C(j).Replace(vbLf, "").Replace(vbCr, "") <> "" Then GetTypeFromTab(T1, Types)
            Next


            ' Second pass: each row is written with its fields joined by §, the separator declared
            ' by SeparateurVar. The trailing § is then replaced by " ;".
            For j = 1 To C.Length - 1
                If C(j).Replace(vbLf, "").Replace(vbCr, "") <> "" Then
                    Dim T1() As String = C(j).Replace(vbLf, "").Replace(vbCr, "").Split(vbTab)
                    For k = 0 To CType(T1.Length - 1, Integer)
                        ' Spaces are removed from numeric fields, so "1 234" is written as 1234.
                        If Types(k) = "N" Then T1(k) = T1(k).Replace(" ", "")
                        Entete += T1(k) + "§"
                    Next
                    Entete = Entete.Substring(0, Entete.Length - 1) + " ;" + vbNewLine

                End If
            Next
        End If

        Entete += "  FinTableau ;" + vbNewLine
        Entete += "  ListeTypes "
        ' With only a header line, Types stays Nothing and ListeTypes is written empty.
        If Types IsNot Nothing Then
            For i = 0 To CType(Types.Length - 1, Short)
                Entete += Types(i) + " "
            Next
        End If
        Entete += ";" + vbNewLine + "FinProc ;" + vbNewLine

        ' The compiled table is written under the TEMP library with the name declared in the
        ' script, and then replaces the current table. Errors from compiling or opening are
        ' swallowed, so a paste that fails leaves no message.
        Try
            RaiseEvent CompileSilent(Entete, True)
            OuvreDonnees(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Item("TEMP") + "\ImportCopierColler.SELRAZO")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Infers a type letter per column: every column starts as N, and a non-numeric field turns its
    ''' column to C for good. For example, the values "12", "abc", "7" in one column give N, then C,
    ''' then C, because once C the numeric test is bypassed. The array is sized from the first row
    ''' passed.
    ''' </summary>
    Private Sub GetTypeFromTab(ByVal T() As String, ByRef Typ() As String)
        Dim i, j As Integer
        If Typ Is Nothing Then
            ReDim Typ(0 To T.Length - 1)
            For i = 0 To CType(Typ.Length - 1, Integer)
                Typ(i) = "N"
            Next
        End If

        For j = 0 To CType(T.Length - 1, Integer)
            If IsNumeric(T(j)) And Typ(j) <> "C" Then
                Typ(j) = "N"
            Else
                Typ(j) = "C"
            End If

        Next
    End Sub
#End Region
#End Region

#Region "Données"

    Public ReadOnly Property Table() As MyTable
        Get
            Return mta
        End Get
    End Property

    ''' <summary>
    ''' Position in mCols of the column flagged IsID. It returns -1 when the table is not a
    ''' background, when no table is loaded, or when no column is flagged.
    ''' </summary>
    Public ReadOnly Property IDIndex() As Integer
        Get
            Dim i As Integer
            If Not mTabs Is Nothing Then
                If IsFond Then
                    For i = 0 To mTabs.mCols.Count - 1
                        If mTabs.mCols(i).IsID Then
                            Return i
                        End If
                    Next
                End If
            End If
            Return -1
        End Get
    End Property
#End Region

#Region " Gestion interface utilisateur "
#Region " Changement des propriétés "
    ''' <summary>
    ''' Reapplies display settings after a properties change. The row-number view is set up first
    ''' because its width becomes the x offset of the data columns. The data columns' header height
    ''' is then copied to it so both header bands line up.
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


#End Region

#Region "Redessiner le premier plan"

    Private Sub ReDrawCol(ByVal C As Colonne)
        Dim i As Cellule
        For Each i In C.cells
            i.Forma = C.Forma
            i.ReDraw()

        Next
        ReDrawAll()
    End Sub
    Private Sub ReDrawColonnes()
        Dim i As Colonne
        Dim O As Cellule
        For Each i In mTabs.mCols
            For Each O In i.cells
                O.Forma = i.Forma
                O.ReDraw()

            Next
        Next

        ReDrawAll()
    End Sub

#End Region

#Region "Dessiner l'ensemble"
    ''' <summary>
    ''' Renders a full frame into a new mBMP: a vertical gradient in the configured tool-window
    ''' colours, the row-number column with its cells from PremiereLigne, then each data column
    ''' header with its visible cells. A zero-sized control is skipped because a Bitmap needs a
    ''' positive width and height. mTabs is dereferenced without a check, so callers must have a
    ''' table loaded.
    ''' </summary>
    Private Sub ReDrawAll()
        If Me.Height > 0 And Me.Width > 0 Then
            If mTabs.mCols.Count > 0 Then
                If Not mBMP Is Nothing Then
                    mBMP.Dispose()
                End If
                ' The row-number column takes the header height and row height of the data
                ' columns, so row numbers stay level with the data rows.
                mTabs.mObs.IsObservation = True

                mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
                mTabs.mObs.SetHauteurLignes(mTabs.mCols.mHeightLignes)
                mBMP = New Bitmap(Me.Width, Me.Height)
                Dim g As Graphics = Graphics.FromImage(mBMP)
                Dim C1, C2 As Color
                C1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
                C2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2

                Dim Rectang As New RectangleF(0, 0, Me.Width, Me.Height)
                Dim LGB As New LinearGradientBrush(Rectang, C1, C2, LinearGradientMode.Vertical)

                g.FillRectangle(LGB, Rectang)
                LGB.Dispose()


                mTabs.mObs(0).Draw(g)
                mTabs.mObs(0).cells.Draw(g, mTabs.mObs.PremiereLigne)
                Dim C As Colonne

                For Each C In mTabs.mCols
                    ' Each column is re-rendered before it is drawn, so flags changed by SetID and
                    ' the other marking methods appear in this frame.
                    C.ReDraw()
                    C.Draw(g)
                    C.cells.Draw(g, mTabs.mCols.PremiereLigne)
                Next
                g.Dispose()
            End If
        End If

        ' Pold is invalidated even when nothing was rendered, so the screen always repaints after
        ' a redraw request.
        Pold.Invalidate()
    End Sub

    Private Sub DrawVide(ByVal g As Graphics)
        Dim MSG As String
        MSG = "Aucune donnée n'est disponible" & vbCrLf & "Chargez une table Cynorel valide"
        g.DrawString(MSG, Font, Brushes.Black, 0, 0)
    End Sub

    ''' <summary>
    ''' Copies the cached frame and draws the selection on top. Because the selection is not part of
    ''' mBMP, moving it only needs an Invalidate and no new frame. Errors during the copy or overlay
    ''' are swallowed so painting never throws.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint

        If mTabs Is Nothing Then
            DrawVide(e.Graphics)
            Return
        End If
        If Me.Height > 0 And Me.Width > 0 Then
            If mTabs.mCols.Count > 0 Then

                If mBMP Is Nothing Then
                    Return
                End If


                Try
                    e.Graphics.DrawImage(mBMP, 0, 0)

                    DessinObjetTemporaire(e.Graphics)
                Catch ex As Exception

                End Try


            End If
        End If

    End Sub
    ''' <summary>
    ''' A repaint of the control itself is passed on to Pold, which holds the actual drawing.
    ''' </summary>
    Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Pold.Invalidate()

    End Sub


#End Region


#Region "Dessiner les éléments temporaires"
    ''' <summary>
    ''' Highlights the selected column: its cells from DebutPlage on, then its header, then each
    ''' selected cell. When exactly one cell is selected, its whole row is highlighted across every
    ''' data column and in the row-number column.
    ''' </summary>
    Private Sub DessinObjetTemporaire(ByVal g As Graphics)

        If Not mSelectedCol Is Nothing Then
            If mSelectedCol.IsDrawable Then
                For i As Integer = 0 To mSelectedCol.cells.Count - 1
                    ' Cells are addressed by absolute row, so DebutPlage + i walks the rows
                    ' currently loaded in the column.
                    Dim O As Cellule = mSelectedCol.cells(mSelectedCol.cells.DebutPlage + i)
                    If Not O Is Nothing Then
                        If O.IsDrawable() Then
                            O.DrawSelectedColonne(g)
                        End If
                    End If
                Next
                mSelectedCol.DrawSelected(g)

                For i As Integer = 0 To mSelectedIJCells.Count - 1
                    Dim IJ As MyIJ = mSelectedIJCells(i)

                    ' Selected cells on rows above the loaded range are scrolled out of view and
                    ' are not drawn.
                    If IJ.I >= mSelectedCol.cells.DebutPlage Then
                        If mSelectedIJCells.Count = 1 Then
                            For Each C As Colonne In mTabs.mCols
                                Dim O As Cellule = C.cells.Item(IJ.I)
                                O.DrawSelectedLigne(g)
                            Next
                        End If
                        IJ.Cell.DrawSelected(g)

                        If mSelectedIJCells.Count = 1 Then
                            Dim O As Cellule = mTabs.mObs.Item(0).cells(IJ.I)
                            O.DrawSelectedLigne(g)
                        End If

                    End If

                Next

            End If
        End If
    End Sub


#End Region

#Region "Fonctions d'identification et de définition"


    ''' <summary>
    ''' At most one column carries IsID afterwards: the named column gets it and every other column
    ''' loses it. If no column has that name, all columns lose the flag and IDVar keeps its previous
    ''' value.
    ''' </summary>
    Public Sub SetID(ByVal Nom As String)


        For Each C As Colonne In mTabs.mCols
            If C.Nom = Nom Then
                C.IsID = True
                mTabs.IDVar = Nom
            Else
                C.IsID = False
            End If
            C.ReDraw()
        Next

        ReDrawAll()
        Pold.Invalidate()

    End Sub
    ''' <summary>
    ''' Same exclusive marking as SetID, applied to the circle-radius flag, with the name kept in
    ''' RayonCercleVar.
    ''' </summary>
    Public Sub SetRayonCercle(ByVal Nom As String)


        For Each C As Colonne In mTabs.mCols
            If C.Nom = Nom Then
                C.IsRayonCercle = True
                mTabs.RayonCercleVar = Nom
            Else
                C.IsRayonCercle = False
            End If
            C.ReDraw()
        Next

        ReDrawAll()
        Pold.Invalidate()

    End Sub
    ''' <summary>
    ''' Exclusive marking of the origin-identifier column, with the name kept in IDORIVar.
    ''' </summary>
    Public Sub SetIDORI(ByVal Nom As String)


        For Each C As Colonne In mTabs.mCols
            If C.Nom = Nom Then
                C.IsIDORI = True
                mTabs.IDORIVar = Nom
            Else
                C.IsIDORI = False
            End If
            C.ReDraw()
        Next

        ReDrawAll()
        Pold.Invalidate()

    End Sub
    ''' <summary>
    ''' Exclusive marking of the destination-identifier column, with the name kept in IDDESTVar.
    ''' </summary>
    Public Sub SetIDDEST(ByVal Nom As String)


        For Each C As Colonne In mTabs.mCols
            If C.Nom = Nom Then
                C.IsIDDEST = True
                mTabs.IDDESTVar = Nom
            Else
                C.IsIDDEST = False
            End If
            C.ReDraw()
        Next

        ReDrawAll()
        Pold.Invalidate()

    End Sub


    ''' <summary>
    ''' Exclusive marking of the value column, with the name kept in ValeurVar. DefinirCategorie
    ''' also marks through this method.
    ''' </summary>
    Public Sub SetValeur(ByVal Nom As String)

        For Each C As Colonne In mTabs.mCols
            If C.Nom = Nom Then
                C.IsValeur = True
                mTabs.ValeurVar = Nom
            Else
                C.IsValeur = False
            End If
            C.ReDraw()
        Next

        ReDrawAll()
        Pold.Invalidate()

    End Sub
#End Region

#Region "Les menus déroulants"
    ''' <summary>
    ''' Rebuilds the context menu on each right click, so enabled states follow HasChanges and the
    ''' current selection. The click handlers dispatch on an item's position within its menu, so the
    ''' order of items here must match the Case numbers in MenuDonnees_Click, MenuVariable_Click and
    ''' MenuOutils_Click. Separators take up positions too.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim Menu As ContextMenuStrip
        Dim Item As MyToolStripMenuItem
        Dim Al As EventHandler = AddressOf MenuDonnees_Click
        Dim Al1 As EventHandler = AddressOf MenuVariable_Click
        Dim Al2 As EventHandler = AddressOf MenuOutils_Click

        Menu = New ContextMenuStrip()
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2.2"), Al, Keys.None))
        ' Save and Cancel stay disabled when the queue is empty.
        If Not HasChanges Then
            Menu.Items(0).Enabled = False
            Menu.Items(1).Enabled = False
        End If
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.3"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.4"), Al, Keys.None))
        Menu.Items.Add(New ToolStripSeparator())
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.1"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.1"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.2"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.2"), Al, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.3"), Al, Keys.None))

        ' Position 10 is always filled, by a disabled placeholder when no column is selected, so
        ' that later items keep the positions the handler expects.
        If mSelectedCol Is Nothing Then
            Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3"), Al, Keys.None))
            Menu.Items(Menu.Items.Count - 1).Enabled = False
        Else
            Menu.Items.Add(New MyToolStripMenuItem("Variable " + mSelectedCol.Nom, Al, Keys.None))
            If IsFond Then
                ' Submenu positions for a background table: 0 properties, 1 delete, 2 separator, 3
                ' identifier, 4 category, 5 value, 6 diagrams, 7 labels, 8 statistics report, 9
                ' distinct values, then 10 and 11 for the flow, network or circle extras.
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.1"), Al1, Keys.None))
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.2"), Al1, Keys.None))
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New ToolStripSeparator())
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.3"), Al1, Keys.None))
                Dim Var As MyVariable
                Var = mTabs.Variables.Variable(mSelectedCol.Nom)
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.4"), Al1, Keys.None))
                ' For a character variable, positions 6 and 8, which dispatch to diagrams and the
                ' statistics report, are added disabled.
                If Var.mType = MyVariable.TypeDeVariable.C Then
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.5"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.6"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems(DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Count - 1).Enabled = False
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.7"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.8"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems(DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Count - 1).Enabled = False
                Else
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.9"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.6"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.7"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.8"), Al1, Keys.None))
                End If

                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.10"), Al1, Keys.None))
                If IsFlux Then
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.11"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.12"), Al1, Keys.None))
                ElseIf IsReseaux Then
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.13"), Al1, Keys.None))
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.14"), Al1, Keys.None))
                ElseIf IsCercle Then
                    ' Position 10 dispatches to DefinirRayonVar when IsCercle is set. It is
                    ' disabled for character variables.
                    DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.15"), Al1, Keys.None))
                    If Var.mType = MyVariable.TypeDeVariable.C Then
                        DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems(DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Count - 1).Enabled = False
                    End If
                End If
            Else
                ' Outside background mode, the Variable submenu offers only properties and delete.
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.1"), Al1, Keys.None))
                DirectCast(Menu.Items(10), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3.2"), Al1, Keys.None))
            End If
        End If
        ' The tools item also carries the data handler, so clicking it reaches MenuDonnees_Click
        ' with its own position. In background mode that position is 12, which is why case 12
        ' there is guarded by Not IsFond.
        If IsFond Then
            Menu.Items.Add(New ToolStripSeparator())
            Item = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3"), Al, Keys.None)

            Item.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.1"), Al2, Keys.None))
            Item.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.2"), Al2, Keys.None))
            Menu.Items.Add(Item)
        Else
            Menu.Items.Add(New ToolStripSeparator())
            Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.5"), Al, Keys.None))
            Menu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.6"), Al, Keys.None))
            Menu.Items.Add(New ToolStripSeparator())
            Item = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3"), Al, Keys.None)

            Item.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.1"), Al2, Keys.None))
            Item.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.2"), Al2, Keys.None))
            Menu.Items.Add(Item)
        End If
        ' The menu is assigned during MouseDown, before the right button is released, so the menu
        ' that opens for this click is the one just built.
        Pold.ContextMenuStrip = Menu
    End Sub


    ''' <summary>
    ''' Position 0 opens the properties dialog and redraws with the new settings afterwards.
    ''' Position 1 saves the configuration.
    ''' </summary>
    Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Item As ToolStripMenuItem = sender
        Dim i As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case i
            Case 0
                Dim F As ProprietesDonnees = New ProprietesDonnees(Me)
                F.ShowDialog()
                ReDrawAll()
            Case 1
                MyCONFIG.Save()
        End Select

    End Sub
    ''' <summary>
    ''' Dispatches on the clicked item's position in the Variable submenu. The Finally block clears
    ''' the guard even when a command throws. Position 2 is a separator, and position 10 depends on
    ''' IsCercle.
    ''' </summary>
    Public Sub MenuVariable_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsOperationEnCours Then
            LANGMESSAGES.GetAvertissement("Data.1")
            Exit Sub
        End If
        IsOperationEnCours = True
        Try
        Dim Item As ToolStripMenuItem = sender

        Select Case Item.GetCurrentParent.Items.IndexOf(Item)
            Case 0 'Variables > Propriétés
                ChangeProprieteVar()
            Case 1 'Variables > Supprimer 
                SupprimeVar()
            Case 3
                DefinirIdentifiant(True)
            Case 4
                DefinirCategorie()
            Case 5
                DefinirValeur()
            Case 6
                DefinirDiagrammes()
            Case 7
                AfficherEtiquettes()
            Case 8
                CreerRapportStat()
            Case 9
                ValeursDistinctes()
            Case 10
                If IsCercle Then
                    DefinirRayonVar()
                Else
                    DefinirIdentifiantORI()
                End If
            Case 11
                DefinirIdentifiantDEST()
        End Select
        Finally
            IsOperationEnCours = False
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the clicked item's position in the main menu. Position 4 is a separator, and
    ''' positions 12 and 13 do nothing for background tables.
    ''' </summary>
    Public Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsOperationEnCours Then
            LANGMESSAGES.GetAvertissement("Data.1")
            Exit Sub
        End If
        IsOperationEnCours = True
        Try
        Dim Item As ToolStripMenuItem = sender
        Dim i As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case i

            Case 0 'Donnees > Enregistrer 
                Enregistrer()
            Case 1 'Donnees > Annuler modifs
                AnnulerModifications()
            Case 2
                EnregistrerSous()
            Case 3 'Donnees > Exporter
                RaiseEvent Exporter(Me.Fichier)
            Case 5 'Donnees > Trier
                RaiseEvent Trier()
            Case 6 'Donnees > Rechercher
                RaiseEvent Recherche()
            Case 7 'Donnees > Propriétés
                RaiseEvent Proprietes(Me.Fichier)
            Case 8
                EditerLigne()
            Case 9 'Donnees > Ajouter une variable
                AjouteVar()
            Case 12 'Donnees > Ajouter une ligne
                If Not IsFond Then AjouteLigne()

            Case 13 'Donnees > Supprimer des lignes
                If Not IsFond Then SupprimeLigne()

        End Select
        Finally
            IsOperationEnCours = False
        End Try
    End Sub


#End Region
#End Region

#Region " Gestion des modifications "


#Region "Enregistrement"

    ''' <summary>
    ''' Enregistre les modifications dans le fichier de données
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Enregistrer()

        ' Does nothing when the queue is empty. After applying, the table is reopened, which
        ' reloads the rewritten file and empties the queue, so the same edits cannot be applied
        ' twice.
        If mModif.Count > 0 Then
            AppliquerModifications()
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If
    End Sub
    ''' <summary>
    ''' With pending edits, the modified copy goes straight to the new path and the current file
    ''' keeps its old content. Without edits, the file is copied unchanged. In both cases the new
    ''' file then becomes the open table. A path rejected by IsValidePathMSHorSELRAZO ends the
    ''' command with nothing written.
    ''' </summary>
    Public Sub EnregistrerSous()
        Dim F As SaveFile = New SaveFile

        F.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("WORK")
        F.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        F.IsValideNameCouche = True
        If F.ShowDialog = DialogResult.OK Then
            If IsValidePathMSHorSELRAZO(F.FileName) Then
                If HasChanges Then
                    AppliquerModificationsSaveAs(F.FileName)
                Else
                    RaiseEvent CopieFicSansDecomp(Me.Fichier, F.FileName, "")
                End If
                OuvreDonnees(F.FileName)
                RaiseEvent Modified()
                RaiseEvent Saved()
            End If
        End If
    End Sub
#End Region

#Region "Ajouter / Supprimer une ligne"
    ''' <summary>
    ''' Ajoute une ligne entière à la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AjouteLigne()
        ' The new row goes at the first selected cell's row. Queued edits are applied first
        ' because InsererLigne rebuilds from the file on disk and then reopens it, which would
        ' drop the queue.
        If mSelectedIJCells.Count > 0 Then
            Dim IJ As MyIJ = mSelectedIJCells(0)
            If LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Data.10", "ROW", IJ.I.ToString).Replace("##TABLE##", Me.Fichier)) = DialogResult.OK Then
                AppliquerModifications()
                InsererLigne(IJ.I)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes every row that holds a selected cell, after applying queued edits for the same
    ''' reason as AjouteLigne.
    ''' </summary>
    Public Sub SupprimeLigne()
        If mSelectedIJCells.Count > 0 Then
            If LANGMESSAGES.GetOkCancel("Data.9", "TABLE", Me.Fichier) = DialogResult.OK Then
                AppliquerModifications()
                SupprimerLigne(mSelectedIJCells)
            End If
        End If
    End Sub
#End Region

#Region "Editeur de ligne"

    ''' <summary>
    ''' Lance l'éditeur de ligne
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EditerLigne()
        ' Without a selection the editor opens on row 1.
        Dim NumLigne As Integer
        If mSelectedIJCells.Count >= 1 Then
            NumLigne = mSelectedIJCells(0).I
        Else
            NumLigne = 1
        End If
        onEditerLigne(NumLigne)
    End Sub

    Public Sub onEditerLigne(ByVal NumLigne As Integer)
        RaiseEvent EditeurDeLigne(NumLigne)
    End Sub

    ''' <summary>
    ''' The line editor has already written these values, so each matching cell shows the new text
    ''' and is marked unmodified, with TextAvantModif equal to Text, and a later cancel will not
    ''' revert it. The view moves to each row before the cell lookup, and the first visible row is
    ''' restored at the end.
    ''' </summary>
    Public Sub SetModificationsFromEditeurLigne(ByVal Modifs As Modifs)
        Dim LigneTAB As Integer = mTabs.mCols.PremiereLigne
        For Each M As Modif In Modifs
            Dim NomCol As String
            Dim C As Colonne
            NomCol = M.mNom
            GestionDuVS(M.NumLigne, False)
            C = mTabs.mCols.GetColonne(NomCol)

            If Not C Is Nothing Then
                Dim Cel As Cellule
                Cel = C(M.mNumLigne)
                If Not Cel Is Nothing Then
                    Cel.Text = M.mValue
                    Cel.TextAvantModif = Cel.Text
                    Cel.Modified = False
                    Cel.ReDraw()
                End If
            End If
        Next
        ' Setting VS to the value it already has raises no ValueChanged, so the redraw is made
        ' directly in that case.
        If VS.Value = LigneTAB Then
            ReDrawAll()
        End If
        VS.Value = LigneTAB
        RaiseEvent Modified
        RaiseEvent Saved
    End Sub

    ''' <summary>
    ''' Scrolls to the row and reports it as selected. The report is sent once for each column
    ''' flagged IsID, under the selected column's name if there is one.
    ''' </summary>
    Public Sub SelectLigneEditeurLigne(ByVal NumLigne As Integer)
        If mTabs Is Nothing Then Return
        GestionDuVS(NumLigne, True)
        For Each C As Colonne In mTabs.mCols
            If C.IsID Then
                Dim RArray As New MyRowIDArray
                RArray.Add(NumLigne)
                If Not mSelectedCol Is Nothing Then
                    RaiseEvent SelectedCellules(mSelectedCol.Nom, RArray)
                Else
                    RaiseEvent SelectedCellules(C.Nom, RArray)
                End If

            End If
        Next
    End Sub

#End Region

#Region "Gestion des variables"
#Region "Ajout / suppresion / modif"

    ''' <summary>
    ''' Rajoute une variable à la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AjouteVar()
        ' When the dialog's length was not changed, the variable is declared with length 64. The
        ' declaration and the optional syntax are queued and applied together with any other
        ' pending edits, and the table is then reopened.
        Dim V As New AjouterVariable(mTabs.Variables, True)
        If V.ShowDialog = DialogResult.OK Then
            'Ajouter la nouvelle colonne

            If V.ChangeLongueur Then
                mModif.AddDeclareType(V.Nom.Text, MyVariable.GetTypeVariable(V.VType.Text), CInt(V.L.Text), V.Label.Text, V.F.Text)
            Else
                mModif.AddDeclareType(V.Nom.Text, MyVariable.GetTypeVariable(V.VType.Text), 64, V.Label.Text, V.F.Text)
            End If

            If V.ChangeSynt Then
                mModif.AddSyntaxe(V.Nom.Text, V.Synt.Text)
            End If
            AppliquerModifications()
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If
    End Sub
    ''' <summary>
    ''' Supprime la variable sélectionnée de la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SupprimeVar()
        ' Selection is read again from the columns' own flags. A column holding a selected cell
        ' makes that single cell the whole selection, and the last matching column wins.
        For Each C As Colonne In mTabs.mCols
            If C.IsSelected Then
                mSelectedCol = C
            ElseIf Not C.SelectedCell Is Nothing Then
                mSelectedCol = C
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(C.SelectedCell)
            End If
        Next
        If Not mSelectedCol Is Nothing Then


            If LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Data.11", "COL", mSelectedCol.Nom).Replace("##TABLE##", Me.Fichier)) = DialogResult.OK Then
                ' The name is kept because reopening resets mSelectedCol to Nothing before
                ' SupprimeVariable is raised.
                Dim Nom As String = mSelectedCol.Nom
                mModif.AddDrop(mSelectedCol.Nom)
                AppliquerModifications()
                OuvreDonnees(Fichier)
                RaiseEvent SupprimeVariable(Nom)
                RaiseEvent Modified()
                RaiseEvent Saved()
            End If
        End If

    End Sub
#End Region

#End Region

#Region "Application des modifications"
    ''' <summary>
    ''' Works on a free TEMP copy of the current file and delivers the result to Path, leaving the
    ''' open table unchanged. A value-only queue is applied by AppliqueChangeValeurs, whose returned
    ''' file, if any, is copied to Path. Other queues become a script that opens the copy, for
    ''' example "Tab TEMP._TempModif1 ; Ouvre TEMP._TempModif1 ;", followed by the queued syntax and
    ''' "Fintab ;".
    ''' </summary>
    Public Sub AppliquerModificationsSaveAs(ByVal Path As String)
        Dim TEMP As String = GetFreeFile("TEMP", "_TempModif", ".selrazo")
        RaiseEvent CopieFicSansDecomp(Me.Fichier, TEMP, "")
        Dim F As New System.IO.FileInfo(TEMP)


        Dim S As String
        Dim Tab As New MyTable
        Tab.Fichier = TEMP

        If mModif.IsOnlyChangeValeurs Then
            S = mModif.AppliqueChangeValeurs(Tab)
            If S <> vbNullString Then
                RaiseEvent CopieFicSansDecomp(S, Path, "")
                System.IO.File.Delete(S)
            End If
            Tab.CloseTable()
            System.IO.File.Delete(TEMP)
        Else
            Dim BloctestDeclaration As String = "Tab TEMP." + IO.Path.GetFileNameWithoutExtension(F.Name) + " ;"
            BloctestDeclaration += "  Ouvre TEMP." + IO.Path.GetFileNameWithoutExtension(F.Name) + " ;"
            BloctestDeclaration += mModif.GetSyntaxe
            BloctestDeclaration += "Fintab ;"
            RaiseEvent CompileSilent(BloctestDeclaration, True)
            RaiseEvent CopieFicSansDecomp(TEMP, Path, "")

            System.IO.File.Delete(TEMP)
        End If
    End Sub
    ''' <summary>
    ''' Applique les modifications à la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AppliquerModifications()

        ' Picks one of three routes. A value-only queue is applied directly, and the file it
        ' returns replaces the table. A database table receives a Database block built from the
        ' queue. Any other table is edited by a script on a TEMP copy, which is then copied back
        ' over the table file. The queue is not cleared here, and callers reopen the table for
        ' that.
        Dim S As String
        If mModif.IsOnlyChangeValeurs Then
            S = mModif.AppliqueChangeValeurs(mta)
            If S <> vbNullString Then
                RaiseEvent CopieFicSansDecomp(S, mta.Fichier, "")
                System.IO.File.Delete(S)
            End If
        Else
            If mta.IsDataBaseTable Then
                Dim BloctestDeclaration As String = "Database " + mta.DataBaseTable.DataBase.DatabaseName + " ;"
                BloctestDeclaration += mModif.GetDatabaseSyntaxe(mta.DataBaseTable)
                BloctestDeclaration += "FinDatabase ;"
                RaiseEvent CompileSilent(BloctestDeclaration, True)
            Else
                Dim TEMP As String = GetFreeFile("TEMP", "_TempModif", ".selrazo")
                RaiseEvent CopieFicSansDecomp(Me.Fichier, TEMP, "")
                Dim F As New System.IO.FileInfo(TEMP)
                Dim BloctestDeclaration As String = "Tab TEMP." + IO.Path.GetFileNameWithoutExtension(F.Name) + " ;"
                BloctestDeclaration += "  Ouvre TEMP." + IO.Path.GetFileNameWithoutExtension(F.Name) + " ;"
                BloctestDeclaration += mModif.GetSyntaxe
                BloctestDeclaration += "Fintab ;"
                RaiseEvent CompileSilent(BloctestDeclaration, True)
                RaiseEvent CopieFicSansDecomp(TEMP, mta.Fichier, "")

                System.IO.File.Delete(TEMP)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Annule les modifications en attente
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AnnulerModifications()
        ' Nothing has been written yet, so cancelling only empties the queue and restores each
        ' cell flagged Modified to the text it had before its first edit.
        mModif.Clear()
        For Each C As Colonne In mTabs.mCols
            For Each Cll As Cellule In C.cells
                If Cll.Modified Then
                    Cll.Text = Cll.TextAvantModif
                    Cll.Modified = False
                    Cll.ReDraw()
                End If
            Next
        Next
        ReDrawAll()
    End Sub
#End Region

#Region "Définir une colonne ID / Valeur / Catégorie / Etc ..."
    ''' <summary>
    ''' The column becomes the identifier only if MyFichier.IsIDVar accepts it for this file. msg
    ''' chooses whether failures are shown. Returns true only when the identifier was set.
    ''' </summary>
    Public Function DefinirIdentifiant(ByVal msg As Boolean) As Boolean
        If Not mSelectedCol Is Nothing Then

            If MyFichier.IsIDVar(Me.Fichier, mSelectedCol.Nom) Then
                SetID(mSelectedCol.Nom)
                RaiseEvent ChangeID(mSelectedCol.Nom)
                Return True
            Else
                'Impossible de définir cette variable en tant qu'identifiant
                If msg Then
                    LANGMESSAGES.GetAvertissement("Data.12", "COL", mSelectedCol.Nom)
                End If
            End If


        Else
            If msg Then
                LANGMESSAGES.GetAvertissement("Data.2")
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Marks the selected column as origin identifier and notifies the host. It warns when no
    ''' column is selected.
    ''' </summary>
    Public Sub DefinirIdentifiantORI()

        If Not mSelectedCol Is Nothing Then
            SetIDORI(mSelectedCol.Nom)
            RaiseEvent ChangeIDORI(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub
    ''' <summary>
    ''' Marks the selected column as circle radius and notifies the host. The menu disables this
    ''' command for character variables.
    ''' </summary>
    Public Sub DefinirRayonVar()
        If Not mSelectedCol Is Nothing Then
            SetRayonCercle(mSelectedCol.Nom)
            RaiseEvent ChangeRayonCercleVar(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub
    ''' <summary>
    ''' Marks the selected column as destination identifier and notifies the host.
    ''' </summary>
    Public Sub DefinirIdentifiantDEST()

        If Not mSelectedCol Is Nothing Then
            SetIDDEST(mSelectedCol.Nom)
            RaiseEvent ChangeIDDEST(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub

    ''' <summary>
    ''' Marks the selected column as value column and notifies the host with ChangeValeur.
    ''' </summary>
    Public Sub DefinirValeur()

        If Not mSelectedCol Is Nothing Then
            SetValeur(mSelectedCol.Nom)
            RaiseEvent ChangeValeur(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub

    ''' <summary>
    ''' Marks the column through SetValeur, like DefinirValeur, but notifies the host with
    ''' ChangeCategorie.
    ''' </summary>
    Public Sub DefinirCategorie()
        If Not mSelectedCol Is Nothing Then
            SetValeur(mSelectedCol.Nom)
            RaiseEvent ChangeCategorie(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub


    ''' <summary>
    ''' The distinct-values dialog opens only when the column has at least one distinct value. With
    ''' no selection the command does nothing and shows no warning.
    ''' </summary>
    Public Sub ValeursDistinctes()
        If mSelectedCol Is Nothing Then Return
        Dim myDis As MyDistinctValues
        myDis = New MyDistinctValues(mta, mta.VariablesAttributs.Variable(mSelectedCol.Nom))
        If myDis.NValues > 0 Then
            Dim F As ValeursDistinctDC
            F = New ValeursDistinctDC(Me, mta.VariablesAttributs.Variable(mSelectedCol.Nom), myDis.TableauDonnees)
            F.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Only notifies the host; the diagrams themselves are not handled in this control.
    ''' </summary>
    Public Sub DefinirDiagrammes()
        If Not mSelectedCol Is Nothing Then
            RaiseEvent ChangeDiagrammes(mSelectedCol.Nom)
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub

    Public Sub AfficherEtiquettes()
        If Not mSelectedCol Is Nothing Then
            RaiseEvent SetEtiquettes(mTabs.Variables.Variable(mSelectedCol.Nom))
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub
    ''' <summary>
    ''' The statistics report is requested only for numeric variables, and other types get warning
    ''' Data.3. A column with no matching variable is ignored silently.
    ''' </summary>
    Public Sub CreerRapportStat()
        If Not mSelectedCol Is Nothing Then
            Dim Var As MyVariable
            Var = mTabs.Variables.Variable(mSelectedCol.Nom)
            If Not Var Is Nothing Then
                If MyVariable.IsTypeNumeric(Var.mType) Then


                    RaiseEvent CreerRapportStatistique(mTabs.Variables.Variable(mSelectedCol.Nom))
                Else
                    LANGMESSAGES.GetAvertissement("Data.3")
                End If
            End If
        Else
            LANGMESSAGES.GetAvertissement("Data.2")
        End If
    End Sub


    ''' <summary>
    ''' Ouvre l'utilitaire pour changer les propriétés de la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeProprieteVar()
        If mTabs Is Nothing Then Return
        ' The structure dialog edits a copy, made once pending changes are saved. The table file is
        ' replaced only on OK; the copy is deleted in every case.
        Enregistrer()
        Dim TEMP As String = GetFreeFile("TEMP", "ChangeProprietes", ".selrazo")
        System.IO.File.Copy(Fichier, TEMP, True)
        Dim TM As New MyTable
        TM.Fichier = TEMP
        Dim st As New StructureTable(TM)

        If st.ShowDialog = DialogResult.OK Then
            System.IO.File.Copy(TM.Fichier, Fichier, True)
            System.IO.File.Delete(TM.Fichier)
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()

        Else
            TM.CloseTable()
            System.IO.File.Delete(TEMP)
        End If

    End Sub

#End Region

#Region "Rechercher dans la table"

    ''' <summary>
    ''' Ouvre l'outil de recherche dans la table
    ''' </summary>
    ''' <param name="Appliform"></param>
    ''' <remarks></remarks>
    Public Sub Rechercher(ByVal Appliform As Form)
        ' Opens the search window without blocking, and only when the table has rows.
        If Not mta Is Nothing Then
            If mta.N > 0 Then
                DRech = New Rechercher(Appliform, Me, mta, mta.VariablesAttributs)
                DRech.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recherche toutes les données dont la valeur de la variable recherchée est égale à la valeur
    ''' </summary>
    ''' <param name="Variable"></param>
    ''' <param name="Valeur"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RechercheTout(ByVal Variable As String, ByVal Valeur As String, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Selrazo.Config.Index.MyRowIDArray Implements IDonneesControl.RechercheTout
        ' Returns every row where Variable matches Valeur and scrolls to the first match. The
        ' multiple-result event is raised only for a background table that has an identifier
        ' variable.
        Dim Tab As Selrazo.Config.Index.MyRowIDArray
        Dim Vars As MyVariables
        Vars = mta.VariablesAttributs
        Dim IndVarID As Integer
        IndVarID = -1
        If IsFond Then
            If mTabs.IDVar <> "" Then
                IndVarID = Vars.IndiceVariable(mTabs.IDVar)
            End If
        End If
        Tab = mta.Where(Variable, Valeur, CaseSensitive, Partielle, -1)
        If Tab.Count > 0 Then
            Me.VS.Value = Tab.Item(0)
        End If
        If IsFond And IndVarID > -1 And Tab.Count > 0 Then
            RaiseEvent ResultatRechercheMultiple(Tab)
        End If
        Return Tab
    End Function

    ''' <summary>
    ''' Recherche un élément unique
    ''' </summary>
    ''' <param name="Variable"></param>
    ''' <param name="Valeur"></param>
    ''' <param name="iDeb"></param>
    ''' <param name="VersLeBas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RechercheUnElement(ByVal Variable As String, ByVal Valeur As String, ByVal iDeb As Integer, ByVal VersLeBas As Boolean, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Integer Implements IDonneesControl.RechercheUnElement
        ' Returns the 1-based row of the match and scrolls to it, or -1 when nothing matches in the
        ' chosen direction or the variable is unknown. Row iDeb itself is tested, so searching
        ' again from a found row returns the same row unless the caller moves iDeb.
        Dim Vars As MyVariables
        Dim i, IndVarID As Integer
        Dim j As Integer
        Dim validVersLeBas As Boolean
        Dim Tab As Selrazo.Config.Index.MyRowIDArray
        Dim TabTxt() As String
        Vars = mta.VariablesAttributs
        validVersLeBas = True
        IndVarID = -1
        If IsFond Then

            If mTabs.IDVar <> "" Then
                IndVarID = Vars.IndiceVariable(mTabs.IDVar)
            End If
        End If
        If Vars.VariableExiste(Variable) Then
            i = Vars.IndiceVariable(Variable)
            Dim Var As MyVariable

            Var = Vars.Variable(Variable)
            ' The database route is taken when an SQL equality gives the same result as the row
            ' scan, that is for a numeric variable, or for an exact, case-sensitive match. Other
            ' searches read the rows one by one.
            If mta.IsDataBaseTable And (MyVariable.IsTypeNumeric(Var.mType) Or (Not Partielle And CaseSensitive)) Then
                Dim Clause As String
                Clause = Var.Nom.ToUpper + "="
                If Var.mType = MyVariable.TypeDeVariable.C Then
                    ' Quotes are doubled for SQL, so NOM with L'Isle becomes NOM='L''Isle'. A
                    ' numeric variable with a numeric value is left unquoted, for example
                    ' POP=1200.
                    Clause += "'" + Valeur.Replace("'", "''") + "'"
                ElseIf IsNumeric(Valeur) Then
                    Clause += Valeur
                Else
                    Clause += "'" + Valeur.Replace("'", "''") + "'"
                End If
                Tab = New Selrazo.Config.Index.MyRowIDArray
                Dim LT As MyRowIDArray = mta.DataBaseTable.GetRowIDsFromWhereClause(Clause)
                For j = 0 To LT.Count - 1
                    ' Database row IDs count from 0 and grid rows from 1, so IDs 0 and 4 become
                    ' rows 1 and 5.
                    Tab.Add(LT(j) + 1)
                Next
                ' Upward search returns the last match at or above iDeb, and downward search the
                ' first match at or below it. With matches {1, 5, 9} and iDeb 7, upward gives 5
                ' and downward gives 9.
                If Not VersLeBas Then
                    For k As Integer = Tab.Count - 1 To 0 Step -1
                        If Tab(k) <= iDeb Then
                            Me.VS.Value = Tab(k)
                            If IsFond And IndVarID > -1 Then
                                RaiseEvent ResultatRechercheSimple(Tab(k))
                            End If
                            Return Tab(k)
                        Else
                            Continue For
                        End If
                    Next

                ElseIf VersLeBas = validVersLeBas Then
                    For k As Integer = 0 To Tab.Count - 1
                        If Tab(k) >= iDeb Then
                            Me.VS.Value = Tab(k)
                            If IsFond And IndVarID > -1 Then
                                RaiseEvent ResultatRechercheSimple(Tab(k))
                            End If

                            Return Tab(k)
                        End If
                    Next
                End If
            Else


                ' Row scan: each row is read as text and field i, the position of the searched
                ' variable, is compared. Case-insensitive tests uppercase both sides, and partial
                ' tests look for a substring.
                If Not VersLeBas Then
                    For j = iDeb To 1 Step -1
                        TabTxt = mta.RecupLigneTexte(j)
                        If Not CaseSensitive Then
                            If Not Partielle Then
                                If TabTxt(i).ToUpper = Valeur.ToUpper Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            ElseIf Partielle = validVersLeBas Then
                                If TabTxt(i).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            End If
                        ElseIf CaseSensitive = validVersLeBas Then
                            If Not Partielle Then
                                If TabTxt(i) = Valeur Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            ElseIf Partielle = validVersLeBas Then
                                If TabTxt(i).IndexOf(Valeur) > -1 Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            End If

                        End If

                    Next
                    Return -1

                ElseIf VersLeBas = validVersLeBas Then

                    ' Downward scan from iDeb to the last row, with the same four kinds of
                    ' comparison as the upward scan.
                    For j = iDeb To mta.N
                        TabTxt = mta.RecupLigneTexte(j)
                        If Not CaseSensitive Then
                            If Not Partielle Then
                                If TabTxt(i).ToUpper = Valeur.ToUpper Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            ElseIf Partielle = validVersLeBas Then
                                If TabTxt(i).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If

                                    Return j
                                End If
                            End If
                        ElseIf CaseSensitive = validVersLeBas Then
                            If Not Partielle Then
                                If TabTxt(i) = Valeur Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
                                End If
                            ElseIf Partielle = validVersLeBas Then
                                If TabTxt(i).IndexOf(Valeur) > -1 Then
                                    Me.VS.Value = j
                                    If IsFond And IndVarID > -1 Then
                                        RaiseEvent ResultatRechercheSimple(j)
                                    End If
                                    Return j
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
    ''' Phrase is a condition handed to mta.Where. Unlike RechercheTout, this method does not
    ''' scroll; it only reports the matches by event for a background table with an identifier
    ''' variable.
    ''' </summary>
    Public Function RechercheMultiCriteres(ByVal Phrase As String) As Selrazo.Config.Index.MyRowIDArray Implements IDonneesControl.RechercheMultiCriteres
        Dim Vars As MyVariables
        Dim Tab As Selrazo.Config.Index.MyRowIDArray

        Dim IndVarID As Integer

        Vars = mta.VariablesAttributs
        Dim P As New ClasseParseur
        P.PasseVariables(Vars, mta.EncodeIN)
        P.Phrase = Phrase
        IndVarID = -1
        If IsFond Then
            If mTabs.IDVar <> "" Then
                IndVarID = Vars.IndiceVariable(mTabs.IDVar)
            End If
        End If
        Tab = mta.Where(Phrase, -1)
        If IsFond And IndVarID > -1 And Tab.Count > 0 Then
            RaiseEvent ResultatRechercheMultiple(Tab)
        End If
        Return Tab
    End Function
#End Region

#Region "Supression ou ajout d'une ligne complète"
    ''' <summary>
    ''' Rajoute une ligne complète
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Public Sub InsererLigne(ByVal i As Integer)

        ' Rebuilds the file with row i written twice, so the new row is a copy of row i placed
        ' just after it. For N = 3 and i = 2, the result is rows 1, 2, 2, 3. The new file replaces
        ' the table and is reopened.
        Dim Out As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim T As MyTable
        Dim j, k As Integer
        Dim TabTemp() As String
        T = New MyTable

        T.NouveauFichier = Out
        T.InitTab(mta.VariablesAttributs)

        Dim Vars As MyVariables
        Vars = mta.VariablesAttributs
        ' When both encodings match, rows are copied as raw data. Otherwise each row is decoded to
        ' text and re-encoded through the shared VariablesAttributs, whose current values are
        ' overwritten by each row.
        If mta.EncodeIN.Equals(T.EncodeOUT) Then
            For j = 1 To mta.N
                T.RempliBrut(mta.RecupLigne(j))
                If j = i Then
                    T.RempliBrut(mta.RecupLigne(j))
                End If
            Next
        Else
            For j = 1 To mta.N
                TabTemp = mta.RecupLigneTexte(j)
                Vars.SetValues(TabTemp)

                T.RempliTab(Vars, False)

                If j = i Then

                    T.RempliTab(Vars, False)

                End If
            Next
        End If
        ' The source table is closed before the new file is finished and copied over it.
        mta.CloseTable()
        T.RempliFin()

        RaiseEvent CopieFicSansDecomp(Out, Fichier, "")
        IO.File.Delete(Out)
        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub
    ''' <summary>
    ''' Supprime une ligne complète
    ''' </summary>
    ''' <param name="i"></param>
    ''' <remarks></remarks>
    Public Sub SupprimerLigne(ByVal i As Integer)

        ' Rebuilds the file without row i, so for N = 4 and i = 3 the result is rows 1, 2, 4. It
        ' uses the same raw or re-encoded copy as InsererLigne.
        Dim Out As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim T As MyTable
        Dim j, k As Integer
        Dim TabTemp() As String
        T = New MyTable

        T.NouveauFichier = Out
        T.InitTab(mta.VariablesAttributs)

        Dim Vars As MyVariables
        Vars = mta.VariablesAttributs
        If mta.EncodeIN.Equals(T.EncodeOUT) Then
            For j = 1 To mta.N
                If j <> i Then
                    T.RempliBrut(mta.RecupLigne(j))
                End If

            Next
        Else
            For j = 1 To mta.N
                If j <> i Then
                    TabTemp = mta.RecupLigneTexte(j)
                    Vars.SetValues(TabTemp)

                    T.RempliTab(Vars, False)
                End If
            Next
        End If
        mta.CloseTable()
        T.RempliFin()

        RaiseEvent CopieFicSansDecomp(Out, Fichier, "")
        IO.File.Delete(Out)
        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub
    ''' <summary>
    ''' Skips every row named in A. Several selected cells on the same row still remove that row
    ''' only once.
    ''' </summary>
    Public Sub SupprimerLigne(ByVal A As MyIJArray)

        Dim Out As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim T As MyTable
        Dim j, k As Integer
        Dim TabTemp() As String
        T = New MyTable

        T.NouveauFichier = Out
        T.InitTab(mta.VariablesAttributs)

        Dim Vars As MyVariables
        Vars = mta.VariablesAttributs
        If mta.EncodeIN.Equals(T.EncodeOUT) Then
            For j = 1 To mta.N
                If Not A.ContainsLigne(j) Then
                    T.RempliBrut(mta.RecupLigne(j))
                End If

            Next
        Else
            For j = 1 To mta.N
                If Not A.ContainsLigne(j) Then
                    TabTemp = mta.RecupLigneTexte(j)
                    Vars.SetValues(TabTemp)

                    T.RempliTab(Vars, False)
                End If
            Next
        End If
        mta.CloseTable()
        T.RempliFin()

        RaiseEvent CopieFicSansDecomp(Out, Fichier, "")
        IO.File.Delete(Out)
        OuvreDonnees(Fichier)
        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub
#End Region

#End Region
#Region " Gestion interface utilisateur "
#Region " Redimensionnement et scroll "
    ''' <summary>
    ''' Scrollbars take a 15-pixel strip on the right and bottom, and Pold fills the rest. The
    ''' bottom-right 15 by 15 corner is covered by neither. Redraw errors during a resize are
    ''' swallowed.
    ''' </summary>
    Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim W As Short = 15

        Pold.SetBounds(0, 0, Me.Width - W, Me.Height - W)
        VS.SetBounds(Me.Width - W, 0, W, Me.Height - W)
        HS.SetBounds(0, Me.Height - W, Me.Width - W, W)

        If mTabs Is Nothing Then Return
        Try
            ReDrawAll()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        If IsVSLocked Then Exit Sub
        ' Shows the first visible row with thousands grouping, for example 12345 as "12,345" under
        ' a culture that uses commas.
        Me.Label1.Text = Format(CDbl(VS.Value), "#,##0")
        GestionDuVS()


    End Sub

    Private Sub VS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll

        ' While the thumb is dragged, redraws are suspended and a floating label beside the thumb
        ' shows the target row. T1 hides the label later. EndScroll removes the lock and calls
        ' ValueChanged by hand so the final position is applied once.
        If e.Type = ScrollEventType.ThumbTrack Then
            IsVSLocked = True
            mTick = 0
            T1.Start()
            Dim pt As Point = VS.PointToClient(Control.MousePosition)
            Label1.Font = New Font("Arial", 9, FontStyle.Bold)
            Label1.Left = VS.Left - 80
            Label1.Top = pt.Y
            Label1.Width = 60
            Label1.Text = Format(e.NewValue, "#,##0.00")
            Label1.Visible = True
        ElseIf e.Type = ScrollEventType.EndScroll Then
            IsVSLocked = False
            VS_ValueChanged(sender, Nothing)
        End If
    End Sub
#End Region

#Region " Utilisation de la molette de la souris "
    ''' <summary>
    ''' A negative Delta scrolls down. A turn beyond 500 in either direction, more than four
    ''' standard notches of 120, moves five rows, and smaller turns move one. The bound checks keep
    ''' the value between Minimum and Maximum.
    ''' </summary>
    Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseWheel
        If e.Delta < 0 Then
            If e.Delta < -500 Then
                If VS.Value < VS.Maximum - 4 Then
                    VS.Value += 5

                End If
            Else
                If VS.Value < VS.Maximum Then
                    VS.Value += 1
                End If

            End If
        ElseIf e.Delta > 0 Then
            If e.Delta > 500 Then
                If VS.Value > VS.Minimum + 4 Then VS.Value -= 5
            Else
                If VS.Value > VS.Minimum Then VS.Value -= 1
            End If
        End If
    End Sub
#End Region

#Region " Mise au focus du contrôle "
    ''' <summary>
    ''' Focus moves to the grid so that the wheel and keys reach it, except while TEdit is shown, so
    ''' that an edit in progress keeps its focus.
    ''' </summary>
    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
        If Me.TEdit.Visible Then Exit Sub
        Me.Pold.Focus()
    End Sub
#End Region

#Region " Armement du scroll-bar vertical "
    Private Sub T1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
        mTick += 1
        If mTick >= 200 Then
            Label1.Visible = False
        End If
    End Sub

#End Region

#End Region

#Region " Procedures de gestions des barres de défilement "

    ''' <summary>
    ''' Sends the scroll positions to the views: SelectTableau is given the first visible row, both
    ''' views get it as PremiereLigne, the data columns get HS as their first column, and the frame
    ''' is rebuilt.
    ''' </summary>
    Private Sub GestionDuVS()
        If mTabs Is Nothing Then Return
        If Me.LockGestionVS Then Exit Sub
        mTabs.SelectTableau(VS.Value)
        mTabs.mObs.PremiereLigne = VS.Value
        mTabs.mCols.PremiereLigne = VS.Value
        mTabs.mCols.PremiereColonne = HS.Value


        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Only moves the scrollbar. Any redraw comes from VS.ValueChanged, and only when the value
    ''' actually changes.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
        If mTabs Is Nothing Then Return
        VS.Value = Numligne
    End Sub
    ''' <summary>
    ''' A horizontal scroll changes only which data columns are drawn. Rows stay where they are.
    ''' </summary>
    Private Sub HS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HS.ValueChanged
        If mTabs Is Nothing Then Return
        mTabs.mCols.PremiereColonne = HS.Value

        ReDrawAll()
    End Sub

    Private Sub HS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HS.Scroll
    End Sub
#End Region


    ''' <summary>
    ''' Keeps the click position for the double-click and keyboard handlers, selects the column or
    ''' the cell under it (Ctrl adds the cell to the selection) and opens the menu on a right click.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mPoint = e.Location
        Pold.Focus()
        If mTabs Is Nothing Then Return
        ' The hit test sets IsSelected or SelectedCell on the column under the point, and the loop
        ' below reads those flags.
        mTabs.mCols.IsOnObject(e.X, e.Y)
        ' Without Ctrl each click starts a new selection. Ctrl-clicks add cells, which is what
        ' allows multiple entry.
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
    ''' Hit-tests the row-number column first: a row number opens the line editor. The data columns
    ''' are tested next: a header double-click opens the structure dialog, and a cell double-click
    ''' makes that cell the only selection and opens TEdit on it.
    ''' </summary>
    Private Sub Pold_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.DoubleClick
        If mTabs Is Nothing Then Return
        If IsMultipleSaisie Then
            IsMultipleSaisie = False


        End If
        mTabs.mObs.IsOnObject(mPoint.X, mPoint.Y)
        Dim C As Colonne = mTabs.mObs.Item(0)
        If Not C.SelectedCell Is Nothing Then
            onEditerLigne(C.SelectedCell.NumLigne)
        End If
        mTabs.mCols.IsOnObject(mPoint.X, mPoint.Y)
        TEdit.Visible = False
        For Each Col As Colonne In mTabs.mCols
            If Col.IsSelected Then
                RaiseEvent DoubleClickOnColonne(Col.Nom)
                ChangeProprieteVar()
            ElseIf Not Col.SelectedCell Is Nothing Then
                RaiseEvent DoubleClickOnCell(Col.Nom, Col.SelectedCell.NumLigne)
                mSelectedCol = Col
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(Col.SelectedCell)

                ' Numeric cells are edited on a single line. Other types use a multiline editor,
                ' where Shift+Enter adds a new line.
                If MyVariable.IsTypeNumeric(mSelectedIJCells(0).Cell.Typ) Then
                    TEdit.Multiline = False
                Else
                    TEdit.Multiline = True
                End If
                AfficheTEditOnCell(mSelectedIJCells(0).Cell)


            End If
        Next
    End Sub


#Region "Interface clavier"
    ''' <summary>
    ''' Records Ctrl and Shift. Any other key pressed with several cells selected asks for
    ''' confirmation, then empties those cells and switches to multiple entry, so that following
    ''' characters go to all of them.
    ''' </summary>
    Private Sub Pold_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyDown
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.ControlKey, Keys.RControlKey
                    IsControlPressed = True
                    Exit Sub
                Case Keys.RShiftKey, Keys.ShiftKey
                    IsShiftPressed = True
                    Exit Sub
            End Select
        End If


        If mSelectedIJCells.Count = 0 Then Exit Sub
        ' The last selected cell is the cursor. A cell with no image is not drawn, and keys are
        ' ignored for it.
        Dim Cell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If Cell Is Nothing Then
            Exit Sub
        ElseIf Cell.BMP Is Nothing Then
            Exit Sub
        End If
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    'Haut, Bas , Gauche, Droite
                Case Keys.Delete
                    'Touche supprimer
                Case Else
                    If mSelectedIJCells.Count > 1 Then
                        If LANGMESSAGES.GetOkCancel("Data.4") = DialogResult.OK Then
                            ClearSaisieMultiple()
                            IsMultipleSaisie = True
                        End If
                    End If

            End Select
        End If

    End Sub
    ''' <summary>
    ''' In normal mode, arrows move the cursor: the current cell's unselected image is drawn
    ''' straight on Pold, then the neighbour in the same column (Up and Down) or in the next column
    ''' on the same row (Left and Right) is selected. The view scrolls by one step when that
    ''' neighbour is off screen. Moving past an edge throws, and the error is swallowed, so the
    ''' cursor stays put.
    ''' </summary>
    Private Sub Pold_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyUp

        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.ControlKey, Keys.RControlKey
                    IsControlPressed = False
                    Exit Sub
                Case Keys.RShiftKey, Keys.ShiftKey
                    IsShiftPressed = False
                    Exit Sub
            End Select
        End If

        If mSelectedIJCells.Count = 0 Then Exit Sub

        Dim Cell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If Cell Is Nothing Then
            Exit Sub
        ElseIf Cell.BMP Is Nothing Then
            Exit Sub
        End If
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.Down 'Flèche du bas
                    Cell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    ' The column's first row is synced with the scrollbar before the neighbour is
                    ' looked up, so SelectCell works on the visible window.
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(Cell.BMP, Cell.Rect)
                    g.Dispose()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne + 1))

                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value += 1
                        End If
                    Catch ex As Exception

                    End Try

                    ReDrawAll()

                Case Keys.Up 'Flèche du haut
                    Cell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(Cell.BMP, Cell.Rect)
                    g.Dispose()
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne - 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value -= 1
                        End If
                    Catch ex As Exception

                    End Try

                    ReDrawAll()


                Case Keys.Left 'Touche Gauche
                    Cell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics

                    g.DrawImage(Cell.BMP, Cell.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value -= 1
                        End If
                    Catch ex As Exception

                    End Try

                    ReDrawAll()

                Case Keys.Right ' Touche droite
                    Cell.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics

                    g.DrawImage(Cell.BMP, Cell.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            HS.Value += 1
                        End If
                    Catch ex As Exception

                    End Try

                    ReDrawAll()
                ' After confirmation, Delete queues an empty value for every selected cell.
                Case Keys.Delete
                    'Touche supprimer
                    If LANGMESSAGES.GetOkCancel("Data.5") = DialogResult.OK Then
                        ClearSaisieMultiple()
                    End If

                Case Else
                    If mSelectedIJCells.Count > 1 Then
                        If LANGMESSAGES.GetOkCancel("Data.4") = DialogResult.OK Then
                            ClearSaisieMultiple()
                            IsMultipleSaisie = True
                        End If
                    End If

            End Select
        Else
            ' In multiple entry, Enter ends the mode and keeps the values typed. Escape ends it by
            ' cancelling the whole queue, including edits made before the mode started.
            Select Case e.KeyCode
                Case Keys.Enter
                    IsMultipleSaisie = False

                Case Keys.Escape
                    AnnulerModifications()
                    IsMultipleSaisie = False

            End Select

        End If

    End Sub
#Region "Saisie Multiple"
    ''' <summary>
    ''' Characters from code 32 up are appended, and the text is then written to every selected
    ''' cell. Backspace removes the last character only when more than one remains: "12" becomes
    ''' "1", but "1" stays.
    ''' </summary>
    Private Sub Pold_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Pold.KeyPress
        If Not IsMultipleSaisie Then Exit Sub
        If Asc(e.KeyChar) >= 32 Then
            TextMultiple += e.KeyChar

            GestionSaisieMultiple()
        ElseIf Asc(e.KeyChar) = 8 Then

            'BackSpace
            If TextMultiple.Length > 1 Then
                TextMultiple = TextMultiple.Substring(0, TextMultiple.Length - 1)

                GestionSaisieMultiple()
            End If


        End If

    End Sub


    ''' <summary>
    ''' Queues an empty value for each selected cell. TextAvantModif is recorded only on a cell's
    ''' first edit, so a later cancel returns to the text it had before any edit. Each changed cell
    ''' is patched into mBMP, and the full frame is then rebuilt.
    ''' </summary>
    Private Sub ClearSaisieMultiple()
        TEdit.Text = ""
        TextMultiple = ""
        Dim i As Integer
        For i = 0 To mSelectedIJCells.Count - 1
            Dim Cel As Cellule = mSelectedIJCells(i).Cell
            If mModif.AddChangeValeur(mta, Cel.mCol.Nom, Cel.NumLigne, Cel.Typ, "") Then
                If Not Cel.Modified Then
                    Cel.TextAvantModif = Cel.Text
                End If
                Cel.Modified = True
                Cel.Text = ""
                Cel.ReDraw()
                If Cel.BMP Is Nothing Then Continue For
                Dim g As Graphics = Graphics.FromImage(mBMP)
                g.DrawImage(Cel.BMP, Cel.Rect)
                g.Dispose()
            End If

        Next
        ReDrawAll()
    End Sub
    ''' <summary>
    ''' Numeric cells take the text with dots turned to commas, so "1.5" becomes "1,5". If the
    ''' result is not numeric, the cell gets ",". Other cells take the text as typed. TextAvantModif
    ''' is not set here because the mode always starts with ClearSaisieMultiple, which records it.
    ''' </summary>
    Private Sub GestionSaisieMultiple()
        Dim i As Integer
        For i = 0 To mSelectedIJCells.Count - 1
            Dim Cel As Cellule = mSelectedIJCells(i).Cell
            If MyVariable.IsTypeNumeric(Cel.Typ) Then
                ' TextMultiple itself is rewritten, so the dot-to-comma change also carries into
                ' later keystrokes and into non-numeric cells later in the loop.
                TextMultiple = TextMultiple.Replace(".", ",")
                If IsNumeric(TextMultiple) Then
                    If mModif.AddChangeValeur(mta, Cel.mCol.Nom, Cel.NumLigne, Cel.Typ, TextMultiple) Then
                        Cel.Text = TextMultiple
                    End If
                Else
                    If mModif.AddChangeValeur(mta, Cel.mCol.Nom, Cel.NumLigne, Cel.Typ, ",") Then
                        Cel.Text = ","
                    End If
                End If
            Else
                If mModif.AddChangeValeur(mta, Cel.mCol.Nom, Cel.NumLigne, Cel.Typ, TextMultiple) Then
                    Cel.Text = TextMultiple
                End If
            End If
            Cel.ReDraw()
            If Cel.BMP Is Nothing Then Continue For
            Dim g As Graphics = Graphics.FromImage(mBMP)
            g.DrawImage(Cel.BMP, Cel.Rect)
            g.Dispose()

        Next
        ReDrawAll()
    End Sub

#End Region
#End Region

#Region "Evènements sur le TextEdit"

    Private Sub TEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyDown

        Select Case e.KeyCode
            Case Keys.RShiftKey, Keys.ShiftKey
                IsTEditShiftPressed = True

            ' Arrows may leave the editor only when the whole text is selected at key-down. With a
            ' partial selection they move the caret inside the text instead.
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                'Haut, Bas , Gauche, Droite
                If TEdit.SelectionLength = TEdit.Text.Length Then
                    IsOKChangeCellTedit = True
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Arrow moves out of TEdit do not commit its text; only Enter does. Each move restores the old
    ''' cell's plain image, selects the neighbour, scrolls if needed, and reopens the editor on the
    ''' new cell.
    ''' </summary>
    Private Sub TEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyUp
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim Cell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If Cell Is Nothing Then
            Exit Sub
        ElseIf Cell.BMP Is Nothing Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.RShiftKey, Keys.ShiftKey
                IsTEditShiftPressed = False


            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                'Haut, Bas , Gauche, Droite
                If IsOKChangeCellTedit Then
                    If e.KeyCode = Keys.Down Then
                        Cell.Selected = False
                        Dim g As Graphics = Pold.CreateGraphics
                        mTabs.mCols.PremiereLigne = VS.Value
                        g.DrawImage(Cell.BMP, Cell.Rect)
                        g.Dispose()
                        ReDrawAll()
                        Try
                            mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne + 1))
                            If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                                VS.Value += 1
                            End If
                            AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                        Catch ex As Exception

                        End Try
                    ElseIf e.KeyCode = Keys.Up Then
                        Cell.Selected = False
                        Dim g As Graphics = Pold.CreateGraphics
                        mTabs.mCols.PremiereLigne = VS.Value
                        g.DrawImage(Cell.BMP, Cell.Rect)
                        g.Dispose()
                        ReDrawAll()
                        Try
                            mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne - 1))
                            If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                                VS.Value -= 1
                            End If
                            AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                        Catch ex As Exception

                        End Try
                    ElseIf e.KeyCode = Keys.Left Then
                        Cell.Selected = False
                        Dim g As Graphics = Pold.CreateGraphics

                        g.DrawImage(Cell.BMP, Cell.Rect)
                        g.Dispose()
                        ReDrawAll()
                        Try
                            mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                            mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne))
                            If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                                HS.Value -= 1
                            End If
                            AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                        Catch ex As Exception

                        End Try
                    ElseIf e.KeyCode = Keys.Right Then
                        Cell.Selected = False
                        Dim g As Graphics = Pold.CreateGraphics

                        g.DrawImage(Cell.BMP, Cell.Rect)
                        g.Dispose()
                        ReDrawAll()
                        Try
                            mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                            mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne))
                            If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                                HS.Value += 1
                            End If
                            AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                        Catch ex As Exception

                        End Try
                    End If
                End If

        End Select
        IsOKChangeCellTedit = False

    End Sub
    ''' <summary>
    ''' Enter commits and moves down one row, and Escape hides the editor without saving. Unchanged
    ''' text just moves down. Dates must parse as a date or as a number, and numbers must be numeric
    ''' once dots become commas. Failed checks and rejected modifications show a warning and keep
    ''' the editor on the cell.
    ''' </summary>
    Private Sub TEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TEdit.KeyPress

        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim Cell As Cellule = mSelectedIJCells(mSelectedIJCells.Count - 1).Cell
        If Cell Is Nothing Then
            Exit Sub
        End If
        If Not TEdit.Visible Then Exit Sub
        Select Case e.KeyChar
            Case Chr(13)
                ' With Shift held, Enter is not marked handled, so a multiline editor receives it
                ' as a new line.
                If IsTEditShiftPressed Then Exit Sub
                Me.IsTEditShiftPressed = False
                e.Handled = True

                If Cell.Text = TEdit.Text Then
                    Try
                        mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne + 1))
                        If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                            VS.Value += 1
                        End If
                        AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                    Pold.Invalidate()
                    Me.Invalidate()
                    Exit Sub
                End If
                If MyVariable.IsTypeDate(Cell.Typ) Then
                    If Not IsDate(TEdit.Text) Then
                        Dim T As String
                        T = TEdit.Text.Replace(".", ",")
                        If Not IsNumeric(T) Then

                            'Valeur de date invalide
                            LANGMESSAGES.GetAvertissement("Data.6")
                            Exit Sub
                        End If
                    End If
                ElseIf MyVariable.IsTypeNumeric(Cell.Typ) Then
                    Dim T As String
                    T = TEdit.Text.Replace(".", ",")
                    If Not IsNumeric(T) Then
                        'Valeur numérique invalide
                        LANGMESSAGES.GetAvertissement("Data.7")
                        Exit Sub
                    End If
                End If
                If Not mModif.AddChangeValeur(mta, mSelectedCol.Nom, Cell.NumLigne, Cell.Typ, TEdit.Text) Then
                    'Impossible de changer la valeur
                    LANGMESSAGES.GetAvertissement("Data.8")
                    Exit Sub
                End If

                If Not Cell.Modified Then
                    Cell.TextAvantModif = Cell.Text
                End If

                If MyVariable.IsTypeDate(Cell.Typ) Then

                    Dim D As Date
                    If Not IsDate(TEdit.Text) Then
                        Cell.Text = TEdit.Text.Replace(".", ",")
                    Else
                        D = Date.Parse(TEdit.Text)

                        ' A parsed date is stored as its OLE Automation serial number in text
                        ' form, and a numeric entry in a date cell is kept as a number with a
                        ' comma decimal.
                        Cell.Text = D.ToOADate.ToString
                    End If

                ElseIf MyVariable.IsTypeNumeric(Cell.Typ) Then
                    Cell.Text = TEdit.Text.Replace(".", ",")
                Else
                    ' Character values are cut to the variable's length, so with length 5
                    ' "Marseille" is stored as "Marse".
                    If TEdit.Text.Length > Cell.Longueur Then
                        Cell.Text = TEdit.Text.Substring(0, Cell.Longueur)
                    Else
                        Cell.Text = TEdit.Text
                    End If

                End If
                Cell.Modified = True
                Cell.Selected = False
                Cell.ReDraw()
                ' Only this cell's new image is drawn into mBMP; the selection overlay is redrawn
                ' by the Invalidate calls below.
                If Not Cell.BMP Is Nothing Then
                    Dim g As Graphics = Graphics.FromImage(mBMP)
                    g.DrawImage(Cell.BMP, Cell.Rect)
                    g.Dispose()
                End If
                'Avancer à la ligne suivante
                Try
                    mSelectedIJCells(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cell.NumLigne + 1))
                    If Not mSelectedIJCells(mSelectedIJCells.Count - 1).Cell.IsDrawable Then
                        VS.Value += 1
                    End If
                    AfficheTEditOnCell(mSelectedIJCells(mSelectedIJCells.Count - 1).Cell)
                Catch ex As Exception

                End Try

                Pold.Invalidate()
                Me.Invalidate()
                RaiseEvent Modified()
            Case Chr(27)
                'Annuler le changement ...
                TEdit.Visible = False
        End Select

    End Sub
    ''' <summary>
    ''' Places TEdit over the cell, trimmed at the control's right edge. For example, a cell at Left
    ''' 300 and Width 120 in a control 380 wide gets an editor 80 wide. Date cells show their
    ''' formatted text when there is one. Selecting all lets typing replace the value and lets the
    ''' first arrow key leave the cell.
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

        TEdit.SelectAll()
        ' For a background table, the rows of the selected cells are reported to the host each
        ' time the editor moves.
        If Me.IsFond Then

            Dim LN As MyRowIDArray = Me.mSelectedIJCells.GetSelectedNumlignes
            RaiseEvent SelectedCellules(mSelectedCol.Nom, LN)
        End If

        TEdit.Visible = True
        TEdit.Focus()
    End Sub
#End Region

#Region "Evènements"
    ''' <summary>
    ''' Evènement déclenché quand il y a modification
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub onModified()
        ' Lets outside code raise Modified and Saved through this control.
        RaiseEvent Modified()
    End Sub
    ''' <summary>
    ''' Evènement déclenché quand il y a sauvegarde
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub onSaved()
        RaiseEvent Saved()
    End Sub

#End Region

#Region "Interface pour les fenêtres"

    ''' <summary>
    ''' Shadows the base VerticalScroll so the interface exposes the VS bar itself, which drives the
    ''' first visible row.
    ''' </summary>
    Public Shadows Property VerticalScroll() As VScrollBar Implements IDonneesControl.VerticalScroll
        Get
            Return Me.VS
        End Get
        Set(ByVal value As VScrollBar)
            Me.VS = value
        End Set
    End Property
    Public ReadOnly Property IsFondDeCarte() As Boolean Implements IDonneesControl.IsFondDeCarte
        Get
            Return Me.IsFond
        End Get
    End Property


#End Region

End Class
