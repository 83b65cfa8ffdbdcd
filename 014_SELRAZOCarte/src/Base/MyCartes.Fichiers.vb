' Opens, saves, exports and edits a map made of zone items, each with a geometry file (.msh) and
' an attribute table (.selrazo). OpenPathMIGetMSH finds the table, rebuilds Variables from its
' attribute columns, checks that the .msh exists and then opens the sub-layers in mListeCouches.
' The save methods go the other way through MyMIGtoMSH, and the export methods write a bitmap or
' an SVG sized by mWidth and mHeight. Items are found by Identifiant, first through IDIndexIndex
' and then by a linear scan that resumes at iAccel. The bulk Add and Remove overloads pass False
' down and call ConstruitIDIndex at most once at the end.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Selrazo.Carte.Base
Imports Selrazo.Editeur
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Formats.Internes
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Base.Variables

Namespace Base

    ''' <summary>
    ''' The map is itself a layer that holds its zones as items, so most members here keep the item
    ''' collection, TableSELRAZO, Variables and the ID index in step.
    ''' </summary>
    Public Class MyCartes
        Inherits MyCoucheFactory
        Implements ICalque, IDrawable, ITableauAble, ICarte

#Region "Ouverture et sauvegarde de la carte"
        ' ------------------------------------------------------------------------------------------------------------
        ' Ouverture de la Table SELRAZO
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Function OpenPathMIGetMSH() As Boolean

            ' The table is replaced before any check, so after a False return TableSELRAZO is a
            ' new, empty MyTable.
            TableSELRAZO = New MyTable
            'On cherche si elle existe dans le repertoire
            If System.IO.File.Exists(PathTableSELRAZO) Then
                ' The exact path wins, and PathTableSELRAZO is kept as given.
                TableSELRAZO.Fichier = PathTableSELRAZO
            Else
                ' Lookup order is the exact path first, then the named library folder with
                ' NomFicTableSELRAZO plus ".selrazo". A hit in the library updates
                ' PathTableSELRAZO.
                If LibTableSELRAZO <> Nothing Then
                    ' Reached only with a non-empty library name, since VB compares a String with
                    ' Nothing as with an empty string. The name must be registered in the
                    ' configured library list, whose entry gives the folder to search.
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTableSELRAZO) Then
                        Dim Repertoire As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(LibTableSELRAZO)
                        If System.IO.File.Exists(System.IO.Path.Combine(Repertoire, NomFicTableSELRAZO & ".selrazo")) Then
                            PathTableSELRAZO = System.IO.Path.Combine(Repertoire, NomFicTableSELRAZO & ".selrazo")
                            TableSELRAZO.Fichier = PathTableSELRAZO
                        Else
                            ' Returns False with TableSELRAZO left as the empty table created
                            ' above and Variables untouched.
                            LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.78") & NomFicTableSELRAZO & LANGMESSAGES.GetStringByNumber("Carte.79") & LibTableSELRAZO & "." & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.80"))
                            Return False
                        End If
                    Else
                        ' Unregistered library name: this warning cites PathTableSELRAZO rather
                        ' than the library file name.
                        LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.78") & PathTableSELRAZO & LANGMESSAGES.GetStringByNumber("Carte.79") & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.80"))
                        Return False
                    End If
                Else
                    ' No library name at all: nothing else is searched.
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.82", "LIB", LibTableSELRAZO) & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.81"))
                    Return False
                End If
            End If
            'Si on charge la carte
            Dim V As Base.Variables.MyVariables
            ' Reopening an existing map: the old variable set is cloned, a fresh set is built from
            ' the table's attribute columns, and the clone's properties are copied back onto it so
            ' they survive the reload. The clone is disposed once it has been copied.
            If Variables IsNot Nothing Then
                V = Variables.Clone
                Variables = New Base.Variables.MyVariables
                Variables.AddImport(TableSELRAZO.VariablesAttributs)
                Variables.SetProprietes(V)
                V.Dispose()
            Else
                'Si c'est une nouvelle carte
                Variables = New Base.Variables.MyVariables
                Variables.AddImport(TableSELRAZO.VariablesAttributs)
            End If
            'Ici on force les index à ne pas exister car il ne faut pas les reconstruire
            If ValeurIndex >= Variables.Count Then ValeurIndex = -1
            ' IDIndex and ValeurIndex are positions in Variables. A position at or past the new
            ' column count is set to -1, meaning no column. For example, with 5 columns the valid
            ' range is 0 to 4, so a stored 5 from a wider table becomes -1 and can't address a
            ' missing column.
            If IDIndex >= Variables.Count Then IDIndex = -1


            ' A missing or stale FichierSourceMSH is replaced, so a map opened with only a table
            ' path still finds its geometry beside the table.
            If Not System.IO.File.Exists(FichierSourceMSH) Then
                ' The geometry falls back to the table path with its extension changed, e.g.
                ' "zones.selrazo" gives "zones.msh". PathTableSELRAZO must contain a dot here.
                FichierSourceMSH = PathTableSELRAZO.Substring(0, PathTableSELRAZO.LastIndexOf(".")) & ".msh"
            End If
            ' Geometry is still missing after the fallback, so the warning names the path tried.
            ' Returning False here leaves TableSELRAZO and Variables already replaced.
            If Not System.IO.File.Exists(FichierSourceMSH) Then
                LANGMESSAGES.GetAvertissement("Carte.168", "FICHIER", FichierSourceMSH)
                Return False
            End If

            'Ouvre les couches pour lire les polygones
            mListeCouches.OpenPathMIGetMSH()
            ' True only says that both files were found and that the sub-layers were asked to
            ' open. It does not mean items were loaded by this method.
            Return True

        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Sauvegarde de la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Sauvegarde du .msh de la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub SauverMSH(ByVal Path As String)
            ' Passes the map's current IsOpenPTS, so the writer is told whether the zones' points
            ' are in memory.
            SauverMSH(Path, IsOpenPTS)
        End Sub

        ''' <summary>
        ''' Writes the zones to Path (.msh, with its .selrazo beside it); IsOpenPTS tells whether the
        ''' zones' points are already loaded.
        ''' </summary>
        Public Overloads Sub SauverMSH(ByVal Path As String, ByVal IsOpenPTS As Boolean)
            Dim CV As New Formats.MSH.MyMIGtoMSH
            ' ChangeExtension with Nothing strips the extension: "zones.msh" becomes "zones".
            ' MyMIGtoMSH receives that base name together with the whole map.
            CV.Save(IO.Path.ChangeExtension(Path, Nothing), Me, IsOpenPTS)
        End Sub

        ''' <summary>
        ''' Saves the selected items of the map, with their attribute rows, as Pref.msh and
        ''' Pref.selrazo (the same steps as a layer's selection save).
        ''' </summary>
        Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As Config.Index.MyRowIDArray)
            ' Nothing is saved when the selection is empty or no table is open.
            If ArrayIndexSelection.Count = 0 OrElse TableSELRAZO Is Nothing Then Exit Sub
            ' A throwaway map collects the selected zones. It shares this map's geometry source
            ' and projection, and its new table gets the same attribute columns.
            Dim Cs As New MyCartes
            Cs.TableSELRAZO = New Data.MyTable
            Cs.TableSELRAZO.Fichier = Pref & ".selrazo"
            Dim MyVarMT As Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            Cs.TableSELRAZO.InitTab(MyVarMT)
            Cs.FichierSourceMSH = FichierSourceMSH
            Cs.Projection = Projection
            ' Entries are row positions, and one is used only if it is below the table's row count
            ' N; with N = 10 that means rows 0 to 9.
            For i = 0 To ArrayIndexSelection.Count - 1
                If ArrayIndexSelection(i) + 1 <= TableSELRAZO.N Then
                    Dim C As MyCarte = Me(ArrayIndexSelection(i))
                    If Not C Is Nothing Then
                        Cs.Add(C)
                        ' The zone's attribute line is read by its position in this map's table
                        ' file and loaded into the shared variable set. It is then appended as a
                        ' new row of the copy, so the rows follow the selection order.
                        MyVarMT.SetValues(TableSELRAZO.RecupLigneTexte(C.IndexPostionDansFichier))
                        Cs.TableSELRAZO.RempliTab(MyVarMT, True)
                    End If
                End If
            Next
            ' RempliFin finalises the new table before it is closed. This map's own table is
            ' closed as well, and only after both are closed is the geometry written through the
            ' copy.
            Cs.TableSELRAZO.RempliFin()
            Cs.TableSELRAZO.CloseTable()
            TableSELRAZO.CloseTable()
            Cs.SauverMSH(Pref & ".msh")
        End Sub

#End Region

#Region "Gestion de la carte"

        ' ------------------------------------------------------------------------------------------------------------
        ' LISSAGE DES COULEURS DES CHOROLEGENDES
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub LissageCouleurs(ByVal TL As MyLissageCouleurs.TypeDeLissage _
                                       , ByVal RL As MyLissageCouleurs.RayonLissage _
                                       , ByVal Rayon As Integer)
            ' The smoothing works on this map's zones, and the redraws below are what make the new
            ' colours visible.
            Dim Lissage As New MyLissageCouleurs(Me, TL, RL, Rayon)
            Lissage.LissageCouleurs()
            ' A two-step progress bar is started only when mP is set, but onFinProgress and
            ' Invalidate run in every case.
            If mP IsNot Nothing Then
                CarteControl.InitialiseProgressBar(2)
                CarteControl.onDemarreProgress()
            End If
            Me.RedrawInterieur()
            Me.RedrawBMPFinal()
            onFinProgress()
            Me.Invalidate()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Propriété largeur bande IGN
        ' ------------------------------------------------------------------------------------------------------------
        <CategoryAttribute("Cadre"), _
         DescriptionAttribute("Largeur")> _
        Public Property Largeur() As Integer
            Get
                ' The same width drives the SVG header and the placement of the caption band in
                ' the SVG export.
                Return mWidth
            End Get
            Set(ByVal Value As Integer)
                mWidth = Value
            End Set
        End Property

        ' ------------------------------------------------------------------------------------------------------------
        ' Propriété hauteur bande IGN
        ' ------------------------------------------------------------------------------------------------------------
        <CategoryAttribute("Cadre"), _
         DescriptionAttribute("Hauteur")> _
        Public Property Hauteur() As Integer
            Get
                ' The same height drives the SVG header and the placement of the caption band.
                Return mHeight
            End Get
            Set(ByVal Value As Integer)
                mHeight = Value
            End Set
        End Property

        ' ------------------------------------------------------------------------------------------------------------
        ' Ouvre un fichier DEM
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub OuvreDEMFile(ByVal Path As String, ByVal SaveReseaux As Boolean)
            ' Replaces any DEM opened before.
            mDem = New Selrazo.Carte.Formats.Externes.MyDEM(Path)
            ' With SaveReseaux set, each network in Reseaux takes its Z coordinates from the new
            ' DEM. Otherwise the networks are not touched here.
            If SaveReseaux Then
                For Each de As DictionaryEntry In Reseaux
                    DirectCast(de.Value, MyReseaux).SetZCoordFromDem()
                Next
            End If
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Ouvre la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub OuvreCARTE(ByVal Path As String)
            ' A name not found as given is looked up through the library list under the "MIC" key.
            ' If it is still absent, the call returns silently and the map is unchanged.
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")
                If Not File.Exists(Path) Then
                    Exit Sub
                End If
            End If
            SetOpenXML(Path, False)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Ouvre le style de la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub OuvreStyleCARTE(ByVal Path As String, ByVal Redessine As Boolean)
            ' Same lookup and silent return as OuvreCARTE, after which only the style is read.
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")
                If Not File.Exists(Path) Then
                    Exit Sub
                End If
            End If
            SetOpenStyleXML(Path)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Enregistre la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub EnregistreCARTE(ByVal Path As String)
            ' When saving, a path that does not exist yet is still passed through the library
            ' lookup under "MIC", and whatever that returns is written without an existence check.
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")
            End If
            SaveXML(Path)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Enregistre la carte en image
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub EnregistreImage(ByVal Path As String, ByVal F As ImageFormat)
            ' The library key is the format's name from ImageFormat.ToString.
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, F.ToString)
            End If
            ' The rendered bitmap is disposed right after Save, so nothing of it is kept by the
            ' map.
            Dim bp As Bitmap = GetBitmap(True)
            bp.Save(Path, F)
            bp.Dispose()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Enregistre la carte en image avec un fond quadrillé
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub EnregistreImageMovable(ByVal Path As String, ByVal F As ImageFormat)
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, F.ToString)
            End If
            ' Same steps as EnregistreImage, but the image comes from GetBitmapMovable.
            Dim bp As Bitmap = GetBitmapMovable()
            bp.Save(Path, F)
            bp.Dispose()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Enregistre la carte en SVG
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub EnregistreSVG(ByVal Path As String)
            If Not File.Exists(Path) Then
                Path = Config.CONFIG.GENERAL.mLibs.GetFullPath(Path, "SVG")
            End If
            ' StreamWriter creates the file or overwrites an existing one.
            Dim S As New StreamWriter(Path)
            ' Header, the zones, optional caption band, then closing tag. The band must sit between
            ' them to stay inside the SVG element.
            S.WriteLine(EnteteSVG())
            ' Each zone in its fill and border colours, in the pixels it is drawn at.
            Dim M As Matrix = GetTransformMatrix()
            ' All zones share one transform matrix. CInt rounds the border width to a whole number
            ' with banker's rounding, so 2.5 gives 2 and 3.5 gives 4.
            For i As Integer = 0 To Count - 1
                Dim Z As MyCarte = CType(Item(i), MyCarte)
                S.Write(Z.mPts.GetPOLYSVG(Z.Back.Interieur.Col1, Z.Back.Bord.Color1, CInt(Z.Back.Bord.DWidth1), M))
            Next
            ' The band is written only when IsBandeauIGN is set.
            If IsBandeauIGN Then
                S.WriteLine(GetBandeauSVG())
            End If
            S.WriteLine(EndSVG())
            S.Close()
        End Sub

        Private Function EnteteSVG() As String
            Dim Code As String = ""
            ' The header takes the map's pixel size and LibelleCarte.
            Code &= MySVG.Entete(mWidth, mHeight, LibelleCarte)
            Return Code
        End Function

        Private Function EndSVG() As String
            Return MySVG.EndSVG()
        End Function

        Private Function GetBandeauSVG() As String
            Dim Code As String = ""
            ' The 500 by 500 bitmap only supplies a Graphics object for measuring the text. The
            ' bitmap, the Graphics and the font are all disposed before any SVG is built.
            Dim Bmp As New Bitmap(500, 500)
            Dim G As Graphics = Graphics.FromImage(Bmp)
            Dim Fnt As New Font("Arial", 8, FontStyle.Bold)
            ' S.Width is the text length along its baseline, which is used below to centre it.
            Dim S As SizeF = G.MeasureString(TexteBandeauIGN, Fnt)
            G.Dispose()
            Fnt.Dispose()
            Bmp.Dispose()
            Dim R As New RectangleF(0, 0, S.Width, S.Height)
            ' Vertical band: the text is moved to 30 pixels left of the right edge, centred top to
            ' bottom by its length, then turned 90 degrees. For example, mHeight 600 and text 200
            ' wide start at y = 200.
            If OrientationBandeau = Fonctions.Orientation.Vertical Then
                Code &= MySVG.BeginTranslate(mWidth - 30, (mHeight - S.Width) / 2)
                Code &= MySVG.BeginRotate(90)
            ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
                ' Horizontal band: the text is centred left to right and placed 30 pixels above
                ' the bottom. For example, mWidth 800 and text 200 wide give x = 300.
                Code &= MySVG.BeginTranslate((mWidth - S.Width) / 2, mHeight - 30)
            End If
            ' The text is drawn inside R at the origin, so only the transforms above place it.
            ' With any other orientation no transform is opened and the text stays at the top
            ' left.
            Code &= MySVG.GetTEXT(TexteBandeauIGN, CouleurBandeauIGN, PoliceBandeauIGN, R)
            ' Groups close in reverse order of opening, rotation before translation, so the SVG
            ' nesting stays matched.
            If OrientationBandeau = Fonctions.Orientation.Vertical Then
                Code &= MySVG.EndRotate()
                Code &= MySVG.EndTranslate()
            ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
                Code &= MySVG.EndTranslate()
            End If
            Return Code
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Suppression de tous les éléments de la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub RemoveAllItems(ByVal Redessine As Boolean)
            ' Points are closed before MSH is dropped, and the table is closed before its
            ' reference is released. TableSELRAZO must not be Nothing on entry, and this method
            ' leaves it Nothing.
            ClosePTS()
            ClosePTSItems()
            MSH = Nothing
            FichierSourceMSH = ""
            TableSELRAZO.CloseTable()
            ' Values, diagrams and label analyses are cleared without redrawing, so that at most
            ' one redraw happens, at the end.
            ClearValeurs(False)
            ClearDiagrammes(False)
            ClearAnalyseEtiquettes(EtiquetteInterval, False)
            TableSELRAZO = Nothing
            Variables.Clear()
            ' Each zone is disposed before Clear empties the collection.
            For Each C As MyCarte In Me
                C.Dispose()
            Next
            Clear()            'Collection carte
            If Redessine Then
                ReDrawIA()
                RedrawBMPFinal()
                Me.Invalidate()
            End If
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Overload permet d'ajouter une nouvelle carte acceptant des conditions dans le cas des vecteurs ou bien
        ' ajoute une la carte telle quelle (persistance de Xml par exemple)
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub AddIfNotExist(ByVal Lig As MyCoucheItemFactory)
            ' Despite the name, the item is always added with no ID check, and the ID index is
            ' rebuilt on every call.
            Add(DirectCast(Lig, MyCarte), True)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Overload permet d'ajouter une nouvelle carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Add(ByVal Lig As MyCarte, ByVal ReconstruitIndex As Boolean)
            ' Parent is set before the item enters the base collection.
            Lig.Parent = Me
            MyBase.Add(Lig)
            ' Bulk callers pass False so the index is rebuilt once, after all their additions.
            If ReconstruitIndex Then ConstruitIDIndex()
        End Sub


        ' ------------------------------------------------------------------------------------------------------------
        ' Overload permet de rajouter toutes les cartes d'un coup si elles n'existent pas dans la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Add(ByVal Cs As MyCartes _
                                 , ByVal Forced As Boolean _
                                 , ByVal ReconstruitIndex As Boolean)
            ' Items are taken from Cs by reference, and each added one gets this map as Parent.
            For Each C As MyCarte In Cs
                ' IDExiste still sees items added earlier in this loop, because it scans the
                ' collection when the index has no match. A duplicate ID is skipped unless Forced
                ' is set.
                If Not IDExiste(C.Identifiant) Then
                    'Ajout de la carte s'elle n'existe pas
                    Add(C, False)
                    ' Each point whose mOp is not clockwise has it reversed in place and its
                    ' bounds recomputed, so every added outline ends up clockwise.
                    For Each Pt As MyPoint In C.mPts
                        If Not Pt.mOp.ClockWise Then
                            DirectCast(Pt.mOp, ArrayList).Reverse()
                            Pt.mOp.CalculBounds()
                        End If
                    Next
                ElseIf Forced Then
                    ' The item's own Identifiant is overwritten, so the object passed in keeps the
                    ' new ID.
                    C.Identifiant = GetFreeID(C.Identifiant)
                    'Modification de l'identifiant et on rajoute la carte
                    IDIndex = -1
                    Add(C, False)
                    For Each Pt As MyPoint In C.mPts
                        If Not Pt.mOp.ClockWise Then
                            DirectCast(Pt.mOp, ArrayList).Reverse()
                            Pt.mOp.CalculBounds()
                        End If
                    Next

                End If
            Next
            ' The index is rebuilt only after the loop, and only if asked.
            If ReconstruitIndex Then ConstruitIDIndex()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Overload permet de rajouter toutes les cartes d'un coup si elles n'existent pas dans la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Add(ByVal Cs As MyCartes _
                                 , ByVal ReconstruitIndex As Boolean)
            ' Points of Cs are loaded first, since the reprojection and the clockwise check below
            ' both need them.
            If Not Cs.IsOpenPTS Then
                Cs.OpenPTS()
            End If
            Cs.OpenPTSItems()
            ' When both projections are set and differ, Cs is reprojected in place to this map's
            ' projection, which also changes Cs for its other users.
            If Projection IsNot Nothing And Cs.Projection IsNot Nothing AndAlso Not Projection.Egale(Cs.Projection) Then
                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = Cs.Projection
                PT.ProjectionDestination = Projection
                Cs.ProjectSansRedraw(PT)
            End If
            ' Unlike the Forced overload, duplicates are always skipped here.
            For Each C As MyCarte In Cs
                If Not IDExiste(C.Identifiant) Then
                    'Ajout de la carte s'elle n'existe pas
                    Add(C, False)
                    For Each Pt As MyPoint In C.mPts
                        If Not Pt.mOp.ClockWise Then
                            DirectCast(Pt.mOp, ArrayList).Reverse()
                            Pt.mOp.CalculBounds()
                        End If
                    Next
                End If
            Next
            If ReconstruitIndex Then ConstruitIDIndex()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Suppression des étiquettes Qui sont sur la carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub RemoveEtiquettesCouche()
            ' IDs are gathered first and removed in a second loop, so mEtiquettes is not changed
            ' while it is being enumerated.
            Dim LID As New List(Of String)
            For Each O As DictionaryEntry In mEtiquettes
                Dim E As MyEtiquette = DirectCast(O.Value, MyEtiquette)
                If TypeOf (E) Is MyEtiquette Then
                    LID.Add(E.ID)
                End If
            Next
            For i As Integer = 0 To LID.Count - 1
                RemoveEtiquettes(LID(i))
            Next
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Transmet les propriétés du fond à un objet
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
            ' Pushes this map's background Back onto the given item.
            R.GetProprietesFrom(Back)
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Récupère toutes les propriétés d'une carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub GetProprietesFromCartes(ByRef R As MyCartes)
            ' Copies the background of R, then pushes it down to the items through
            ' ChangeProprietesItems.
            Back.GetProprietesFromBackground(R.Back)
            ChangeProprietesItems()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Récupère toutes les propriétés d'une carte
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub GetProprietesFromCarte(ByRef R As MyCarte)
            ' Same as GetProprietesFromCartes, with a single zone's background as the source.
            Back.GetProprietesFromBackground(R.Back)
            ChangeProprietesItems()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Retourne un id libre
        ' ------------------------------------------------------------------------------------------------------------
        Private Overloads Function GetFreeID() As String
            ' Starts at Count and counts up until an ID is unused. For example, Count 3 with IDs
            ' "3" and "4" taken gives "5".
            Dim ii As Integer = Count
            While IDExiste(ii.ToString)
                ii += 1
            End While
            Return ii.ToString
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Efface les cartes
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Remove(ByVal AIDToRemove As ArrayList, ByVal ReconstruitIndex As Boolean)
            ' With an index, each ID becomes a row position, using the first match only. IDs that
            ' are not found are ignored.
            If IDIndexIndex IsNot Nothing Then
                Dim temp As New MyRowIDArray
                For i As Integer = 0 To AIDToRemove.Count - 1
                    Dim SIV As New MyStringIndexValue(AIDToRemove(i))
                    Dim L As MyRowIDArray = IDIndexIndex.SearchEgal(SIV)
                    If L.Count > 0 Then
                        temp.Add(L.Item(0))
                    End If
                Next
                ' Positions are sorted and removed from highest to lowest, so each removal leaves
                ' the positions still to remove unchanged. For example, rows 2 and 5 are removed
                ' as 5, then 2.
                temp.Sort()
                For i As Integer = temp.Count - 1 To 0 Step -1
                    RemoveAt(temp(i))
                Next
            Else
                ' Without an index, each ID goes through Remove by ID one at a time, with no index
                ' rebuild in between.
                For i As Integer = 0 To AIDToRemove.Count - 1
                    Remove(AIDToRemove(i), False)
                Next
            End If
            If ReconstruitIndex Then ConstruitIDIndex()
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Suppression d'une carte de la collection
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Remove(ByVal Id As String, ByVal ReconstruitIndex As Boolean)
            ' An index hit removes at once, and a miss falls through to the scans.
            If IDIndexIndex IsNot Nothing Then
                Dim SIV As New MyStringIndexValue(Id)
                Dim L As MyRowIDArray = IDIndexIndex.SearchEgal(SIV)
                If L.Count > 0 Then
                    RemoveAt(L(0))
                    If ReconstruitIndex Then ConstruitIDIndex()
                    Exit Sub
                End If
            End If
            ' The scan runs from iAccel to the end, then from the start up to iAccel, so removals
            ' near the previous one are found quickly.
            For i As Integer = iAccel To Count - 1
                Dim W As String = Item(i).Identifiant
                If W = Id Then
                    ' The next scan starts just before the removed position, but not below 0.
                    ' Removing position 4, for example, sets iAccel to 3.
                    iAccel = i - 1
                    If iAccel = -1 Then iAccel = 0
                    RemoveAt(i)
                    If ReconstruitIndex Then ConstruitIDIndex()
                    Exit Sub
                End If
            Next
            For i As Integer = 0 To Math.Min(iAccel, Count - 1)
                Dim W As String = Item(i).Identifiant
                If W = Id Then
                    iAccel = i - 1
                    If iAccel = -1 Then iAccel = 0
                    RemoveAt(i)
                    If ReconstruitIndex Then ConstruitIDIndex()
                    Exit Sub
                End If
            Next
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Suppresion d'une carte par son index à identifier car ce n'est pas la même qui seront supprimée
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub Remove(ByVal Index As Integer, ByVal ReconstruitIndex As Boolean)
            ' Out-of-range positions are ignored, and any exception from RemoveAt or the index
            ' rebuild is swallowed, so the caller gets no failure signal.
            If Index > Count - 1 Or Index < 0 Then
                Exit Sub
            End If
            Try
                RemoveAt(Index)
                If ReconstruitIndex Then ConstruitIDIndex()
            Catch ex As Exception
            End Try
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' Test si un ID de couche exist dans la collection
        ' ------------------------------------------------------------------------------------------------------------
        Public Function IDExiste(ByVal ID As String) As Boolean
            ' An index hit answers at once. Otherwise the collection is scanned, so items missing
            ' from an outdated index are still found.
            If IDIndexIndex IsNot Nothing Then
                Dim SIV As New MyStringIndexValue(ID)
                Dim L As MyRowIDArray = IDIndexIndex.SearchEgal(SIV)
                If L.Count > 0 Then
                    Return True
                End If
            End If
            ' The scan starts at iAccel, the last hit, then wraps to the positions before it, and
            ' each hit moves iAccel there. The i >= 0 and i < Count checks keep an outdated iAccel
            ' from addressing a missing position.
            For i As Integer = iAccel To Count - 1
                If i >= 0 Then
                    Dim W As String = Item(i).Identifiant
                    If W = ID Then
                        iAccel = i
                        Return True
                    End If
                End If
            Next
            For i As Integer = 0 To iAccel - 1
                If i < Count Then
                    Dim W As String = Item(i).Identifiant
                    If W = ID Then
                        iAccel = i
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' OPEN LES PATHS POUVANT ETRE REDESSINES A L'AFFICHAGE
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub OpenPaths()
            ' Rebuilds the drawable path of each zone that has points.
            For Each C As MyCarte In Me
                If C.mPts IsNot Nothing Then
                    C.mPts.OpenPath()
                End If
            Next
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' OPEN LES PATHS POUVANT ETRE REDESSINES A L'AFFICHAGE
        ' ------------------------------------------------------------------------------------------------------------
        Public Overloads Sub OpenPaths(ByVal LQuad As List(Of IQuadObject))
            ' Only the zones in LQuad are opened, and each entry is cast to MyCarte.
            For Each C As MyCarte In LQuad
                If C.mPts IsNot Nothing Then
                    C.mPts.OpenPath()
                End If
            Next
        End Sub

        ' ------------------------------------------------------------------------------------------------------------
        ' CLOSE LES PATHS REDESSINES A L'AFFICHAGE
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Sub ClosePaths()
            ' Each path object is disposed and the array is set to Nothing, so the next OpenPath
            ' call builds it again.
            For Each C As MyCarte In Me
                If C.mPts IsNot Nothing Then
                    If C.mPts.Path IsNot Nothing Then
                        For i As Integer = 0 To C.mPts.Path.Length - 1
                            If C.mPts.Path(i) IsNot Nothing Then
                                C.mPts.Path(i).Dispose()
                            End If
                        Next
                        C.mPts.Path = Nothing
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Gestion des textes de couches"

        ' ------------------------------------------------------------------------------------------------------------
        ' Remplace les codes &nnn par le caractère correspondant
        ' ------------------------------------------------------------------------------------------------------------
        Public Function GetTexteASCII(ByVal St As String) As String
            ' Nothing returns Nothing.
            If St Is Nothing Then Return St
            Dim i As Integer = 0
            Dim Texte As String = St
            ' Each '&' is followed by its digits, read until a non-digit, the end of the text, or
            ' once the code passes 100, so "&1234" reads 123. A code from 1 to 255 replaces every
            ' occurrence of "&" plus that code with Chr(code): "x&65y" becomes x, the character
            ' with code 65, then y.
            While Texte.IndexOf("&", i) >= 0
                i = Texte.IndexOf("&", i)
                Dim Code As Integer = 0
                ' A trailing '&' ends the scan.
                If i + 1 >= Texte.Length Then Exit While
                While IsNumeric(Texte.Substring(i + 1, 1))
                    If Code > 100 Then Exit While
                    Code = 10 * Code + CInt(Texte.Substring(i + 1, 1))
                    i += 1
                    If i + 1 >= Texte.Length Then Exit While
                End While
                ' A code of 0, meaning no digits, or one of 256 or more leaves the text as it is,
                ' and the scan moves on.
                If Code > 0 And Code < 256 Then
                    Texte = Texte.Replace("&" & Code.ToString, Chr(Code))
                    ' The text is now shorter by the digits, so i moves back by their count to
                    ' land on the inserted character.
                    i -= Code.ToString.Length
                End If
                i += 1
            End While
            Return Texte
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Remplace les mots clés du titre par leur valeur
        ' ------------------------------------------------------------------------------------------------------------
        Public Function GetTexteTitre(ByVal St As String) As String
            ' Keywords are replaced first, then statistics placeholders through Stat, then legend
            ' placeholders if intervals exist. With no other placeholders, "&libelle (&nb)" with
            ' LibelleCarte "Zones" and 12 items gives "Zones (12)".
            If St Is Nothing Then Return St
            Dim Texte As String = St
            Texte = Texte.Replace("&libelle", LibelleCarte)
            Texte = Texte.Replace("&valeur", LabelValeur)
            Texte = Texte.Replace("&id", IDCarte)
            Texte = Texte.Replace("&niveau", NiveauCarte.ToString)
            Texte = Texte.Replace("&detail", NiveauDetail.ToString)
            Texte = Texte.Replace("&nb", Count.ToString)
            Texte = Me.Stat.GetTexte(Texte)
            If Intervals IsNot Nothing Then
                Texte = Intervals.mLegends.GetTexteGlobal(Texte)
            End If
            Return Texte
        End Function

#End Region

#Region "Créer une couche"

#End Region

#Region "Gestion des intervalles"

#End Region

#Region "Créer les objets"

        ' ------------------------------------------------------------------------------------------------------------
        ' Retourne un array de IDictionaryEntry pour la indexation
        ' ------------------------------------------------------------------------------------------------------------
        Public Function GetArrayIDictionaryIA() As ArrayList
            ' Always returns a new, empty list.
            Dim AIDIA As New ArrayList
            Return AIDIA
        End Function

#End Region

#Region "Accesseurs fonctionnels"

        ' ------------------------------------------------------------------------------------------------------------
        ' Retourne la couche correspondant au type de parent
        ' ------------------------------------------------------------------------------------------------------------
        Public Function GetCoucheFactory(ByVal TP As Fonctions.TypeDeParent, ByVal NomGroupe As String) As MyCoucheFactory
            ' For the Carte parent type the map itself is returned and NomGroupe is ignored.
            ' Otherwise NomGroupe names a sub-layer in mListeCouches, and an unknown name gives
            ' Nothing.
            Select Case TP
                Case Fonctions.TypeDeParent.Carte
                    Return Me
            End Select
            If mListeCouches.CleExiste(NomGroupe) Then
                Return mListeCouches(NomGroupe)
            End If
            Return Nothing
        End Function

#End Region

#Region "Propriétés spécifiques"

        Public Overrides Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject) Implements Selrazo.Carte.Base.Divers.ICarte.TreeQuadIndex
            Get
                ' Passes through to the base index, so the same quadtree is reached through
                ' ICarte.
                Return MyBase.TreeQuadIndex
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                MyBase.TreeQuadIndex = value
            End Set
        End Property

#End Region

#Region "Couches et calques"

        ' ------------------------------------------------------------------------------------------------------------
        ' Retourne un tableau avec le nom des couches
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Function GetCalquesBase() As List(Of String)
            Dim ATa As New List(Of String)
            ' The two base calques of a map are the zone interiors and the zone outlines.
            ATa.Add("INTERIEUR DES ZONES")
            ATa.Add("CONTOURS DES ZONES")
            Return ATa
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Retourne un tableau avec le nom des couches
        ' ------------------------------------------------------------------------------------------------------------
        Public Overrides Function GetListeCalques() As MyStringArray
            Dim TCs As New MyStringArray
            Dim NomCoucheMaj As String = NomCouche.ToUpper
            ' List order is the base calques, then the fixed drawing calques, then the diagram and
            ' legend calques, then one entry per label attached to this map.
            TCs.Add(GetCalquesBase())
            TCs.Add("CARROYAGE")
            TCs.Add("CONTOURS DE DEUXIEME NIVEAU")
            TCs.Add("CONTOURS 3D")
            TCs.Add("ICONES DES ZONES")
            TCs.Add("SYMBOLES")
            TCs.Add(GetCalqueDiagrammes)
            TCs.Add(GetCalqueLegendeAnalyse)
            TCs.Add(GetCalqueLegendeAnalyseHisto)
            TCs.Add(GetCalqueLegendeDiagramme)
            TCs.Add(GetCalqueLegendeDiagrammeGraph)
            For Each O As DictionaryEntry In mEtiquettes
                Dim E As MyEtiquette = DirectCast(O.Value, MyEtiquette)
                ' Labels whose parent has this map's NomCouche are reattached to this instance, so
                ' listing the calques also relinks labels that pointed at another object with the
                ' same name.
                If TypeOf (E) Is MyEtiquette AndAlso E.ParentObjet.NomCouche = NomCouche Then
                    E.ParentObjet = Me
                End If
                Dim Ipar As Divers.IEtiquettable = E.ParentObjet
                ' Only labels whose parent is this exact instance are listed.
                If Ipar Is Me Then
                    TCs.Add(E.ID)
                End If
            Next
            Return TCs
        End Function

        ' ------------------------------------------------------------------------------------------------------------
        ' Suppression du contenu de la couche
        ' ------------------------------------------------------------------------------------------------------------
        Public Sub RemoveCouche()
            ' Empties the map and forgets its table location and column positions, so new paths
            ' must be set before OpenPathMIGetMSH can load data again.
            FichierSourceMSH = ""
            For Each C As MyCarte In Me
                C.Dispose()
            Next
            Clear()
            Intervals.Clear()
            Graphs.Clear()
            TreeQuadIndex = Nothing
            TableSELRAZO = Nothing
            Variables.Clear()
            IDIndex = -1
            ValeurIndex = -1
            PathTableSELRAZO = Nothing
            LibTableSELRAZO = Nothing
            NomFicTableSELRAZO = Nothing
            RemoveCalques()
            RemoveEtiquettesCouche()
        End Sub

#End Region

    End Class
End Namespace
