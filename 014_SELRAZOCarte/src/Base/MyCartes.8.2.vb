' Renders the map as named bitmap layers (calques), each split into tiles that MyBMPCalques
' numbers from 1 and stores from 0, then merges every tile of every layer into BMPFinal. Each
' Redraw* layer method builds one transparent bitmap per tile, shifts the Graphics origin by the
' tile's offset so the layer draws in whole-map coordinates, and stores the result through
' SaveCalque into ListeBMP. Docked items such as the scale and the north arrow are registered with
' mDockManager instead. ReDraw runs the layer methods and then RedrawBMPFinal; Draw paints the
' merged tiles. Progress calls reach the owning control only when mP is set and RectangleEncart is
' Nothing.
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Reseau.DecoupeGraph.Base
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Discretisation
Imports SELRAZO.Carte.Geo
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Images
Imports SELRAZO.Carte.Divers
Imports SELRAZO.Carte.Analyse
Imports SELRAZO.Carte.Rapport
Imports SELRAZO.Carte.Saisie
Imports SELRAZO.Carte.Imprime
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Geometrie
Imports SELRAZO.Utilities.Réseau
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur
Imports SELRAZO.Config.Files
Imports SELRAZO.Config.Index
Imports SELRAZO.DataBase
Imports SELRAZO.Reseau

Imports SELRAZO.Carte.SQL
Imports SELRAZO.Config
Imports SELRAZO.Carte.Tree
Imports SELRAZO.Utilities.Équipements
Imports SELRAZO.Carte.Analyse.Filtres
Imports SELRAZO.Editeur.Objets
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Editeur
Imports SELRAZO.Stat
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Carroyage
Imports SELRAZO.Carte.Couches.Carte3D
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Couches.Geo
Imports SELRAZO.Carte.Couches.Echelle
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.ETP

Namespace Base

Partial Public Class MyCartes
    Inherits CollectionBase
    Implements ICloneable, IDisposable, ISerializable, Divers.ICalque, Divers.IDiscretisable, Divers.IAttributable, Divers.ILegendable, _
               Divers.IEtiquettable, Divers.IDrawable, Divers.IRapportable, Divers.IRequetable, _
               ITableauAble, Divers.ICarte

    ''' <summary>
    ''' Zero-based tile indices that RedrawBMPFinalPartiel rebuilds one by one; it clears the list
    ''' when done.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mFileIDs As MyRowIDArray
    ''' <summary>
    ''' Owning control, used for progress reporting and as a size fallback. It is left Nothing on
    ''' transformed clones, which turns every progress call into a no-op.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mP As CartesControl

    ''' <summary>
    ''' Merged result of all layers, one file per tile, written by the RedrawBMPFinal overloads and
    ''' painted by Draw.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public BMPFinal As MyBMPCalque

    ''' <summary>
    ''' Raised by the parameterless RedrawBMPFinal after a full merge, unless the control's progress
    ''' is locked.
    ''' </summary>
    Public Event DessinChanged As Divers.ICarte.DessinChangedEventHandler Implements Divers.ICarte.DessinChanged

    ''' <summary>
    ''' Returns a detached clone scaled by R about the centre of mCadreDessin, without redrawing. It
    ''' moves that centre to the origin, scales by R, then moves it to the middle of the scaled
    ''' canvas. Example: mWidth 800, mHeight 600, R 2 gives a target centre of (800, 600).
    ''' </summary>
    Public Function GetTransformedParent2(ByVal R As Double) As Divers.ICarte Implements Divers.ICarte.GetTransformedParent2
        Dim mCarte As MyCartes = Clone()
        Dim mCenter As Point = New Point(CInt(mWidth * R / 2), CInt(mHeight * R / 2))
        ' The spatial index is rebuilt against the clone's own original bounds before it is moved.
        ' Undo is turned off, so the clone's RedrawBMPFinal starts no snapshot thread.
        mCarte.ReBuildSpatialIndex(mCarte, mCarte.OrigineBounds)
        mCarte.mIsUndoRedoPossible = False
        ' Scaling happens about the origin, so the frame centre must be brought to (0,0) first.
        ' Otherwise the scale would also move the map away from the centre.
        mCarte.TranslateSansRedraw(-(mCadreDessin.X + mCadreDessin.Width / 2), -(mCadreDessin.Y + mCadreDessin.Height / 2))
        mCarte.ChangeRapportSansRedraw(R, False, False)
        ' Objects that do not follow the map still get the ratio R applied to them separately.
        mCarte.ChangeRapportObjectsNonMovable(R)
        mCarte.TranslateSansRedraw(mCenter.X, mCenter.Y)
        ' Detaching the control keeps the clone's redraws from driving the control's progress bar.
        mCarte.mP = Nothing
        Return mCarte
    End Function


    ''' <summary>
    ''' Starts the progress display and sets its caption. Like the other on* wrappers, it does
    ''' nothing without a control or while an inset rectangle is set.
    ''' </summary>
    Public Sub onProgressInfoText(ByVal text As String) Implements Divers.ICarte.onProgressInfoText
        If mP Is Nothing = False And RectangleEncart Is Nothing = True Then
            mP.onDemarreProgress()
            mP.ProgressInfoText(text)
        End If
    End Sub

    Public Sub onPerformStep() Implements Divers.ICarte.onPerformStep
        If mP Is Nothing = False And RectangleEncart Is Nothing = True Then
            mP.PerformStep()
        End If
    End Sub

    Public Sub onDemarreProgress() Implements Divers.ICarte.onDemarreProgress
        If mP Is Nothing = False And RectangleEncart Is Nothing = True Then
            mP.onDemarreProgress()
        End If
    End Sub

    Public Sub onFinProgress() Implements Divers.ICarte.onFinProgress
        If mP Is Nothing = False And RectangleEncart Is Nothing = True Then
            mP.onFinProgress()
        End If
    End Sub

    ''' <summary>
    ''' The bar gets one step per tile per pass. Example: a canvas cut into 4 tiles and Count = 8
    ''' gives 32 steps.
    ''' </summary>
    Public Sub onInitialiseProgressBar(ByVal Count As Integer) Implements Divers.ICarte.onInitialiseProgressBar
        If mP Is Nothing = False And RectangleEncart Is Nothing = True Then
            Dim mNb As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            mP.InitialiseProgressBar(mNb * Count)
        End If
    End Sub

#Region "Couches Particulières"
    ''' <summary>
    ''' Keys for the special layers in ListeBMP and mDockManager; changing one orphans any layer
    ''' already stored under the old name.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public Const Calque_ECHELLE As String = "ECHELLE"
    <NonSerialized(), NonSerialisable()> Public Const Calque_ARRIEREPLAN As String = "CADRE ET ARRIERE-PLAN"
    <NonSerialized(), NonSerialisable()> Public Const Calque_MERIDIENS As String = "MERIDIENS"
    <NonSerialized(), NonSerialisable()> Public Const Calque_PARALLELES As String = "PARALLELES"
    <NonSerialized(), NonSerialisable()> Public Const Calque_GLOBE As String = "GLOBE"
    <NonSerialized(), NonSerialisable()> Public Const Calque_FLECHENORD As String = "FLECHE NORD"
    <NonSerialized(), NonSerialisable()> Public Const Calque_FICHES As String = "FICHES"
#End Region

    ''' <summary>
    ''' Only stores the dimensions; it triggers no redraw and does not touch the tile files.
    ''' </summary>
    Public Sub SetSize(ByVal Width As Integer, ByVal Height As Integer)
        mWidth = Width
        mHeight = Height
    End Sub

    ''' <summary>
    ''' Redraws only the layers whose content follows the map extent. The frame, legend, titles,
    ''' scale and docked items are left as they are. The progress bar is driven only when the call
    ''' is not asynchronous.
    ''' </summary>
    Public Sub ReDrawMovable(ByVal Width As Integer, ByVal Height As Integer, ByVal WithBMPFinal As Boolean, ByVal IsAsync As Boolean) Implements Divers.ICarte.ReDrawMovable
        If Not IsAsync Then
            onDemarreProgress()
        End If
        Dim mOldBounds As MyRectangleF = Bounds
        mWidth = Width
        mHeight = Height
        RedrawRasters()
        RedrawOpenRaster()
        RedrawInterieur()
        RedrawReseaux(True)
        RedrawContours()
        RedrawSymboles()
        RedrawFlux(True)
        RedrawPolygones(True)
        RedrawCercles(True)
        RedrawDiagrammes()
        RedrawVilles(True)
        RedrawTracesGPS(True)
        RedrawEtiquettes()
        RedrawMeridiens()
        RedrawParalleles()
        RedrawGlobe()
        ' Without the final merge, the layer tiles are updated but BMPFinal still shows the
        ' previous result until RedrawBMPFinal runs.
        If WithBMPFinal Then
            RedrawBMPFinal()
        End If
        If Not IsAsync Then
            onFinProgress()
        End If
    End Sub

    ''' <summary>
    ''' Full redraw at the given size, followed by the merge into BMPFinal.
    ''' </summary>
    Public Sub ReDraw(ByVal Width As Integer, ByVal Height As Integer) Implements Divers.ICarte.ReDraw
        ReDrawSansBMPFinal(Width, Height)
        RedrawBMPFinal()
        onFinProgress()
    End Sub

    ''' <summary>
    ''' Rebuilds every layer at the given size but leaves BMPFinal untouched. The progress bar is
    ''' sized from the number of layers plus one, times the tile count.
    ''' </summary>
    Public Sub ReDrawSansBMPFinal(ByVal Width As Integer, ByVal Height As Integer) Implements Divers.ICarte.ReDrawSansBMPFinal
        SetSize(Width, Height)
        onDemarreProgress()
        ' While the 3D map is shown and rotating, only the 3D map and the overlay layers are
        ' redrawn, with a fixed 8 passes for the progress bar.
        If mCarte3D.IsAffiche And mCarte3D.IsRotation Then
            onInitialiseProgressBar(8)
            RedrawCarte3D()
            RedrawCadreAP()
            RedrawImage()
            RedrawLegende()
            RedrawObjets()
            RedrawTitres()
            RedrawBandeauIGN()
            RedrawRapports()
            RedrawTableaux()
            RedrawGraphiques()
            RedrawIsochrone()
        Else
            onInitialiseProgressBar(ListeBMP.Count + 1)
            ' Docking is locked so that each docked item (scale, north arrow) can re-register
            ' without a redraw per item. The previous lock state is then restored and RedrawAll
            ' runs once.
            Dim mOldState As Boolean = mDockManager.LockRedraw
            mDockManager.LockRedraw = True
            RedrawCadreAP()
            RedrawImage()
            RedrawRasters()
            RedrawOpenRaster()
            RedrawInterieur()
            RedrawLegende()
            RedrawReseaux(False)
            RedrawTracesGPS(False)
            RedrawContours()
            RedrawSymboles()
            RedrawFlux(False)
            RedrawObjets()
            RedrawPolygones(False)
            RedrawCercles(False)
            RedrawDiagrammes()
            RedrawVilles(False)
            RedrawEtiquettes()
            RedrawIcones()
            RedrawTitres()
            RedrawBandeauIGN()
            RedrawRapports()
            RedrawEchelle()
            RedrawMeridiens()
            RedrawParalleles()
            RedrawGlobe()
            RedrawFlecheNord()
            RedrawCarroyage()
            RedrawTableaux()
            RedrawGraphiques()
            RedrawEncart()
            RedrawIsochrone()
            RedrawFiches()


            mDockManager.LockRedraw = mOldState
            mDockManager.RedrawAll()
        End If
        onFinProgress()
    End Sub

    ''' <summary>
    ''' If the stored size is zero on either axis, the control's size is used. Without a control,
    ''' the zero size is passed on as it is.
    ''' </summary>
    Public Sub ReDraw() Implements Divers.ICarte.ReDraw
        If mWidth = 0 Or mHeight = 0 Then
            If mP Is Nothing = False Then
                mWidth = mP.Width
                mHeight = mP.Height
            End If
        End If
        ReDraw(mWidth, mHeight)
    End Sub

    Public Sub ReDrawMovable(ByVal IsAsync As Boolean) Implements Divers.ICarte.ReDrawMovable
        If mWidth = 0 Or mHeight = 0 Then
            If mP Is Nothing = False Then
                mWidth = mP.Width
                mHeight = mP.Height
            End If
        End If
        ReDrawMovable(mWidth, mHeight, True, IsAsync)
    End Sub

    ''' <summary>
    ''' Guard against re-entry: the full and region merges set it while they run, and any merge
    ''' started in that time returns at once.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mLockRedrawFinal As Boolean

    ''' <summary>
    ''' Rebuilds every tile of BMPFinal by merging all layers, saves each tile to its file, and
    ''' marks it as present.
    ''' </summary>
    Public Sub RedrawBMPFinal()
        If mLockRedrawFinal Then Exit Sub
        mLockRedrawFinal = True
        Dim mNbImages As Integer
        onProgressInfoText("Dessin de l'image finalisée")
        onPerformStep()
        BMPFinal.oC = Me
        BMPFinal.SetFichier("BMPFINAL")
        mNbImages = MyBMPCalques.GetNbImages(mWidth, mHeight)
        Dim bmp As Bitmap, gg As Graphics
        Dim mBoundsImage As Rectangle

        ' Tiles are numbered from 1 here, while files and flags are indexed from 0, hence i - 1.
        For i = 1 To mNbImages
            mBoundsImage = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
            onProgressInfoText("Dessin de l'image finalisée " & i.ToString & "/" & mNbImages.ToString)
            bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
            bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            ' ModeExport is a global setting held True only while a tile is being drawn and reset
            ' right after. Any drawing that reads it during that time sees export mode.
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            gg = Graphics.FromImage(bmp)
            ' Shifting by the tile origin lets the layers draw in whole-map coordinates, while
            ' only the part inside this tile lands in the bitmap.
            gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
            ' Cleared to transparent so areas no layer covers stay see-through in the saved tile.
            gg.Clear(Color.Transparent)
            DrawCALQUES(gg, i)
            gg.Dispose()
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
            bmp.Save(BMPFinal.Fichier(i - 1))
            BMPFinal.IsFile(i - 1) = True
            bmp.Dispose()
        Next

        onProgressInfoText("Fin du dessin")
        onPerformStep()
        ' The undo snapshot is taken on a separate thread so this method returns without waiting
        ' for it.
        If mIsUndoRedoPossible Then
            Dim t As New Threading.Thread(AddressOf SaveSnapshot)
            t.Start()
        End If
        If mP IsNot Nothing Then
            If Not mP.IsLockProgress Then
                RaiseEvent DessinChanged()
            End If
        End If
        onFinProgress()
        ' The guard is released only at the end, so an exception in the loop leaves it set and
        ' later merges return at once.
        mLockRedrawFinal = False
    End Sub

    ''' <summary>
    ''' Rebuilds a single tile, numbered from 1. It checks the guard but does not set it, so
    ''' RedrawBMPFinalPartiel can call it repeatedly.
    ''' </summary>
    Public Sub RedrawBMPFinal(ByVal nImages As Integer) Implements Divers.ICarte.RedrawBMPFinal
        If mLockRedrawFinal Then Exit Sub
        Dim mNbImages As Integer
        Dim gg As Graphics
        Dim bmp As Bitmap
        Dim mBoundsImage As Rectangle
        mNbImages = MyBMPCalques.GetNbImages(mWidth, mHeight)
        mBoundsImage = MyBMPCalques.GetBoundsImage(nImages, mWidth, mHeight)
        onProgressInfoText("Dessin de l'image finalisée " & nImages.ToString & "/" & mNbImages.ToString)
        bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
        bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
        gg = Graphics.FromImage(bmp)
        gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
        gg.Clear(Color.Transparent)
        DrawCALQUES(gg, nImages)
        gg.Dispose()
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
        bmp.Save(BMPFinal.Fichier(nImages - 1))
        BMPFinal.IsFile(nImages - 1) = True
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Same merge as the full version, but drawing is clipped to mReg. The tile is cleared
    ''' completely before the clip is set, so each saved tile keeps only what lies inside the
    ''' region. It raises no event and takes no snapshot.
    ''' </summary>
    Friend Sub RedrawBMPFinal(ByVal mReg As Region)
        If mLockRedrawFinal Then Exit Sub
        mLockRedrawFinal = True
        Dim mNbImages As Integer
        onProgressInfoText("Dessin de l'image finalisée")
        BMPFinal.oC = Me
        BMPFinal.SetFichier("BMPFINAL")
        mNbImages = MyBMPCalques.GetNbImages(mWidth, mHeight)
        Dim bmp As Bitmap
        Dim mBoundsImage As Rectangle
        Dim gg As Graphics
        For i = 1 To mNbImages
            onPerformStep()
            mBoundsImage = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
            bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
            bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            gg = Graphics.FromImage(bmp)
            gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
            gg.Clear(Color.Transparent)
            gg.SetClip(mReg, Drawing2D.CombineMode.Intersect)
            DrawCALQUES(gg, i)
            gg.Dispose()
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
            bmp.Save(BMPFinal.Fichier(i - 1))
            BMPFinal.IsFile(i - 1) = True
            bmp.Dispose()
        Next
        onProgressInfoText("Fin du dessin")
        onPerformStep()
        mLockRedrawFinal = False
    End Sub

    ''' <summary>
    ''' Rebuilds only the tiles listed in mFileIDs. The stored indices start at 0, hence the + 1 for
    ''' the tile number. The list is emptied and a snapshot is taken at the end.
    ''' </summary>
    Public Sub RedrawBMPFinalPartiel()
        onInitialiseProgressBar(mFileIDs.Count)
        onDemarreProgress()
        Dim mImage As Integer
        For i = 0 To mFileIDs.Count - 1
            mImage = mFileIDs(i)
            RedrawBMPFinal(mImage + 1)
        Next
        onFinProgress()
        mFileIDs.Clear()
        SaveSnapshot()
    End Sub

    ''' <summary>
    ''' Paints each tile of BMPFinal whose bounds meet the visible clip area of g. Tiles outside it
    ''' are skipped.
    ''' </summary>
    Friend Sub Draw(ByVal g As Graphics)
        Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
        Dim mBoundsImage As Rectangle
        For i = 1 To mNbImages
            mBoundsImage = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
            If mBoundsImage.IntersectsWith(Rectangle.Round(g.VisibleClipBounds)) Then
                BMPFinal.Draw(g, i - 1, 0, 0)
            End If
        Next
    End Sub

    Private Sub Draw2(ByVal g As Graphics) Implements Divers.ICarte.Draw
        Draw(g)
    End Sub

    ''' <summary>
    ''' Merges one tile (numbered from 1) of every layer in ListeBMP, then draws the protection
    ''' overlays last so they lie on top.
    ''' </summary>
    Friend Sub DrawCALQUES(ByVal g As Graphics, ByVal nImages As Integer)
        ListeBMP.DrawGROS(g, nImages - 1, 0, 0)

        DrawProtectionEvaluation(g)
        DrawProtectionSansLicence(g)
    End Sub

    ''' <summary>
    ''' Same as DrawCALQUES but goes through the movable variant of the layer merge.
    ''' </summary>
    Friend Sub DrawCALQUESMovable(ByVal g As Graphics, ByVal nImages As Integer)
        ListeBMP.DrawGROSMovable(g, nImages - 1, 0, 0)

        DrawProtectionEvaluation(g)
        DrawProtectionSansLicence(g)
    End Sub

    ''' <summary>
    ''' Renders the map into a bitmap of the requested size, draws it at the origin of g, and
    ''' disposes it.
    ''' </summary>
    Public Sub DrawEnorme(ByVal g As Graphics, ByVal Width As Integer, ByVal Height As Integer)
        Dim bmp As Bitmap = GetBitmap(Width, Height)
        g.DrawImage(bmp, 0, 0)
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the fiches layer. The layer exists only while there is at least one fiche, and it is
    ''' removed from ListeBMP as soon as the list is empty.
    ''' </summary>
    Friend Sub RedrawFiches()

        mBackGround.Oc = Me
        Dim mCalque As String = Calque_FICHES

        If mFiches.Count > 0 Then
            If ListeBMP.Contains(mCalque) = False Then
                ListeBMP.Add(mCalque, New MyBMPCalque(False, mFiches))
            End If
            onProgressInfoText("Dessin des fiches")
            Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            Dim mBoundsImage As Rectangle
            Dim mEvite As Boolean
            Dim bmp As Bitmap
            Dim gg As Graphics
            For k = 1 To mNbImages
                onPerformStep()
                mBoundsImage = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                mEvite = False

                ' With an inset rectangle set, tiles outside it are saved as Nothing instead of
                ' drawn. This keeps the tile slots of the layer aligned while avoiding work on
                ' tiles that are not used.
                If RectangleEncart Is Nothing = False Then
                    If mBoundsImage.IntersectsWith(RectangleEncart.ToRectangle) = False Then
                        SaveCalque(Nothing, mCalque, k - 1)
                        mEvite = True
                    End If
                End If

                If mEvite = False Then
                    bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
                    onProgressInfoText("Dessin des fiches " & k.ToString)
                    bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    gg = Graphics.FromImage(bmp)
                    gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
                    gg.Clear(Color.Transparent)
                    '######### Mode Cadre #########
                    gg.SetClip(mBackGround.GetRoundedRectPath)
                    For ii = 0 To mFiches.Count - 1
                        ' Each fiche is put into list mode and taken off the bar before it is
                        ' drawn, so these flags stay changed after the redraw.
                        mFiches(ii).mIsOnBarre = False
                        mFiches(ii).IsInListe = True
                        mFiches(ii).Draw(gg, True)
                    Next
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    gg.Dispose()
                    SaveCalque(bmp, mCalque, k - 1)
                    bmp.Dispose()
                End If
            Next
        Else
            ListeBMP.Remove(mCalque)
        End If
    End Sub


#Region "FlecheNord"

    ''' <summary>
    ''' Draw callback handed to mDockManager for the north arrow.
    ''' </summary>
    Friend Sub DrawFlecheNord(ByVal g As Graphics)
        mFlecheNord.Draw(g, Me)
    End Sub

    Friend Function GetFlecheNordObject() As Object
        Return mFlecheNord
    End Function


    ''' <summary>
    ''' The north arrow is a docked object. It is registered or removed in mDockManager by layer
    ''' name instead of being drawn into ListeBMP tiles.
    ''' </summary>
    Friend Sub RedrawFlecheNord()

        mBackGround.Oc = Me
        mFlecheNord.oC = Me
        Dim mCalque As String = Calque_FLECHENORD
        ' When the arrow has no layer name yet, any dock entry already held under that name is
        ' removed before the name is assigned.
        If mFlecheNord.Calque = Nothing Then mDockManager.Remove(mCalque)
        mFlecheNord.Calque = mCalque
        If mFlecheNord.IsAffiche Then
            mDockManager.Add(mFlecheNord, AddressOf Me.DrawFlecheNord, AddressOf Me.GetFlecheNordObject)
            mDockManager.RefreshObject(mFlecheNord.Calque, mFlecheNord)
            mDockManager.Redraw(Me, mFlecheNord)
        Else
            mDockManager.Remove(mCalque)
        End If
    End Sub

#End Region

#Region "Globe"

    ''' <summary>
    ''' The globe layer is drawn only when it is shown and a projection is set; otherwise its layer
    ''' is removed.
    ''' </summary>
    Friend Sub RedrawGlobe()

        mBackGround.Oc = Me
        Dim mCalque As String = Calque_GLOBE
        If mGlobe.IsAffiche And mProjection Is Nothing = False Then
            If ListeBMP.Contains(mCalque) = False Then
                ListeBMP.Add(mCalque, New MyBMPCalque(False, mGlobe))
                ' On first creation the layer is placed at position 1 of the drawing order instead
                ' of being left where Add put it.
                ListeBMP.InsertOrder(1, mCalque)
            End If


            onProgressInfoText("Dessin des globes")
            Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            Dim mBoundsImage As Rectangle
            Dim bmp As Bitmap
            Dim gg As Graphics
            Dim mEvite As Boolean
            For k = 1 To mNbImages
                onPerformStep()
                mBoundsImage = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                mEvite = False
                If Not RectangleEncart Is Nothing AndAlso Not mBoundsImage.IntersectsWith(RectangleEncart.ToRectangle()) Then
                    SaveCalque(Nothing, mCalque, k - 1)
                    mEvite = True
                End If

                If Not mEvite Then
                    bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
                    onProgressInfoText("Dessin des globes " & k.ToString)
                    bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    gg = Graphics.FromImage(bmp)
                    gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
                    gg.Clear(Color.Transparent)
                    '######### Mode Cadre #########
                    gg.SetClip(mBackGround.GetRoundedRectPath)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    ' Drawing errors are swallowed, so the tile is still saved with whatever was
                    ' drawn before the failure.
                    Try
                        mGlobe.Draw(gg, Me)
                    Catch ex As Exception

                    End Try

                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    gg.Dispose()
                    SaveCalque(bmp, mCalque, k - 1)
                    bmp.Dispose()
                End If



            Next
        Else
            ListeBMP.Remove(mCalque)
        End If
    End Sub

#End Region

#Region "Meridiens"

    ''' <summary>
    ''' Meridians are drawn only with a projection set. Their range is taken from the parallels
    ''' object just before drawing.
    ''' </summary>
    Friend Sub RedrawMeridiens()

        mBackGround.Oc = Me
        Dim mCalque As String = Calque_MERIDIENS
        If mMeridiens.IsAffiche And mProjection Is Nothing = False Then
            If ListeBMP.Contains(mCalque) = False Then
                ListeBMP.Add(mCalque, New MyBMPCalque(False, mMeridiens))
            End If
            onProgressInfoText("Dessin des méridiens")
            Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            Dim mBoundsImage As Rectangle
            Dim bmp As Bitmap
            Dim gg As Graphics
            Dim mEvite As Boolean
            For k = 1 To mNbImages
                onPerformStep()
                mBoundsImage = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                mEvite = False
                If Not RectangleEncart Is Nothing AndAlso Not mBoundsImage.IntersectsWith(RectangleEncart.ToRectangle()) Then
                    SaveCalque(Nothing, mCalque, k - 1)
                    mEvite = True
                End If

                If Not mEvite Then

                    bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
                    onProgressInfoText("Dessin des méridiens " & k.ToString)
                    bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    gg = Graphics.FromImage(bmp)
                    gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
                    gg.Clear(Color.Transparent)
                    '######### Mode Cadre #########
                    gg.SetClip(mBackGround.GetRoundedRectPath)

                    Try
                        ' These limits are copied on every tile, so a change to the parallels
                        ' takes effect on the next meridian redraw. Any exception here, including
                        ' from reading Min or Max, is swallowed.
                        mMeridiens.mMinParallele = mParalleles.Min
                        mMeridiens.mMaxParallele = mParalleles.Max
                        mMeridiens.Draw(gg, Me)
                    Catch ex As Exception

                    End Try

                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    gg.Dispose()
                    SaveCalque(bmp, mCalque, k - 1)
                    bmp.Dispose()
                End If

            Next
        Else
            ListeBMP.Remove(mCalque)
        End If

    End Sub

#End Region

#Region "Paralleles"

    ''' <summary>
    ''' Mirror of RedrawMeridiens: the parallels' latitude limits come from the meridians object,
    ''' and drawing errors are swallowed.
    ''' </summary>
    Friend Sub RedrawParalleles()


        mBackGround.Oc = Me
        Dim mCalque As String = Calque_PARALLELES
        If mParalleles.IsAffiche And mProjection Is Nothing = False Then
            If ListeBMP.Contains(mCalque) = False Then
                ListeBMP.Add(mCalque, New MyBMPCalque(False, mParalleles))
            End If
            onProgressInfoText("Dessin des parallèles")
            Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            Dim mBoundsImage As Rectangle
            Dim bmp As Bitmap
            Dim gg As Graphics
            Dim mEvite As Boolean
            For k = 1 To mNbImages
                onPerformStep()
                mBoundsImage = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                mEvite = False

                If Not RectangleEncart Is Nothing AndAlso Not mBoundsImage.IntersectsWith(RectangleEncart.ToRectangle()) Then
                    SaveCalque(Nothing, mCalque, k - 1)
                    mEvite = True
                End If

                If Not mEvite Then
                    bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
                    onProgressInfoText("Dessin des parallèles " & k.ToString)
                    bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    gg = Graphics.FromImage(bmp)
                    gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
                    gg.Clear(Color.Transparent)
                    '######### Mode Cadre #########
                    gg.SetClip(mBackGround.GetRoundedRectPath)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Try
                        mParalleles.mMinLatitude = mMeridiens.Min
                        mParalleles.mMaxLatitude = mMeridiens.Max
                        mParalleles.Draw(gg, Me)
                    Catch ex As Exception

                    End Try

                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    gg.Dispose()
                    SaveCalque(bmp, mCalque, k - 1)
                    bmp.Dispose()
                End If


            Next
        Else
            ListeBMP.Remove(mCalque)
        End If

    End Sub

#End Region

#Region "Échelle"

    ''' <summary>
    ''' Draw callback handed to mDockManager for the scale bar.
    ''' </summary>
    Friend Sub DrawEchelle(ByVal g As Graphics)
        mEchelle.Draw(g)
    End Sub

    Friend Function GetEchelleObject() As Object
        Return mEchelle
    End Function

    ''' <summary>
    ''' The scale bar is registered with mDockManager like the north arrow: stale entry removed
    ''' first, added and redrawn when shown, removed otherwise.
    ''' </summary>
    Friend Sub RedrawEchelle()

        mBackGround.Oc = Me
        mEchelle.oC = Me
        Dim mCalque As String = Calque_ECHELLE
        If mEchelle.Calque = Nothing Then mDockManager.Remove(mCalque)
        mEchelle.Calque = mCalque
        If mEchelle.IsAffiche Then
            mDockManager.Add(mEchelle, AddressOf Me.DrawEchelle, AddressOf Me.GetEchelleObject)
            mDockManager.RefreshObject(mEchelle.Calque, mEchelle)
            mDockManager.Redraw(Me, mEchelle)
        Else
            mDockManager.Remove(mCalque)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Draws the frame and background layer on every tile. This layer always exists, and no clip is
    ''' applied, since the background draws the frame itself.
    ''' </summary>
    Friend Sub RedrawCadreAP()


        mBackGround.Oc = Me

        Dim mCalque As String = Calque_ARRIEREPLAN
        If ListeBMP.Contains(mCalque) = False Then
            ListeBMP.Add(mCalque, New MyBMPCalque(False, mBackGround))
        End If
        onProgressInfoText("Dessin du cadre et de l'arrière plan")
        Dim mNbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
        Dim mBoundsImage As Rectangle
        Dim bmp As Bitmap
        Dim gg As Graphics
        Dim mEvite As Boolean

        For k = 1 To mNbImages
            onPerformStep()
            mBoundsImage = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
            mEvite = False
            If RectangleEncart Is Nothing = False Then
                If mBoundsImage.IntersectsWith(RectangleEncart.ToRectangle) = False Then
                    SaveCalque(Nothing, mCalque, k - 1)
                    mEvite = True
                End If
            End If

            If mEvite = False Then
                bmp = New Bitmap(mBoundsImage.Width, mBoundsImage.Height)
                onProgressInfoText("Dessin du cadre et de l'arrière plan " & k.ToString)
                bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                gg = Graphics.FromImage(bmp)
                gg.TranslateTransform(-mBoundsImage.X, -mBoundsImage.Y)
                gg.Clear(Color.Transparent)
                ' Unlike the other layers, ModeExport is reset after the Graphics is disposed,
                ' which changes nothing because nothing is drawn in between.
                mBackGround.Draw(gg)
                gg.Dispose()
                CONFIG.CARTE.ModeExport = False
                SaveCalque(bmp, mCalque, k - 1)
                bmp.Dispose()
            End If
        Next
        ' The 3D contours are redrawn after the background, so they use the same frame.
        RedrawContours3D()
    End Sub

    Private Sub RedrawCadreAP2() Implements Divers.ICarte.RedrawCadreAP
        RedrawCadreAP()
    End Sub

    ''' <summary>
    ''' Each image is bound to this map before it redraws itself.
    ''' </summary>
    Public Sub RedrawImage()
        mImages.SetParentCarte(Me)
        For Each mImage As MyImage In mImages
            mImage.Redraw()
        Next
    End Sub

    ''' <summary>
    ''' Get/draw pair with the same shape as those handed to mDockManager for the scale and the
    ''' arrow, here for the legend of the current classification.
    ''' </summary>
    Private Function GetCalqueLegendeObject() As Object
        Return mInterval.mLegends
    End Function
    Private Sub DrawLegende(ByVal g As Graphics)
        mInterval.mLegends.Draw(g)
    End Sub

    ''' <summary>
    ''' The histogram legend is drawn only when shown. SetGraph binds it to the current
    ''' classification just before drawing.
    ''' </summary>
    Private Sub DrawLegendeHisto(ByVal g As Graphics)
        If mInterval.mGraphLegend.IsAffiche Then
            mInterval.mGraphLegend.SetGraph(mInterval)
            mInterval.DrawGraph(g)
        End If
    End Sub

    Private Sub DrawLegendeDiagramme(ByVal g As Graphics)
        mGraphs.mLegend.Draw(g)
    End Sub

    Private Sub DrawLegendeDiagrammeGraph(ByVal g As Graphics)
        mGraphs.DrawGraphLegende(g)
    End Sub

    ''' <summary>
    ''' Returns the whole diagram collection, not just its legend, as the object tied to the diagram
    ''' legend.
    ''' </summary>
    Private Function GetCalqueLegendeDiagrammeObject() As Object
        Return mGraphs
    End Function
End Class

End Namespace
