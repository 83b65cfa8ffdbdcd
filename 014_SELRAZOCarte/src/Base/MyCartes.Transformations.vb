' Adds watermark overlays, geometric transforms, undo/redo and point gathering to the map's zone
' collection. Translate, rotate and project share one pattern: raise mLockTreeQuadAsync, change
' each zone's points and refresh its real bounds, recompute the origin bounds, sync the on-screen
' Bounds where needed, lower the flag and reload the spatial index. The "SansRedraw" methods only
' change geometry or frame values. Their public counterparts then call ReDrawMovable and
' invalidate the control. Undo/redo keeps up to 30 XML snapshots in a list, with m_CurrentSnapshot
' as the cursor into it.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports System.Xml.Serialization
Imports System.Security
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Couches.Duplication

Namespace Base
    Partial Public Class MyCartes
        Inherits MyCoucheFactory
        Implements Base.Divers.ICalque, IDrawable, ITableauAble, ICarte

#Region "Traitement spécifiques propres"

        ''' <summary>
        ''' Tiles a diagonal two-line text overlay over the whole frame, only when both mIsComplet
        ''' and mIsEvaluation are false. Fonts, brushes and the format are created once per call and
        ''' used for every tile.
        ''' </summary>
        Private Sub DrawProtectionSansLicence(ByVal g As Graphics)
            If Not mIsComplet And Not mIsEvaluation Then
                Dim R1 As New RectangleF(-250, -75, 500, 150)
                Dim R2 As New RectangleF(-250, -50, 500, 40)
                Dim R3 As New RectangleF(-250, -10, 500, 20)

                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim s2 As String = "Carte réalisée avec Cynorel"
                Dim s3 As String = "Licence sur http://www.atlas-logiciel.example/"
                Dim font As New Font("Arial", 28, FontStyle.Bold)
                Dim font2 As New Font("Arial", 14, FontStyle.Regular)
                Dim b01 As Brush = New SolidBrush(Color.FromArgb(125, Color.Black))
                Dim b02 As Brush = New SolidBrush(Color.FromArgb(125, Color.SteelBlue))
                Dim sf2 As StringFormat = New StringFormat()
                sf2.LineAlignment = StringAlignment.Center
                sf2.Alignment = StringAlignment.Center
                Dim I, J As Integer
                I = 0 : J = 0
                ' The loops run one column and one row beyond the frame so the rotated tiles still
                ' cover its edges. For example, with mWidth 1000 the test (I-1)*500 < 1400 holds
                ' for I = 0 to 3, giving four columns.
                Do While (I - 1) * R1.Width < mWidth + 400
                    Do While (J - 1) * R1.Height < mHeight + 50
                        ' Saving and restoring the graphics state keeps each tile's translation
                        ' and rotation from adding up across tiles.
                        Dim g1 As Drawing2D.GraphicsState = g.Save()
                        g.SmoothingMode = SmoothingMode.AntiAlias
                        ' Tile origins step 400 horizontally (R1.Width - 100) and 250 vertically
                        ' (R1.Height + 100). Tile (1, 2) is placed at (600, 450) before the -45
                        ' degree rotation.
                        g.TranslateTransform(200.0F + CSng(I * (R1.Width - 100)), -50.0F + J * (R1.Height + 100))
                        g.RotateTransform(-45)
                        g.DrawString(s2, font, b01, R2, sf2)
                        g.DrawString(s3, font2, b02, R3, sf2)
                        g.Restore(g1)
                        J += 1
                    Loop
                    J = 0
                    I += 1
                Loop
                ' The GDI objects are released only after all tiles are drawn, because every tile
                ' shares them.
                sf2.Dispose() : font.Dispose() : b01.Dispose() : font2.Dispose() : b02.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Evaluation-mode overlay, drawn with fainter brushes (alpha 75 instead of 125) and wider
        ''' tile spacing: 500 horizontally (R1.Width + 100) and 220 vertically. Nothing is drawn
        ''' unless mIsEvaluation is set.
        ''' </summary>
        Private Sub DrawProtectionEvaluation(ByVal g As Graphics)
            If mIsEvaluation Then
                Dim R1 As New RectangleF(-50, 40, 400, 120)
                Dim R2 As New RectangleF(-50, 40, 550, 50)
                Dim R3 As New RectangleF(-50, 80, 550, 50)

                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim s2 As String = "Carte réalisée avec Cynorel"
                Dim s3 As String = "http://www.atlas-logiciel.example/"
                Dim font As New Font("Arial", 28, FontStyle.Bold)
                Dim font2 As New Font("Arial", 20, FontStyle.Bold)
                Dim b01 As Brush = New SolidBrush(Color.FromArgb(75, Color.Black))
                Dim b02 As Brush = New SolidBrush(Color.FromArgb(75, Color.SteelBlue))
                Dim sf2 As StringFormat = New StringFormat()
                sf2.LineAlignment = StringAlignment.Center
                sf2.Alignment = StringAlignment.Center
                Dim ssf2 As String = s2 & vbCrLf & s3
                Dim sz As SizeF = g.MeasureString(ssf2, font)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim I, J As Integer
                I = 0 : J = 0
                ' With mWidth 1000, (I-1)*400 < 1200 holds for I = 0 to 3, so columns start at x =
                ' 100, 600, 1100 and 1600.
                Do While (I - 1) * R1.Width < mWidth + 200
                    Do While (J - 1) * R1.Height < mHeight + 30
                        Dim g1 As Drawing2D.GraphicsState = g.Save()
                        g.TranslateTransform(100.0F + CSng(I * (R1.Width + 100)), -30.0F + J * (R1.Height + 100))
                        g.RotateTransform(-45)
                        g.DrawString(s2, font, b01, R2, sf2)
                        g.DrawString(s3, font2, b02, R3, sf2)
                        g.Restore(g1)
                        J += 1
                    Loop
                    J = 0
                    I += 1
                Loop
                sf2.Dispose() : font.Dispose() : b01.Dispose() : font2.Dispose() : b02.Dispose()
            End If
        End Sub

#End Region

#Region "Gestion des tailles et des coordonnées"

        ''' <summary>
        ''' For the map, the objects that do not move with the layers are rescaled by its own
        ''' ChangeRapportObjects (legend, labels, titles, insets).
        ''' </summary>
        Public Shadows Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements ICarte.ChangeRapportObjectsNonMovable
            ' Forwards to ChangeRapportObjects, so the non-movable objects get the same factor R
            ' as the rest of that method's targets.
            ChangeRapportObjects(R)
        End Sub

        ''' <summary>
        ''' Passes the scale factor R, in order, to the base class, the legend, every layer, every
        ''' label text, every secondary title and every inset text.
        ''' </summary>
        Public Overloads Sub ChangeRapportObjects(ByVal R As Double)
            MyBase.ChangeRapportObjects(R)
            mListeCouches.Legende.ChangeRapportObjects(R)
            Dim L As KeyValuePair(Of String, MyCoucheFactory)
            Dim K1 As Int32

            For Each L In mListeCouches
                L.Value.ChangeRapportObjects(R)
            Next

            'Les étiquettes
            mEtiquettes.SetParentCarte(Me)

            ' Each dictionary entry's value is a MyEtiquette; the label's own text is rescaled
            ' first.
            Dim Ie As IDictionaryEnumerator = mEtiquettes.GetEnumerator()
            Dim DicEntry As DictionaryEntry
            ' Display (key, value) pairs
            Do While Ie.MoveNext()
                Dim value As Object = Ie.Current

                DicEntry = DirectCast(value, DictionaryEntry)
                Dim E As MyEtiquette = DicEntry.Value
                Dim P As IEtiquettable = E.ParentObjet
                E.mT.ChangeRapportObjects(R)
                ' When the label has a parent object, every label the parent returns for this ID
                ' (indices 0 to CountEtiquette - 1) is rescaled as well.
                If Not P Is Nothing Then
                    Dim M As MyEtiquette
                    For K1 = 0 To P.CountEtiquette - 1
                        M = P.ItemEtiquette(E.ID, K1)
                        M.mT.ChangeRapportObjects(R)
                    Next
                End If
            Loop
            For K1 = 0 To mTitre2.Count - 1
                mTitre2(K1).ChangeRapportObjects(R)
            Next
            'Les encarts
            Dim Eo As MyEncart

            For K1 = 0 To mEncart.Count - 1
                Eo = mEncart(K1)
                Eo.mTexte.ChangeRapportObjects(R)
            Next
        End Sub


        ''' <summary>
        ''' Picks the factor that makes the current Bounds fit inside R while keeping the aspect
        ''' ratio: 1 / max(width ratio, height ratio). For example, Bounds 800x400 into R 400x400
        ''' gives Rx 2 and Ry 1, so the factor is 0.5 and the result is 400x200. The map is then
        ''' scaled and moved to R.X, R.Y.
        ''' </summary>
        Public Overloads Sub SetBoundsSansRedraw(ByVal R As MyRectangleF)
            Dim Rx As Double = Bounds.Width / R.Width
            Dim Ry As Double = Bounds.Height / R.Height
            Dim Rgb As Double
            If Rx > 1 Or Ry > 1 Then
                Rgb = (1 / Math.Max(Rx, Ry))
            Else
                Rgb = (1 / Math.Max(Rx, Ry))
            End If
            ReplaceALOrigineSansRedraw()
            ChangeRapportSansRedraw(Rgb, False, False)
            TranslateSansRedraw(R.X, R.Y)
        End Sub
        ''' <summary>
        ''' Mirrors every zone along Y inside the current origin bounds. The bounds are refreshed
        ''' before the flip so the flip uses the current extent, and again after it so they match
        ''' the new points.
        ''' </summary>
        Public Sub SetBoundsFromCarteSansRedraw_(ByVal Cs As MyCartes)
            SetOrigineBounds()

            RotateSansRedraw(Fonctions.TypeRotation.RetourneY, OrigineBounds.X, OrigineBounds.Y, OrigineBounds.Width, OrigineBounds.Height)

            SetOrigineBounds()
        End Sub
        ''' <summary>
        ''' Moves every zone's points by x, y in real coordinates and refreshes each zone's bounds
        ''' and then the whole-map origin bounds.
        ''' </summary>
        Public Sub TranslateFondDeCarte(ByVal x As Double, ByVal y As Double, ByVal Pref As String)
            'Translation de la carte
            Dim obj As MyCarte
            ' The flag stays raised only while points are being changed, the same way it does in
            ' the rotate and project methods.
            mLockTreeQuadAsync = True
            For Each obj In Me
                obj.mPts.Translate(x, y)
                obj.SetReelBounds()
            Next
            SetOrigineBounds()
            mLockTreeQuadAsync = False
        End Sub

        ''' <summary>
        ''' Holds the displacement of a Translate call only for the length of its redraw; it is
        ''' Nothing at other times.
        ''' </summary>
        Private mTranslateDeplacement As MyTriPoint
        Public Property TranslateDeplacement As MyTriPoint Implements ICarte.TranslateDeplacement
            Get
                Return mTranslateDeplacement
            End Get
            Set(ByVal value As MyTriPoint)
                mTranslateDeplacement = value
            End Set
        End Property

        ''' <summary>
        ''' The displacement is set before ReDrawMovable and cleared right after it, so the redraw
        ''' can read the pending offset.
        ''' </summary>
        Public Sub Translate(ByVal x As Double, ByVal y As Double) Implements Selrazo.Carte.Base.Divers.ICarte.Translate
            mTranslateDeplacement = New MyTriPoint(x, y)
            TranslateSansRedraw(x, y)
            ReDrawMovable(CarteControl.Width, CarteControl.Height, True, False)
            mTranslateDeplacement = Nothing
            CarteControl.Invalidate()


        End Sub
        ''' <summary>
        ''' Moves only the on-screen frame; the zones' real points are not touched.
        ''' </summary>
        Public Sub TranslateSansRedraw(ByVal x As Double, ByVal y As Double) Implements Selrazo.Carte.Base.Divers.ICarte.TranslateSansRedraw

            Bounds = New MyRectangleF(Bounds.X + x, Bounds.Y + y, Bounds.Width, Bounds.Height)
        End Sub

        Public Sub TranslateSansRedraw(ByVal Indices As MyRowIDArray, ByVal x As Double, ByVal y As Double)
            ' x and y are picture-box offsets that are converted to a real displacement. Only the
            ' listed objects move, and then the whole-map bounds and the spatial index are
            ' rebuilt.
            Dim TXY As MyTriPoint = GetReelCoordonneesFromPTPBox(x, y)
            ' The real displacement is the difference between the converted offset and the
            ' converted origin, so only the scale of the conversion applies. For example, if real
            ' = a + s*x, then TXY - T0 = s*x.
            Dim T0 As MyTriPoint = GetReelCoordonneesFromPTPBox(0.0, 0.0)
            Dim K As Integer
            For K = 0 To Indices.Count - 1
                Dim Obj As MyCarte = Me(Indices(K))
                Obj.mPts.Translate(TXY.X - T0.X, TXY.Y - T0.Y)
                Obj.SetReelBounds()
            Next
            SetOrigineBounds()
            ' The frame is rebuilt from the new real origin bounds so it matches the moved zones
            ' before the spatial index is rebuilt.
            Dim R As RectangleF = GetBoundsPBoxFromReelCoordonnees(mOrigineBounds)
            Bounds = New MyRectangleF(R.X, R.Y, R.Width, R.Height)
            ReBuildSpatialIndex()
        End Sub

        ''' <summary>
        ''' Moves the 3D view of the map by x, y pixels; the zones stay where they are.
        ''' </summary>
        Public Sub Translate3DSansRedraw(ByVal x As Double, ByVal y As Double)
            ' CInt rounds the new position to whole pixels.
            mCarte3D.mPositionRelative = New Point(CInt(mCarte3D.mPositionRelative.X + x), CInt(mCarte3D.mPositionRelative.Y + y))
        End Sub

        Public Sub Translate3D(ByVal x As Double, ByVal y As Double)
            Translate3DSansRedraw(x, y)
            ReDrawMovable(CarteControl.Width, CarteControl.Height, True, False)
            CarteControl.Invalidate()

        End Sub

        ''' <summary>
        ''' Rotates or mirrors every zone inside the real bounds of the whole map. IsReflected
        ''' changes sign on each vertical reflection, so two reflections bring it back to its
        ''' starting value.
        ''' </summary>
        Public Sub RotateSansRedraw(ByVal R As Fonctions.TypeRotation)
            If R = Fonctions.TypeRotation.ReflectionVerticale Then
                IsReflected = 0 - IsReflected
            End If
            mLockTreeQuadAsync = True
            ' The rectangle is taken once before the loop, so every zone turns inside the same
            ' frame even as SetReelBounds updates each zone's own bounds.
            Dim Re As MyRectangleF = GetReelBounds()
            Dim obj As MyCarte
            For Each obj In Me
                obj.mPts.Rotate(R, Re.X, Re.Y, Re.Width, Re.Height)
                obj.SetReelBounds()
            Next
            SetOrigineBounds()
            Dim Re2 As RectangleF = GetBoundsPBoxFromReelCoordonnees(mOrigineBounds)
            Bounds = New MyRectangleF(Re2.X, Re2.Y, Re2.Width, Re2.Height)
            mLockTreeQuadAsync = False
            LoadAsyncSpatialIndex()
        End Sub
        ''' <summary>
        ''' Same as the other overload, but the caller supplies the rectangle the zones turn within.
        ''' </summary>
        Public Sub RotateSansRedraw(ByVal R As Fonctions.TypeRotation, ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)
            If R = Fonctions.TypeRotation.ReflectionVerticale Then
                IsReflected = 0 - IsReflected
            End If
            mLockTreeQuadAsync = True
            Dim obj As MyCarte
            For Each obj In Me
                obj.mPts.Rotate(R, X, Y, W, H)
                obj.SetReelBounds()
            Next
            SetOrigineBounds()
            Dim Re2 As RectangleF = GetBoundsPBoxFromReelCoordonnees(mOrigineBounds)
            Bounds = New MyRectangleF(Re2.X, Re2.Y, Re2.Width, Re2.Height)
            mLockTreeQuadAsync = False
            LoadAsyncSpatialIndex()
        End Sub

        ''' <summary>
        ''' Redraws and invalidates only when the projection succeeded, and passes its result on.
        ''' </summary>
        Public Function Project(ByVal P As MyProjectionTransform) As Boolean
            If ProjectSansRedraw(P) Then
                ReDrawMovable(CarteControl.Width, CarteControl.Height, True, False)
                CarteControl.P.Invalidate()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Projection d'une carte
        ''' </summary>
        ''' <param name="P">la projection</param>
        ''' <remarks>la projection est du type de mercator ou Lambert équivalente</remarks>
        Public Function ProjectSansRedraw(ByVal P As MyProjectionTransform) As Boolean Implements Selrazo.Carte.Base.Divers.ICarte.ProjectSansRedraw
            ' On any exception a warning is shown, the lock flag is lowered, the index is reloaded
            ' and False is returned. Zones projected before the failure keep their new points,
            ' because nothing is rolled back.
            Try
                Dim obj As MyCarte
                mLockTreeQuadAsync = True
                For Each obj In Me
                    obj.mPts.Projection(P)
                    obj.mPts.CalculeBounds()
                    obj.SetReelBounds()
                Next
                SetOrigineBounds()
                mLockTreeQuadAsync = False
                LoadAsyncSpatialIndex()
                Return True
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Carte.176", "MESSAGE", ex.Message)
                mLockTreeQuadAsync = False
                LoadAsyncSpatialIndex()
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Scales by 1 / max(Rx, Ry) and then moves to Left, Top. For example, with Bounds X 0 and
        ''' width 800 in a target 400 wide, Rx is 2 and the factor is 0.5.
        ''' </summary>
        Public Sub SetPositionCarteSansRedraw(ByVal Left As Int32, ByVal Top As Int32, ByVal Width As Int32, ByVal Height As Int32)
            ReplaceALOrigineSansRedraw()

            Dim Rx, Ry, Rgb As Double
            Dim R As MyRectangleF = Bounds

            Rx = R.X + (R.Width) / Width
            Ry = R.Y + (R.Height) / Height

            If Rx > 1 Or Ry > 1 Then
                Rgb = (1 / Math.Max(Rx, Ry))
            Else
                Rgb = (1 / Math.Max(Rx, Ry))
            End If

            ChangeRapportSansRedraw(Rgb, False, True)

            TranslateSansRedraw(Left, Top)
        End Sub

        ''' <summary>
        ''' Stores the frame size. The control is resized only when mP is set.
        ''' </summary>
        Public Sub SetTailleCadreSansRedraw(ByVal Width As Integer, ByVal Height As Integer)
            mWidth = Width
            mHeight = Height
            If Not mP Is Nothing Then
                CarteControl.Width = mWidth
                CarteControl.Height = mHeight
            End If
        End Sub

        ''' <summary>
        ''' Toggles the info popups between shown and hidden.
        ''' </summary>
        Public Sub AfficherMasquerInfosBulles()
            onFiche.IsActive = Not onFiche.IsActive
        End Sub

        Public Sub MasquerInfosBulles()
            onFiche.IsActive = False
        End Sub

        ''' <summary>
        ''' Reverses the point order of every ring of every zone, which flips each ring's winding
        ''' whatever its current direction.
        ''' </summary>
        Public Sub ChangeClockWise()
            Dim Obj As MyCarte
            Dim J, K As Int32
            For K = 0 To Count - 1
                Obj = Me(K)
                Dim Pts As MyPoints = Obj.mPts
                For J = 0 To Pts.Count - 1
                    Dim M As MyTriPointArray = Pts(J).mOp
                    M.Reverse()
                Next
            Next
        End Sub

        ''' <summary>
        ''' Unlike ChangeClockWise, this sets every ring to clockwise order, so rings that are
        ''' already clockwise keep their direction.
        ''' </summary>
        Public Overrides Sub OrienteClockWise()
            Dim Obj As MyCarte
            Dim J, K As Int32
            For K = 0 To Count - 1
                Obj = Me(K)
                Dim Pts As MyPoints = Obj.mPts
                For J = 0 To Pts.Count - 1
                    Dim M As MyTriPointArray = Pts(J).mOp
                    M.OrientPolygonClockwise()
                Next
            Next
        End Sub
        ''' <summary>
        ''' Converts the real origin bounds into picture-box coordinates.
        ''' </summary>
        Public Overrides Function GetCarteBounds() As MyRectangleF
            Dim p As RectangleF = GetBoundsPBoxFromReelCoordonnees(OrigineBounds)

            Return New MyRectangleF(p.X, p.Y, p.Width, p.Height)
        End Function

        ''' <summary>
        ''' For the map, the real bounds are the origin bounds themselves.
        ''' </summary>
        Public Overrides Function GetReelBounds() As MyRectangleF
            Return OrigineBounds
        End Function

        ''' <summary>
        ''' Always returns False for the map.
        ''' </summary>
        Public Overrides Function SetZoomProprietes() As Boolean
            Return False
        End Function

        Public Overrides Property ZoomLimiteSup As Double
            Get

            End Get
            Set(ByVal value As Double)
            End Set
        End Property

        Public Overrides Property ZoomLimiteInf As Double

            Get

            End Get
            Set(ByVal value As Double)
            End Set
        End Property

#End Region

#Region "traitements en chaine"

        ''' <summary>
        ''' The ID lookup is rebuilt after the base class stores the new index so the two stay in
        ''' step.
        ''' </summary>
        Public Overloads Sub SetIDIndex(ByVal Index As Int32)
            MyBase.SetIDIndex(Index)
            ConstruitIDIndex()
        End Sub



        ''' <summary>
        ''' A copy of the zones of the group GR; Nothing when the group has no zone.
        ''' </summary>
        Public Function GetGroupeZoneClone(ByVal GR As String) As MyCartes
            ' Each zone whose Groupes contains GR is cloned into a new collection. The copy gets
            ' its own ID index only when it holds at least one zone.
            Dim Cs As New MyCartes
            For i As Integer = 0 To Count - 1
                Dim C As MyCarte = Me(i)
                If C.Groupes.Contains(GR) Then
                    Cs.Add(CType(C.Clone, MyCarte), False)
                End If
            Next
            If Cs.Count > 0 Then
                Cs.ConstruitIDIndex()
                Return Cs
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' True when the map has zones and its picture has been drawn, which the merging of zones
        ''' works from.
        ''' </summary>
        Public Function CarteBMPIsOK() As Boolean
            Return Count > 0 AndAlso BMPFinal IsNot Nothing AndAlso ListeBMP IsNot Nothing AndAlso ListeBMP.Count > 0
        End Function

        ''' <summary>
        ''' Zooms in one step, the point (x, y) of the picture becoming the centre of the view.
        ''' </summary>
        Public Sub ZoomAgrandir(ByVal x As Integer, ByVal y As Integer)
            ZoomSens(x, y, Fonctions.ZoomSens.Agrandir)
        End Sub

        ''' <summary>
        ''' Zooms out one step, the point (x, y) of the picture becoming the centre of the view.
        ''' </summary>
        Public Sub ZoomReduire(ByVal x As Integer, ByVal y As Integer)
            ZoomSens(x, y, Fonctions.ZoomSens.Reduire)
        End Sub

        ''' <summary>
        ''' Does nothing without a control. A new zoom object is created for each call, wired to the
        ''' control's ZoomFinished handler and disposed after the zoom step.
        ''' </summary>
        Private Sub ZoomSens(ByVal x As Integer, ByVal y As Integer, ByVal Sens As Fonctions.ZoomSens)
            If CarteControl Is Nothing Then Exit Sub
            Dim Z As New Couches.Zoom.MyZoom(CarteControl, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            AddHandler Z.DessinFinished, AddressOf CarteControl.ZoomFinished
            Z.ZoomReduireAgrandir(x, y, Sens, True)
            Z.Dispose()
        End Sub

        ''' <summary>
        ''' Writes the zones to Path (.msh), with the attribute table (.selrazo) beside it when
        ''' IsSelrazo; IsOpenPTS tells whether the zones' points are already loaded.
        ''' </summary>
        Public Overloads Sub SauverMSH(ByVal Path As String, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            ' Without IsSelrazo, the converter receives the path with its extension removed.
            If IsSelrazo Then
                SauverMSH(Path, IsOpenPTS)
            Else
                Dim CV As New Formats.MSH.MyMIGtoMSH
                CV.SaveSansSELRAZO(IO.Path.ChangeExtension(Path, Nothing), Me, IsOpenPTS)
            End If
        End Sub
        ''' <summary>
        ''' Builds a string index from each zone's Identifiant to its row, only when IDIndex is 0 or
        ''' more; otherwise the lookup is cleared. Rows are positions at build time, so adding or
        ''' removing zones needs a rebuild.
        ''' </summary>
        Public Sub ConstruitIDIndex()
            If IDIndex >= 0 Then
                IDIndexIndex = New MyIndex(New MyIndexValueComparerFactory(), New MyStringIndexValue, True)
                Dim I As Integer
                For I = 0 To Count - 1
                    Dim Ix As MyCarte = Me(I)
                    Dim Mx As New MyStringIndexValue(Ix.Identifiant)
                    Mx.Row = I
                    IDIndexIndex.Add(Mx, False)
                Next
                IDIndexIndex.ConstruitIndex(False)
            Else
                IDIndexIndex = Nothing
            End If
        End Sub

#End Region

        '********Gestion de la Undo Redo List************

#Region "UndoRedo"

        ' L'historique est limitée à 30 Etats

        ' Liste contenant les états de carte
        Private m_UndoStack As New List(Of UndoFile)
        ' Index pour se situer dans la liste
        Private m_CurrentSnapshot As Integer
        ''' <summary>
        ''' Both flags are set only by EnableUndo, from the cursor and the stack size.
        ''' </summary>
        Private mUndoEnabled As Boolean
        Private mRedoEnabled As Boolean
        ''' <summary>
        ''' While set, SaveSnapshot returns without recording anything.
        ''' </summary>
        Private mLockSnapShot As Boolean

#End Region

#Region "Undo Redo Parties"

        ''' <summary>
        ''' Truncates every state above the cursor, appends a new XML snapshot, drops the oldest
        ''' entries beyond 30 and moves the cursor to the stack count. For example, the first save
        ''' on an empty stack gives count 1 and cursor 1, with undo still disabled. If serialization
        ''' fails, a warning is shown and the stack stays truncated.
        ''' </summary>
        Public Sub SaveSnapshot()
            If mLockSnapShot Then Exit Sub
            If Not mIsUndoRedoPossible Then
                Return
            End If

            ' Supression de tous les états situés après l'état courant
            Do While m_CurrentSnapshot < m_UndoStack.Count - 1
                m_UndoStack.RemoveAt(m_UndoStack.Count - 1)
            Loop
            Dim S As UndoFile
            Try
                S = Me.Serialization
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Carte.172", "MESSAGE", ex.Message & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
            ' Création d'un nouvelle état dans la liste
            m_UndoStack.Add(S)

            ' Redimension de la liste d'états si elle dépassait 30 états
            While m_UndoStack.Count > 30
                m_UndoStack.RemoveAt(0)
            End While

            ' On se situe juste après le dernier état
            m_CurrentSnapshot = m_UndoStack.Count
            EnableUndo()
        End Sub
        Private Sub EnableUndo()
            ' Undo is enabled only when the cursor is above 1. Redo is enabled only while the
            ' cursor is below the stack count.
            mUndoEnabled = (m_CurrentSnapshot > 1)
            mRedoEnabled = m_CurrentSnapshot < m_UndoStack.Count

        End Sub

        ''' <summary>
        ''' Does nothing when the cursor is 0. Otherwise the cursor is decremented first and the
        ''' state at the new cursor is loaded.
        ''' </summary>
        Public Sub Undo()
            If m_CurrentSnapshot < 1 Then
                Return
            End If
            m_CurrentSnapshot -= 1

            Dim U As UndoFile = m_UndoStack(m_CurrentSnapshot)
            Serialization = U

            CarteControl.P.Invalidate()

            EnableUndo()
        End Sub
        ''' <summary>
        ''' Moves the cursor forward and loads that state, but only while it is at least two below
        ''' the stack count.
        ''' </summary>
        Public Sub Redo()
            ' Si nous sommes situés après le dernier état, 
            ' ilest impossible d'avancer
            If m_CurrentSnapshot >= m_UndoStack.Count - 1 Then
                Return
            End If

            m_CurrentSnapshot += 1
            ' Restauration du nouvel état
            Serialization = m_UndoStack(m_CurrentSnapshot)
            CarteControl.P.Invalidate()

            EnableUndo()
        End Sub
        ''' <summary>
        ''' The getter writes the whole map to the UndoFile's path as XML. The setter reloads the
        ''' map from that file. A Nothing value or a load error produces a "Carte.171" warning
        ''' instead of an exception.
        ''' </summary>
        Friend Property Serialization() As UndoFile
            Get
                Dim U As New UndoFile
                SaveXML(U.Path)
                Return U
            End Get
            Set(ByVal value As UndoFile)
                If value Is Nothing Then
                    LANGMESSAGES.GetAvertissement("Carte.171", "MESSAGE", "")
                Else

                    Try
                        SetOpenXML(value.Path, True)
                    Catch ex As Exception
                        LANGMESSAGES.GetAvertissement("Carte.171", "MESSAGE", ex.Message)
                    End Try

                End If
            End Set
        End Property
        ''' <summary>
        ''' Writes the whole object graph into memory with BinaryFormatter, rewinds the stream and
        ''' returns every byte written.
        ''' </summary>
        Friend Function ByteSerialization() As Byte()
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim myMemoryStream As New System.IO.MemoryStream()
            bf.Serialize(myMemoryStream, Me)
            myMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            Dim br As New System.IO.BinaryReader(myMemoryStream)
            br.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim By(0 To CInt(br.BaseStream.Length)) As Byte
            Return br.ReadBytes(CInt(br.BaseStream.Length))

        End Function
        ''' <summary>
        ''' Writes the bytes into a fresh stream, rewinds it and deserializes, which yields a
        ''' separate MyCartes instance rather than changing this one.
        ''' </summary>
        Friend Function ByteDeSerialization(ByVal Value As Byte()) As MyCartes
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim myMemoryStream As New IO.MemoryStream()

            Dim br As New IO.BinaryWriter(myMemoryStream)
            br.Write(Value)
            br.Flush()
            myMemoryStream.Seek(0, IO.SeekOrigin.Begin)
            Return bf.Deserialize(myMemoryStream)
        End Function


#End Region

        ''' <summary>
        ''' Returns True at the first zone whose icon flag is set and whose icon type is not Aucune
        ''' or whose icon file exists. Because Or does not short-circuit, the file check runs for
        ''' every zone with the flag set.
        ''' </summary>
        Public Function HasIcones() As Boolean
            Dim ON0 As MyCarte
            For Each ON0 In Me
                If ON0.Back.Interieur.mIcone.IsIcone AndAlso (Not ON0.Back.Interieur.mIcone.Icone = MyBackIcone.TypeIcone.Aucune Or IO.File.Exists(ON0.Back.Interieur.mIcone.Filename)) Then
                    Return True
                End If

            Next
            Return False

        End Function

        ''' <summary>
        ''' Returns Nothing when no zone is found at Index.
        ''' </summary>
        Public Overrides Function GetPosition(ByVal Index As Int32) As MyTriPoint
            Dim ON0 As MyCarte = Me(Index)
            If Not ON0 Is Nothing Then
                Return ON0.GetPosition
            End If
            Return Nothing
        End Function


        ''' <summary>
        ''' -1 marks "no value yet", so an empty map returns -1. Otherwise the result is the
        ''' smallest value over all zones.
        ''' </summary>
        Friend Function GetLowBounds() As Double
            Dim D1 As Double = -1
            Dim On1 As MyCarte, P As Int32
            For P = 0 To Count - 1
                On1 = Me(P)
                If D1 = -1 Then
                    D1 = On1.GetLowBounds
                Else
                    D1 = Math.Min(D1, On1.GetLowBounds)
                End If
            Next
            Return D1
        End Function
        ''' <summary>
        ''' True only when every zone reports low bounds; an empty map gives True.
        ''' </summary>
        Friend Function HasLowBounds() As Boolean
            Dim On1 As MyCarte, P As Int32
            For P = 0 To Count - 1
                On1 = Me(P)
                If Not On1.HasLowBounds() Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' True only when every zone's bounds check passes; an empty map gives True.
        ''' </summary>
        Friend Function IsBoundsOK() As Boolean
            Dim On1 As MyCarte, P As Int32
            For P = 0 To Count - 1
                On1 = Me(P)
                If Not On1.IsBoundsOK() Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Starts from every zone vertex, then adds the points of each polygon, network, point and
        ''' circle layer only when they are not already in the list. Repeats among the zone vertices
        ''' are kept. The centroid and area are computed once over the combined list.
        ''' </summary>
        Public Function GetAllPoints() As MyTriPointArray
            Dim Pts As New MyTriPointArray
            Pts = GetPoints()
            Dim Lst As ArrayList, De As DictionaryEntry
            Dim Obj3 As MyPolygones
            Dim I, J, K As Int32
            Dim Dic As IDictionaryEnumerator
            Dic = Polygones.GetEnumerator()
            Do While Dic.MoveNext()
                Dim value As Object = Dic.Current

                De = DirectCast(value, DictionaryEntry)
                Obj3 = De.Value
                Lst = Obj3.GetPoints()
                For I = 0 To Lst.Count - 1
                    If Not Pts.Contains(Lst(I)) Then
                        Pts.AddSansBounds(Lst(I))
                    End If
                Next
            Loop
            Dim Obj4 As MyReseaux
            Dic = Reseaux.GetEnumerator()
            Do While Dic.MoveNext()
                Dim value As Object = Dic.Current

                De = DirectCast(value, DictionaryEntry)
                Obj4 = De.Value
                Lst = Obj4.GetPoints()
                For J = 0 To Lst.Count - 1
                    If Not Pts.Contains(Lst(J)) Then
                        Pts.AddSansBounds(Lst(J))
                    End If
                Next

            Loop
            Dim Obj5 As MyVilles
            Dic = Points.GetEnumerator()
            Do While Dic.MoveNext()
                Dim value As Object = Dic.Current

                De = DirectCast(value, DictionaryEntry)
                Obj5 = De.Value
                Lst = Obj5.GetPoints()
                For K = 0 To Lst.Count - 1
                    If Not Pts.Contains(Lst(K)) Then
                        Pts.AddSansBounds(Lst(K))
                    End If
                Next
            Loop
            Dim Obj6 As MyCercles
            Dic = Cercles.GetEnumerator()
            Do While Dic.MoveNext()
                Dim value As Object = Dic.Current

                De = DirectCast(value, DictionaryEntry)
                Obj6 = De.Value
                Lst = Obj6.GetPoints()
                For K = 0 To Lst.Count - 1
                    If Not Pts.Contains(Lst(K)) Then
                        Pts.AddSansBounds(Lst(K))
                    End If
                Next
            Loop

            Pts.CalculCentroidArea()
            Return Pts
        End Function
        ''' <summary>
        ''' Opens the points of the map and of each zone, appends every vertex of every ring without
        ''' updating bounds, and closes each zone after reading it. Duplicates are kept, and the
        ''' centroid and area are computed once at the end.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim Pts As New MyTriPointArray
            OpenPTS()
            Dim Lst As MyTriPointArray
            Dim Obj3 As MyCarte, J, I As Int32
            For Each Obj3 In Me
                Obj3.OpenPTS()
                For I = 0 To Obj3.mPts.Count - 1
                    Lst = Obj3.mPts(I).mOp
                    For J = 0 To Lst.Length - 1
                        Pts.AddSansBounds(Lst(J))
                    Next
                Next
                Obj3.ClosePTS()

            Next
            ClosePTS()
            Pts.CalculCentroidArea()
            Return Pts
        End Function

        ''' <summary>
        ''' The parent map is assigned before recalculating, so the layers and rasters compute their
        ''' bounds against this map.
        ''' </summary>
        Public Sub RecalculBoundsCouches() Implements Selrazo.Carte.Base.Divers.ICarte.RecalculBoundsCouches
            mListeCouches.SetParentCarte(Me)
            mRasters.SetParentCarte(Me)
            mListeCouches.RecalculBounds()
            mRasters.RecalculBounds()
        End Sub

        ''' <summary>
        ''' Does nothing when the map has no projection set.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting() Implements Selrazo.Carte.Base.Divers.ICarte.SetProjectionBeforeProjecting
            If Not Projection Is Nothing Then

                mListeCouches.SetProjectionBeforeProjecting(Projection)
            End If
        End Sub

    End Class

End Namespace
