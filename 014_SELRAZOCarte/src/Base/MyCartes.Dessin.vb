' Renders the map held by MyCartes into bitmaps and tile files, and drives its redraw cycle. The
' map is split into tiles that MyBMPCalques.GetNbImages counts and GetBoundsImage locates. ReDraw
' refreshes the layer images, then RedrawBMPFinal composites ListeBMP tile by tile into the
' BMPFinal files that Draw and GetVignette later read. The export methods build bitmaps of the
' whole map, of one tile or of a scaled copy, and CreeMIRFile adds a text file that pairs two
' pixel corners with real coordinates. Several methods change shared state
' (Déclarations.CONFIG.CARTE.ModeExport, the shared tile size, Bounds, mLockRedrawFinal) and set
' it back once drawing ends.
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Parseur.GeoProjections
Imports System.Windows.Forms.Application
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config

Namespace Base
    Partial Public Class MyCartes
        Inherits MyCoucheFactory
        Implements ICalque
        Implements ICarte
        Implements IDrawable
        Implements ITableauAble
#Region "Routines de dessin"

        ''' <summary>
        ''' Saves the map image, then writes a sidecar text file with the same name but the
        ''' extension ".mir" in ISO-8859-1. The file holds the image file name, an optional
        ''' projection line and two control points. The function has no return type and no Return,
        ''' so it returns Nothing.
        ''' </summary>
        Public Function CreeMIRFile(ByVal Path As String, ByVal F As Drawing.Imaging.ImageFormat, ByVal Movable As Boolean)
            ' The parameter Path hides the System.IO.Path class, so the class is fully qualified
            ' below, while Path.Substring and LastIndexOf act on this string.
            Path = RenvoiFichier(Path, ".selrazo", False)
            If Movable Then
                EnregistreImageMovable(Path, F)
            Else
                EnregistreImage(Path, F)
            End If
            Dim FILE_NAME As String = System.IO.Path.GetFileName(Path)
            ' The extension is swapped by cutting at the last dot, so "map.png" becomes "map.mir"
            ' next to the image.
            Dim FS As New System.IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".mir", System.IO.FileMode.Create)
            Dim TextWriter As New System.IO.StreamWriter(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
            TextWriter.WriteLine("Fichier """ & FILE_NAME & """")
            ' The projection line is written only when a projection is set, as four
            ' comma-separated values.
            If Projection IsNot Nothing Then TextWriter.WriteLine("Projection " & Projection.ProjID.ToString & "," & Projection.AngleUnite.ToString & "," & Projection.Unite.ToString & "," & Projection.TypeCoord.ToString)
            Dim Pt As New PointF(0, 0)
            ' Control point 0 pairs pixel (0,0) with the real coordinates computed for it.
            Dim OrigineLatLong As MyTriPoint = GetReelCoordonneesFromPTPBox(Pt)
            TextWriter.WriteLine(GetLigneMIRFile(0, OrigineLatLong, Pt))

            ' Control point 1 pairs the opposite pixel corner (mWidth, mHeight) with its real
            ' coordinates, so the two points span the whole image.
            Pt = New PointF(mWidth, mHeight)
            Dim OppoLatLong As MyTriPoint = GetReelCoordonneesFromPTPBox(Pt)
            TextWriter.WriteLine(GetLigneMIRFile(1, OppoLatLong, Pt))
            TextWriter.Close()
            FS.Close()
        End Function

        ''' <summary>
        ''' Same output as the overload above, except that the second control point's pixel corner
        ''' is divided by Rapport. This matches an image saved at a size reduced by that factor,
        ''' while the real coordinates still come from the full-size corner.
        ''' </summary>
        Public Function CreeMIRFile(ByVal Path As String, ByVal Rapport As Double, ByVal F As Drawing.Imaging.ImageFormat, ByVal Movable As Boolean)
            Path = RenvoiFichier(Path, ".selrazo", False)
            If Movable Then
                EnregistreImageMovable(Path, F)
            Else
                EnregistreImage(Path, F)
            End If
            Dim FILE_NAME As String = System.IO.Path.GetFileName(Path)
            Dim FS As New System.IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".mir", System.IO.FileMode.Create)
            Dim TextWriter As New System.IO.StreamWriter(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
            TextWriter.WriteLine("Fichier """ & FILE_NAME & """")
            If Projection IsNot Nothing Then TextWriter.WriteLine("Projection " & Projection.ProjID.ToString & "," & Projection.AngleUnite.ToString & "," & Projection.Unite.ToString & "," & Projection.TypeCoord.ToString)
            Dim Pt As New PointF(0, 0)
            Dim OrigineLatLong As MyTriPoint = GetReelCoordonneesFromPTPBox(Pt)
            TextWriter.WriteLine(GetLigneMIRFile(0, OrigineLatLong, Pt))

            Pt = New PointF(mWidth, mHeight)
            Dim OppoLatLong As MyTriPoint = GetReelCoordonneesFromPTPBox(Pt)
            ' With mWidth = 2000, mHeight = 1000 and Rapport = 2, the pixel corner written is
            ' (1000, 500) while the real coordinates stay those of (2000, 1000).
            Pt = New PointF(mWidth / Rapport, mHeight / Rapport)
            TextWriter.WriteLine(GetLigneMIRFile(1, OppoLatLong, Pt))
            TextWriter.Close()
            FS.Close()
        End Function


        ''' <summary>
        ''' Builds one control-point line such as "(2.5,48.1) (0,0) Label "Pt 0"": real X,Y, then
        ''' pixel X,Y, then the point label.
        ''' </summary>
        Private Function GetLigneMIRFile(ByVal i As Integer, ByVal ReelPt As MyTriPoint, ByVal CartePt As PointF) As String
            Dim s As String
            ' Under a culture whose decimal separator is a comma, ToString gives "2,5". The
            ' Replace turns it into "2.5" so the comma inside the brackets stays the only field
            ' separator.
            s = "(" & ReelPt.X.ToString.Replace(",", ".") & "," & ReelPt.Y.ToString.Replace(",", ".").ToString & ") "
            s &= "(" & CartePt.X.ToString.Replace(",", ".") & "," & CartePt.Y.ToString.Replace(",", ".").ToString & ") "
            s &= "Label ""Pt " & i.ToString & """"
            Return s
        End Function

        ''' <summary>
        ''' Draws the active open-raster layers, then each item's interior and contour, into a
        ''' transparent bitmap of Width x Height. Bounds is set to the target rectangle while
        ''' drawing and put back before returning.
        ''' </summary>
        Public Function GetBitmapContour(ByVal Width As Integer, ByVal Height As Integer, ByVal IsCadredessinOnly As Boolean) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmapContour
            Dim Bound As MyRectangleF = Me.Bounds.Clone
            Me.Bounds = New MyRectangleF(0, 0, Width, Height)
            Dim BIT As New Bitmap(Width, Height)
            BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
            Dim g As Graphics = Graphics.FromImage(BIT)
            g.Clear(Color.Transparent)
            Dim Gs As GraphicsState
            Dim M As Matrix
            ' Loops over the tiles counted for the target size, not for the map's own size.
            Dim nImages As Integer = MyBMPCalques.GetNbImages(Width, Height)
            'Boucle sur les images
            For k As Integer = 1 To nImages
                Dim Bounds As Rectangle = MyBMPCalques.GetBoundsImage(k, Width, Height)
                '-------------------
                'Tous les items à partir des calques
                '-------------------
                Déclarations.CONFIG.CARTE.ModeExport = True
                Gs = g.Save()
                M = New Matrix
                'Application du rapport d'échelle
                'réduction de la taille de l'image à l'échelle 1
                M.Scale(Width / mWidth, Height / mHeight, MatrixOrder.Append)
                g.Transform = M
                ' Only layers whose mIsActive flag is set are drawn, and each receives the 1-based
                ' tile number k.
                For j As Integer = 0 To mOpenRaster.mListe.Count - 1
                    If mOpenRaster.mListe(j).mIsActive Then mOpenRaster.mListe(j).Draw(g, k)
                Next
                g.Restore(Gs)
                '-------------------
                ' cadre interieur
                '-------------------
                Gs = g.Save()
                g.Transform = GetTransformMatrix(New MyRectangleF(0, 0, Width, Height))
                g.Transform.Translate(-Bounds.X, -Bounds.Y, MatrixOrder.Append)
                Dim oC As MyCarte
                ' Every item's interior is drawn before any contour, so the contours in the next
                ' loop end up on top of all interiors.
                For i As Integer = 0 To Me.Count - 1
                    oC = CType(Me.Item(i), MyCarte)
                    oC.DrawInterieur(g, oC.GetPath)
                Next
                'Contour 
                '----------
                For i As Integer = 0 To Me.Count - 1
                    Me.Item(i).ToCarte.DrawContour(g)
                Next
                g.Restore(Gs)
                Déclarations.CONFIG.CARTE.ModeExport = False
            Next
            g.Dispose()
            Me.Bounds = Bound
            Return BIT
        End Function

        ''' <summary>
        ''' Composites every tile of ListeBMP into one bitmap scaled to Width x Height. With
        ''' transparency the bitmap is 32bpp premultiplied ARGB; without it, 24bpp RGB cleared to
        ''' white, since that format has no alpha.
        ''' </summary>
        Public Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer, ByVal IsTransparent As Boolean) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmap
            Dim BIT As Bitmap
            If IsTransparent Then
                BIT = New Bitmap(Width, Height, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Else
                BIT = New Bitmap(Width, Height, Drawing.Imaging.PixelFormat.Format24bppRgb)
            End If
            Dim g As Graphics = Graphics.FromImage(BIT)
            If Not IsTransparent Then g.Clear(Color.White)
            Dim Gs As GraphicsState = g.Save()
            Dim M As New Matrix
            ' The scale shrinks or enlarges the whole map to the target size. An 800x600 map into
            ' 400x300 gives 0.5 on both axes.
            M.Scale(Width / mWidth, Height / mHeight, MatrixOrder.Append)
            g.Transform = M
            For k As Integer = 1 To MyBMPCalques.GetNbImages(mWidth, mHeight)
                ' DrawGROS takes a zero-based tile index, hence k - 1.
                ListeBMP.DrawGROS(g, k - 1, 0, 0)
            Next
            ' The state is restored before the protection overlays, so they are drawn at bitmap
            ' scale rather than map scale.
            g.Restore(Gs)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            Return BIT
        End Function

        ''' <summary>
        ''' Same composite as above, but at the map's own size with no scaling.
        ''' </summary>
        Public Function GetBitmap(ByVal IsTransparent As Boolean) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmap
            Dim BIT As Bitmap
            If IsTransparent Then
                BIT = New Bitmap(mWidth, mHeight, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Else
                BIT = New Bitmap(mWidth, mHeight, Drawing.Imaging.PixelFormat.Format24bppRgb)
            End If
            Dim g As Graphics = Graphics.FromImage(BIT)
            If Not IsTransparent Then g.Clear(Color.White)
            For k As Integer = 1 To MyBMPCalques.GetNbImages(mWidth, mHeight)
                ListeBMP.DrawGROS(g, k - 1, 0, 0)
            Next
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            Return BIT
        End Function


        ''' <summary>
        ''' Composites the map at its own pixel size into a 32bpp bitmap. Only the DPI metadata is
        ''' set to the printer resolution, and bicubic interpolation is used for any resampling
        ''' during drawing.
        ''' </summary>
        Public Function GetBitmap(ByVal Resolution As Printing.PrinterResolution) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmap
            Dim BIT As New Bitmap(mWidth, mHeight, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            BIT.SetResolution(Resolution.X, Resolution.Y)
            Dim g As Graphics = Graphics.FromImage(BIT)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            For k As Integer = 1 To MyBMPCalques.GetNbImages(mWidth, mHeight)
                ListeBMP.DrawGROS(g, k - 1, 0, 0)
            Next
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            Return BIT
        End Function

        ''' <summary>
        ''' Builds a full-size bitmap from the movable variant of the layer drawing
        ''' (DrawGROSMovable) instead of DrawGROS, with the same protection overlays on top.
        ''' </summary>
        Public Function GetBitmapMovable() As Bitmap
            Dim BIT As New Bitmap(mWidth, mHeight, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
            Dim g As Graphics = Graphics.FromImage(BIT)
            For k As Integer = 1 To MyBMPCalques.GetNbImages(mWidth, mHeight)
                ListeBMP.DrawGROSMovable(g, k - 1, 0, 0)
            Next
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            Return BIT
        End Function

        ''' <summary>
        ''' Retourne une image calque de numéro nImages sous forme de BitMap
        ''' </summary>
        Public Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmap
            ' The tile size is shared through MyBMPCalques, so it is saved here and restored
            ' before returning, letting later tile lookups use the normal size again.
            Dim l As Integer = MyBMPCalques.TailleDalleX
            Dim h As Integer = MyBMPCalques.TailleDalleY
            MyBMPCalques.TailleDalleX = Width
            MyBMPCalques.TailleDalleY = Height
            ' Tile i (1-based) is located using the temporary Width x Height tile size, and the
            ' bitmap is sized to that tile.
            Dim Bounds As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
            Dim BIT As New Bitmap(Bounds.Width, Bounds.Height, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
            Dim g As Graphics = Graphics.FromImage(BIT)
            ' Shifting by the tile origin makes map pixel (Bounds.X, Bounds.Y) land on bitmap
            ' pixel (0,0).
            g.TranslateTransform(-Bounds.X, -Bounds.Y)
            ListeBMP.DrawGROS(g, i - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            MyBMPCalques.TailleDalleX = l
            MyBMPCalques.TailleDalleY = h
            Return BIT
        End Function

        ''' <summary>
        ''' Retourne une image calque de numéro nImages sous forme de BitMap à partir de la résolution de l'imprimante
        ''' </summary>
        Public Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Resolution As Printing.PrinterResolution) As Bitmap Implements Selrazo.Carte.Base.Divers.ICarte.GetBitmap
            Dim l As Integer = MyBMPCalques.TailleDalleX
            Dim h As Integer = MyBMPCalques.TailleDalleY
            ' The tile size is converted from 96-dpi units to printer pixels. Width 500 at 300 dpi
            ' gives 500*300/96 = 1562.5, which the Integer assignment rounds to even, giving 1562.
            MyBMPCalques.TailleDalleX = Width * Resolution.X / 96
            MyBMPCalques.TailleDalleY = Height * Resolution.Y / 96
            Dim Bounds As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
            Dim BIT As New Bitmap(Bounds.Width, Bounds.Height, Drawing.Imaging.PixelFormat.Format32bppPArgb)
            Dim g As Graphics = Graphics.FromImage(BIT)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.TranslateTransform(-Bounds.X, -Bounds.Y)
            ListeBMP.DrawGROS(g, i - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            MyBMPCalques.TailleDalleX = l
            MyBMPCalques.TailleDalleY = h
            Return BIT
        End Function

#End Region

        ''' <summary>
        ''' clone la carte uniquement et ne redensifie pas 
        ''' toutes les structures (index spatial, tableaux)
        ''' </summary>
        Public Function GetTransformedParent2(ByVal R As Double) As ICarte Implements ICarte.GetTransformedParent2
            ' The clone skips the spatial index. It is rebuilt once below, after the new size is
            ' set.
            Dim C As MyCartes = Me.CloneSansSpatialIndex
            'initialise une carte rapport=R dans une nouvelle carte de taille RxTaille
            'puis affichage de la totalité de la carte texte avec recalage de la nouvelle à + ou - 
            Dim pt0 As New Point(mWidth * R / 2, mHeight * R / 2)
            C.mWidth = mWidth * R
            C.mHeight = mHeight * R
            C.ReBuildSpatialIndex(C, C.OrigineBounds, False)
            ' Undo is turned off on the copy, so its RedrawBMPFinal takes no snapshot.
            C.mIsUndoRedoPossible = False
            ' Moves the centre of mCadreDessin to the origin so that the rescale happens around
            ' it. The copy is then moved so that centre lands on pt0.
            C.TranslateSansRedraw(-(mCadreDessin.X + mCadreDessin.Width / 2), -(mCadreDessin.Y + mCadreDessin.Height / 2))
            C.ChangeRapportSansRedraw(R, False, False)
            C.ChangeRapportObjectsNonMovable(R)
            C.TranslateSansRedraw(pt0.X, pt0.Y)
            'initialisation des annexes
            C.CarteControl = Nothing
            Return C
        End Function

        Public Function GetTransformedParent2(ByVal Width As Integer, ByVal Height As Integer) As ICarte Implements ICarte.GetTransformedParent2
            ' Picks the smaller of the two ratios so the whole map fits both dimensions. An
            ' 800x600 map into 400x400 gives 0.5 (width) against 0.667 (height), so 0.5.
            Dim Rapport As Double = Width / mWidth
            If Height / mHeight < Rapport Then
                Rapport = Height / mHeight
            End If
            Return GetTransformedParent2(Rapport)
        End Function

        ''' <summary>
        ''' The copy shown by the zoom window's thumbnail: scaled to fit Width x Height, with all
        ''' its layers drawn at that size (the thumbnail draws its first tile).
        ''' </summary>
        Public Function GetTransformedParentForVignetteZoom(ByVal Width As Integer, ByVal Height As Integer) As ICarte
            Dim C As ICarte = GetTransformedParent2(Width, Height)
            ' Only the layer images are redrawn at the copy's size; its BMPFinal tiles are not
            ' composited.
            C.ReDrawSansBMPFinal(C.GetWidth, C.GetHeight)
            Return C
        End Function


        'le control est actif ou bien il s'agit d'une carte fictive qui ne connait pas de contrôle
#Region "Gestion de la progress bar"

        ''' <summary>
        ''' Each progress callback forwards only when a control exists and RectangleEncart is
        ''' Nothing. This one also restarts the progress display before setting the text.
        ''' </summary>
        Public Sub onProgressInfoText(ByVal text As String) Implements ICarte.onProgressInfoText
            If CarteControl Is Nothing Then Return
            If RectangleEncart IsNot Nothing Then Exit Sub
            CarteControl.onDemarreProgress()
            CarteControl.ProgressInfoText(text)
        End Sub

        Public Sub onPerformStep() Implements ICarte.onPerformStep
            If CarteControl Is Nothing Then Return
            If RectangleEncart IsNot Nothing Then Exit Sub
            CarteControl.PerformStep()
        End Sub

        Public Sub onDemarreProgress() Implements ICarte.onDemarreProgress
            If CarteControl Is Nothing Then Return
            If RectangleEncart IsNot Nothing Then Exit Sub
            CarteControl.onDemarreProgress()
        End Sub

        Public Sub onFinProgress() Implements ICarte.onFinProgress
            If CarteControl Is Nothing Then Return
            If RectangleEncart IsNot Nothing Then Exit Sub
            CarteControl.onFinProgress()
        End Sub

        ''' <summary>
        ''' The requested step count is multiplied by the tile count. With 4 tiles and Count 8 the
        ''' bar gets 32 steps.
        ''' </summary>
        Public Sub onInitialiseProgressBar(ByVal Count As Integer) Implements ICarte.onInitialiseProgressBar
            If CarteControl Is Nothing Then Return
            If RectangleEncart IsNot Nothing Then Exit Sub
            Dim nImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            CarteControl.InitialiseProgressBar(nImages * Count)
        End Sub

        ''' <summary>
        ''' Only stores the size. Nothing is redrawn, and later tile counts and bounds derive from
        ''' these fields.
        ''' </summary>
        Public Sub SetSize(ByVal Width As Integer, ByVal Height As Integer)
            mWidth = Width : mHeight = Height
        End Sub


#End Region


        ''' <summary>
        ''' Redraws the layers that take part in the movable rendering at the given size, then
        ''' optionally the final composite. Progress is started and ended only for synchronous
        ''' calls.
        ''' </summary>
        Public Sub ReDrawMovable(ByVal Width As Integer, ByVal Height As Integer, ByVal WithBMPFinal As Boolean, ByVal IsAsync As Boolean) Implements Carte.Base.Divers.ICarte.ReDrawMovable
            If Not IsAsync Then Me.onDemarreProgress()
            Dim oldBounds As MyRectangleF = Me.Bounds
            mWidth = Width
            mHeight = Height
            RedrawRasters()
            RedrawOpenRaster()
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawCouches(True)
            RedrawDiagrammes()
            RedrawTracesGPS(True)
            RedrawEtiquettes()
            RedrawMeridiens()
            RedrawParalleles()
            RedrawGlobe()
            ' The composite runs after every listed layer has been redrawn, since it is built from
            ' the layer images.
            If WithBMPFinal Then Me.RedrawBMPFinal()
            If Not IsAsync Then Me.onFinProgress()
        End Sub


        ''' <summary>
        ''' Full redraw: layers first, then the BMPFinal tiles, and the progress display is closed
        ''' last.
        ''' </summary>
        Public Sub ReDraw(ByVal Width As Integer, ByVal Height As Integer) Implements Carte.Base.Divers.ICarte.ReDraw
            ReDrawSansBMPFinal(Width, Height)
            Me.RedrawBMPFinal()
            Me.onFinProgress()
        End Sub

        Public Sub ReDrawSansBMPFinal(ByVal Width As Integer, ByVal Height As Integer) Implements Selrazo.Carte.Base.Divers.ICarte.ReDrawSansBMPFinal
            SetSize(Width, Height)
            Me.onDemarreProgress()
            ' When the 3D view is shown and rotating, only the 3D map and the overlay elements
            ' listed are redrawn, with 8 progress units per tile.
            If mCarte3D.IsAffiche And mCarte3D.IsRotation Then
                Me.onInitialiseProgressBar(8)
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
                ' The progress total is (layer count + 1) per tile. With 5 layers and 4 tiles that
                ' gives 24 steps.
                Me.onInitialiseProgressBar(ListeBMP.Count + 1)
                Dim b As Boolean = mDockManager.LockRedraw
                ' Dock-manager redraws are held while each layer redraws, then the previous lock
                ' value is put back and a single RedrawAll follows.
                mDockManager.LockRedraw = True
                RedrawCadreAP()
                RedrawImage()
                RedrawRasters()
                RedrawOpenRaster()
                RedrawInterieur()
                RedrawLegende()
                RedrawTracesGPS(False)
                RedrawContours()
                RedrawSymboles()
                RedrawObjets()
                RedrawCouches(False)
                RedrawDiagrammes()
                RedrawLegendeDiagrammes()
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
                mDockManager.LockRedraw = b
                mDockManager.RedrawAll()
            End If
            Me.onFinProgress()
        End Sub

        Public Sub ReDraw() Implements Carte.Base.Divers.ICarte.ReDraw
            ' When either dimension is still zero and a control exists, the control's size is
            ' used, so a map never drawn before takes the size of its display.
            If (mWidth = 0 Or mHeight = 0) AndAlso CarteControl IsNot Nothing Then
                mWidth = CarteControl.Width
                mHeight = CarteControl.Height
            End If
            ReDraw(mWidth, mHeight)
        End Sub

        Public Sub ReDrawMovable(ByVal IsAsync As Boolean) Implements Carte.Base.Divers.ICarte.ReDrawMovable
            If (mWidth = 0 Or mHeight = 0) AndAlso CarteControl IsNot Nothing Then
                mWidth = CarteControl.Width
                mHeight = CarteControl.Height
            End If
            ReDrawMovable(mWidth, mHeight, True, IsAsync)
        End Sub

        ''' <summary>
        ''' Composites every tile into its BMPFinal file. mLockRedrawFinal makes a nested call
        ''' return at once until this one ends.
        ''' </summary>
        Public Sub RedrawBMPFinal() Implements ITableauAble.RedrawBMPFinal
            If mLockRedrawFinal Then Exit Sub
            mLockRedrawFinal = True
            onProgressInfoText("Dessin de l'image finalisée")
            onPerformStep()
            BMPFinal.oC = Me
            BMPFinal.SetFichier("BMPFINAL")
            Dim nImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            Dim dest As Rectangle
            For k As Integer = 1 To nImages
                dest = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                onProgressInfoText("Dessin de l'image finalisée " & k.ToString & "/" & nImages.ToString)
                ' Each tile gets a bitmap of its own size, shifted so the tile origin maps to
                ' (0,0), and is cleared to transparent before DrawCALQUES paints it.
                Dim BIT As New Bitmap(dest.Width, dest.Height)
                BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(BIT)
                g.TranslateTransform(-dest.X, -dest.Y)
                g.Clear(Color.Transparent)
                DrawCALQUES(g, k)
                g.Dispose()
                Déclarations.CONFIG.CARTE.ModeExport = False
                ' The file index is zero-based (k - 1). IsFile marks that tile's file as written
                ' so it can be read back.
                BIT.Save(BMPFinal.Fichier(k - 1))
                BMPFinal.IsFile(k - 1) = True
                BIT.Dispose()
            Next
            onProgressInfoText("Fin du dessin")
            onPerformStep()
            If mIsUndoRedoPossible Then
                ' The snapshot is saved on this thread, and only when undo is possible, before the
                ' method returns.
                SaveSnapshot()
            End If
            ' The change event is raised only when a control exists and its progress is not
            ' locked.
            If CarteControl IsNot Nothing AndAlso Not CarteControl.IsLockProgress Then RaiseEvent DessinChanged()
            onFinProgress()
            mLockRedrawFinal = False
        End Sub

        ''' <summary>
        ''' Recomposites a single 1-based tile into its BMPFinal file. It honours the lock but does
        ''' not set it, and it does not set BMPFinal.oC or the file base name, so it relies on a
        ''' full RedrawBMPFinal having set them before.
        ''' </summary>
        Public Sub RedrawBMPFinal(ByVal nImages As Integer) Implements Carte.Base.Divers.ICarte.RedrawBMPFinal
            If mLockRedrawFinal Then Exit Sub
            Dim dest As Rectangle
            Dim totalImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            dest = MyBMPCalques.GetBoundsImage(nImages, mWidth, mHeight)
            onProgressInfoText("Dessin de l'image finalisée " & nImages.ToString & "/" & totalImages.ToString)
            Dim BIT As New Bitmap(dest.Width, dest.Height)
            BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)

            Déclarations.CONFIG.CARTE.ModeExport = True
            Dim g As Graphics = Graphics.FromImage(BIT)
            g.TranslateTransform(-dest.X, -dest.Y)
            g.Clear(Color.Transparent)
            DrawCALQUES(g, nImages)
            g.Dispose()
            Déclarations.CONFIG.CARTE.ModeExport = False
            BIT.Save(BMPFinal.Fichier(nImages - 1))
            BMPFinal.IsFile(nImages - 1) = True
            BIT.Dispose()
        End Sub

        ''' <summary>
        ''' Recomposites every tile but clips drawing to mReg. The clip is set after the tile
        ''' translation, so mReg is given in whole-map coordinates. Each tile file is still
        ''' rewritten in full, so pixels outside the region are saved transparent.
        ''' </summary>
        Friend Sub RedrawBMPFinal(ByVal mReg As Region)
            If mLockRedrawFinal Then Exit Sub
            mLockRedrawFinal = True
            onProgressInfoText("Dessin de l'image finalisée")

            BMPFinal.oC = Me
            BMPFinal.SetFichier("BMPFINAL")
            Dim nImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            For k As Integer = 1 To nImages
                onPerformStep()
                Dim dest As Rectangle
                dest = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                Dim BIT As New Bitmap(dest.Width, dest.Height)
                BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(BIT)
                g.TranslateTransform(-dest.X, -dest.Y)
                g.Clear(Color.Transparent)
                g.SetClip(mReg, CombineMode.Intersect)
                DrawCALQUES(g, k)
                g.Dispose()
                Déclarations.CONFIG.CARTE.ModeExport = False
                BIT.Save(BMPFinal.Fichier(k - 1))
                BMPFinal.IsFile(k - 1) = True
                BIT.Dispose()
            Next
            onProgressInfoText("Fin du dessin")
            onPerformStep()
            mLockRedrawFinal = False
        End Sub

        ''' <summary>
        ''' Recomposites only the tiles whose numbers are queued in mFileIDs, then empties the
        ''' queue. Unlike the full redraw, it saves a snapshot without checking mIsUndoRedoPossible.
        ''' </summary>
        Public Sub RedrawBMPFinalPartiel() Implements ITableauAble.RedrawBMPFinalPartiel
            'Effectue un redessin partiel des BMPFinal suivant la liste des fichiers (X)
            Me.onInitialiseProgressBar(mFileIDs.Count)
            Me.onDemarreProgress()
            For i As Integer = 0 To mFileIDs.Count - 1
                RedrawBMPFinal(mFileIDs(i))
            Next
            Me.onFinProgress()
            mFileIDs.Clear()
            SaveSnapshot()
        End Sub

        ''' <summary>
        ''' Composites the movable rendering into a separate tile set named "BMPFINALMOVALBE",
        ''' leaving the BMPFinal files untouched. It shares the mLockRedrawFinal guard with the
        ''' other composites.
        ''' </summary>
        Public Sub RedrawBMPFinalMovable()
            If mLockRedrawFinal Then Exit Sub
            mLockRedrawFinal = True
            Dim mFile As New MyBMPCalque
            mFile.oC = Me
            mFile.SetFichier("BMPFINALMOVALBE")
            Dim nImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
            For k As Integer = 1 To nImages
                Dim dest As Rectangle = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                Dim BIT As New Bitmap(dest.Width, dest.Height)
                BIT.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(BIT)
                g.TranslateTransform(-dest.X, -dest.Y)
                g.Clear(Color.Transparent)
                DrawCALQUESMovable(g, k)
                g.Dispose()
                Déclarations.CONFIG.CARTE.ModeExport = False
                BIT.Save(mFile.Fichier(k - 1))
                mFile.IsFile(k - 1) = True
                BIT.Dispose()
            Next
            mLockRedrawFinal = False
        End Sub

        ''' <summary>
        ''' Paints the saved BMPFinal tiles onto g, skipping any tile whose bounds miss the visible
        ''' clip. With a visible area covering only the left half of a map split in two columns,
        ''' only the left-column tiles are drawn.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics) Implements Selrazo.Carte.Base.Divers.ICarte.Draw
            For k As Integer = 1 To MyBMPCalques.GetNbImages(mWidth, mHeight)
                Dim dest As Rectangle = MyBMPCalques.GetBoundsImage(k, mWidth, mHeight)
                If dest.IntersectsWith(Rectangle.Round(g.VisibleClipBounds)) Then BMPFinal.Draw(g, k - 1, 0, 0)
            Next
        End Sub

        ''' <summary>
        ''' The thumbnail comes from the composited BMPFinal tiles, so it reflects the last
        ''' RedrawBMPFinal rather than the live layers.
        ''' </summary>
        Friend Function GetVignette(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
            Dim bmp As Bitmap = BMPFinal.GetThumbnail(Width, Height)
            Return bmp
        End Function

        ''' <summary>
        ''' Explicit interface implementation that forwards to the Friend GetVignette.
        ''' </summary>
        Private Function ICarte_GetVignette(ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements ICarte.GetVignette
            Return GetVignette(Width, Height)
        End Function

        ''' <summary>
        ''' nImages is a 1-based tile number, converted to ListeBMP's zero-based index. The
        ''' protection overlays are drawn after the layers, so they sit on top of them.
        ''' </summary>
        Friend Sub DrawCALQUES(ByVal g As System.Drawing.Graphics, ByVal nImages As Integer)
            ListeBMP.DrawGROS(g, nImages - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
        End Sub
        ''' <summary>
        ''' Same as DrawCALQUES, with the movable layer drawing.
        ''' </summary>
        Friend Sub DrawCALQUESMovable(ByVal g As System.Drawing.Graphics, ByVal nImages As Integer)
            ListeBMP.DrawGROSMovable(g, nImages - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
        End Sub


    End Class
End Namespace
