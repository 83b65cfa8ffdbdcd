' Shows a table as an editable grid and keeps the table's file in step with the edits made in it.
' OuvreDonnees loads a path into mta and builds mTabs, the observation column plus the data
' columns, from it. ReDrawAll paints the whole grid into the off-screen bitmap mBMP, and P_Paint
' copies that bitmap onto Pold and draws the selection on top. Cell edits, added or dropped
' variables and role changes are queued in mModif, and AppliquerModifications writes them either
' directly or through a script raised with CompileSilent; the file is then reopened, which clears
' the queue. Context-menu handlers choose their action by menu item index, so ContexteMenu must
' add items in the order the Select Case blocks expect. The selection state (mSelectedCol,
' mSelectedIJCells) and the flags IsOperationEnCours and IsMultipleSaisie are shared by the mouse,
' keyboard and menu handlers.
Imports SELRAZO.Parseur
Imports SELRAZO.Data.Database.Index

Partial Public Class DonneeControl
    Inherits UserControl
    Implements IDonneesControl

    ''' <summary>
    ''' Builds the control and attaches P_MouseDown to Pold.MouseDown with AddHandler, once for each
    ''' instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' ResizeRedraw makes every size change repaint the control, and the double-buffer and
        ' user-paint styles route painting through an off-screen buffer.
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.DoubleBuffer _
         Or ControlStyles.OptimizedDoubleBuffer _
         Or ControlStyles.UserPaint _
         Or ControlStyles.AllPaintingInWmPaint, True)
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        AddHandler Pold.MouseDown, AddressOf P_MouseDown
    End Sub

    Private Sub DonneeControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

#Region "Evènements et delegates"

#End Region

#Region "Variables Privées"


#End Region


#Region "PROPRIETES DES DONNEES"

    ''' <summary>
    ''' Rebuilds the full path from the parts that PathEtFile split, e.g. "C:\a" &amp; "\" &amp;
    ''' "b.selrazo" gives "C:\a\b.selrazo". After Close both parts are "", so the result is the
    ''' separator alone.
    ''' </summary>
    Public Function Fichier() As String
        Return mLib & "\" & mFile
    End Function

    ''' <summary>
    ''' True as soon as mModif holds at least one queued change. The change may be a cell value, a
    ''' declaration, a drop or a syntax entry.
    ''' </summary>
    Public ReadOnly Property HasChanges() As Boolean
        Get
            If mModif.Count > 0 Then Return True
            Return False
        End Get
    End Property

#End Region


#Region "Gestion des objets graphiques"

    ''' <summary>
    ''' Reloads the grid from Path. IsInLoad is True for the whole load, and any error while the
    ''' previous grid is released is ignored so that loading still goes ahead.
    ''' </summary>
    Public Sub OuvreDonnees(ByVal Path As String)

        IsInLoad = True
        ' Queued edits are discarded here, so callers that want to keep them call
        ' AppliquerModifications first, as Enregistrer, AjouteVar and SupprimeVar do.
        mModif.Clear()

        Try

            If mBMP IsNot Nothing Then mBMP.Dispose()
            mBMP = Nothing

            ' The selected column and cells belong to the old grid, so they are dropped before it
            ' is released.
            mSelectedCol = Nothing
            mSelectedIJCells.Clear()

            If mTabs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mCols.Dispose()
            End If
            mTabs = Nothing

        Catch ex As Exception

        End Try

        ' Splits the path into mLib and mFile so that Fichier() can rebuild it for later saves and
        ' reopens.
        PathEtFile(Path)
        ' Everything that follows reads N, P and VariablesAttributs from mta after this
        ' assignment.
        mta.Fichier = Path

        If Not mta.VariablesAttributs Is Nothing Then

            ' A grid is built only when the table has rows or variables. Otherwise mTabs stays
            ' Nothing and P_Paint draws the empty-table message.
            If mta.N > 0 Or mta.VariablesAttributs.Count > 0 Then
                mTabs = New Tableaux(mta, Pold)

                ' With LargeChange 10, the highest value the user can reach by dragging is Maximum
                ' - LargeChange + 1, which is mta.N. For example, mta.N = 250 gives Maximum 259
                ' and a top value of 259 - 10 + 1 = 250. Rows are numbered from 1, so Value starts
                ' at 1.
                VS.Maximum = mta.N + 9
                VS.LargeChange = 10
                VS.Value = 1

                HS.Maximum = mta.P
                HS.Value = 1

                ' ReDrawAll reads mTabs.mCols and draws columns, so it is skipped when the table
                ' has no columns.
                If mTabs.mCols.Count > 0 Then ReDrawAll()

                Pold.Invalidate()

            End If

        End If

        ' Open is raised on every call, including when no grid could be built.
        RaiseEvent Open()
        IsInLoad = False

    End Sub

    Private Sub PathEtFile(ByVal Chemin As String)
        Dim pod As String
        ' Splits at the last backslash: "C:\a\b.selrazo" gives mLib "C:\a" and mFile "b.selrazo". The path
        ' must contain a backslash.
        pod = Chemin.LastIndexOf("\")
        mFile = Chemin.Substring(pod + 1)
        mLib = Chemin.Substring(0, pod)
    End Sub

    Public Sub Close()
        Try
            ' If any step fails, the remaining steps are skipped by the empty Catch. When mTabs or
            ' mBMP is Nothing, its release is skipped and the other steps still run.
            If mTabs IsNot Nothing Then
                mTabs.mObs.Dispose()
                mTabs.mObs.Clear()

                mTabs.mCols.Dispose()
                mTabs.mCols.Clear()
                mTabs = Nothing
            End If

            If mBMP IsNot Nothing Then mBMP.Dispose()

            If mta IsNot Nothing Then mta.CloseTable()

            ' Fichier() returns only "\" from here on, until OuvreDonnees sets the parts again.
            mFile = ""
            mLib = ""

            Pold.Invalidate()

        Catch ex As Exception
        End Try
    End Sub

#Region "Couper-coller"

    ''' <summary>
    ''' Builds tab-separated text: one header line of column names, then rows MinL to MaxL of the
    ''' selected tab. Each value is followed by a tab and each line by CRLF. For example, columns A
    ''' and B with row 3 holding 1 and 2 give "A&lt;tab&gt;B&lt;tab&gt;", CRLF,
    ''' "1&lt;tab&gt;2&lt;tab&gt;", CRLF.
    ''' </summary>
    Public Sub CopierDansLePressePapier()
        Dim CP As String

        If mTabs Is Nothing Then Exit Sub
        If mTabs.mCols Is Nothing Then Exit Sub

        For Each col As Colonne In mTabs.mCols
            CP &= col.Nom & vbTab
        Next
        CP &= vbCrLf
        For i = mTabs.SelectedTab.MinL To mTabs.SelectedTab.MaxL
            For Each col As Colonne In mTabs.mCols
                ' If reading a cell fails, the rest of that row is skipped, but the row still gets
                ' its closing CRLF.
                Try
                    CP &= col.cells(i).Text & vbTab
                Catch ex As Exception
                    Exit For
                End Try
            Next
            CP &= vbCrLf
        Next

        ' Passing True asks the clipboard to keep the text after the application exits.
        Clipboard.SetDataObject(CP, True)

    End Sub

    ''' <summary>
    ''' Turns clipboard text, for example a range copied from a spreadsheet, into a "Proc
    ''' CreationTable" script. The script is compiled through CompileSilent, and the table it
    ''' creates in the TEMP library is then opened.
    ''' </summary>
    Public Sub CollerDuPressePapier()
        Dim delimiterChars() As Char = {" ", vbTab, vbLf}
        Dim DataCP As Object = Clipboard.GetDataObject.GetData("System.String", True)
        If DataCP Is Nothing Then Exit Sub
        Dim CP As String = DataCP.ToString
        ' The generated script ends each statement with ";", so semicolons in the pasted data
        ' become spaces; every "%" becomes "µ".
        CP = CP.Replace("%", "µ").Replace(";", " ")
        ' Lines are split on CR. C(0) is the header line, and later lines may still begin with the
        ' LF of a CRLF pair, which is removed further down.
        Dim C() As String = CP.Split(vbCr)
        ' Header names are split on space as well as tab and LF, so a header such as "Code postal"
        ' yields two variable names.
        Dim Ci() As String = C(0).Split(delimiterChars)
        Dim i As Short
        Dim S As String

        S = "Proc CreationTable ;" & vbCrLf
        S &= "  Nom ImportCopierColler ;" & vbCrLf
        S &= "  Lib TEMP ;" & vbCrLf
        ' Values in the Tableau block are joined with "§", the separator declared here, so spaces
        ' inside values survive.
        S &= "  SeparateurVar § ;" & vbCrLf
        S &= "  ListeVars "

        For i = 0 To Ci.Length - 1
            ' Variable names are uppercased and any CR or LF left over is removed.
            S &= Ci(i).ToUpper.Replace(vbLf, "").Replace(vbCr, "") & " "
        Next
        S &= ";" & vbCrLf

        S &= "  Tableau ;" & vbCrLf
        Dim T(), Tc(), Ty() As String
        Dim j, k, v As Integer
        ' With only a header line, no types are inferred, Ty stays Nothing and the Tableau block
        ' is empty.
        If C.Length > 1 Then
            For j = 1 To C.Length - 1
                Tc = C(j).Replace(vbLf, "").Split(vbTab)
                ' Runs over every non-empty data row. The first call sizes Ty from that row and fills it
                ' with "N". After that, one non-numeric value turns a column into "C" for good,
                ' because a "C" is never reset.
                If C(j).Replace(vbLf, "").Replace(vbCr, "") <> "" Then GetTypeFromTab(Tc, Ty)
            Next
            ' Second pass: each non-empty row is written with its values joined by "§". In columns
            ' typed "N", spaces are removed, so "1 234" becomes "1234".
            For k = 1 To C.Length - 1
                If C(k).Replace(vbLf, "").Replace(vbCr, "") <> "" Then
                    T = C(k).Replace(vbLf, "").Replace(vbCr, "").Split(vbTab)
                    For v = 0 To T.Length - 1
                        If Ty(v) = "N" Then T(v) = T(v).Replace(" ", "")
                        S &= T(v) & "§"
                    Next
                    S = S.Substring(0, S.Length - 2) & " ;" & vbCrLf
                End If
            Next
        End If

        S &= "  FinTableau ;" & vbCrLf
        S &= "  ListeTypes "
        ' Ty is Nothing when no data row was non-empty, and then ListeTypes is written with no
        ' types.
        If Not Ty Is Nothing Then
            For i = 0 To Ty.Length - 1
                S &= Ty(i) & " "
            Next
        End If
        S &= ";" & vbCrLf
        S &= "FinProc ;" & vbCrLf

        Try
            ' Any error while compiling or opening is ignored, so a failed paste leaves the
            ' currently open table on screen.
            RaiseEvent CompileSilent(S, True)
            ' Opens the file the script is expected to produce from "Nom ImportCopierColler" and
            ' "Lib TEMP".
            OuvreDonnees(SELRAZO.Config.CONFIG.GENERAL.Libs("TEMP") & "\ImportCopierColler.SELRAZO")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>Procédure permettant de déterminer le type (N ou C) de chaque colonne d'un tableau</summary>
    ''' <param name="T">Tableau qui va être analysé</param>
    ''' <param name="Typ">Tableau de type qui sera recherché par la fonction</param>
    Private Sub GetTypeFromTab(ByVal T() As String, ByRef Typ() As String)
        ' Typ is passed ByRef, so the array sized on the first call is kept by the caller and
        ' reused for every later row.
        Dim i As Integer
        If Typ Is Nothing Then
            ReDim Typ(0 To T.Length - 1)
            For i = 0 To Typ.Length - 1
                Typ(i) = "N"
            Next
        End If

        'On boucle tout le tableau et dès qu'il y a 1 caractère alphabétique, la colonne est de type C
        For i = 0 To T.Length - 1
            ' A column stays "N" only while each value seen so far passes IsNumeric, which follows
            ' the current culture. For example, rows ("12","abc") and then ("5","7") leave Typ as
            ' N, C, because the "C" from the first row is never reset.
            If IsNumeric(T(i)) And Not Typ(i) = "C" Then
                Typ(i) = "N"
            Else
                Typ(i) = "C"
            End If
        Next

    End Sub

#End Region

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Exposes mta, the table object loaded by OuvreDonnees.
    ''' </summary>
    ReadOnly Property Table() As MyTable
        Get
            Return mta
        End Get
    End Property

    ''' <summary>
    ''' Zero-based position of the first column flagged IsID. For example, an identifier in the
    ''' third column gives 2. The result is -1 when no grid is loaded, when the table is not IsFond,
    ''' or when no column is flagged.
    ''' </summary>
    ReadOnly Property IDIndex() As Integer
        Get
            If Not mTabs Is Nothing Then
                If IsFond Then
                    For i = 0 To mTabs.mCols.Count - 1
                        If mTabs.mCols.Item(i).IsID Then Return i
                    Next
                End If
            End If
            Return -1
        End Get
    End Property

#End Region

#Region "Gestion des évènements"

    ''' <summary>
    ''' Reapplies parameters to the observation column first, because the data columns' OffSet is
    ''' taken from its width. With an observation column 60 wide, the data columns start at x = 60.
    ''' The header height is then copied back so that both header rows line up.
    ''' </summary>
    Public Sub ChangePropriete()
        mTabs.mObs.PassageParametresAuxColonnes()
        mTabs.mObs.InitLargeurCellules()

        mTabs.mObs.IsObservation = True
        mTabs.mCols.OffSet = CShort(mTabs.mObs.Item(0).Width)
        mTabs.mCols.PassageParametresAuxColonnes()
        mTabs.mCols.InitLargeurCellules()
        mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)

        ReDrawAll()

    End Sub

    ''' <summary>
    ''' Copies the column's Forma to each of its cells before redrawing, so the cells pick up a
    ''' changed column format.
    ''' </summary>
    Private Sub ReDrawCol(ByVal C As Colonne)
        For Each ce As Cellule In C.cells
            ce.Forma = C.Forma
            ce.ReDraw()
        Next
        ReDrawAll()
    End Sub

    Private Sub ReDrawColonnes()
        For Each C As Colonne In mTabs.mCols
            For Each ce As Cellule In C.cells
                ce.Forma = C.Forma
                ce.ReDraw()
            Next
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Rebuilds mBMP at the control's size. It draws the configured vertical gradient, then the
    ''' observation column and its cells from PremiereLigne, then each data column's header and
    ''' cells. The old bitmap is disposed first. mTabs must already be set, which the callers check.
    ''' </summary>
    Private Sub ReDrawAll()
        ' A control with zero width or height, for example while minimized, keeps its previous
        ' bitmap because Bitmap cannot be created with a zero size.
        If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
            If Not mBMP Is Nothing Then mBMP.Dispose()

            ' The observation column takes the header and row heights of the data columns so that
            ' its rows line up with theirs.
            mTabs.mObs.IsObservation = True
            mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
            mTabs.mObs.SetHauteurLignes(mTabs.mCols.mHeightLignes)

            mBMP = New Bitmap(Me.Width, Me.Height)
            Dim g As Graphics = Graphics.FromImage(mBMP)
            Dim C1, C2 As Color
            C1 = SELRAZO.Config.CONFIG.GENERAL.ToolWindowsC1
            C2 = SELRAZO.Config.CONFIG.GENERAL.ToolWindowsC2
            Dim r As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim b As New Drawing2D.LinearGradientBrush(r, C1, C2, Drawing2D.LinearGradientMode.Vertical)

            g.FillRectangle(b, r)
            b.Dispose()
            mTabs.mObs.Item(0).Draw(g)
            mTabs.mObs.Item(0).cells.Draw(g, mTabs.mObs.PremiereLigne)
            For Each C As Colonne In mTabs.mCols
                C.ReDraw()
                C.Draw(g)
                C.cells.Draw(g, mTabs.mCols.PremiereLigne)
            Next
            g.Dispose()
        End If
        ' Invalidation runs even when nothing was rebuilt, so Pold still repaints from the
        ' existing bitmap.
        Pold.Invalidate()
    End Sub

    Private Sub DrawVide(ByVal g As Graphics)
        Dim message As String = "Aucune donnée n'est disponible" & vbCrLf & _
                      "Chargez une table Cynorel valide"
        g.DrawString(message, Me.Font, Brushes.Black, 0, 0)
    End Sub

    ''' <summary>
    ''' Paints the cached bitmap and then draws the selection straight onto the screen. The
    ''' selection is never part of mBMP, so it can change without a full rebuild.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint

        If mTabs Is Nothing Then

            DrawVide(e.Graphics)
            Exit Sub

        End If

        ' Any drawing error is swallowed so that painting never throws out of the Paint event.
        If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
            If mBMP Is Nothing Then Exit Sub
            Try
                e.Graphics.DrawImage(mBMP, 0, 0)
                DessinObjetTemporaire(e.Graphics)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The grid surface is Pold, so painting the control itself only asks Pold to repaint.
    ''' </summary>
    Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Pold.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the selection overlay: the selected column's visible cells and header, then each
    ''' selected cell. When exactly one cell is selected, its whole row is also highlighted across
    ''' all columns and in the observation column.
    ''' </summary>
    Private Sub DessinObjetTemporaire(ByVal g As Graphics)
        If Not mSelectedCol Is Nothing Then
            If mSelectedCol.IsDrawable Then
                Dim Cell As Cellule
                Dim i As Integer
                For i = 0 To mSelectedCol.cells.Count - 1
                    ' Cells are addressed from DebutPlage, the first row of the visible range, so
                    ' i = 0 is the top visible row.
                    Cell = mSelectedCol.cells.Item(mSelectedCol.cells.DebutPlage + i)
                    If Not Cell Is Nothing Then
                        If Cell.IsDrawable Then Cell.DrawSelectedColonne(g)
                    End If
                Next
                mSelectedCol.DrawSelected(g)

                Dim j As Integer
                Dim aIJ As MyIJ

                For j = 0 To mSelectedIJCells.Count - 1

                    aIJ = mSelectedIJCells.Item(j)

                    ' Only selected cells at or below the first visible row are drawn.
                    If aIJ.I >= mSelectedCol.cells.DebutPlage Then
                        If mSelectedIJCells.Count = 1 Then
                            'on affiche le select de la ligne
                            Dim nCol As Colonne
                            Dim nCel As Cellule
                            For Each nCol In mTabs.mCols
                                nCel = nCol.cells.Item(aIJ.I)
                                nCel.DrawSelectedLigne(g)
                            Next
                        End If

                        aIJ.Cell.DrawSelected(g)

                        'on affiche le select des observations
                        If mSelectedIJCells.Count = 1 Then
                            Dim cellObs As Cellule
                            cellObs = mTabs.mObs.Item(0).cells(aIJ.I)
                            cellObs.DrawSelectedLigne(g)
                        End If

                    End If


                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Contract for a grid element that can hit-test a point given as Short coordinates and draw
    ''' itself onto a Graphics.
    ''' </summary>
    Private Interface IGrille

        Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean

        Sub Draw(ByVal g As Graphics)

    End Interface

    ''' <summary>
    ''' Makes the column named Nom the only one flagged IsID and records it in mTabs.IDVar. A name
    ''' that matches no column clears every flag but leaves IDVar as it was.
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
    ''' Same exclusive pattern as SetID, for the circle-radius flag and mTabs.RayonCercleVar.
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
    ''' Same exclusive pattern as SetID, for the origin-identifier flag and mTabs.IDORIVar.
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
    ''' Same exclusive pattern as SetID, for the destination-identifier flag and mTabs.IDDESTVar.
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
    ''' Same exclusive pattern as SetID, for the value flag and mTabs.ValeurVar. DefinirCategorie
    ''' also uses it.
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

    ''' <summary>
    ''' Rebuilds Pold's context menu on every call. MenuDonnees_Click reads positions 0 Enregistrer,
    ''' 1 Annuler, 2 Enregistrer sous, 3 Excel, 5 Tri, 6 Rechercher, 7 table properties, 8 line
    ''' editor and 9 add variable. Position 4 is a separator and 10 is the variable entry.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim CM As New ContextMenu
        Dim handlerD As New EventHandler(AddressOf Me.MenuDonnees_Click)
        Dim handlerV As New EventHandler(AddressOf Me.MenuVariable_Click)
        Dim handlerC As New EventHandler(AddressOf Me.MenuOutils_Click)

        'menu de la table
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Enregistrer", "TableAttributsSave", handlerD, Shortcut.None))
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Titre, "Annuler les modifications", handlerD, Shortcut.None))
        ' Save and Cancel are enabled only when edits are queued. "Enregistrer sous" stays enabled
        ' because it can also copy an unchanged file.
        If Not HasChanges Then
            CM.MenuItems.Item(0).Enabled = False
            CM.MenuItems.Item(1).Enabled = False
        End If
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Enregistrer sous ...", "TableAttributsSave", handlerD, Shortcut.None))

        'insertion du menu "exporter sous excel"
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Exporter vers Excel...", "TableAttributsExcel", handlerD, Shortcut.None))

        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Trier le fond de carte ...", "Tri", handlerD, Shortcut.None))
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Rechercher ...", "TableAttributsRechercher", handlerD, Shortcut.None))
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Changer les propriétés de la table", "TableAttributsProprietes", handlerD, Shortcut.None))
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Editeur de ligne", "TableAttributsLigne", handlerD, Shortcut.None))

        'menu pour ajouter une variable dans le tableau
        CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ajouter une variable", "TableAttributsColonne", handlerD, Shortcut.None))

        'menu de la variable
        If mSelectedCol Is Nothing Then
            ' With no selected column, a disabled placeholder still fills position 10, so the
            ' later positions 11 to 15 do not shift.
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Variable sélectionnée", "VariableAnalyse", handlerD, Shortcut.None))
            CM.MenuItems.Item(CM.MenuItems.Count - 1).Enabled = False
        Else
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Titre, "Variable " & mSelectedCol.Nom, handlerD, Shortcut.None))

            If IsFond Then
                ' The submenu's positions must match MenuVariable_Click: 0 properties, 1 delete, 2
                ' separator, 3 identifier, 4 category, 5 value, 6 diagrams, 7 labels, 8
                ' statistics, 9 distinct values, and 10 and 11 for the type-specific entries.
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Changer les propriétés ...", "TableAttributsProprietes", handlerV, Shortcut.None))
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer", "Supprimer", handlerV, Shortcut.None))
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme identifiant", "Identifiants", handlerV, Shortcut.None))

                Dim Var As MyVariable = mTabs.Variables.Variable(mSelectedCol.Nom)
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Analyse sur variable discrète", "Caractere", handlerV, Shortcut.None))
                ' Both branches add exactly four items at positions 5 to 8, so "Valeurs
                ' distinctes" stays at 9. For character variables, the diagram and statistics
                ' entries are disabled.
                If Var.mType = Parseur.MyVariable.TypeDeVariable.V_Caractere Then
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme variable d'analyse", "VariableAnalyse", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Afficher / masquer les diagrammes", "Histogramme", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Item(CM.MenuItems(10).MenuItems.Count - 1).Enabled = False
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Afficher les étiquettes", "Etiquettes", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Créer un rapport statistique", "Sigma", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Item(CM.MenuItems(10).MenuItems.Count - 1).Enabled = False
                Else
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Discrétiser en classes", "VariableAnalyse", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Afficher / masquer les diagrammes", "Histogramme", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Afficher les étiquettes", "Etiquettes", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Créer un rapport statistique", "Sigma", handlerV, Shortcut.None))
                End If

                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Valeurs distinctes", "", handlerV, Shortcut.None))

                ' Flux and network tables add origin and destination entries at 10 and 11. Circle
                ' tables add only the radius entry at 10, which MenuVariable_Click tells apart
                ' with IsCercle.
                If IsFlux Then
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme identifiant d'origine", "PrimaryKey", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme identifiant de destination", "ForeignKey", handlerV, Shortcut.None))
                ElseIf IsReseaux Then
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme noeud d'origine", "PrimaryKey", handlerV, Shortcut.None))
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme noeud de destination", "ForeignKey", handlerV, Shortcut.None))
                ElseIf IsCercle Then
                    CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Définir comme rayon des cercles", "Disques", handlerV, Shortcut.None))
                    ' A character variable cannot serve as a circle radius, so that entry is
                    ' disabled.
                    If Var.mType = Parseur.MyVariable.TypeDeVariable.V_Caractere Then CM.MenuItems(10).MenuItems.Item(CM.MenuItems(10).MenuItems.Count - 1).Enabled = False
                End If

            Else
                ' Outside IsFond tables, the submenu has only properties at 0 and delete at 1,
                ' which are the first two cases of MenuVariable_Click.
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Changer les propriétés", "ValiderRouge", handlerV, Shortcut.None))
                CM.MenuItems(10).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer", "Supprimer", handlerV, Shortcut.None))
            End If

        End If

        ' For IsFond tables, position 11 is a separator and 12 is "Outils". Other tables add a
        ' separator at 11, insert row at 12, delete row at 13, a separator at 14 and "Outils" at
        ' 15, which matches MenuDonnees_Click's cases 12 and 13.
        If IsFond Then
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))

            'Ajout du menu des outils
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Titre, "Outils", handlerD, Shortcut.None))
            CM.MenuItems(12).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de l'éditeur", "TableAttributsProprietes", handlerC, Shortcut.None))
            CM.MenuItems(12).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Sauver les paramètres de configuration", "Disquette", handlerC, Shortcut.None))
        Else
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Insérer une ligne", "TableAttributsLigne", handlerD, Shortcut.None))
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer la ligne sélectionnée", "Supprimer", handlerD, Shortcut.None))

            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))

            'Ajout du menu des outils
            CM.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Titre, "Outils", handlerD, Shortcut.None))
            CM.MenuItems(15).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de l'éditeur", "TableAttributsLigne", handlerC, Shortcut.None))
            CM.MenuItems(15).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Sauver les paramètres de configuration", "Disquette", handlerC, Shortcut.None))
        End If

        Me.Pold.ContextMenu = CM
    End Sub

    ''' <summary>
    ''' Index 0 opens the editor-properties dialog and redraws afterwards so new settings show at
    ''' once; index 1 saves the configuration. This handler does not check IsOperationEnCours.
    ''' </summary>
    Public Sub MenuOutils_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        Select Case CType(sender, MenuItem).Index
            Case 0 'Propriétés
                Dim PD As New ProprietesDonnees(Me)
                PD.ShowDialog()
                ReDrawAll()
            Case 1
                SELRAZO.Config.CONFIG.Save()
        End Select
    End Sub

    Public Sub MenuVariable_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' Guards against a second menu action while the first is still running, for example behind
        ' a modal dialog. The flag is cleared once the chosen action ends.
        If IsOperationEnCours Then
            MsgBox("Un traitement est en cours, Veuillez patienter !", MsgBoxStyle.Information, "Traitement en cours ...")
            Exit Sub
        End If

        IsOperationEnCours = True
        Try

        ' Cases follow the submenu positions built by ContexteMenu. Position 2 is a separator and
        ' has no case.
        Select Case CType(sender, MenuItem).Index
            Case 0 'Propriétés Variable 
                ChangeProprieteVar()
            Case 1 'Supprimer Variable
                SupprimeVar()
            Case 3 'DefinirIdentifiant
                DefinirIdentifiant()
            Case 4 'DefinirCategorie
                DefinirCategorie()
            Case 5 'Valeurs
                DefinirValeur()
            Case 6
                DefinirDiagrammes()
            Case 7 'Afficher les étiquettes 
                AfficherEtiquettes()
            Case 8 'Créer un rapport statistique
                CreerRapportStat()
            Case 9 'Valeurs distinctes
                ValeursDistinctes()

            ' Position 10 is the radius entry on circle tables and the origin entry on flux or
            ' network tables, so IsCercle decides which action runs.
            Case 10
                If IsCercle Then DefinirRayonVar() Else DefinirIdentifiantORI()
            Case 11
                DefinirIdentifiantDEST()
        End Select

        Finally
            IsOperationEnCours = False
        End Try

    End Sub

    ''' <summary>
    ''' Dispatches the table-level menu by position. Positions 4, 10 and 11 are a separator, the
    ''' variable entry and a separator, and have no case.
    ''' </summary>
    Public Sub MenuDonnees_Click(ByVal sender As System.Object, ByVal e As EventArgs)

        If IsOperationEnCours Then
            MsgBox("Un traitement est en cours, Veuillez patienter !", MsgBoxStyle.Information, "Traitement en cours ...")
            Exit Sub
        End If
        IsOperationEnCours = True

        Select Case CType(sender, MenuItem).Index
            Case 0
                'Appliquer les modifications
                Enregistrer()
            Case 1
                'Annuler les modifications
                AnnulerModifications()
            Case 2
                'Enregistrer sous ...
                EnregistrerSous()

            Case 3
                'Exporter vers Excel
                RaiseEvent Exporter(Fichier)

            Case 5
                'Trier le fond de carte
                RaiseEvent Trier()
            Case 6
                'Rechercher
                RaiseEvent Recherche()
            Case 7
                'Proprietes
                RaiseEvent Proprietes(Fichier)
            Case 8
                'Editeur de ligne
                EditerLigne()

            Case 9
                'Ajouter une variable
                AjouteVar()

            ' Positions 12 and 13 are insert and delete row only when the table is not IsFond. On
            ' IsFond tables, 12 is the "Outils" entry, so the guard skips it.
            Case 12
                If Not IsFond Then AjouteLigne()
            Case 13
                If Not IsFond Then SupprimeLigne()
        End Select

        IsOperationEnCours = False

    End Sub

    ''' <summary>
    ''' Writes queued edits and reopens the file, which also empties mModif, then raises Modified
    ''' and Saved. With nothing queued, nothing happens and no event is raised.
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
    ''' Writes the table to a new file chosen in a dialog that starts in the WORK library. Queued
    ''' edits go only into the new file, and the control then opens that file, so the source file
    ''' keeps its old contents.
    ''' </summary>
    Public Sub EnregistrerSous()
        Dim S As New SELRAZO.Windows.Forms.Librairies.SaveFile
        S.InitialDirectory = SELRAZO.Config.CONFIG.GENERAL.mLibs("WORK")
        S.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        S.IsValideNameCouche = True
        If S.ShowDialog() = DialogResult.OK Then
            ' A rejected path ends the method with nothing written and the current file still
            ' open.
            If Not (SELRAZO.Config.IsValidePathMSHorSELRAZO(S.FileName)) Then Exit Sub
            If HasChanges Then
                AppliquerModificationsSaveAs(S.FileName)
            Else
                RaiseEvent CopieFicSansDecomp(Fichier, S.FileName, "")
            End If
            OuvreDonnees(S.FileName)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a copy of the first selected cell's row just below it after confirmation. Queued
    ''' edits are written first because InsererLigne rebuilds the file from mta and then reopens it,
    ''' which discards mModif.
    ''' </summary>
    Public Sub AjouteLigne()
        If mSelectedIJCells.Count > 0 Then
            Dim A As MyIJ = mSelectedIJCells.Item(0)
            If MsgBox("Voulez-vous insérez une ligne sous la ligne " & A.I.ToString & " de la table " & vbCrLf & Fichier, _
                    MsgBoxStyle.OkCancel, "Ajout de ligne") = MsgBoxResult.Ok Then
                AppliquerModifications()
                InsererLigne(A.I)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every row that has a selected cell, after confirmation, writing queued edits first
    ''' for the same reason as AjouteLigne.
    ''' </summary>
    Public Sub SupprimeLigne()
        If mSelectedIJCells.Count > 0 Then
            If MsgBox("Voulez-vous supprimer définitivement les lignes sélectionnées de la table " & vbCrLf & Fichier, _
                        MsgBoxStyle.OkCancel, "Suppression de ligne") = MsgBoxResult.Ok Then
                AppliquerModifications()
                SupprimerLigne(mSelectedIJCells)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the line editor on the first selected cell's row, or on row 1 when nothing is
    ''' selected.
    ''' </summary>
    Public Sub EditerLigne()
        If mSelectedIJCells.Count >= 1 Then
            Dim N As Integer = mSelectedIJCells.Item(0).I
            onEditerLigne(N)
        Else
            onEditerLigne(1)
        End If
    End Sub

    Public Sub onEditerLigne(ByVal NumLigne As Integer)
        RaiseEvent EditeurDeLigne(NumLigne)
    End Sub

    ''' <summary>
    ''' Copies values saved by the line editor into the grid. The cells are marked unmodified with
    ''' TextAvantModif equal to the new text, so AnnulerModifications will not undo them.
    ''' </summary>
    Public Sub SetModificationsFromEditeurLigne(ByVal Modifs As Modifs)
        Dim N As Integer = mTabs.mCols.PremiereLigne
        Dim C As Colonne
        For Each Modif As Modif In Modifs
            Dim S As String = Modif.mNom
            ' Scrolls to each changed row so that its cell is loaded before it is updated. The
            ' original top row N is restored afterwards.
            GestionDuVS(Modif.NumLigne, False)
            C = mTabs.mCols.GetColonne(S)
            If Not C Is Nothing Then
                Dim Cell As Cellule = C.cells.Item(Modif.mNumLigne)
                If Not Cell Is Nothing Then
                    Cell.Text = Modif.mValue
                    Cell.TextAvantModif = Cell.Text
                    Cell.Modified = False
                    Cell.ReDraw()
                End If
            End If
        Next
        ' Setting VS.Value to its current value raises no ValueChanged, so the redraw is forced
        ' when the scroll position is already N.
        If VS.Value = N Then ReDrawAll()
        VS.Value = N

        RaiseEvent Modified()
        RaiseEvent Saved()

    End Sub

    ''' <summary>
    ''' Scrolls to NumLigne and raises SelectedCellules with that single row once for each IsID
    ''' column. It uses the selected column's name when there is one.
    ''' </summary>
    Public Sub SelectLigneEditeurLigne(ByVal NumLigne As Integer)
        If mTabs Is Nothing Then Exit Sub
        GestionDuVS(NumLigne, True)
        Dim Colonne As Colonne
        For Each Colonne In mTabs.mCols
            If Colonne.IsID Then
                Dim A As New Database.Index.MyRowIDArray
                A.Add(NumLigne)
                If Not mSelectedCol Is Nothing Then
                    RaiseEvent SelectedCellules(mSelectedCol.Nom, A)
                Else
                    RaiseEvent SelectedCellules(Colonne.Nom, A)
                End If
            End If
        Next
    End Sub

#Region "Modifications"

    ''' <summary>
    ''' Queues the declaration of a new variable. Its length comes from the dialog only when
    ''' ChangeLongueur is set and is otherwise 64. A syntax entry is queued only when ChangeSynt is
    ''' set. Then every queued change is written and the file reopened.
    ''' </summary>
    Public Sub AjouteVar()

        Dim AddVar As New AjouterVariable(mTabs.Variables, True)
        If AddVar.ShowDialog() = DialogResult.OK Then
            If AddVar.ChangeLongueur Then
                mModif.AddDeclareType(AddVar.Nom.Text, MyVariable.GetTypeVariable(AddVar.VType.Text), CInt(AddVar.L.Text), AddVar.Label.Text, AddVar.F.Text)
            Else
                mModif.AddDeclareType(AddVar.Nom.Text, MyVariable.GetTypeVariable(AddVar.VType.Text), 64, AddVar.Label.Text, AddVar.F.Text)
            End If
            If AddVar.ChangeSynt Then mModif.AddSyntaxe(AddVar.Nom.Text, AddVar.Synt.Text)
            AppliquerModifications()
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        End If

    End Sub

    ''' <summary>
    ''' Takes as the variable to drop either a column selected as a whole or a column holding a
    ''' selected cell; the latter also resets the cell selection. When several columns qualify, the
    ''' last one in mCols wins.
    ''' </summary>
    Public Sub SupprimeVar()
        Dim C As Colonne
        For Each C In mTabs.mCols
            If C.IsSelected Then
                mSelectedCol = C
            ElseIf Not C.SelectedCell Is Nothing Then
                mSelectedCol = C
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(C.SelectedCell)
            End If
        Next

        Dim NomVar As String
        If Not mSelectedCol Is Nothing Then
            If MsgBox("Voulez-vous supprimer définitivement la variable " & mSelectedCol.Nom & " de la table " & vbCrLf & Fichier, _
                    MsgBoxStyle.OkCancel, "Suppression de variable") = MsgBoxResult.Ok Then
                ' The name is kept before writing because OuvreDonnees sets mSelectedCol to
                ' Nothing, and SupprimeVariable still needs it.
                NomVar = mSelectedCol.Nom
                mModif.AddDrop(mSelectedCol.Nom)
                AppliquerModifications()
                OuvreDonnees(Fichier)
                RaiseEvent SupprimeVariable(NomVar)
                RaiseEvent Modified()
                RaiseEvent Saved()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies queued edits to a copy and writes the result to Path, leaving the current file
    ''' unchanged. The copy PathB is a free name in the TEMP library.
    ''' </summary>
    Public Sub AppliquerModificationsSaveAs(ByVal Path As String)
        Dim PathB As String = SELRAZO.Config.GetFreeFile("TEMP", "_TempModif", ".selrazo")
        RaiseEvent CopieFicSansDecomp(Fichier, PathB, "")
        Dim FI As New IO.FileInfo(PathB)
        Dim TableTemp As New MyTable
        TableTemp.Fichier = PathB

        Dim PathC As String
        ' Value-only edits are written by AppliqueChangeValeurs, which returns the path of a
        ' rewritten file. The caller copies that file to Path and deletes it.
        If mModif.IsOnlyChangeValeurs Then
            PathC = mModif.AppliqueChangeValeurs(TableTemp)

            ' In Visual Basic, comparing a string with Nothing treats Nothing as "", so both
            ' Nothing and "" skip the copy.
            If PathC <> Nothing Then
                RaiseEvent CopieFicSansDecomp(PathC, Path, "")
                IO.File.Delete(PathC)
            End If
            TableTemp.CloseTable()
            IO.File.Delete(PathB)
        Else
            Dim S As String
            ' The extension is cut to drop ".selrazo" from the temporary file name. For example
            ' "X.selrazo" becomes the table name "X", which the script opens from the TEMP library.
            S = "Tab TEMP." & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length) & " ;"
            S &= "  Ouvre TEMP." & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length) & " ;"
            S &= mModif.GetSyntaxe
            S &= "Fintab ;"

            RaiseEvent CompileSilent(S, True)
            RaiseEvent CopieFicSansDecomp(PathB, Path, "")
            IO.File.Delete(PathB)
        End If
    End Sub

    ''' <summary>
    ''' Writes queued edits into the current table. Value-only edits go through
    ''' AppliqueChangeValeurs on mta. Database tables get a "Database ... FinDatabase" script. File
    ''' tables are rewritten on a TEMP copy and copied back over mta.Fichier. mModif is not cleared
    ''' here, so callers reopen the file with OuvreDonnees.
    ''' </summary>
    Public Sub AppliquerModifications()
        Dim PathC As String
        If mModif.IsOnlyChangeValeurs Then
            PathC = mModif.AppliqueChangeValeurs(mta)

            If PathC <> Nothing Then
                RaiseEvent CopieFicSansDecomp(PathC, mta.Fichier, "")
                IO.File.Delete(PathC)
            End If
        Else
            Dim S As String
            If mta.IsDataBaseTable Then
                S = "Database " & mta.DataBaseTable.DataBase.DatabaseName & " ;"
                S &= mModif.GetDatabaseSyntaxe(mta.DataBaseTable)
                S &= "FinDatabase ;"
                RaiseEvent CompileSilent(S, True)
            Else
                Dim PathB As String = SELRAZO.Config.GetFreeFile("TEMP", "_TempModif", ".selrazo")
                RaiseEvent CopieFicSansDecomp(Fichier, PathB, "")
                Dim FI As New IO.FileInfo(PathB)

                ' The script opens the TEMP copy by its name without extension, e.g. "X.selrazo"
                ' gives "Tab TEMP.X ;", and appends the syntax of the queued changes.
                S = "Tab TEMP." & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length) & " ;"
                S &= "  Ouvre TEMP." & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length) & " ;"
                S &= mModif.GetSyntaxe
                S &= "Fintab ;"

                RaiseEvent CompileSilent(S, True)
                RaiseEvent CopieFicSansDecomp(PathB, mta.Fichier, "")
                IO.File.Delete(PathB)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties the queue and puts back the text each modified cell had before its first edit.
    ''' Nothing was written to the file yet, so nothing there needs restoring.
    ''' </summary>
    Public Sub AnnulerModifications()
        mModif.Clear()

        For Each C As Colonne In mTabs.mCols
            For Each ce As Cellule In C.cells
                If ce.Modified Then
                    ce.Text = ce.TextAvantModif
                    ce.Modified = False
                    ce.ReDraw()
                End If
            Next
        Next

        ReDrawAll()

    End Sub

    ''' <summary>
    ''' Makes the selected column the identifier only if MyFichier.IsIDVar accepts it; the message
    ''' speaks of duplicates. With msg False, no message box is shown and the Boolean result alone
    ''' reports success.
    ''' </summary>
    Public Function DefinirIdentifiant(Optional ByVal msg As Boolean = True) As Boolean

        If Not mSelectedCol Is Nothing Then
            If MyFichier.IsIDVar(Fichier, mSelectedCol.Nom) Then
                SetID(mSelectedCol.Nom)
                RaiseEvent ChangeID(mSelectedCol.Nom)
                Return True
            Else
                If msg Then
                    MsgBox("La variable " & mSelectedCol.Nom & " possède des doublons." & vbCrLf & _
                       "Elle ne peut donc pas être définie comme identifiant.", MsgBoxStyle.Exclamation, "Attention")
                End If
                Return False
            End If
        Else
            If msg Then
                MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' Marks the selected column as origin identifier and raises ChangeIDORI, or shows a message
    ''' when no column is selected.
    ''' </summary>
    Public Sub DefinirIdentifiantORI()
        If Not mSelectedCol Is Nothing Then
            SetIDORI(mSelectedCol.Nom)
            RaiseEvent ChangeIDORI(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If

    End Sub

    ''' <summary>
    ''' Marks the selected column as circle radius and raises ChangeRayonCercleVar.
    ''' </summary>
    Public Sub DefinirRayonVar()
        If Not mSelectedCol Is Nothing Then
            SetRayonCercle(mSelectedCol.Nom)
            RaiseEvent ChangeRayonCercleVar(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If

    End Sub

    ''' <summary>
    ''' Marks the selected column as destination identifier and raises ChangeIDDEST.
    ''' </summary>
    Public Sub DefinirIdentifiantDEST()
        If Not mSelectedCol Is Nothing Then
            SetIDDEST(mSelectedCol.Nom)
            RaiseEvent ChangeIDDEST(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If

    End Sub

    ''' <summary>
    ''' Marks the selected column with the value flag and raises ChangeValeur.
    ''' </summary>
    Public Sub DefinirValeur()
        If Not mSelectedCol Is Nothing Then
            SetValeur(mSelectedCol.Nom)
            RaiseEvent ChangeValeur(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If
    End Sub

    ''' <summary>
    ''' Sets the same value flag as DefinirValeur, but raises ChangeCategorie, so listeners can tell
    ''' the two apart.
    ''' </summary>
    Public Sub DefinirCategorie()
        If Not mSelectedCol Is Nothing Then
            SetValeur(mSelectedCol.Nom)
            RaiseEvent ChangeCategorie(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If
    End Sub

    ''' <summary>
    ''' Expects mSelectedCol to be set, which holds when it is reached from the variable submenu
    ''' because that submenu exists only with a selected column. The dialog opens only when at least
    ''' one distinct value was found.
    ''' </summary>
    Public Sub ValeursDistinctes()
        Dim DVS As New MyDistinctValues(mta, mta.VariablesAttributs.Variable(mSelectedCol.Nom))

        If DVS.NValues > 0 Then
            Dim DVDC As New ValeursDistinctDC(Me, mta.VariablesAttributs.Variable(mSelectedCol.Nom), DVS.TableauDonnees)
            DVDC.ShowDialog()
        End If
    End Sub

    Public Sub DefinirDiagrammes()
        If Not mSelectedCol Is Nothing Then
            RaiseEvent ChangeDiagrammes(mSelectedCol.Nom)
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If
    End Sub

    ''' <summary>
    ''' Raises SetEtiquettes with the selected column's variable, so labels are shown for it
    ''' elsewhere.
    ''' </summary>
    Public Sub AfficherEtiquettes()
        If Not mSelectedCol Is Nothing Then
            RaiseEvent SetEtiquettes(mTabs.Variables.Variable(mSelectedCol.Nom))
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Attention")
        End If
    End Sub

    ''' <summary>
    ''' Statistics are offered only for numeric variables; a character variable gets an explanatory
    ''' message. A name with no variable behind it does nothing.
    ''' </summary>
    Public Sub CreerRapportStat()
        If Not mSelectedCol Is Nothing Then
            Dim Var As MyVariable = mTabs.Variables.Variable(mSelectedCol.Nom)
            If Not Var Is Nothing Then
                If MyVariable.IsTypeNumeric(Var.mType) Then
                    RaiseEvent CreerRapportStatistique(mTabs.Variables.Variable(mSelectedCol.Nom))
                Else
                    MsgBox("Le type de la variable est Caractère, vous ne pouvez donc pas afficher de statistiques sur cette variable", MsgBoxStyle.Information, "Rapport statistique")
                End If
            End If
        Else
            MsgBox("Aucune variable n'est sélectionnée !", MsgBoxStyle.Exclamation, "Rapport statistique")
        End If

    End Sub

    Public Sub ChangeProprieteVar()
        If mTabs Is Nothing Then Exit Sub

        Dim PathTemp As String = SELRAZO.Config.GetFreeFile("TEMP", "ChangeProprietes", ".selrazo")

        ' Properties are edited on a temporary copy, made after pending edits are written and the
        ' table reopened. The table file is overwritten by the copy only when the dialog returns OK.
        If HasChanges Then
            AppliquerModifications()
            OuvreDonnees(Fichier)
        End If
        ' Copies the table file to the temporary path, overwriting any file already there. The
        ' properties dialog then works on that copy through T.
        IO.File.Copy(Fichier, PathTemp, True)
        Dim T As New MyTable
        T.Fichier = PathTemp

        Dim sT As New Formes.Variables.StructureTable(T)
        If sT.ShowDialog = DialogResult.OK Then
            IO.File.Copy(T.Fichier, Fichier, True)
            IO.File.Delete(T.Fichier)
            OuvreDonnees(Fichier)
            RaiseEvent Modified()
            RaiseEvent Saved()
        Else
            ' On cancel, the temporary table is closed and its file removed, and the open table
            ' stays as it was.
            T.CloseTable()
            IO.File.Delete(PathTemp)
        End If

    End Sub

#End Region

#Region "Recherche"

    ''' <summary>
    ''' Opens the search dialog without blocking, and only when the table has rows. DRech keeps a
    ''' reference to it.
    ''' </summary>
    Public Sub Rechercher(ByVal Appliform As Form)
        If Not mta Is Nothing Then
            If mta.N > 0 Then
                DRech = New Rechercher(Appliform, Me, mta, mta.VariablesAttributs)
                DRech.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the row numbers whose value for Variable matches Valeur, and an empty list when the
    ''' variable does not exist. Database tables are queried with a WHERE clause when the variable
    ''' is numeric or the search is exact and case-sensitive; other searches scan rows 1 to mta.N
    ''' one by one.
    ''' </summary>
    Public Function RechercheTout(ByVal Variable As String, ByVal Valeur As String, _
                ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As MyRowIDArray
        Dim Ret As Boolean = True

        'Attention à la vitesse de ce traitement pour une table avec dizaine de milliers de lignes
        Dim VAL As MyVariables = mta.VariablesAttributs
        Dim NV As Integer

        'Rechercher Identifiant
        Dim iD As Integer = -1
        If IsFond AndAlso mTabs.IDVar <> "" Then iD = VAL.IndiceVariable(mTabs.IDVar)

        'Rechercher Variable
        Dim IndexResultat As New MyRowIDArray
        If VAL.VariableExiste(Variable) Then
            Dim V As MyVariable = VAL.Variable(Variable)
            If mta.IsDataBaseTable And (MyVariable.IsTypeNumeric(V.mType) Or (Not Partielle And CaseSensitive)) Then
                'On réalise une requete sur la valeur de la variable
                Dim Phrase As String = V.Nom.ToUpper & "="
                If V.mType = Parseur.MyVariable.TypeDeVariable.V_Caractere Then
                    ' Backslashes are doubled and single quotes doubled, so O'Brien becomes
                    ' 'O''Brien' inside the clause.
                    Phrase &= "'" & Replace(Replace(Valeur, "\", "\\"), "'", "''") & "'"
                ElseIf IsNumeric(Valeur) Then
                    Phrase &= Valeur
                Else
                    ' A non-numeric value searched in a numeric variable becomes "= NULL".
                    Phrase &= "NULL"
                End If
                IndexResultat = mta.DataBaseTable.GetRowIDsFromWhereClause(Phrase)
            Else
                'Sinon, on fait une recherche sur toutes les lignes de la table
                NV = VAL.IndiceVariable(Variable)
                ' Phase de recherche
                For i As Integer = 1 To mta.N
                    Dim ok As Boolean = False

                    Dim Lect() As String
                    Lect = mta.RecupLigneTexte(i)

                    ' Four match rules: exact or partial (IndexOf), each case-sensitive or
                    ' compared after ToUpper. For example, searching "par" in "Paris" matches only
                    ' without case sensitivity.
                    If CaseSensitive = False Then

                    ElseIf CaseSensitive = Ret Then

                        'Rechercher partielle ou non 
                        If Partielle = False Then
                            'Recherche par valeur
                            If Lect(NV) = Valeur Then ok = True
                        ElseIf Partielle = Ret Then
                            If Lect(NV).IndexOf(Valeur) > -1 Then ok = True
                        End If
                    End If

                    If CaseSensitive = False Then
                        If Partielle = False Then
                            If Lect(NV).ToUpper = Valeur.ToUpper Then ok = True
                        ElseIf Partielle = Ret Then
                            If Lect(NV).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then ok = True
                        End If
                    End If

                    If ok Then
                        IndexResultat.Add(i)
                    End If
                Next
            End If
            If IndexResultat.Count > 0 Then
                ' Scrolls the grid so that the first match becomes the top row.
                VS.Value = IndexResultat.Item(0)
            End If
            ' Listeners are told of the matches only on IsFond tables with an identifier variable.
            If IsFond And iD > -1 And IndexResultat.Count > 0 Then
                RaiseEvent ResultatRechercheMultiple(IndexResultat)
            End If
        End If

        Return IndexResultat

    End Function

    ''' <summary>
    ''' Returns the first matching row starting at iDeb, including iDeb, going up when VersLeBas is
    ''' False and down otherwise, or -1 when nothing matches. A match also scrolls the grid to it
    ''' and, on IsFond tables with an identifier, raises ResultatRechercheSimple.
    ''' </summary>
    Public Function RechercheUnElement(ByVal Variable As String, ByVal Valeur As String, ByVal iDeb As Integer, _
                ByVal VersLeBas As Boolean, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Integer
        'retourne le numlignes si trouvé, ou -1
        Dim Ret As Boolean = True

        'Attention à la vitesse de ce traitement pour une table avec dizaine de milliers de lignes
        Dim VAL As MyVariables = mta.VariablesAttributs
        Dim NV As Integer

        'Rechercher Identifiant
        Dim iD As Integer = -1
        If IsFond AndAlso mTabs.IDVar <> "" Then iD = VAL.IndiceVariable(mTabs.IDVar)

        'Rechercher Variable
        If VAL.VariableExiste(Variable) Then
            NV = VAL.IndiceVariable(Variable)
            Dim V As MyVariable = VAL.Variable(Variable)
            If mta.IsDataBaseTable And (MyVariable.IsTypeNumeric(V.mType) Or (Not Partielle And CaseSensitive)) Then
                'On réalise une requete sur la valeur de la variable
                Dim Phrase As String = V.Nom.ToUpper & "="
                If V.mType = Parseur.MyVariable.TypeDeVariable.V_Caractere Then
                    Phrase &= "'" & Replace(Replace(Valeur, "\", "\\"), "'", "''") & "'"
                ElseIf IsNumeric(Valeur) Then
                    Phrase &= Valeur
                Else
                    Phrase &= "NULL"
                End If
                Dim IndexResultat As MyRowIDArray = mta.DataBaseTable.GetRowIDsFromWhereClause(Phrase)
                ' Upward searches scan the database results from the end and take the first row at
                ' or before iDeb; downward searches scan from the start and take the first at or
                ' after it. With results 4, 9, 15 and iDeb 10, upward gives 9 and downward gives
                ' 15.
                If Not VersLeBas Then
                    For i = IndexResultat.Count - 1 To 0 Step -1
                        If IndexResultat.Item(i) <= iDeb Then
                            VS.Value = IndexResultat.Item(i)
                            If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(IndexResultat.Item(i))
                            Return IndexResultat.Item(i)
                        End If
                    Next
                ElseIf VersLeBas = Ret Then
                    For i = 0 To IndexResultat.Count - 1
                        If IndexResultat.Item(i) >= iDeb Then
                            VS.Value = IndexResultat.Item(i)
                            If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(IndexResultat.Item(i))
                            Return IndexResultat.Item(i)
                        End If
                    Next
                Else
                    Exit Function
                End If
            Else
                If Not VersLeBas Then
                    ' Phase de recherche
                    For i = CInt(iDeb) To 1 Step -1
                        Dim Lect() As String
                        Lect = mta.RecupLigneTexte(i)

                        'Recherche sans sensibilité à la casse
                        If CaseSensitive = False Then

                            'Rechercher partielle ou non 
                            If Partielle = False Then

                                'recherche exacte
                                If Lect(NV).ToUpper = Valeur.ToUpper Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            ElseIf Partielle = Ret Then
                                'recherche partielle
                                If Lect(NV).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            End If
                        ElseIf CaseSensitive = Ret Then
                            'Rechercher partielle ou non 
                            If Partielle = False Then
                                'Recherche par valeur
                                If Lect(NV) = Valeur Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            ElseIf Partielle = Ret Then
                                If Lect(NV).IndexOf(Valeur) > -1 Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            End If
                        End If

                    Next
                    ' -1 veut dire valeur non trouvée
                    Return -1
                ElseIf VersLeBas = Ret Then
                    'sensibilité à la casse
                    For i = iDeb To mta.N
                        Dim Lect() As String
                        Lect = mta.RecupLigneTexte(i)

                        'Recherche sans sensibilité à la casse
                        If CaseSensitive = False Then

                            'Rechercher partielle ou non 
                            If Partielle = False Then
                                'recherche exacte
                                If Lect(NV).ToUpper = Valeur.ToUpper Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            ElseIf Partielle = Ret Then
                                'recherche partielle
                                If Lect(NV).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            End If
                        ElseIf CaseSensitive = Ret Then
                            'Rechercher partielle ou non 
                            If Partielle = False Then
                                'Recherche par valeur
                                If Lect(NV) = Valeur Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            ElseIf Partielle = Ret Then
                                If Lect(NV).IndexOf(Valeur) > -1 Then
                                    VS.Value = i
                                    If IsFond And iD > -1 Then RaiseEvent ResultatRechercheSimple(i)
                                    Return i
                                End If
                            End If
                        End If


                    Next

                    ' -1 veut dire valeur non trouvée
                    Return -1
                End If
            End If

        End If

        Return -1
    End Function

    ''' <summary>Procédure renvoyant le vecteur d'index des valeurs d'une phrase de recherche composée de variable et de valeurs. Les opérateurs sont <,>,= et W</summary>
    ''' <param name="Phrase">Phrase de recherche composée de variable et valeur</param>
    ''' <returns>Liste d'index des lignes sélectionnées par la phrase de recherche</returns>
    Public Function RechercheMultiCriteres(ByVal Phrase As String) As MyRowIDArray
        Dim A As MyRowIDArray

        Dim i As Integer
        Dim iD As Integer
        Dim VAL As MyVariables = mta.VariablesAttributs
        Dim Clp As New Parseur.ClasseParseur

        ' The parser is given the variables and the table's input encoding once; each row's values
        ' are then passed to it before each Calcule.
        Clp.PasseVariables(VAL, mta.EncodeIN)
        Clp.Phrase = Phrase
        iD = -1

        If IsFond AndAlso mTabs.IDVar <> "" Then iD = VAL.IndiceVariable(mTabs.IDVar)

        A = New MyRowIDArray
        If mta.IsDataBaseTable Then
            A = mta.DataBaseTable.GetRowIDsFromWhereClause(Phrase)
        Else
            For i = 1 To mta.N
                Dim Tab() As String
                Tab = mta.RecupLigneTexte(i)
                Clp.PasseValues(Tab)
                Clp.Calcule()
                If Clp.Resultat = 1 Then A.Add(i)
            Next
            ' The table is closed after the full scan.
            mta.CloseTable()
        End If
        If IsFond And iD > -1 And A.Count > 0 Then RaiseEvent ResultatRechercheMultiple(A)

        Return A
    End Function

#End Region

#Region "Modification de la table"

    ''' <summary>
    ''' Rewrites the table into a new TEMP file with row i written twice, so the copy sits just
    ''' below the original. For example, row 3 of a 5-row table gives rows 1, 2, 3, 3, 4, 5.
    ''' </summary>
    Public Sub InsererLigne(ByVal i As Integer)

        Dim f As String = SELRAZO.Config.GetFreeFile(SELRAZO.Config.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim m As New Data.MyTable

        m.NouveauFichier = f
        m.InitTab(mta.VariablesAttributs)

        Dim VALR As MyVariables = mta.VariablesAttributs
        ' When the input and output encodings are equal, rows are copied raw. Otherwise each row
        ' is read as text, set into the variables and written again in the new encoding.
        If mta.EncodeIN.Equals(m.EncodeOUT) Then
            For e As Integer = 1 To mta.N
                m.RempliBrut(mta.RecupLigne(e))

                If e = i Then
                    m.RempliBrut(mta.RecupLigne(e))
                End If
            Next
        Else
            For e As Integer = 1 To mta.N 'l'ancien fichier
                Dim tab() As String = mta.RecupLigneTexte(e)
                VALR.SetValues(tab)
                m.RempliTab(VALR, False)

                If e = i Then
                    m.RempliTab(VALR, False)
                End If
            Next
        End If

        ' mta is closed and the new file finished before the new file is copied over the table's
        ' own file.
        mta.CloseTable()
        m.RempliFin()


        RaiseEvent CopieFicSansDecomp(f, Fichier, "")
        IO.File.Delete(f)

        ' Reopening shows the new row and clears the queue, then Modified and Saved are raised.
        OuvreDonnees(Fichier)

        RaiseEvent Modified()
        RaiseEvent Saved()


    End Sub

    ''' <summary>
    ''' Rewrites the table without row i, e.g. i = 2 on 5 rows keeps 1, 3, 4, 5, using the same raw
    ''' or re-encoded copy as InsererLigne.
    ''' </summary>
    Public Sub SupprimerLigne(ByVal i As Integer)

        Dim f As String = SELRAZO.Config.GetFreeFile(SELRAZO.Config.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim m As New Data.MyTable

        m.NouveauFichier = f
        m.InitTab(mta.VariablesAttributs)

        Dim VALR As MyVariables = mta.VariablesAttributs
        If mta.EncodeIN.Equals(m.EncodeOUT) Then
            For e As Integer = 1 To mta.N
                If e <> i Then
                    m.RempliBrut(mta.RecupLigne(e))
                End If

            Next
        Else
            For e As Integer = 1 To mta.N 'l'ancien fichier
                If e <> i Then
                    Dim tab() As String = mta.RecupLigneTexte(e)
                    VALR.SetValues(tab)
                    m.RempliTab(VALR, False)
                End If

            Next
        End If

        mta.CloseTable()
        m.RempliFin()


        RaiseEvent CopieFicSansDecomp(f, Fichier, "")
        IO.File.Delete(f)

        OuvreDonnees(Fichier)

        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub


    ''' <summary>
    ''' Same rewrite, but skips each row for which A.ContainsLigne is True, so several selected
    ''' cells in one row remove it once.
    ''' </summary>
    Public Sub SupprimerLigne(ByVal A As MyIJArray)

        Dim f As String = SELRAZO.Config.GetFreeFile(SELRAZO.Config.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim m As New Data.MyTable

        m.NouveauFichier = f
        m.InitTab(mta.VariablesAttributs)

        Dim VALR As MyVariables = mta.VariablesAttributs
        If mta.EncodeIN.Equals(m.EncodeOUT) Then
            For e As Integer = 1 To mta.N
                If Not A.ContainsLigne(e) Then
                    m.RempliBrut(mta.RecupLigne(e))
                End If
            Next
        Else
            For e As Integer = 1 To mta.N 'l'ancien fichier
                If Not A.ContainsLigne(e) Then
                    Dim tab() As String = mta.RecupLigneTexte(e)
                    VALR.SetValues(tab)
                    m.RempliTab(VALR, False)
                End If
            Next
        End If

        mta.CloseTable()
        m.RempliFin()


        RaiseEvent CopieFicSansDecomp(f, Fichier, "")
        IO.File.Delete(f)

        OuvreDonnees(Fichier)

        RaiseEvent Modified()
        RaiseEvent Saved()
    End Sub

#End Region

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Keeps a 15-pixel strip for VS on the right and for HS at the bottom, and gives the rest to
    ''' Pold. A 400 × 300 control gives Pold 385 × 285, VS at x 385 and HS at y 285.
    ''' </summary>
    Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim largeur As Short = 15
        Pold.SetBounds(0, 0, Me.Width - largeur, Me.Height - largeur)
        VS.SetBounds(Me.Width - largeur, 0, largeur, Me.Height - largeur)
        HS.SetBounds(0, Me.Height - largeur, Me.Width - largeur, largeur)
        If mTabs Is Nothing Then Exit Sub
        ' Redraw errors during resizing are ignored.
        Try
            ReDrawAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' While the thumb is dragged, IsVSLocked skips the redraw; the row number is shown in Label1
    ''' with thousands grouping.
    ''' </summary>
    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        If IsVSLocked Then Exit Sub
        Label1.Text = Format(VS.Value, "#,##0")
        GestionDuVS()

    End Sub

    ''' <summary>
    ''' While the thumb is tracked, it locks redraws, restarts the mTick count with T1 and shows the
    ''' target value in Label1, 80 pixels left of VS at the pointer height. At EndScroll it unlocks
    ''' and calls VS_ValueChanged once, so the grid is redrawn only at the final position.
    ''' </summary>
    Private Sub VS_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll
        If e.Type = ScrollEventType.ThumbTrack Then
            IsVSLocked = True
            mTick = 0
            T1.Start()

            Dim aPoint As Point = VS.PointToClient(MousePosition)
            Label1.Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
            Label1.Left = VS.Left - 80
            Label1.Top = aPoint.Y
            Label1.Width = 60
            Label1.Text = Format(e.NewValue, "#,##0.00")
            Label1.Visible = True
        ElseIf e.Type = ScrollEventType.EndScroll Then
            IsVSLocked = False
            VS_ValueChanged(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A negative Delta scrolls down. A magnitude above 500 moves 5 rows and anything smaller moves
    ''' 1, so one standard wheel notch of 120 moves one row. The bound checks keep Value within
    ''' Minimum and Maximum.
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
    ''' Pold takes focus on mouse entry so that it gets wheel and key events, unless the cell editor
    ''' is open and would lose its typing.
    ''' </summary>
    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
        If TEdit.Visible = False Then
            Pold.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Hides the scroll label once mTick reaches 200 ticks after the last thumb movement.
    ''' </summary>
    Private Sub T1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
        mTick += 1
        If mTick >= 200 Then
            Label1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the observation and data columns to VS.Value as the first row and to HS.Value as the
    ''' first column, then redraws. It does nothing when no grid is loaded or LockGestionVS is set.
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
    ''' Only sets VS.Value; the redraw then comes through VS_ValueChanged unless IsVSLocked is set.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
        If mTabs Is Nothing Then Exit Sub
        VS.Value = Numligne

    End Sub

    ''' <summary>
    ''' Horizontal scrolling changes only the first visible data column; the observation column
    ''' stays in place.
    ''' </summary>
    Private Sub HS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HS.ValueChanged
        If mTabs Is Nothing Then Exit Sub
        mTabs.mCols.PremiereColonne = HS.Value
        ReDrawAll()
    End Sub

    Private Sub HS_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HS.Scroll

    End Sub

    ''' <summary>
    ''' Hit-tests the point stored in mPoint. A cell in the observation column opens the line
    ''' editor. A column header raises DoubleClickOnColonne and opens the variable properties. A
    ''' data cell becomes the only selected cell and is opened in TEdit.
    ''' </summary>
    Private Sub Pold_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.DoubleClick
        If mTabs Is Nothing Then Exit Sub
        If IsMultipleSaisie Then IsMultipleSaisie = False

        mTabs.mObs.IsOnObject(mPoint.X, mPoint.Y)
        If mTabs.mObs.Item(0).SelectedCell IsNot Nothing Then
            onEditerLigne(mTabs.mObs.Item(0).SelectedCell.NumLigne)
        End If

        mTabs.mCols.IsOnObject(mPoint.X, mPoint.Y)

        TEdit.Visible = False

        For Each C As Colonne In mTabs.mCols
            If C.IsSelected Then
                RaiseEvent DoubleClickOnColonne(C.Nom)
                ChangeProprieteVar()
            ElseIf Not C.SelectedCell Is Nothing Then
                RaiseEvent DoubleClickOnCell(C.Nom, C.SelectedCell.NumLigne)
                mSelectedCol = C
                mSelectedIJCells.Clear()
                mSelectedIJCells.Add(C.SelectedCell)
                ' Numeric values are edited on one line; other types allow several lines, with
                ' Shift+Enter for a new line as handled in TEdit_KeyPress.
                If MyVariable.IsTypeNumeric(mSelectedIJCells.Item(0).Cell.Typ) Then
                    TEdit.Multiline = False
                Else
                    TEdit.Multiline = True
                End If
                AfficheTEditOnCell(mSelectedIJCells.Item(0).Cell)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Outside multiple entry, it records Ctrl and Shift state. Any other key except arrows and
    ''' Delete asks to enter multiple entry when several cells are selected, and accepting first
    ''' empties those cells.
    ''' </summary>
    Private Sub Pold_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyDown
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.ControlKey, Keys.RControlKey
                    IsControlPressed = True
                    Exit Sub
                Case Keys.ShiftKey, Keys.RShiftKey
                    IsShiftPressed = True
                    Exit Sub
            End Select
        End If
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim aCellule As Cellule = mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell

        If aCellule Is Nothing Then Exit Sub
        If aCellule.BMP Is Nothing Then Exit Sub
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.Left, Keys.Up, Keys.Right, Keys.Down, Keys.Delete

                Case Else
                    If mSelectedIJCells.Count > 1 Then
                        If MsgBox("Etes-vous sûr de vouloir entrer en mode saisie multiple ?" & vbCrLf & _
                                  "Pour arrêter la saisie, validez avec la touche ENTRER.", _
                                  MsgBoxStyle.OkCancel, "Suppression") = MsgBoxResult.Ok Then
                            ClearSaisieMultiple()
                            IsMultipleSaisie = True
                        End If
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Outside multiple entry, arrows move the last selected cell. The old cell's image is drawn
    ''' back on screen, and the neighbour in the same column, or in the column SelectCol returns for
    ''' -1 or 1, is selected. If the neighbour is off-screen, the grid scrolls by one.
    ''' </summary>
    Private Sub Pold_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pold.KeyUp
        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                Case Keys.ControlKey, Keys.RControlKey
                    IsControlPressed = False
                    Exit Sub
                Case Keys.ShiftKey, Keys.RShiftKey
                    IsShiftPressed = False
                    Exit Sub
            End Select
        End If
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim aCellule As Cellule = mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell
        If aCellule Is Nothing Then Exit Sub
        If aCellule.BMP Is Nothing Then Exit Sub

        If Not IsMultipleSaisie Then
            Select Case e.KeyCode
                ' Delete empties every selected cell after confirmation; the changes are only
                ' queued in mModif.
                Case Keys.Delete
                    If MsgBox("Etes-vous sûr de vouloir supprimer les valeur des cellules sélectionnées ?" _
                       , MsgBoxStyle.OkCancel, "Suppression") = MsgBoxResult.Ok Then ClearSaisieMultiple()


                Case Keys.Up
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    ' At the first or last row or column, selecting the neighbour fails and the
                    ' error is swallowed, so the selection stays where it was.
                    Try
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne - 1))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value -= 1
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                Case Keys.Down
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    Try
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne + 1))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value += 1
                    Catch ex As Exception
                    End Try

                    ReDrawAll()

                Case Keys.Left
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value -= 1
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                Case Keys.Right
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value += 1
                    Catch ex As Exception
                    End Try

                    ReDrawAll()
                Case Else
                    If mSelectedIJCells.Count > 1 Then
                        If MsgBox("Etes-vous sûr de vouloir entrer en mode saisie multiple ?" & vbCrLf & _
                                  "Pour arrêter la saisie, validez avec la touche ENTRER.", _
                                  MsgBoxStyle.OkCancel, "Suppression") = MsgBoxResult.Ok Then
                            ClearSaisieMultiple()
                            IsMultipleSaisie = True
                        End If
                    End If
            End Select
        Else
            ' In multiple entry, Enter ends the mode and keeps the queued values; Escape ends it
            ' and undoes every modified cell through AnnulerModifications.
            Select Case e.KeyCode
                Case Keys.Enter
                    IsMultipleSaisie = False
                Case Keys.Escape
                    AnnulerModifications()
                    IsMultipleSaisie = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' In multiple entry, printable characters (code 32 and up) are appended and backspace (code 8)
    ''' removes the last one. Backspace does nothing at one character, so "12" becomes "1" but "1"
    ''' stays.
    ''' </summary>
    Private Sub Pold_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Pold.KeyPress
        If IsMultipleSaisie Then
            If Asc(e.KeyChar) >= 32 Then
                TextMultiple &= e.KeyChar
                GestionSaisieMultiple()
            ElseIf Asc(e.KeyChar) = 8 Then
                If TextMultiple.Length > 1 Then
                    TextMultiple = TextMultiple.Substring(0, TextMultiple.Length - 1)
                    GestionSaisieMultiple()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues an empty value for each selected cell. The original text is recorded only on a cell's
    ''' first change, so Escape restores the value from before any edit. Cells whose change
    ''' AddChangeValeur refuses are left untouched.
    ''' </summary>
    Private Sub ClearSaisieMultiple()
        TEdit.Text = ""
        TextMultiple = ""
        For i = 0 To mSelectedIJCells.Count - 1
            Dim Cel As Cellule = mSelectedIJCells.Item(i).Cell

            If mModif.AddChangeValeur(mta, Cel.mCol.Nom, Cel.NumLigne, Cel.Typ, "") Then
                If Not Cel.Modified Then Cel.TextAvantModif = Cel.Text
                Cel.Modified = True
                Cel.Text = ""
                Cel.ReDraw()

                ' The cell's new image is drawn into mBMP at once, so the cached bitmap shows the
                ' change before the full redraw.
                If Not Cel.BMP Is Nothing Then
                    Dim gr As Graphics = Graphics.FromImage(mBMP)
                    gr.DrawImage(Cel.BMP, Cel.Rect)
                    gr.Dispose()
                End If
            End If
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Queues TextMultiple for every selected cell. For numeric cells, "." becomes "," so "3.5"
    ''' becomes "3,5"; text that is still not numeric is queued as ",".
    ''' </summary>
    Private Sub GestionSaisieMultiple()
        For i = 0 To mSelectedIJCells.Count - 1
            Dim Cel As Cellule = mSelectedIJCells.Item(i).Cell
            If MyVariable.IsTypeNumeric(Cel.Typ) Then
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

            If Not Cel.BMP Is Nothing Then
                Dim gr As Graphics = Graphics.FromImage(mBMP)
                gr.DrawImage(Cel.BMP, Cel.Rect)
                gr.Dispose()
            End If
        Next
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Arrow keys move to another cell only when the whole text is selected, as it is right after
    ''' AfficheTEditOnCell; otherwise they move the caret. The flag is used and reset in
    ''' TEdit_KeyUp.
    ''' </summary>
    Private Sub TEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyDown
        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.RShiftKey
                IsTEditShiftPressed = True
                Exit Sub
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                If TEdit.SelectionLength = TEdit.Text.Length Then
                    IsOKChangeCellTedit = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors the arrow handling of Pold_KeyUp for the open editor. It redraws first, then selects
    ''' the neighbour and reopens the editor on it.
    ''' </summary>
    Private Sub TEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TEdit.KeyUp
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim aCellule As Cellule = mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell
        If aCellule Is Nothing Then Exit Sub
        If aCellule.BMP Is Nothing Then Exit Sub

        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.RShiftKey
                IsTEditShiftPressed = False
            Case Keys.Up
                If IsOKChangeCellTedit Then
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne - 1))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value -= 1
                        AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception

                    End Try
                End If
            Case Keys.Down
                If IsOKChangeCellTedit Then
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    mTabs.mCols.PremiereLigne = VS.Value
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne + 1))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value += 1
                        AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try
                End If
            Case Keys.Left
                If IsOKChangeCellTedit Then

                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, -1)
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value -= 1
                        AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try
                End If
            Case Keys.Right
                If IsOKChangeCellTedit Then
                    aCellule.Selected = False
                    Dim g As Graphics = Pold.CreateGraphics
                    g.DrawImage(aCellule.BMP, aCellule.Rect)
                    g.Dispose()
                    ReDrawAll()
                    Try
                        mSelectedCol = mTabs.mCols.SelectCol(mSelectedCol.Nom, 1)
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(aCellule.NumLigne))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then HS.Value += 1
                        AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try
                End If
        End Select
        IsOKChangeCellTedit = False
    End Sub

    ''' <summary>
    ''' Enter validates and queues the edit, then moves to the cell below; Shift+Enter is left to
    ''' the text box. Escape hides the editor without storing anything.
    ''' </summary>
    Private Sub TEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TEdit.KeyPress
        If mSelectedIJCells.Count = 0 Then Exit Sub
        Dim Cel As Cellule = mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell
        If Cel Is Nothing Then Exit Sub

        If TEdit.Visible = False Then Exit Sub
        Select Case e.KeyChar
            Case Chr(13)
                If IsTEditShiftPressed Then Exit Sub
                IsTEditShiftPressed = False
                e.Handled = True

                If Cel.Text <> TEdit.Text Then

                    Dim S As String
                    Dim T As Date
                    Dim g As Graphics
                    ' A date column accepts text that IsDate parses, or a number once "." is read
                    ' as ","; numeric columns require a number.
                    If MyVariable.IsTypeDate(Cel.Typ) Then
                        If Not IsDate(TEdit.Text) Then
                            S = TEdit.Text.Replace(".", ",")
                            If Not IsNumeric(S) Then
                                MsgBox("La valeur saisie n'est pas une date, cela ne correspond pas au format de la colonne. ", MsgBoxStyle.Information, "Saisie de données")
                                Exit Sub
                            End If
                        End If
                    ElseIf MyVariable.IsTypeNumeric(Cel.Typ) Then
                        Dim S1 As String = TEdit.Text.Replace(".", ",")
                        If Not IsNumeric(S1) Then
                            MsgBox("La valeur saisie n'est pas un nombre, cela ne correspond pas au format de la colonne. ", MsgBoxStyle.Information, "Saisie de données")
                            Exit Sub
                        End If
                    End If

                    ' AddChangeValeur may refuse the value; the message then speaks of the
                    ' database's integrity rules and the editor stays on the cell.
                    If mModif.AddChangeValeur(mta, mSelectedCol.Nom, Cel.NumLigne, Cel.Typ, TEdit.Text) Then
                        If Not Cel.Modified Then Cel.TextAvantModif = Cel.Text

                        If MyVariable.IsTypeDate(Cel.Typ) Then
                            If Not IsDate(TEdit.Text) Then
                                Cel.Text = TEdit.Text.Replace(".", ",")
                            Else
                                ' Parsed dates are stored as their OLE Automation day number, so
                                ' the cell holds a number rather than the typed text.
                                T = Date.Parse(TEdit.Text)
                                Cel.Text = T.ToOADate.ToString
                            End If
                        ElseIf MyVariable.IsTypeNumeric(Cel.Typ) Then
                            Cel.Text = TEdit.Text.Replace(".", ",")
                        Else
                            ' Text longer than the column is cut to Cel.Longueur, e.g. "Grenoble"
                            ' in a column 5 long becomes "Greno".
                            If TEdit.Text.Length > Cel.Longueur Then
                                Cel.Text = TEdit.Text.Substring(0, Cel.Longueur)
                            Else
                                Cel.Text = TEdit.Text
                            End If
                        End If

                        Cel.Modified = True
                        Cel.Selected = False
                        Cel.ReDraw()


                        If Not Cel.BMP Is Nothing Then
                            g = Graphics.FromImage(mBMP)
                            g.DrawImage(Cel.BMP, Cel.Rect)
                            g.Dispose()
                        End If
                    Else
                        MsgBox("La valeur saisie ne respecte pas les contraintes d'intégrité de la base de données !", _
                               MsgBoxStyle.Information, "Table " & mta.DataBaseTable.TableName)
                        Exit Sub
                    End If
                Else
                    ' Unchanged text queues nothing and only moves the editor to the cell below.
                    Try
                        mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cel.NumLigne + 1))
                        If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value += 1
                        AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                    Catch ex As Exception
                    End Try
                    Pold.Invalidate()
                    Me.Invalidate()
                    Exit Sub
                End If
                Try
                    mSelectedIJCells.Item(mSelectedIJCells.Count - 1) = New MyIJ(mSelectedCol.SelectCell(Cel.NumLigne + 1))
                    If Not mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell.IsDrawable Then VS.Value += 1
                    AfficheTEditOnCell(mSelectedIJCells.Item(mSelectedIJCells.Count - 1).Cell)
                Catch ex As Exception
                End Try
                Pold.Invalidate()
                Me.Invalidate()
                RaiseEvent Modified()
            Case Chr(27)
                TEdit.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Places TEdit over the cell, clipped at the control's right edge. A cell at Left 350 and 100
    ''' wide in a 400-wide control gets an editor 50 wide. Date cells show the formatted TextF when
    ''' it is not empty.
    ''' </summary>
    Private Sub AfficheTEditOnCell(ByVal C As Cellule)
        TEdit.Visible = False
        If C.Width + C.Left <= Me.Width Then
            TEdit.SetBounds(C.Left, C.Top, C.Width, C.Height)
        Else
            TEdit.SetBounds(C.Left, C.Top, Me.Width - C.Left, C.Height)
        End If
        TEdit.Font = SELRAZO.Config.CONFIG.DONNEES.Font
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
        ' On IsFond tables, listeners are told which rows the selected cells cover.
        If IsFond Then
            Dim Num As MyRowIDArray = mSelectedIJCells.GetSelectedNumlignes
            RaiseEvent SelectedCellules(mSelectedCol.Nom, Num)
        End If
        TEdit.Visible = True
        TEdit.Focus()
    End Sub

    ''' <summary>
    ''' Lets other classes raise Modified on this control.
    ''' </summary>
    Public Sub onModified()
        RaiseEvent Modified()
    End Sub

    ''' <summary>
    ''' Lets other classes raise Saved on this control.
    ''' </summary>
    Public Sub onSaved()
        RaiseEvent Saved()
    End Sub

#End Region


#Region "Outils supplémentaires"

    ''' <summary>
    ''' Shadows the inherited VerticalScroll property and exposes VS in its place. Assigning it
    ''' replaces the scrollbar this control uses.
    ''' </summary>
    Shadows Property VerticalScroll() As VScrollBar
        Get
            Return VS
        End Get
        Set(ByVal Value As VScrollBar)
            VS = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes IsFond read-only, for code outside the control.
    ''' </summary>
    ReadOnly Property IsFondDeCarte() As Boolean
        Get
            Return IsFond
        End Get
    End Property

#End Region

End Class
