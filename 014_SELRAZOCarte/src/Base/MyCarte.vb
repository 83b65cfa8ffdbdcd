' Represents one map zone as polygon points in mPts, read from an MSH source file and drawn as
' outer paths with hole paths cut out. OpenPTS loads the points and applies the parent map's
' transform. GetPath and GetExcludePath then turn the points into GraphicsPath arrays, which the
' DrawInterieur and DrawContour overloads fill, clip and outline. GetPath also refreshes the
' cached largest path, its bounds and its points, which DrawSymbole depends on. Style properties
' forward to the Back background, IsOnObject hit-tests a simplified copy of the points, and the
' nested MyInfoBulle lays out and shows a tooltip bubble.
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Formats
Imports Selrazo.Carte.Themes
Imports System.ComponentModel
Imports System.Math

Namespace Base
Partial Public Class MyCarte
    Inherits MyCoucheItemFactory


    ''' <summary>
    ''' Paths kept from the last GetPath call made by the drawing methods; the contour methods
    ''' dispose them before rebuilding, and Dispose releases whatever is left.
    ''' </summary>
    Public mPath() As Drawing2D.GraphicsPath
    ''' <summary>
    ''' The largest outer path, its bounds and the major points are refreshed as a side effect of
    ''' every GetPath call; DrawSymbole relies on mBoundsMajeur being set this way.
    ''' </summary>
    Public mPathMajeur As Drawing2D.GraphicsPath
    Public mBoundsMajeur As GeoProjections.MyRectangleF
    Public mPointsMajeur As GeoProjections.MyTriPointArray

    Public ZonesLimitroves As ArrayList

    ''' <summary>
    ''' The last smoothing type, smoothing radius and radius used; CloneOnlyCartesSansPts copies all
    ''' three into clones.
    ''' </summary>
    Public DernierTypeLissage As MyLissageCouleurs.TypeDeLissage = MyLissageCouleurs.TypeDeLissage.Discret
    Public DernierRayonLissage As MyLissageCouleurs.RayonLissage = MyLissageCouleurs.RayonLissage.VoisinsImmediats
    Public DernierRayon As Integer = 50


    ''' <summary>
    ''' Copied into clones; ChangeRapport passes its own argument to mPts and does not store it
    ''' here.
    ''' </summary>
    Public mRapport As Single = 1
    Public mPts As New MyPoints


    Public Sub New()
        ' Each new zone starts from the configured default zone style, and every style property
        ' below reads and writes this background.
        Back = New Utilities.Dessin.MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautZone)
    End Sub
    Public ReadOnly Property GetParentCarte() As MyCartes
        Get
            Return CType(Me.Parent, MyCartes)
        End Get
    End Property
    ''' <summary>
    ''' Reads the same Parent as GetParentCarte; the setter is how a zone is attached to its map.
    ''' </summary>
    Public Overrides Property ParentCarte() As MyCartes
        Get
            Return CType(Parent, MyCartes)
        End Get
        Set(ByVal value As MyCartes)
            Parent = value
        End Set
    End Property
    ''' <summary>
    ''' A zone is never treated as drawn: reads always return False and assignments are ignored.
    ''' </summary>
    Public Overrides Property IsDessine() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#Region "Proprietes de settings"
    ''' <summary>
    ''' These settings properties read and write Back.Bord and Back.Interieur directly, so a change
    ''' shows on the next paint; Description and Category group them in a property grid.
    ''' </summary>
    <Description("Style du trait")> _
        <Category("Description")> Public Property StyleDeTrait() As IBord.TypeBordure
        Get
            Return Back.Bord.mType
        End Get
        Set(ByVal value As IBord.TypeBordure)
            Back.Bord.mType = value
        End Set
    End Property
    <Description("Epaisseur du trait")> _
    <Category("Description")> Public Property DWidth() As Short
        Get
            Return CShort(Back.Bord.DWidth1)
        End Get
        Set(ByVal value As Short)
            Back.Bord.DWidth1 = value
        End Set
    End Property
    <Description("Couleur du contour")> _
    <Category("Couleurs")> _
    Public Property CouleurBord() As System.Drawing.Color
        Get
            Return Back.Bord.Color1
        End Get
        Set(ByVal Couleur As Color)
            Back.Bord.Color1 = Couleur
        End Set
    End Property

    <Description("Couleur de l'interieur de la zone")> _
    <Category("Couleurs")> _
    Public Property CouleurInterieure() As System.Drawing.Color
        Get
            Return Back.Interieur.Col1
        End Get
        Set(ByVal Couleur As Color)
            Back.Interieur.Col1 = Couleur
        End Set
    End Property

    <Description("2ème Couleur de l'interieur de la zone quand il y a des hachures")> _
    <Category("Couleurs")> _
    Public Property CouleurHachures() As System.Drawing.Color
        Get
            Return Back.Interieur.Col2
        End Get
        Set(ByVal Couleur As Color)
            Back.Interieur.Col2 = Couleur
        End Set
    End Property

    <Description("Type de remplissage de la zone")> _
    <Category("Couleurs")> _
    Public Property Hachure() As Boolean
        Get
            Return Back.Interieur.IsHachure
        End Get
        Set(ByVal value As Boolean)
            Back.Interieur.IsHachure = value
        End Set
    End Property
    <Category("Couleurs")> _
    <Description("Type de hachures")> _
    Public Property TypeHachure() As Drawing2D.HatchStyle
        Get
            Return Back.Interieur.TypeHachure
        End Get
        Set(ByVal value As Drawing2D.HatchStyle)
            Back.Interieur.TypeHachure = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rescales the points, then rebuilds mPath together with the cached largest-path data; when
    ''' there are no points, GetPath returns Nothing and the method stops.
    ''' </summary>
    Public Sub ChangeRapport(ByVal R As Double)

        mPts.ChangeRapport(R)
        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub
        Dim b1 As GeoProjections.MyRectangleF = GetBoundsMajeur(mPath)


    End Sub

    ''' <summary>
    ''' Centre of the bounding box of the major point ring, in real coordinates; GetPositionCarte
    ''' converts it to rounded picture-box pixels.
    ''' </summary>
    Public Overrides Function GetPosition() As Selrazo.Parseur.GeoProjections.MyTriPoint
        Return mPts.GetMajeurPoints().GetBounds().Centre
    End Function

    Public Overrides Function GetPositionCarte() As Point
        Dim ptf As Point = Point.Round(GetParentCarte.GetPTPBoxFromReelCoordonnees(GetPosition()))
        Return ptf
    End Function
    Public Overrides Function GetCarteBounds() As Selrazo.Parseur.GeoProjections.MyRectangleF
        ' Converts the real-coordinate Bounds into the picture box's coordinate space.
        Dim R1 As RectangleF = ParentCarte.GetBoundsPBoxFromReelCoordonnees(Bounds)
        Return New Selrazo.Parseur.GeoProjections.MyRectangleF(R1.X, R1.Y, R1.Width, R1.Height)
    End Function

    Public Overrides Sub RecalculBounds()
        ' Bounds are refreshed only by reloading the points from the source file.
        OpenPTS()
    End Sub

    ''' <summary>
    ''' Returns False only when the zone has positive size and its bounds miss the screen rectangle,
    ''' because RectangleF.Intersect then gives an empty rectangle; e.g. bounds (0,0,10,10) against
    ''' screen (20,20,5,5). Zero-size bounds count as drawable, and any exception counts as not
    ''' drawable.
    ''' </summary>
    Public Overrides Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        Try
            If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
                Dim R As RectangleF = RectangleF.Intersect(Me.Bounds.ToRectangleF, RealScreenBounds)
                If R.Width = 0 And R.Height = 0 Then
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Overrides Sub OpenPTS()
        ' Needs a parent, an existing source file and an MSH reader; otherwise mPts keeps its
        ' current contents.
        If Parent IsNot Nothing AndAlso IO.File.Exists(Parent.FichierSourceMSH) AndAlso Parent.MSH IsNot Nothing Then
            'il peut y avoir eu une insersion de points à
            'l'intérieur du polygone car il a été simplifié lors de son insertion
            Try
                ' Points come from the file record at IndexPostionDansFichier, relative to the
                ' map's origin bounds. They then pass through the map's transform so they share
                ' the coordinate space of other items, and Bounds is taken from the transformed
                ' points. If any step throws, IsOpenPTS is not set and mPts holds whatever was
                ' last assigned.
                mPts = Parent.MSH.GetPointsCarte(Parent.FichierSourceMSH, IndexPostionDansFichier, GetParentCarte.OrigineBounds, Nothing)
                mPts = GetParentCarte.mTransform.Execute(mPts)
                IsOpenPTS = True
                Bounds = mPts.GetBounds
            Catch ex As Exception
                'NE RIEN FAIRE : message erreur
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The flag is always cleared, but points are emptied only when the source file exists, which
    ''' is the same condition OpenPTS needs to reload them.
    ''' </summary>
    Public Overrides Sub ClosePTS()
        IsOpenPTS = False
        If Parent IsNot Nothing AndAlso IO.File.Exists(Parent.FichierSourceMSH) AndAlso mPts IsNot Nothing Then
            mPts.Clear()
        End If
    End Sub
    Friend Function GetMajeurPoints() As Selrazo.Parseur.GeoProjections.MyTriPointArray
        ' Returns only the point array (mOp) of the major ring, not the ring object.
        Return mPts.GetMajeurPoints.mOp
    End Function

    Public Sub DrawIcone(ByVal g As Drawing.Graphics)
        ' The icon is centred on the bounding box of the major ring.
        If IsDrawable() AndAlso mPts.Count > 0 Then
            Dim BRF As GeoProjections.MyRectangleF = mPts.GetMajeurPoints().GetBounds
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Back.Interieur.DrawIcone(g, CInt(BRF.X + BRF.Width / 2), CInt(BRF.Y + BRF.Height / 2), Back)
        End If
    End Sub
    Public Sub DrawInterieur(ByVal g As Drawing.Graphics)
        ' An interior named "Vierge", or one whose two colours are both transparent, draws
        ' nothing; every DrawInterieur overload starts with this guard.
        If Back.Interieur.Nom = "Vierge" Then Exit Sub
        Dim Cl As Color = Back.Interieur.Col1
        If Cl.Equals(Color.Transparent) And Back.Interieur.Col2.Equals(Color.Transparent) Then
            Exit Sub
        End If
        If IsDrawable() Then
            If Parent IsNot Nothing AndAlso Parent.CarteControl IsNot Nothing Then

                ' The fill region is limited to a rectangle the size of the parent map (mWidth by
                ' mHeight), placed at the origin.
                Dim R As New GeoProjections.MyRectangleF(0, 0, GetParentCarte.mWidth, GetParentCarte.mHeight)
                Dim reg As Region = GetDrawableRegion(R)
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Back.Interieur.Draw(g, reg)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills caller-supplied paths without disposing them, so the caller keeps ownership.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Drawing.Graphics, ByVal Paths() As Drawing2D.GraphicsPath)
        If Back.Interieur.Nom = "Vierge" Then Exit Sub
        Dim Cl As Color = Back.Interieur.Col1
        If Cl.Equals(Color.Transparent) And Back.Interieur.Col2.Equals(Color.Transparent) Then
            Exit Sub
        End If

        If Parent IsNot Nothing Then
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            If Paths IsNot Nothing Then
                For i As Integer = 0 To Paths.Length - 1
                    Back.Interieur.Draw(g, Paths(i))
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Path1 est a remettre a zero dans la carteControl
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Public Sub DrawSymbole(ByVal g As Drawing.Graphics)
        ' mBoundsMajeur is filled only as a side effect of GetPath, so it is built on demand here;
        ' with no points it stays Nothing and no symbol is drawn.
        If PuceSchema IsNot Nothing Then
            If mBoundsMajeur Is Nothing Then GetPath()
            If mBoundsMajeur Is Nothing Then Exit Sub
            Dim Pt = mBoundsMajeur.Centre
            PuceSchema.Draw(g, Pt.X, Pt.Y)
        End If
    End Sub
    ''' <summary>
    ''' Outlines caller-owned paths; a "Vierge" border or a width of zero or less draws nothing.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Drawing.Graphics, ByVal Paths() As Drawing2D.GraphicsPath)
        If Back.Bord.Nom = "Vierge" Then Exit Sub
        If Back.Bord.DWidth1 <= 0 Then Exit Sub
        If Parent IsNot Nothing AndAlso Paths IsNot Nothing Then


            ' The border is scaled by the map's stroke ratio for this pass only; Inflate(1 / r)
            ' afterwards undoes the scaling so Back keeps its stored width for later draws.
            Dim r As Single = GetParentCarte.GetTransformRapportTrait()

            Back.Bord.Inflate(r)
            For i As Integer = 0 To Paths.Length - 1
                Back.Bord.Draw(g, Paths(i), True)
            Next
            Back.Bord.Inflate(1 / r)
        End If
    End Sub
    Public Sub DrawContour(ByVal g As Drawing.Graphics)
        If Back.Bord.Nom = "Vierge" Then Exit Sub
        If Back.Bord.DWidth1 > 0 Then 'Jamais plus à zéro
            If IsDrawable() Then
                Dim R As New GeoProjections.MyRectangleF
                If Parent IsNot Nothing Then
                    R = New GeoProjections.MyRectangleF(0, 0, GetParentCarte.mWidth, GetParentCarte.mHeight)
                End If

                ' Releases the paths from the previous draw before mPath is replaced.
                If IsNothing(mPath) = False Then
                    For Each p In mPath
                        p.Dispose()
                    Next
                End If

                mPath = GetPath()

                ' Both arrays are Nothing only when there are no points, so once mPath passes the
                ' check below, the hole loop has an array to iterate.
                Dim ExcludePath = GetExcludePath()

                If IsNothing(mPath) Then Exit Sub
                ' Outer rings are outlined first and hole rings after; each path is disposed right
                ' after it is drawn.
                For Each p In mPath
                    Dim RF As GeoProjections.MyRectangleF = GeoProjections.MyRectangleF.FromRectangleF(p.GetBounds())
                    Back.Bord.Draw(g, p, True)
                    p.Dispose()
                Next
                For Each p In ExcludePath

                    Dim RF As GeoProjections.MyRectangleF = GeoProjections.MyRectangleF.FromRectangleF(p.GetBounds())
                    Back.Bord.Draw(g, p, True)
                    p.Dispose()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills with a caller-supplied background B instead of Back.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Drawing.Graphics, ByVal B As Utilities.Dessin.MyBackground)
        If B.Interieur.Nom = "Vierge" Then Exit Sub
        Dim Cl As Color = B.Interieur.Col1
        If Cl.Equals(Color.Transparent) And B.Interieur.Col2.Equals(Color.Transparent) Then
            Exit Sub
        End If


        If IsDrawable() Then

            Dim R As New GeoProjections.MyRectangleF

            If Parent IsNot Nothing Then
                R = New GeoProjections.MyRectangleF(0, 0, GetParentCarte.mWidth, GetParentCarte.mHeight)
            End If

            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Dim Paths() = GetPath()
            If IsNothing(Paths) = False Then
                ' The clip is changed below, so the graphics state is saved first and restored at
                ' the end; without the restore, later drawing on g would stay clipped.
                Dim State = g.Save

                Dim ExcludeP = GetExcludePath()

                ' Each hole path is removed from the clip so the fill leaves the holes empty; the
                ' regions and paths are disposed as soon as they have been applied.
                For i = 0 To ExcludeP.Length - 1
                    Dim p = ExcludeP(i)
                    Dim ExcReg As New Region(ExcludeP(i))
                    g.ExcludeClip(ExcReg)
                    ExcReg.Dispose()
                    p.Dispose()
                Next

                For i As Integer = 0 To Paths.Length - 1
                    B.Interieur.Draw(g, Paths(i))
                    Paths(i).Dispose()
                Next

                g.Restore(State)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Outlines with a caller-supplied B; unlike DrawContour(g), paths whose bounds are zero in
    ''' both width and height are skipped.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Drawing.Graphics, ByVal B As Utilities.Dessin.MyBackground)
        If B.Bord.Nom = "Vierge" Then Exit Sub
        If B.Bord.DWidth1 > 0 Then 'Jamais plus à zéro

            If IsDrawable() Then
                Dim R As New GeoProjections.MyRectangleF
                If Parent IsNot Nothing Then
                    R = New GeoProjections.MyRectangleF(0, 0, GetParentCarte.mWidth, GetParentCarte.mHeight)
                End If

                If IsNothing(mPath) = False Then
                    For Each p In mPath
                        p.Dispose()
                    Next
                End If

                mPath = GetPath()

                If IsNothing(mPath) Then Exit Sub

                Dim ExcludePaths = GetExcludePath()

                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                For Each p In mPath
                    Dim RF As GeoProjections.MyRectangleF = GeoProjections.MyRectangleF.FromRectangleF(p.GetBounds())
                    If RF.Width > 0 Or RF.Height > 0 Then
                        B.Bord.Draw(g, p, True)
                    End If
                    p.Dispose()
                Next
                For Each p In ExcludePaths

                    Dim RF As GeoProjections.MyRectangleF = GeoProjections.MyRectangleF.FromRectangleF(p.GetBounds())
                    If RF.Width > 0 Or RF.Height > 0 Then
                        B.Bord.Draw(g, p, True)
                    End If
                    p.Dispose()
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Outlines with Back but, unlike the other contour methods, checks neither the "Vierge" name
    ''' nor the width and draws no hole paths.
    ''' </summary>
    Public Sub DrawContourOnly(ByVal g As Drawing.Graphics)
        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        For Each p In mPath

            Back.Bord.Draw(g, p, True)
            p.Dispose()
        Next

    End Sub

    Friend Function IsBoundsOK() As Boolean
        Return mPts.IsBoundsOK
    End Function

    Friend Function HasLowBounds() As Boolean
        Return mPts.HasLowBounds()
    End Function
    Public Function GetLowBounds() As Double
        Return mPts.GetLowBounds
    End Function
    ''' <summary>
    ''' Returns Nothing when there are no points; otherwise returns the outer paths and updates the
    ''' three major caches.
    ''' </summary>
    Friend Function GetPath() As Drawing2D.GraphicsPath()
        If mPts.Count = 0 Then Return Nothing
        Dim P = mPts.GetPaths
        mPathMajeur = GetMajeurPath(P)
        mBoundsMajeur = GetBoundsMajeur(P)
        mPointsMajeur = GetMajeurPoints()
        Return P
    End Function
    Friend Function GetExcludePath() As Drawing2D.GraphicsPath()

        If mPts.Count = 0 Then Return Nothing
        Return mPts.GetExcludePaths
    End Function

    ''' <summary>
    ''' Concatenates outer paths and then hole paths into one array; e.g. 3 outer and 2 hole paths
    ''' give 5 entries, with the holes at indices 3 and 4. With neither kind, NumberOf is 0 and Dim
    ''' Pts(-1) yields an empty array.
    ''' </summary>
    Friend Function GetPathAndExcludePath(ByVal R As GeoProjections.MyRectangleF) As Drawing2D.GraphicsPath()
        Dim NumberOf As Integer

        Dim PathIn() As Drawing2D.GraphicsPath = GetPath()
        Dim PathEx() As Drawing2D.GraphicsPath = GetExcludePath()

        NumberOf = 0
        If PathIn IsNot Nothing Then
            NumberOf += PathIn.Length
        End If

        If PathEx IsNot Nothing Then
            NumberOf += PathEx.Length

        End If
        Dim Pts(NumberOf - 1) As Drawing2D.GraphicsPath
        Dim Index As Integer = 0
        If PathIn IsNot Nothing Then


            For i = 0 To PathIn.Length - 1

                Pts(i) = PathIn(i)
            Next
            Index = PathIn.Length
        End If


        If PathEx IsNot Nothing Then


            For i = 0 To PathEx.Length - 1

                Pts(Index + i) = PathEx(i)
            Next

        End If
        Return Pts
    End Function
    Friend Function GetRegion() As Drawing.Region
        If mPts.Count = 0 Then Return Nothing
        Return mPts.GetRegion
    End Function
    ''' <summary>
    ''' A null rectangle falls back to the full, unclipped region.
    ''' </summary>
    Friend Function GetDrawableRegion(ByVal RF As GeoProjections.MyRectangleF) As Drawing.Region
        If mPts.Count = 0 Then Return Nothing
        If RF IsNot Nothing Then
            Return mPts.GetDrawableRegion(RF)
        Else
            Return GetRegion()
        End If
    End Function
    ''' <summary>
    ''' Takes a path's bounds whenever they are wider or taller than the current pick, so the result
    ''' depends on order: bounds 10×2 followed by 5×8 end with 5×8, because 8 &gt; 2. P must not be
    ''' Nothing.
    ''' </summary>
    Public Function GetBoundsMajeur(ByVal P() As Drawing2D.GraphicsPath) As GeoProjections.MyRectangleF
        Dim R As New GeoProjections.MyRectangleF
        Dim Rectang As GeoProjections.MyRectangleF
        For Each p1 In P
            Rectang = GeoProjections.MyRectangleF.FromRectangleF(p1.GetBounds())
            If Rectang.Width > R.Width Or Rectang.Height > R.Height Then
                R = Rectang
            End If
        Next
        Return R

    End Function
    Public Function GetMajeurPointsIndex() As Integer
        Return mPts.GetMajeurPointsIndex
    End Function
    ''' <summary>
    ''' Uses the same selection rule as GetBoundsMajeur but returns the path itself; if no path has
    ''' non-zero width or height, the result is Nothing.
    ''' </summary>
    Public Function GetMajeurPath(ByVal P() As Drawing2D.GraphicsPath) As Drawing2D.GraphicsPath
        Dim R As RectangleF = Nothing
        Dim Rectang As New RectangleF(0, 0, 0, 0)
        For Each p1 In P
            Rectang = p1.GetBounds()
            If Rectang.Width > R.Width Or Rectang.Height > R.Height Then
                R = Rectang
                GetMajeurPath = p1
            End If
        Next
    End Function
    ''' <summary>
    ''' Recomputes Bounds from the current points without reloading the file.
    ''' </summary>
    Public Sub SetReelBounds()
        Bounds = mPts.GetBounds()
    End Sub

    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

        ' Maps the picture-box point to real coordinates so it can be compared with Bounds and the
        ' rings.
        Dim T As Selrazo.Parseur.GeoProjections.MyTriPoint = GetParentCarte.GetReelCoordonneesFromPTPBox(x, y)
        IsOnObject = False

        ' Works on a clone so the simplification below never alters mPts.
        Dim ParentClone As MyPoints = CType(mPts.Clone(), MyPoints)

        For i = 0 To ParentClone.Count - 1
            ' Rings with more than 100 points are simplified with Douglas-Peucker, using a
            ' tolerance of a tenth of their larger side; e.g. a 400×250 ring uses 40. This makes
            ' the point-in-polygon test cheaper, at the cost of accuracy near the edges.
            If ParentClone.Item(i).mOp.Length > 100 Then
                Dim MyArrayOp As New List(Of Selrazo.Parseur.GeoProjections.MyTriPointArray)
                MyArrayOp.Add(ParentClone.Item(i).mOp)
                Dim r As Selrazo.Parseur.GeoProjections.MyRectangleF = ParentClone.Item(i).mOp.Bounds

                Dim DistanceReduction As Double = Math.Max(r.Width, r.Height) / 10

                Dim D_P As New Selrazo.Parseur.GeoProjections.MyDouglasPeuker(MyArrayOp, DistanceReduction)
                D_P.Execute()
                ParentClone.Item(i).mOp = D_P.mArrayOpOut(0)
            End If
        Next

        ' Cheap bounding-box checks, first on the whole zone and then on each ring, come before
        ' the exact IsVisible test; if nothing matches, the initial False is returned.
        If Bounds.Contains(T) Then
            For i As Integer = 0 To ParentClone.Count - 1
                If ParentClone.Item(i).mOp.Bounds.Contains(T) Then

                    Dim IsOnApprox As Boolean = ParentClone.Item(i).mOp.IsVisible(T)


                    If IsOnApprox Then

                        Return True
                    End If
                End If
            Next

        End If
    End Function

    Public Function CloneToPolygone() As Couches.MyPolygone
        ' Builds a polygone item and copies the shared base data into it through SetCloneBase.
        Dim Newitem As MyCoucheItemFactory = MyCoucheItemFactory.GetNewCoucheItem(Fonctions.TypeDeParent.Polygone)
        SetCloneBase(Newitem)
        Return CType(Newitem, MyPolygone)
    End Function

    Public Overrides Function Clone() As MyCoucheItemFactory
        ' Copies the settings, then gives the copy its own clone of the points.
        Dim NewCarte As MyCarte = CloneOnlyCartesSansPts()
        NewCarte.mPts = CType(mPts.Clone(), MyPoints)
        Return NewCarte
    End Function

    Public Function CloneOnlyCartesSansPts() As MyCarte
        ' ArrayList.Clone is shallow, so the copy has its own list but holds the same
        ' neighbouring-zone entries.
        Dim NewCarte As MyCarte = CType(MyBase.Clone(), MyCarte)
        NewCarte.mRapport = mRapport
        If ZonesLimitroves IsNot Nothing Then
            NewCarte.ZonesLimitroves = CType(ZonesLimitroves.Clone(), ArrayList)
        End If
        NewCarte.DernierRayon = DernierRayon
        NewCarte.DernierRayonLissage = DernierRayonLissage
        NewCarte.DernierTypeLissage = DernierTypeLissage

        Return NewCarte
    End Function

    ''' <summary>
    ''' Releases the points, cached paths and symbol image, then clears Groupes; afterwards mPts and
    ''' mPath are Nothing.
    ''' </summary>
    Public Overrides Sub Dispose()
        If mPts IsNot Nothing Then
            mPts.Dispose()
            mPts = Nothing
        End If
        If mPathMajeur IsNot Nothing Then
            mPathMajeur.Dispose()
        End If
        If IsNothing(mPath) = False Then
            For i = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then
                    mPath(i).Dispose()
                End If
            Next
            mPath = Nothing
        End If
        If PuceSchema IsNot Nothing AndAlso PuceSchema.Symbol IsNot Nothing Then
            PuceSchema.Symbol.Dispose()
        End If
        Me.Groupes.Clear()

    End Sub

    Public Overrides Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF)
        'non implémenté
    End Sub

    Public Overrides Sub OpenPath()

    End Sub
    ''' <summary>
    ''' Holds tooltip settings and both draws the bubble and shows it as a floating control; the
    ''' control and timer are NonSerialized, so they are not part of the serialized state.
    ''' </summary>
    <Serializable()> _
    Public Class MyInfoBulle
        Implements ICloneable, IDisposable
        Public Affiche As Boolean = False
        Public MacroTexte As String = ""
        Public Align As StringAlignment = StringAlignment.Center
        Public Texte As String
        Public EpBord As Short = 1
        Public ColBord As Color = Color.Gray
        Public ColBack As Color = Color.LightGray
        Public ColText As Color = Color.Black
        Public F As New Font("Arial", 8, FontStyle.Regular)
        Public Opacite As Short = 100
        <NonSerialized()> Private T As New SELRAZO.Windows.Forms.MyPBoxToolTip
        <NonSerialized()> Private WithEvents mTimer As Timer
        ''' <summary>
        ''' Once enabled, the timer fires after 100 ms, and its handler hides the tooltip.
        ''' </summary>
        Public Sub New()
            T.Visible = False
            mTimer = New Timer
            mTimer.Interval = 100
        End Sub
        Public Sub ShowToolTip()
            ' Does nothing when the bubble is disabled or already showing; otherwise the tooltip
            ' appears 20 px below the cursor and the timer hides it on its first tick.
            If Not Affiche OrElse T.Visible Then Exit Sub
            T.Left = Cursor.Position.X
            T.Top = Cursor.Position.Y + 20
            T.BorderColor = ColBord
            T.Text = Texte
            T.Font = F
            T.TextColor = ColText
            mTimer.Enabled = True
            T.AffichageFlottant()
        End Sub

        Public Sub CacheInfosBulle()
            T.Visible = False
        End Sub

        ''' <summary>
        ''' Places a bubble for Pt inside a W×H area: centred on Pt horizontally unless that
        ''' overflows an edge, and 30 px below Pt unless that runs past H, in which case it goes
        ''' above. E.g. W=200, text 60 wide, Pt.X=190: 190+30 &gt; 200, so X becomes 140.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pt As Point, ByVal W As Short, ByVal H As Short)
            If Not Affiche Then Exit Sub
            Dim Sz As SizeF = g.MeasureString(Texte, Me.F)
            Dim R As RectangleF
            Dim Pt2 As Point = Pt
            If Pt2.X + Sz.Width / 2 > W Then
                Pt2.X = CInt(W - Sz.Width)
            ElseIf Pt2.X - Sz.Width / 2 < 0 Then
                Pt2.X = 0
            Else
                Pt2.X = CInt(Pt2.X - Sz.Width / 2)
            End If
            If Pt2.Y + Sz.Height + 30 > H Then
                Pt2.Y = CInt(Pt2.Y - (Sz.Height + 30))
            Else
                Pt2.Y = Pt2.Y + 30
            End If

            R = New RectangleF(Pt2.X, Pt2.Y, CInt(Sz.Width) + 1, CInt(Sz.Height) + 1)

            'Creation de l'ombre
            Dim Rbg As New Rectangle(Pt2.X + 4, CInt(Pt2.Y + Sz.Height - 1), CInt(Sz.Width - 2), 8)
            Dim R2bg As New Rectangle(CInt(Pt2.X + Sz.Width - 1), Pt2.Y + 4, 8, CInt(Sz.Height - 2))
            Dim Rcbg As New Rectangle(CInt(Pt2.X + Sz.Width + 1), CInt(Pt2.Y + Sz.Height + 1), 6, 6)
            ' The shadow is a bottom strip, a right strip and a corner square, each a gradient of
            ' the border colour from opacity 50 (10 for the corner) down to 0.
            Dim LGbg As New Drawing2D.LinearGradientBrush(Rbg, MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 50), MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 0), Drawing2D.LinearGradientMode.Vertical)
            Dim L2Gbg As New Drawing2D.LinearGradientBrush(R2bg, MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 50), MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 0), Drawing2D.LinearGradientMode.Horizontal)
            Dim LCGbg As New Drawing2D.LinearGradientBrush(Rcbg, MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 10), MyColor.OpacityColor(MyColor.OpacityColor(ColBord, Opacite), 0), Drawing2D.LinearGradientMode.ForwardDiagonal)
            g.FillRectangle(LGbg, Rbg)
            g.FillRectangle(L2Gbg, R2bg)
            g.FillRectangle(LCGbg, Rcbg)

            'Creation de l'interieur
            g.FillRectangle(New SolidBrush(MyColor.OpacityColor(ColBack, Opacite)), R)

            'Creation bord
            g.DrawRectangle(New Pen(MyColor.OpacityColor(ColBord, Opacite), EpBord), Rectangle.Round(R))

            'Creation du texte
            Dim F As New StringFormat
            F.Alignment = Align
            F.LineAlignment = StringAlignment.Center
            ' Text is centred vertically with the configured horizontal alignment, and every
            ' colour passes through the bubble's Opacite.
            g.DrawString(Texte, Me.F, New SolidBrush(MyColor.OpacityColor(ColText, Opacite)), R, F)
            F.Dispose()
            LGbg.Dispose()
            L2Gbg.Dispose()
            LCGbg.Dispose()
        End Sub

        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
            ' Stops the timer first so each ShowToolTip call hides the tooltip only once.
            mTimer.Enabled = False
            CacheInfosBulle()
        End Sub

        ''' <summary>
        ''' Copies every setting except the display control and timer; the font is cloned so the two
        ''' bubbles never share one Font instance.
        ''' </summary>
        Public Sub GetProprieteFrom(ByVal Bulle As MyInfoBulle)
            Me.Affiche = Bulle.Affiche
            Me.MacroTexte = Bulle.MacroTexte
            Me.Texte = Bulle.Texte
            Me.ColBord = Bulle.ColBord
            Me.ColBack = Bulle.ColBack
            Me.ColText = Bulle.ColText
            Me.F = CType(Bulle.F.Clone, Font)
            Me.Align = Bulle.Align
            Me.EpBord = Bulle.EpBord
            Me.Opacite = Bulle.Opacite
        End Sub
        ''' <summary>
        ''' A new bubble gets its own display control and timer, and the settings are copied as in
        ''' GetProprieteFrom.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim B As New MyInfoBulle
            B.Affiche = Me.Affiche
            B.MacroTexte = Me.MacroTexte
            B.Texte = Me.Texte
            B.ColBord = Me.ColBord
            B.ColBack = Me.ColBack
            B.ColText = Me.ColText
            B.F = CType(Me.F.Clone, Font)
            B.Align = Me.Align
            B.EpBord = Me.EpBord
            B.Opacite = Me.Opacite
            Return B
        End Function

        ''' <summary>
        ''' Releases the display control and timer; the Font is not disposed here.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            T.Dispose()
            mTimer.Dispose()
        End Sub
    End Class
End Class
End Namespace
