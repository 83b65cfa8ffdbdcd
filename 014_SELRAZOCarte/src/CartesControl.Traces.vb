' Runs the trace, drawn-object, flux and point-layer commands of the map control. Most public
' methods first check that a map (mCarte) is loaded, and often that a trace is selected, warning
' through LANGMESSAGES otherwise. They then show a dialog and change the collections held by
' mCarte. Redrawing follows one order: redraw the changed item, rebuild the final bitmap with
' RedrawBMPFinal or RedrawBMPFinalPartiel, then invalidate P so the control repaints. Objects go
' to a table through SauverObjets and come back through AjouterObjetsMMT with the same column
' names. Flux commands share the DessinFlux form in DFlux, creating it hidden when it is not open.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formats
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Formes.Dessin.Objets
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Utilities.Tools
Imports Selrazo.Windows.Forms.Base
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Windows.Forms
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.ParseurExpression
Imports Selrazo.Parseur.Fonctions.Mathematiques
Imports Selrazo.Parseur.Fonctions.Strings
Imports Selrazo.Parseur.Fonctions.Conversions
Imports Selrazo.Parseur.Fonctions.DateTemps
Imports Selrazo.Parseur.Fonctions.Booeliennes
Imports Selrazo.Parseur.SymbolToSymbol
Imports Selrazo.Parseur.SymbolToList
Imports System.IO
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities
Imports Selrazo.Utilities.strings
Imports Selrazo.Windows.Forms.Applis
Imports Selrazo.Windows.Forms.Cartes.WSG84ToWMS
Imports Selrazo.FilesName
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Dessin.Tables
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports Selrazo.Carte.Formes.Dessin.Flux
Imports Selrazo.Carte.Formes.Dessin.Points
Imports Selrazo.Carte.Formes.Dessin.Vecteurs
Imports Selrazo.Carte.Formes.Dessin.Rasters
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Couches.Raster
Imports Selrazo.Carte.Couches.Zoom
Imports Selrazo.Carte.Formes.Dessin.Tables.TraceGPS
Imports System.Runtime.InteropServices
Imports Selrazo.Carte.Formes.Dessin.Tables.Vecteur

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Declaration de variables"

#Region "Champs contrôles"

#End Region

#End Region

#Region "Proprietes call Fonctions Generales"
    ''' <summary>
    ''' Asks for a file name with the "Filtre.3" filter and writes the single trace Tr. The format
    ''' is chosen from the extension without regard to case. Any name not ending in .gpx or .mgp
    ''' writes nothing and raises no message.
    ''' </summary>
    Public Sub SaveTrace(ByVal Tr As MyTraceGPS) Implements ICarteControl.SaveTrace
        Dim LeFichier As New SaveFile
        LeFichier.Filter = LANGMESSAGES.GetStringByNumber("Filtre.3")
        If LeFichier.ShowDialog() = DialogResult.OK Then
            If LeFichier.FileName.ToLower.EndsWith(".gpx") Then
                MyMGP.SaveAs(LeFichier.FileName, Tr, Formats.Externes.MyMGP.TypeFichier.GPX)
            ElseIf LeFichier.FileName.ToLower.EndsWith(".mgp") Then
                MyMGP.SaveAs(LeFichier.FileName, Tr, Formats.Externes.MyMGP.TypeFichier.MGP)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same dialog and extension rule as SaveTrace, but the whole trace collection
    ''' mCarte.mTracesGPS is written to one file.
    ''' </summary>
    Public Sub SaveTraces() Implements ICarteControl.SaveTraces
        Dim LeFichier As New SaveFile
        LeFichier.Filter = LANGMESSAGES.GetStringByNumber("Filtre.3")
        If LeFichier.ShowDialog() = DialogResult.OK Then
            If LeFichier.FileName.ToLower.EndsWith(".gpx") Then
                mCarte.mTracesGPS.SaveAs(LeFichier.FileName, Formats.Externes.MyMGP.TypeFichier.GPX)
            ElseIf LeFichier.FileName.ToLower.EndsWith(".mgp") Then
                mCarte.mTracesGPS.SaveAs(LeFichier.FileName, Formats.Externes.MyMGP.TypeFichier.MGP)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The overload without arguments always redraws after opening.
    ''' </summary>
    Public Sub OuvreGPX() Implements ICarteControl.OuvreGPX
        OuvreGPX(True)
    End Sub
    ''' <summary>
    ''' Cancelling the dialog (filter "Filtre.4") leaves the map untouched.
    ''' </summary>
    Public Sub OuvreGPX(ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX
        Dim LeFichier As New OpenFile
        LeFichier.Filter = LANGMESSAGES.GetStringByNumber("Filtre.4")
        If LeFichier.ShowDialog() = DialogResult.OK Then
            OuvreGPX(LeFichier.FileName, Redraw)
        End If
    End Sub
    ''' <summary>
    ''' The reader is chosen from the extension without regard to case. An unknown extension opens
    ''' nothing, so the count does not change and nothing is redrawn.
    ''' </summary>
    Public Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX
        ' Counting the traces before opening lets the test below tell whether the file actually
        ' added a trace.
        Dim t0 As Integer = mCarte.mTracesGPS.Count
        If Path.ToLower.EndsWith(".fitlog") Then
            mCarte.mTracesGPS.Open(Path, Formats.Externes.MyMGP.TypeFichier.FITLOG)
        ElseIf Path.ToLower.EndsWith(".gpx") Then
            mCarte.mTracesGPS.Open(Path, Formats.Externes.MyMGP.TypeFichier.GPX)
        ElseIf Path.ToLower.EndsWith(".tcx") Then
            mCarte.mTracesGPS.Open(Path, Formats.Externes.MyMGP.TypeFichier.TCX)
        ElseIf Path.ToLower.EndsWith(".mgp") Then
            mCarte.mTracesGPS.Open(Path, Formats.Externes.MyMGP.TypeFichier.MGP)
        End If
        ' Only the trace at the last index is redrawn, so if one file adds several traces, only
        ' the last of them gets its own Redraw here.
        If t0 < mCarte.mTracesGPS.Count And Redraw Then
            ' The trace is redrawn first, then the final bitmap is rebuilt, then P is invalidated,
            ' which is the same order used everywhere in this file.
            mCarte.mTracesGPS.Item(mCarte.mTracesGPS.Count - 1).Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Returns the visible area in longitude/latitude. The pixel corners (0,0) and
    ''' (P.Width,P.Height) of the picture box go through map coordinates in mCarte.Projection, then
    ''' into projection 1000 with its coordinate type set to longitudes/latitudes. The rectangle is
    ''' built from those two converted corners as they come.
    ''' </summary>
    Public Function GetLongLatBounds() As MyRectangleF
        Dim P0, P1 As MyTriPoint
        Dim Proj As GeoProjections.IProjection

        P0 = mCarte.GetReelCoordonneesFromPTPBox(0, 0)
        P1 = mCarte.GetReelCoordonneesFromPTPBox(P.Width, P.Height)
        Proj = GeoProjections.Declarations.Projections.ProjByID(1000)
        ' The coordinate type is set before both transforms, so P0 and P1 come out as
        ' longitude/latitude rather than projected values.
        Proj.TypeCoord = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        P0 = P0.GetTransfromProjection(mCarte.Projection, Proj)
        P1 = P1.GetTransfromProjection(mCarte.Projection, Proj)
        Return New MyRectangleF(P0, P1)
    End Function
    ''' <summary>
    ''' Shows warning "Carte.1" without a map and "Carte.35" without a projection. Otherwise it
    ''' opens the tile layer of type T; the third argument is True only when mOpenRaster is not yet
    ''' active.
    ''' </summary>
    Public Sub ActiveOpenStreetMap(ByVal T As Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
        ElseIf mCarte.Projection Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.35")
        Else
            OuvreOpenStreetMap(T, True, Not mCarte.mOpenRaster.IsActive)
        End If
    End Sub
    ''' <summary>
    ''' The new trace gets a free temporary .mgp name and its parent collection before editing. The
    ''' editor opens on the current view bounds and on the tile type of the first active raster.
    ''' Cancelling adds nothing.
    ''' </summary>
    Public Sub CreerTrace()
        Dim Tr As New MyTraceGPS
        Tr.mFileGPX = GetFreeFile("TEMP", "_trace", ".mgp")
        Tr.oParent = mCarte.mTracesGPS
        Dim X As New EditTraceGPS(Tr)
        X.DefaultOrigineBounds = GetLongLatBounds()
        X.mTileType = mCarte.mOpenRaster.GetFirstActiveRaster.mTileType
        If X.ShowDialog = DialogResult.OK Then
            ' Tiles of the type picked in the editor are switched on before the trace is added, so
            ' the new trace is drawn over them.
            ActiveOpenStreetMap(X.mTileType)
            ' A clone of the editor's trace is stored, not the editor's own object. Tr is
            ' reassigned, so the object made at the top of this method is dropped.
            Tr = CType(X.mTrace.Clone(), MyTraceGPS)
            mCarte.mTracesGPS.Add(Tr, False, True)
            Tr.Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Zooms the view onto the selected trace. Warning "Carte.1" means no map and "Carte.7" means
    ''' no selected trace.
    ''' </summary>
    Public Sub ZoomSelectedTrace() Implements ICarteControl.ZoomSelectedTrace
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.7")
            Exit Sub
        End If
        Dim AR As MyRectangleF = mSelectedTrace.GetCarteBounds
        ' The bounds are grown with Inflate(1.05) before zooming, leaving a margin so the trace
        ' does not sit on the edges of the view.
        AR.Inflate(1.05)
        ' A MyZoom object is made only for this one zoom and disposed inside the With block.
        With New MyZoom(Me, MyZoom.ModeEnum.Zoom)
            .ZoomToPBox(AR.ToRectangleF, True, False)
            .Dispose()
        End With
    End Sub


    ''' <summary>
    ''' Same zoom as ZoomSelectedTrace for any trace T, but with no checks: T and mCarte must
    ''' already exist.
    ''' </summary>
    Public Sub ZoomTrace(ByVal T As MyTraceGPS)
        Dim AR As MyRectangleF = T.GetCarteBounds
        AR.Inflate(1.05)
        With New MyZoom(Me, MyZoom.ModeEnum.Zoom)
            .ZoomToPBox(AR.ToRectangleF, True, False)
            .Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Opens the traces drawing dialog modally, seeded with the current view in longitude/latitude
    ''' like CreerTrace.
    ''' </summary>
    Public Sub DessinTraces()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        Dim X As New DessinTraces(Me)
        X.DefaultOrigineBounds = GetLongLatBounds()
        X.ShowDialog()
    End Sub
    ''' <summary>
    ''' Opens the trace activation dialog modally; the dialog gets this control and works on it
    ''' directly.
    ''' </summary>
    Public Sub ActivationTraces()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        Dim X As New ActivationTrace(Me)
        X.ShowDialog()
    End Sub
    ''' <summary>
    ''' Runs the same two checks as ZoomSelectedTrace, then hands the selected trace to
    ''' ProprietesTrace.
    ''' </summary>
    Public Sub ProprietesTraces() Implements ICarteControl.ProprietesTraces
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.7")
            Exit Sub
        End If
        ProprietesTrace(mSelectedTrace)
    End Sub
    ''' <summary>
    ''' Runs the same checks, then hands the selected trace to ProfilTrace.
    ''' </summary>
    Public Sub ProfilTraces() Implements ICarteControl.ProfilTraces
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.7")
            Exit Sub
        End If
        ProfilTrace(mSelectedTrace)
    End Sub
    ''' <summary>
    ''' Edits the marks of the selected trace. On OK, mCarte.FilesID is cleared and refilled from
    ''' the trace's bounds before the partial bitmap rebuild runs. The properties from the dialog
    ''' are copied into the stored trace found by ID, and then only the marks are redrawn.
    ''' </summary>
    Public Sub MarkTraces()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.7")
            Exit Sub
        End If
        Dim X As New MarkTraceGPS(mSelectedTrace)
        If X.ShowDialog() = DialogResult.OK Then
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(mSelectedTrace.GetCarteBounds.ToRectangle)
            ' The stored trace is looked up by the selected trace's ID, and the dialog's copy only
            ' lends its properties to it.
            mCarte.mTracesGPS.Item(mSelectedTrace.ID).GetProprieteFrom(X.mTrace)
            ' The assignment goes through the SelectedTrace property, and the lines after it work
            ' on mSelectedTrace.
            SelectedTrace = mCarte.mTracesGPS.Item(mSelectedTrace.ID)
            ' The wait cursor covers the mark redraw and the partial rebuild and is reset before
            ' the repaint.
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.RedrawMarks()
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Redraws the selected trace only when its attribute series is set to View; otherwise the
    ''' method does nothing after its checks.
    ''' </summary>
    Public Sub AttributsTrace()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.7")
            Exit Sub
        End If
        If mSelectedTrace.mAttributeSeries.View Then
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Passes the selected trace, which may be Nothing, to the SupprimerTrace overload that takes a
    ''' trace.
    ''' </summary>
    Public Sub SupprimerTrace()
        SupprimerTrace(mSelectedTrace)
    End Sub
    ''' <summary>
    ''' Opens the object drawing window without blocking, after the map check and the IsExpire
    ''' check. The window is kept in DObjets.
    ''' </summary>
    Public Function DessinObjets()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Function
        End If
        If IsExpire(False) Then
            Exit Function
        End If
        DObjets = New DessinObjets(AppliForm)
        ' Shown first: its Load sets the texts of the window's language file, the selected group's and identifier's labels among them.
        DObjets.Show()
        ' The control is handed over only after Show, once the window's Load has run.
        DObjets.SetCarteControl(Me)
    End Function
    ''' <summary>
    ''' Writes every object of every group in mCarte.mObjets to the table at Path, one row per
    ''' stored point. Group, ID, type, colours and pen settings repeat on each row of an object.
    ''' Nothing is written without a map, with no groups, or when IsExpire is true.
    ''' </summary>
    Public Sub SauverObjets(ByVal Path As String)
        Dim Parametres As MyVariables
        Dim n As Integer
        Dim Cont As Boolean
        Dim NewTAB As MyTable
        Dim G As MyObjets
        Dim GR As MyObjet
        Dim Entry As DictionaryEntry
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mObjets.Count = 0 Then Exit Sub
        If IsExpire(False) Then Exit Sub

        ' The order of these Add calls fixes the indices 0 to 20 used below: GROUPE=0, ID=1, X=2,
        ' Y=3, TYPE=4, through LINEJOIN=20. AjouterObjetsMMT reads the same names back.
        Parametres = New MyVariables
        Parametres.Add("GROUPE", MyVariable.TypeDeVariable.C, "", "Nom du groupe d'objets", 256)
        Parametres.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant de l'objet", 256)
        Parametres.Add("X", MyVariable.TypeDeVariable.[Double], "0", "Coordonnées X")
        Parametres.Add("Y", MyVariable.TypeDeVariable.[Double], "0", "Coordonnée Y")
        Parametres.Add("TYPE", MyVariable.TypeDeVariable.C, "", "Type d'objet", 256)
        Parametres.Add("R1", MyVariable.TypeDeVariable.Int32, "0", "Composante rouge de la 1ère couleur")
        Parametres.Add("G1", MyVariable.TypeDeVariable.Int32, "0", "Composante verte de la 1ère couleur")
        Parametres.Add("B1", MyVariable.TypeDeVariable.Int32, "0", "Composante bleue de la 1ère couleur")
        Parametres.Add("R2", MyVariable.TypeDeVariable.Int32, "0", "Composante rouge de la 2ème couleur")
        Parametres.Add("G2", MyVariable.TypeDeVariable.Int32, "0", "Composante verte de la 2ème couleur")
        Parametres.Add("B2", MyVariable.TypeDeVariable.Int32, "0", "Composante bleue de la 2ème couleur")
        Parametres.Add("TENSION", MyVariable.TypeDeVariable.[Double], "0", "Tension de la courbure")
        Parametres.Add("EPAISSEURBORD", MyVariable.TypeDeVariable.[Double], "0", "Epaisseur des bordures")
        Parametres.Add("OPACITE", MyVariable.TypeDeVariable.[Double], "0", "Opacité des réseaux")
        Parametres.Add("ISPLEIN", MyVariable.TypeDeVariable.[Boolean], "0", "plein=1 ou vide=0")
        Parametres.Add("ISBORD", MyVariable.TypeDeVariable.[Boolean], "0", "Bordure ou non")

        ' The pen settings are stored as the integer values of their enums and are cast back on
        ' reading.
        Parametres.Add("DASHCAP", MyVariable.TypeDeVariable.Int32, "0", "")
        Parametres.Add("DASHSTYLE", MyVariable.TypeDeVariable.Int32, "0", "")
        Parametres.Add("ENDCAP", MyVariable.TypeDeVariable.Int32, "0", "")
        Parametres.Add("STARTCAP", MyVariable.TypeDeVariable.Int32, "0", "")
        Parametres.Add("LINEJOIN", MyVariable.TypeDeVariable.Int32, "0", "")

        NewTAB = New MyTable
        ' Cont becomes True once any row is written. If it stays False, the file is deleted after
        ' closing, so no header-only table is left.
        Cont = False
        NewTAB.NouveauFichier = Path
        For Each Entry In mCarte.mObjets
            G = CType(Entry.Value, MyObjets)
            For Each GR In G
                ' Every column except X and Y is filled once per object; only items 2 and 3 change
                ' from row to row.
                Parametres.Item(0).Valeur = CStr(Entry.Key)
                Parametres.Item(1).Valeur = GR.ID
                Parametres.Item(4).Valeur = GR.mType.ToString
                Parametres.Item(5).Valeur = GR.Couleur1.R.ToString
                Parametres.Item(6).Valeur = GR.Couleur1.G.ToString
                Parametres.Item(7).Valeur = GR.Couleur1.B.ToString
                Parametres.Item(8).Valeur = GR.Couleur2.R.ToString
                Parametres.Item(9).Valeur = GR.Couleur2.G.ToString
                Parametres.Item(10).Valeur = GR.Couleur2.B.ToString
                Parametres.Item(11).Valeur = GR.Tension.ToString
                Parametres.Item(12).Valeur = GR.BorderWidth.ToString
                Parametres.Item(13).Valeur = GR.Opacite.ToString
                ' CInt(True) is -1 in Visual Basic, so true flags are written as -1, not 1.
                ' AjouterObjetsMMT reads any non-zero value as True.
                Parametres.Item(14).Valeur = CInt(GR.IsPlein).ToString
                Parametres.Item(15).Valeur = CInt(GR.IsBord).ToString
                Parametres.Item(16).Valeur = CInt(GR.DashCap).ToString
                Parametres.Item(17).Valeur = CInt(GR.DashStyle).ToString
                Parametres.Item(18).Valeur = CInt(GR.EndCap).ToString
                Parametres.Item(19).Valeur = CInt(GR.StartCap).ToString
                Parametres.Item(20).Valeur = CInt(GR.LineJoin).ToString
                ' A rectangle or ellipse takes two rows whose X/Y columns hold first the corner,
                ' then the size. For example, Rect (10,20,100,50) gives the rows X=10,Y=20 and
                ' X=100,Y=50.
                Select Case GR.mType
                    Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                        Parametres.Item(2).Valeur = GR.Rect.X.ToString
                        Parametres.Item(3).Valeur = GR.Rect.Y.ToString
                        NewTAB.RempliTab(Parametres, True)
                        Parametres.Item(2).Valeur = GR.Rect.Width.ToString
                        Parametres.Item(3).Valeur = GR.Rect.Height.ToString
                        NewTAB.RempliTab(Parametres, True)
                        Cont = True
                    Case Else
                        ' Other shapes write one row per point of mOp. An object whose mOp is
                        ' Nothing writes no row, so it is absent when the file is read back.
                        If Not IsNothing(GR.mOp) Then
                            For n = 0 To GR.mOp.Length - 1
                                Parametres.Item(2).Valeur = GR.mOp(n).X.ToString
                                Parametres.Item(3).Valeur = GR.mOp(n).Y.ToString
                                NewTAB.RempliTab(Parametres, True)
                                Cont = True
                            Next
                        End If
                End Select
            Next
        Next
        ' The table is finished and closed before the empty-file check, so EffaceFichier works on
        ' a closed file.
        NewTAB.RempliFin()
        NewTAB.CloseTable()

        If Not Cont Then NewTAB.EffaceFichier()
    End Sub
    ''' <summary>
    ''' Reads back a table written by SauverObjets and adds its objects to the map: a rectangle
    ''' or ellipse is read from two rows (corner, then size), the other shapes from one row per
    ''' vertex. An object whose group and ID already exist replaces the old one.
    ''' </summary>
    Public Sub AjouterObjetsMMT(ByVal Path As String, ByVal Redessine As Boolean)
        ' A missing map or file ends the method silently. Missing required columns give warning
        ' "Carte.69" after the table is closed.
        If mCarte Is Nothing Then Exit Sub
        If Not IO.File.Exists(Path) Then Exit Sub
        Dim T As New MyTable
        T.Fichier = Path
        Dim Manque As String = ""
        T.IsVarInTab("GROUPE ID X Y TYPE", Manque)
        If Manque <> "" Then
            T.CloseTable()
            LANGMESSAGES.GetAvertissement("Carte.69")
            Exit Sub
        End If
        ' Noms repeats the column order of SauverObjets. Pos(k) is IndiceVar minus one, and the
        ' checks below treat a negative value as a missing column, so only the five columns named
        ' above are required.
        Dim Noms() As String = {"GROUPE", "ID", "X", "Y", "TYPE", "R1", "G1", "B1", "R2", "G2", "B2", "TENSION", "EPAISSEURBORD", "OPACITE", "ISPLEIN", "ISBORD", "DASHCAP", "DASHSTYLE", "ENDCAP", "STARTCAP", "LINEJOIN"}
        Dim Pos(Noms.Length - 1) As Integer
        For k As Integer = 0 To Noms.Length - 1
            Pos(k) = T.IndiceVar(Noms(k)) - 1
        Next
        ' Lu holds the object for each key, Groupes its group name, Ordre the order in which keys
        ' are first met, and NbLignes how many rows each object has consumed so far.
        Dim Lu As New Dictionary(Of String, MyObjet)
        Dim Groupes As New Dictionary(Of String, String)
        Dim Ordre As New List(Of String)
        Dim NbLignes As New Dictionary(Of String, Integer)
        For i As Integer = 1 To T.N
            Dim L() As String = T.RecupLigneTexte(i)
            ' Val gives "" for a missing column or a short row, and Num then reads that "" as 0.
            Dim Val As Func(Of Integer, String) = Function(k As Integer) If(Pos(k) >= 0 AndAlso Pos(k) < L.Length, L(Pos(k)), "")
            Dim Num As Func(Of Integer, Double) = Function(k As Integer) LireNombre(Val(k))
            ' The key joins group and ID with a tab, so the same ID in two groups gives two
            ' separate objects.
            Dim Cle As String = Val(0) & vbTab & Val(1)
            Dim O As MyObjet = Nothing
            ' Only the first row of an object sets its type and style; later rows with the same
            ' key only add geometry.
            If Not Lu.TryGetValue(Cle, O) Then
                O = New MyObjet
                O.ID = Val(1)
                Try
                    ' The type name is matched without regard to case. Text that names no
                    ' TypeObjet member makes the object a Polygone.
                    O.mType = CType([Enum].Parse(GetType(MyObjet.TypeObjet), Val(4), True), MyObjet.TypeObjet)
                Catch ex As Exception
                    O.mType = MyObjet.TypeObjet.Polygone
                End Try
                ' The presence of the R column alone decides whether the colour is read.
                ' Color.FromArgb throws for a component outside 0 to 255.
                If Pos(5) >= 0 Then O.Couleur1 = Color.FromArgb(CInt(Num(5)), CInt(Num(6)), CInt(Num(7)))
                If Pos(8) >= 0 Then O.Couleur2 = Color.FromArgb(CInt(Num(8)), CInt(Num(9)), CInt(Num(10)))
                If Pos(11) >= 0 Then O.Tension = CSng(Num(11))
                If Pos(12) >= 0 Then O.BorderWidth = CInt(Num(12))
                If Pos(13) >= 0 Then O.Opacite = CInt(Num(13))
                ' Any non-zero cell reads as True, which covers the -1 that SauverObjets writes.
                If Pos(14) >= 0 Then O.IsPlein = Num(14) <> 0
                If Pos(15) >= 0 Then O.IsBord = Num(15) <> 0
                If Pos(16) >= 0 Then O.DashCap = CType(CInt(Num(16)), Drawing2D.DashCap)
                If Pos(17) >= 0 Then O.DashStyle = CType(CInt(Num(17)), Drawing2D.DashStyle)
                If Pos(18) >= 0 Then O.EndCap = CType(CInt(Num(18)), Drawing2D.LineCap)
                If Pos(19) >= 0 Then O.StartCap = CType(CInt(Num(19)), Drawing2D.LineCap)
                If Pos(20) >= 0 Then O.LineJoin = CType(CInt(Num(20)), Drawing2D.LineJoin)
                Lu.Add(Cle, O)
                Groupes.Add(Cle, Val(0))
                Ordre.Add(Cle)
                NbLignes.Add(Cle, 0)
            End If
            ' What X and Y mean depends on the type and on the row's rank within its object.
            Dim X As Double = Num(2), Y As Double = Num(3)
            Select Case O.mType
                Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                    ' For a rectangle or ellipse, the first row sets the corner with zero size and
                    ' each later row sets the size. For example, rows (10,20) then (100,50) give
                    ' Rect(10,20,100,50), and a third row would replace the size again.
                    If NbLignes(Cle) = 0 Then
                        O.Rect = New Rectangle(CInt(X), CInt(Y), 0, 0)
                    Else
                        O.Rect = New Rectangle(O.Rect.X, O.Rect.Y, CInt(X), CInt(Y))
                    End If
                Case Else
                    ' Vertices are appended in file order, so the row order in the table is the
                    ' point order of the shape.
                    O.AddPoint(X, Y)
            End Select
            NbLignes(Cle) += 1
        Next
        T.CloseTable()
        ' Objects enter the map in the order their keys first appeared. A group missing from
        ' mObjets is created, and SetParentCarte is called on the group after each addition.
        For Each Cle As String In Ordre
            Dim Gr As String = Groupes(Cle)
            If Not mCarte.mObjets.CleExiste(Gr) Then mCarte.mObjets.Add(Gr, New MyObjets)
            Dim Os As MyObjets = mCarte.mObjets(Gr)
            If Os.ObjetExiste(Lu(Cle).ID) Then Os.Remove(Lu(Cle).ID)
            Os.Add(Lu(Cle))
            Os.SetParentCarte(mCarte)
        Next
        ' Without Redessine the objects are stored but the screen stays as it was until some later
        ' redraw.
        If Redessine Then
            mCarte.RedrawObjets()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A number of a table cell, written with a dot or a comma; 0 when it does not read.
    ''' </summary>
    Private Shared Function LireNombre(ByVal S As String) As Double
        Dim D As Double
        ' The comma is turned into a dot before parsing with the invariant culture, so "1,5" reads
        ' as 1.5. A thousands separator such as "1,234.5" becomes "1.234.5", which fails and gives
        ' 0, and "" also gives 0.
        If Double.TryParse(S.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, D) Then Return D
        Return 0
    End Function

    ''' <summary>
    ''' Adds the saved chart Path (.mmg) to the map, 300 by 200 pixels in the middle of the map,
    ''' under a free ID made from the file name.
    ''' </summary>
    Public Sub AjouteMMG(ByVal Path As String)
        ' Without a map the warning is "Carte.64" rather than "Carte.1". A missing file ends the
        ' method silently.
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        If Not IO.File.Exists(Path) Then Exit Sub
        Dim G As New Couches.Graphiques.MyGraphique
        ' GetFreeID starts from the file name without extension, so adding the same file twice
        ' gives two charts under different IDs.
        G.ID = mCarte.mGraphiques.GetFreeID(IO.Path.GetFileNameWithoutExtension(Path))
        G.Size = New Size(300, 200)
        ' Integer division gives the middle, so a map 801 pixels wide puts the chart at x 400.
        G.Position = New Point(mCarte.mWidth \ 2, mCarte.mHeight \ 2)
        G.Fichier = Path
        mCarte.mGraphiques.Add(G)
        ' Only the new chart is redrawn, by its ID, before the final bitmap is rebuilt.
        mCarte.RedrawGraphiques(G.ID)
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Creates a flux layer in two dialogs: a group name, then the properties of a new MyFlux.
    ''' Cancelling either one adds nothing. On OK, the properties are copied from the dialog's
    ''' working flux, which is then disposed, and the layer is stored under the typed name.
    ''' </summary>
    Public Sub CreerCoucheFlux()
        If mCarte Is Nothing Then Exit Sub
        Dim DLG As New AddGroupe(mCarte.mListeCouches)
        Dim DLG2 As DessinFluxProprietes
        Dim NewObj As MyFlux
        Dim DI As DessinFluxIdentifiant

        If DLG.ShowDialog = DialogResult.OK Then
            NewObj = New MyFlux
            DLG2 = New DessinFluxProprietes(mCarte, NewObj)
            If DLG2.ShowDialog = DialogResult.OK Then
                NewObj.GetProprietesFromFlux(DLG2.mFlux)
                DLG2.mFlux.Dispose()
                NewObj.SetParentCarte(mCarte)
                mCarte.mListeCouches.Add(DLG.NomGR.Text, NewObj)
                ' The layer is fetched back from mListeCouches by the same name, and the
                ' identifier window opens on it without blocking.
                DI = New DessinFluxIdentifiant(Nothing, AppliForm, Me, CType(mCarte.mListeCouches.Item(DLG.NomGR.Text), MyFlux))
                DI.Show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Saves the selected flux group. The layer type comes from the text of ListeGroupe through
    ''' Enum.Parse, which throws if that text names no TypeDeParent member.
    ''' </summary>
    Public Sub EnregistrerGroupeFluxSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim mType As Fonctions.TypeDeParent = CType(System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim St As String


        Select Case mType
            Case Fonctions.TypeDeParent.Flux
                ' When no DessinFlux form exists, one is created, shown and then hidden. The group
                ' name is saved before this and written back after, so the name used below is the
                ' one selected before the form appeared.
                If DFlux Is Nothing Then
                    St = mPanelDC.NomGroupe.Text
                    DFlux = New DessinFlux(AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                    mPanelDC.NomGroupe.Text = St
                End If
                ' The form is used for this one save and closed straight after.
                DFlux.EnregistrerFluxGroupeSous(mPanelDC.NomGroupe.Text)
                DFlux.Close()
            ' Any selection other than a flux group gives warning "Carte.6".
            Case Else
                If mCarte.Flux.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Follows the same steps as EnregistrerGroupeFluxSelectionne, but the hidden or existing
    ''' DessinFlux form opens the values of the selected flux group.
    ''' </summary>
    Public Sub OuvreValeursFluxGroupeSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim mType As Fonctions.TypeDeParent = CType(System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim St As String


        Select Case mType
            Case Fonctions.TypeDeParent.Flux
                If DFlux Is Nothing Then
                    St = mPanelDC.NomGroupe.Text
                    DFlux = New DessinFlux(AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                    mPanelDC.NomGroupe.Text = St
                End If
                DFlux.OuvreValeursFlux(mPanelDC.NomGroupe.Text)
                DFlux.Close()
            Case Else
                If mCarte.Flux.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Each call makes a new visible DessinFlux form and stores it in DFlux, replacing the previous
    ''' reference.
    ''' </summary>
    Public Function DessinFlux()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Function
        End If
        DFlux = New DessinFlux(AppliForm, Me)
        DFlux.Show()
    End Function
    ''' <summary>
    ''' After the map and IsExpire checks, reuses DFlux or creates it hidden, lets it open a flux,
    ''' then closes it.
    ''' </summary>
    Public Function AjouterFlux()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Function
        End If
        If IsExpire(False) Then
            Exit Function
        End If
        If DFlux Is Nothing Then
            DFlux = New DessinFlux(AppliForm, Me)
            DFlux.Show()
            DFlux.Visible = False
        End If
        DFlux.OuvreFlux()
        DFlux.Close()
    End Function
    ''' <summary>
    ''' Builds a flux layer from the table file Table and returns it, or returns Nothing when the
    ''' file does not exist. The layer is added to mListeCouches before its rows are read.
    ''' </summary>
    Friend Function OuvreOursins(ByVal Table As String, ByVal TPOri As Fonctions.TypeDeParent, ByVal NomCoucheOri As String, ByVal TPDest As Fonctions.TypeDeParent, ByVal NomCoucheDest As String, ByVal Id As String, ByVal IDOri As String, ByVal IDDest As String) As MyCoucheFactory
        Dim Fichier As String
        Dim Couche As MyFlux
        Dim NomCouche As String
        Dim T As MyTable
        Dim C As MyFlu
        Dim FIndex, SIndex, DIndex As Integer
        Dim Vars As MyVariables
        Dim Fi, i As Integer
        Dim fe As FileInfo
        Dim ligne() As String
        If IO.File.Exists(Table) Then
            T = New MyTable
            T.Fichier = Table
            fe = New FileInfo(T.Fichier)
            ' The layer name is the file name up to its last dot, with a number appended while the
            ' name is taken. For example, "flux.txt" gives "flux", then "flux0", "flux1" and so
            ' on.
            Fichier = fe.Name.Substring(0, fe.Name.LastIndexOf("."))
            NomCouche = Fichier
            i = 0
            Do While mCarte.mListeCouches.CleExiste(NomCouche)
                NomCouche = Fichier & i.ToString
                i += 1
            Loop
            Couche = New MyFlux
            mCarte.mListeCouches.Add(NomCouche, Couche)
            ' The identifier, origin and destination column indices are looked up by the names
            ' passed in, and DIndex comes from IDOri and SIndex from IDDest.
            Vars = T.VariablesAttributs()
            FIndex = Vars.IndiceVariable(Id)
            DIndex = Vars.IndiceVariable(IDOri)
            SIndex = Vars.IndiceVariable(IDDest)
            ' Each row becomes one MyFlu holding its identifier and its row number, marked as not
            ' drawn yet. The Id parameter is reused to hold the current row's identifier.
            For Fi = 1 To T.N
                ligne = T.RecupLigneTexte(Fi)
                Id = ligne(FIndex)
                C = New MyFlu
                C.Identifiant = Id
                C.IndexPostionDansFichier = Fi
                C.IsDessine = False
                Couche.Add(C)
            Next
            ' The reading table is closed, and the layer gets its own MyTable on the same file.
            ' Its variables are imported from that table's attributes, and the three column
            ' indices are set with the origin and destination layer types and names before the
            ' table is closed.
            T.CloseTable()
            Couche.SetParentCarte(mCarte)
            Couche.TableSELRAZO = New MyTable
            Couche.TableSELRAZO.Fichier = T.Fichier
            Couche.Variables = New Base.Variables.MyVariables()
            Couche.Variables.AddImport(Couche.TableSELRAZO.VariablesAttributs())
            Couche.SetIDIndex(FIndex)
            Couche.SetIDOriIndex(DIndex, TPOri, NomCoucheOri)
            Couche.SetIDDestIndex(SIndex, TPDest, NomCoucheDest)
            Couche.TableSELRAZO.CloseTable()
            Return Couche
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Follows the same two-dialog steps as CreerCoucheFlux, but for a point layer (MyVilles) and
    ''' its identifier window.
    ''' </summary>
    Public Sub CreerCouchePoints()
        If mCarte Is Nothing Then Exit Sub
        Dim DLG As New Formes.Dessin.Polygones.AddGroupe(mCarte.mListeCouches)
        Dim DLG2 As DessinVillesProprietes
        Dim DLG3 As DessinVillesIdentifiants
        Dim NewObj As MyVilles

        If DLG.ShowDialog = DialogResult.OK Then
            NewObj = New MyVilles
            DLG2 = New DessinVillesProprietes(mCarte, NewObj)
            If DLG2.ShowDialog = DialogResult.OK Then
                NewObj.GetProprietesFromVilles(DLG2.mVilles)
                DLG2.mVilles.Dispose()
                NewObj.SetParentCarte(mCarte)
                mCarte.mListeCouches.Add(DLG.NomGR.Text, NewObj)
                DLG3 = New DessinVillesIdentifiants(Nothing, AppliForm, Me, CType(mCarte.mListeCouches.Item(DLG.NomGR.Text), MyVilles))
                DLG3.Show()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Opens the point count dialog for the point layer selected in the panel. A group not found as
    ''' points ends the method silently, and any other layer type gives warning "Carte.14".
    ''' </summary>
    Public Sub CompterPoints()
        If mCarte Is Nothing Then Exit Sub
        Dim mType As Fonctions.TypeDeParent = CType(System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim St As String
        Dim M As MyVilles
        Dim Frm As NPointsZones


        Select Case mType
            Case Fonctions.TypeDeParent.Point
                St = mPanelDC.NomGroupe.Text
                M = CType(mCarte.Points(St), MyVilles)
                If M Is Nothing Then Exit Sub
                Frm = New NPointsZones(Me, M)
                Frm.ShowDialog()
            Case Else
                LANGMESSAGES.GetAvertissement("Carte.14")
        End Select
    End Sub
    ''' <summary>
    ''' Opens the potentials dialog on the layer returned by GetCoucheFactorySelected; nothing
    ''' happens when none is selected.
    ''' </summary>
    Public Sub Potentiels()
        If mCarte Is Nothing Then Exit Sub
        Dim Frm As PotentielPoints
        Dim C As MyCoucheFactory
        C = GetCoucheFactorySelected()
        If C IsNot Nothing Then
            Frm = New PotentielPoints(Me, C)
            Frm.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Copies the selected circle layer into a new point layer. Each circle gives one point with
    ''' the same identifier, row index, cloned coordinates and background. A layer that is not a
    ''' circle layer gives warning "Carte.15".
    ''' </summary>
    Public Sub ExportCerclesToPoints()
        Dim mType As Fonctions.TypeDeParent = CType(System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim St As String
        Dim CC As MyCercles
        Dim NomEx As String
        Dim i As Integer
        Dim NewPt As MyVilles
        Dim C As MyCercle
        Dim Ptc As MyVille
        Select Case mType
            Case Fonctions.TypeDeParent.Cercle
                St = mPanelDC.NomGroupe.Text
                CC = CType(mCarte.Cercles(St), MyCercles)
                If CC Is Nothing Then Exit Sub
                NewPt = New MyVilles
                NewPt.SetParentCarte(mCarte)
                For i = 0 To CC.Count - 1
                    C = CType(CC.Item(i), MyCercle)
                    Ptc = New MyVille
                    Ptc.Identifiant = C.Identifiant
                    Ptc.IndexPostionDansFichier = C.IndexPostionDansFichier
                    Ptc.Parent = NewPt
                    ' The coordinates are cloned, so moving a point does not move its circle.
                    Ptc.Coord = CType(C.Coord.Clone(), GeoProjections.MyTriPoint)
                    Ptc.Puce.mPuce.Back.GetProprietesFromBackground(C.Back)
                    NewPt.Add(Ptc)
                Next
                ' The name is the group name plus "_POITNS" and the first free number from 1. For
                ' example, "ZONES" with "ZONES_POITNS1" already taken gives "ZONES_POITNS2".
                NomEx = St & "_POITNS"
                i = 1
                Do While mCarte.mListeCouches.CleExiste(NomEx & i.ToString)
                    i += 1
                Loop
                mCarte.mListeCouches.Add(NomEx & (i).ToString, NewPt)
                ' The attribute copy and the redraw happen only when EnregistrerGroupeSous returns
                ' True; otherwise the new layer stays in the list undrawn.
                If mCarte.mListeCouches.EnregistrerGroupeSous(NomEx & (i).ToString) Then
                    If CC.TableSELRAZO IsNot Nothing Then
                        ' The new layer's table is closed before File.Copy overwrites its file
                        ' with the circle layer's table, and DataBind then rebinds the points to
                        ' the copied data.
                        NewPt.TableSELRAZO.CloseTable()
                        IO.File.Copy(CC.TableSELRAZO.Fichier, NewPt.TableSELRAZO.Fichier, True)
                        NewPt.DataBind(False)

                    End If

                    ' The progress bar is set up with 3 and runs around the point redraw, the
                    ' legend redraw and the final bitmap rebuild.
                    InitialiseProgressBar(3)
                    onDemarreProgress()
                    NewPt.ReDrawIA()
                    mCarte.mListeCouches.RedrawLegende()
                    mCarte.RedrawBMPFinal()
                    onFinProgress()
                    P.Invalidate()
                End If

            Case Else
                LANGMESSAGES.GetAvertissement("Carte.15")
        End Select
    End Sub

#End Region

End Class
