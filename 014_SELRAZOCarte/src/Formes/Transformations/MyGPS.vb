' Tool window over a map control that converts between longitude/latitude and the map's projected
' coordinates. It draws a graticule of parallels and meridians, and saves graticules and picked
' points as new map layers. While open, it replaces the map panel's mouse and paint handlers with
' its own (SetHandlers at Load) and gives them back through mCC.SetHandlers when Fermer is
' clicked. Typing longitude/latitude in X/Y, typing map coordinates in CX/CY, or clicking the map
' runs a conversion through a MyProjectionTransform built from the map's projection, and the
' result is marked on the map through the shared mCC.mSelPoint. Every paint redraws the map, the
' picked points and the graticule from the current control values.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Selrazo.ToolBox
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin


Namespace Formes.Transformations
''' <summary>
''' Topmost window owned by the application form and tied to one CartesControl, whose selection
''' points, layer list and panel handlers it reads and changes.
''' </summary>
Public Class MyGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Map control the form works on. It stays Nothing when New gets no control, which is why the
    ''' handlers fired by control changes test it before repainting.
    ''' </summary>
    Private mCC As CartesControl

    Public Sub New(ByVal AppliForm As Object, ByVal CC As CartesControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Not CC Is Nothing Then
            ' A map without a projection only gets a warning here; the form is still built, and
            ' Load closes it.
            If CC.mCarte.Projection Is Nothing Then
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.95")
            End If
            mCC = CC
            Me.TopMost = True
            Me.Owner = AppliForm
        End If
        AddHandler Button2.Click, AddressOf Button2_Click
    End Sub

#Region "Gestion formulaire"

    Private Sub MyGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a projection, the warning of New was shown: the form closes before it takes the
        ' map's handlers.
        If mCC.mCarte.Projection Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        SetHandlers()
        ' The angle unit list holds every name of UniteAngle, so RechercheCoordonnees and
        ' RechercheLongLat can read Angle.Text back with Enum.Parse; decimal degrees is the
        ' starting choice.
        For Each Elt As String In [Enum].GetNames(GetType(Parseur.GeoProjections.IProjection.UniteAngle))
            Angle.Items.Add(Elt)
        Next
        Angle.Text = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX.ToString
        ' The label names the datum used when the WGS84 option is off, that is the map
        ' projection's own.
        If Not mCC.mCarte.Projection Is Nothing Then
            Datum_Autre.Text = "Datum " + mCC.mCarte.Projection.Datum.Nom
        End If
    End Sub

    ''' <summary>
    ''' The map's own handlers are removed first, so a click or repaint on the panel is handled only
    ''' by this form.
    ''' </summary>
    Private Sub SetHandlers()
        mCC.RemoveHandlers()
        AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
        AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
        AddHandler mCC.P.Paint, AddressOf P_Paint
    End Sub

    ''' <summary>
    ''' This is the reverse order of SetHandlers: the form's handlers come off before the map's are
    ''' put back, so the panel ends with only the map's handlers.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
        RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
        RemoveHandler mCC.P.Paint, AddressOf P_Paint
        mCC.SetHandlers()
    End Sub

    ''' <summary>
    ''' Fermer gives the map its own mouse and paint handlers back and closes the window.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandlers()
        ' Repaint so the panel is redrawn by the map's own paint handler.
        mCC.P.Invalidate()
        Me.Close()
    End Sub


    ''' <summary>
    ''' The map's paint handler is detached while this form is open, so the map itself is drawn here
    ''' first and the marks and grid lines go on top of it.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        'Affichage de la Carte
        mCC.mCarte.Draw(e.Graphics)
        DrawSelectedPoints(e.Graphics)
        DrawParalleles(e.Graphics)
        DrawMeridiens(e.Graphics)
    End Sub

    Private Sub DrawSelectedPoints(ByVal g As Graphics)
        ' Saved points (mSelPoints) are kept in panel coordinates and drawn as blue 8×8 discs
        ' centred on them. For example, a point at (100, 60) fills the box starting at (96, 56).
        Dim MyPuce As New MyPuce("Defaut")
        Dim ida As Integer
        If mCC.mSelPoints.Count > 0 Then
            For ida = 0 To mCC.mSelPoints.Count - 1
                Dim Pt As PointF = mCC.mSelPoints.Item(ida).ToPointF()
                Dim Rect As New Rectangle(Pt.X - 4, Pt.Y - 4, 8, 8)
                MyPuce.Back.Interieur.Col1 = System.Drawing.Color.Blue
                MyPuce.Back.Interieur.DrawDisque(g, Rect)
                MyPuce.Back.Bord.DrawDisque(g, Rect)
            Next
        End If

        ' mSelPoint is the last converted position, drawn as a larger green 10×10 disc only when
        ' both coordinates are positive. So the default (0, 0) shows nothing, and neither does a
        ' point on or beyond the panel's top or left edge.
        Dim P As System.Drawing.PointF = mCC.mSelPoint
        If P.X > 0 And P.Y > 0 Then
            Dim R As System.Drawing.Rectangle
            R = New Rectangle(P.X - 5, P.Y - 5, 10, 10)
            MyPuce.Back.Interieur.Col1 = Color.Green
            MyPuce.Back.Interieur.DrawDisque(g, R)
            MyPuce.Back.Bord.DrawDisque(g, R)
        End If
    End Sub

    Private Sub DrawParalleles(ByVal g As Graphics)
        If mCC.mCarte.Projection Is Nothing Then Return
        If Not IsParalleles.Checked Then Return
        ' Nothing is drawn unless the south bound LS is below the north bound LN.
        If LS.Value >= LN.Value Then Return
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim ProjSrc0 As IProjection
        Dim ProjDst0 As IProjection
        Dim T0 As New MyProjectionTransform

        ' Line points are given as longitude/latitude in the chosen datum. WGS84 (projection 1000)
        ' copies the map's coordinate settings and is then switched to longitude/latitude like the
        ' map clone. ProjDst0 is the source of T0 despite its name, and the map's projection is
        ' the destination.
        ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        If Datum_WGS84.Checked Then
            ProjDst0 = DirectCast(Projections.ProjByID(1000).Clone, IProjection)
            ProjDst0.TypeCoord = mCC.mCarte.Projection.TypeCoord
            ProjDst0.Unite = mCC.mCarte.Projection.Unite
            ProjDst0.AngleUnite = mCC.mCarte.Projection.AngleUnite
        End If

        ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        ProjSrc0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        T0.ProjectionSource = ProjDst0
        T0.ProjectionDestination = ProjSrc0
        Dim j As Integer
        Dim Lat1 As Integer = Convert.ToInt32(LS.Value)
        Dim Lat2 As Integer = Convert.ToInt32(LN.Value)
        Dim Pas As Integer = Convert.ToInt32(LP.Value)
        Dim Array As ArrayList
        ' One curve is drawn per latitude from LS to LN in steps of LP; for example, LS=-60,
        ' LN=60, LP=30 gives -60, -30, 0, 30, 60. The upper bound is drawn only when it falls on a
        ' step.
        For j = Lat1 To Lat2 Step Pas
            ' The -180 and 180 passed here give a 3.6° step across the whole longitude range,
            ' about 101 points per parallel.
            Array = GetArrayLatitude(j, -180, 180, T0)
            If Array.Count > 0 Then
                Dim Tab(Array.Count - 1) As PointF
                Dim j1 As Integer
                For j1 = 0 To Array.Count - 1
                    Tab(j1) = Array(j1)
                Next
                Dim ObjC As New Pen(Color.Gray, 1)
                ' A tension of 0.5 draws a smooth cardinal spline through the panel points rather
                ' than straight segments.
                g.DrawCurve(ObjC, Tab, 0.5)
                ObjC.Dispose()
            End If
        Next

    End Sub

    Private Sub DrawMeridiens(ByVal g As Graphics)

        If mCC.mCarte.Projection Is Nothing Then Return
        If Not IsMeridiens.Checked Then Return
        ' Meridians need the west bound MO below the east bound MEst; T0 is built the same way as
        ' in DrawParalleles.
        If MO.Value >= MEst.Value Then Return
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim ProjSrc0 As IProjection
        Dim ProjDst0 As IProjection
        Dim T0 As New MyProjectionTransform

        ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        If Datum_WGS84.Checked Then
            ProjDst0 = DirectCast(Projections.ProjByID(1000).Clone, IProjection)
            ProjDst0.TypeCoord = mCC.mCarte.Projection.TypeCoord
            ProjDst0.Unite = mCC.mCarte.Projection.Unite
            ProjDst0.AngleUnite = mCC.mCarte.Projection.AngleUnite
        End If

        ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        ProjSrc0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        T0.ProjectionSource = ProjDst0
        T0.ProjectionDestination = ProjSrc0
        Dim j As Integer
        Dim Lon1 As Integer = Convert.ToInt32(MO.Value)
        Dim Lon2 As Integer = Convert.ToInt32(MEst.Value)
        Dim Pas As Integer = Convert.ToInt32(MP.Value)
        Dim Array As ArrayList
        For j = Lon1 To Lon2 Step Pas
            ' Each meridian is sampled from -90 to 90 latitude; with these bounds the step is
            ' 1.8°.
            Array = GetArrayLongitude(j, -90, 90, T0)
            If Array.Count > 0 Then
                Dim Tab(Array.Count - 1) As PointF
                Dim j1 As Integer
                For j1 = 0 To Array.Count - 1
                    Tab(j1) = Array(j1)
                Next
                Dim ObjC As New Pen(Color.Gray, 1)
                g.DrawCurve(ObjC, Tab, 0.5)
                ObjC.Dispose()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the panel points of one parallel. l1 and l2 only set the sample step, |l2 - l1| /
    ''' 100, while longitude always runs from -180 to 180, so a narrower span gives more points. For
    ''' example, l1 = 10 and l2 = 20 give a step of 0.1 and about 3601 points. Equal bounds give a
    ''' zero step and an empty list.
    ''' </summary>
    Private Function GetArrayLatitude(ByVal Lat As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal T As MyProjectionTransform) As ArrayList
        Dim TP As MyTriPoint
        Dim Arr As New ArrayList()
        Dim Pas As Double = Math.Abs(l2 - l1) / 100
        If Pas <= 0 Then Return Arr
        Dim j As Double
        For j = -180 To 180 Step Pas
            ' MyTriPoint takes longitude as X and latitude as Y. T turns it into map coordinates,
            ' and the map turns those into a panel PointF, which the callers read back from the
            ' ArrayList.
            Dim T3 As New Parseur.GeoProjections.MyTriPoint(j, Lat)
            TP = T.Transform(T3)
            Arr.Add(mCC.mCarte.GetPTPBoxFromReelCoordonnees(TP))
        Next
        Return Arr
    End Function

    ''' <summary>
    ''' Same sampling as GetArrayLatitude, along one meridian: the step is |l2 - l1| / 100 while
    ''' latitude always runs from -90 to 90.
    ''' </summary>
    Private Function GetArrayLongitude(ByVal Lon As Double, ByVal l1 As Double, ByVal l2 As Double, ByVal T As MyProjectionTransform) As ArrayList
        Dim TP As MyTriPoint
        Dim Arr As New ArrayList()
        Dim Pas As Double = Math.Abs(l2 - l1) / 100
        If Pas <= 0 Then Return Arr
        Dim j As Double
        For j = -90 To 90 Step Pas
            Dim T3 As New Parseur.GeoProjections.MyTriPoint(Lon, j)
            TP = T.Transform(T3)
            Arr.Add(mCC.mCarte.GetPTPBoxFromReelCoordonnees(TP))
        Next
        Return Arr
    End Function

#End Region

#Region "Recherche des coordonnées"
    ''' <summary>
    ''' Converts the longitude/latitude typed in X and Y into map coordinates, shows them in
    ''' PosX/PosY and marks them on the map.
    ''' </summary>
    Private Sub RechercheCoordonnees()
        If mCC.mCarte.Projection Is Nothing Then Exit Sub
        Dim mX, mY As String
        Dim Sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If X.Text <> "" Then
            ' Both '.' and ',' are accepted by turning either into the current culture's decimal
            ' separator. IsNumeric and the implicit Double conversion then read it with the current culture.
            mX = X.Text.Replace(".", Sep).Replace(",", Sep)
        End If
        If Y.Text <> "" Then
            mY = Y.Text.Replace(".", Sep).Replace(",", Sep)
        End If
        ' An empty box leaves its string as Nothing, which IsNumeric rejects, so nothing happens
        ' until both boxes hold numbers.
        If IsNumeric(mX) And IsNumeric(mY) Then
            Dim LongOrig As Double
            Dim LatOrig As Double

            LongOrig = mX
            LatOrig = mY

            Dim T2DestWGS84 As New Parseur.GeoProjections.MyTriPoint(LongOrig, LatOrig)
            Dim ProjSrc0 As IProjection
            Dim ProjDst0 As IProjection
            Dim T0 As New MyProjectionTransform

            ' The input datum is WGS84 when the option is checked, otherwise the map projection's
            ' own; either way the input is read as longitude/latitude.
            If Datum_WGS84.Checked Then
                ProjDst0 = DirectCast(Projections.ProjByID(1000).Clone(), IProjection)
                ProjDst0.TypeCoord = mCC.mCarte.Projection.TypeCoord
                ProjDst0.Unite = mCC.mCarte.Projection.Unite
                ProjDst0.AngleUnite = mCC.mCarte.Projection.AngleUnite
            Else
                ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
            End If

            ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            Try
                ' The unit chosen in Angle overrides any unit copied above. Text that is not a
                ' UniteAngle name falls back to decimal degrees.
                ProjDst0.AngleUnite = System.Enum.Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Angle.Text)
            Catch ex As Exception
                ProjDst0.AngleUnite = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
            End Try
            ' Here the map projection itself, not a clone, is the transform's destination.
            ProjSrc0 = DirectCast(mCC.mCarte.Projection, IProjection)
            T0.ProjectionSource = ProjDst0
            T0.ProjectionDestination = ProjSrc0
            Try
                Dim T2 As Parseur.GeoProjections.MyTriPoint = T0.Transform(T2DestWGS84)
                ' The spaces in the format are literal characters that group digits by three; for
                ' example, 1234567.89 shows as "1 234 567.9".
                PosX.Text = Format(T2.X, "# ### ##0.0")
                PosY.Text = Format(T2.Y, "# ### ##0.0")
                ' The green mark is placed on the converted point, and the repaint draws it
                ' through DrawSelectedPoints.
                mCC.mSelPoint = mCC.mCarte.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(T2.X, T2.Y))
                mCC.P.Invalidate()
            Catch ex2 As Exception
                ' A failed transform shows "Erreur" in place of a result.
                PosX.Text = "Erreur"
                PosY.Text = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The reverse of RechercheCoordonnees: CX and CY hold map coordinates, which are converted to
    ''' longitude/latitude in the chosen datum and angle unit and shown to six decimals in LX/LY.
    ''' </summary>
    Private Sub RechercheLongLat()
        If mCC.mCarte.Projection Is Nothing Then Exit Sub
        Dim mX, mY As String
        Dim Sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If CX.Text <> "" Then
            mX = CX.Text.Replace(".", Sep).Replace(",", Sep)
        End If
        If CY.Text <> "" Then
            mY = CY.Text.Replace(".", Sep).Replace(",", Sep)
        End If
        If IsNumeric(mX) And IsNumeric(mY) Then
            Dim LongOrig As Double
            Dim LatOrig As Double

            LongOrig = mX
            LatOrig = mY

            ' Despite its name, this point holds the map coordinates typed in CX/CY.
            Dim T2DestWGS84 As New Parseur.GeoProjections.MyTriPoint(LongOrig, LatOrig)
            Dim ProjSrc0 As IProjection
            Dim ProjDst0 As IProjection
            Dim T0 As New MyProjectionTransform

            ProjSrc0 = DirectCast(mCC.mCarte.Projection, IProjection)

            If Datum_WGS84.Checked Then
                ProjDst0 = DirectCast(Projections.ProjByID(1000).Clone(), IProjection)
                ProjDst0.TypeCoord = mCC.mCarte.Projection.TypeCoord
                ProjDst0.Unite = mCC.mCarte.Projection.Unite
                ProjDst0.AngleUnite = mCC.mCarte.Projection.AngleUnite
            Else
                ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
            End If

            ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            Try
                ProjDst0.AngleUnite = System.Enum.Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Angle.Text)
            Catch ex As Exception
                ProjDst0.AngleUnite = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
            End Try
            ' Source and destination are swapped compared with RechercheCoordonnees: map
            ' projection in, longitude/latitude out.
            T0.ProjectionSource = ProjSrc0
            T0.ProjectionDestination = ProjDst0

            Try
                Dim T2 As Parseur.GeoProjections.MyTriPoint = T0.Transform(T2DestWGS84)
                LX.Text = Format(T2.X, "0.000000")
                LY.Text = Format(T2.Y, "0.000000")
                ' The mark goes on the typed map coordinates, not on the converted result.
                mCC.mSelPoint = mCC.mCarte.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(LongOrig, LatOrig))
                mCC.P.Invalidate()
            Catch ex2 As Exception
                LX.Text = "Erreur"
                LY.Text = ""
            End Try
        End If
    End Sub

#End Region

#Region " Gestion Souris "
    ''' <summary>
    ''' A left click writes the clicked point's map coordinates into CX and CY. Each assignment
    ''' fires CX_TextChanged, so RechercheLongLat runs twice, the second time with both new values.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim T1 As Selrazo.Parseur.GeoProjections.MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
            CX.Text = T1.X.ToString
            CY.Text = T1.Y.ToString
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        ' A failure while filling the status panel is ignored, so cursor tracking and the drag
        ' update below still run.
        Try

            ' Status panel slots are filled as follows: 0 holds the title, 1 the map coordinates,
            ' and 2 the longitude/latitude (or panel coordinates when the map has no projection).
            ' Slot 3 holds the control's mode.
            mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
            mCC.onAffichePanel(mCC.mCarte, 0, "Coordonnées GPS", Carte.Base.Divers.ModeDonneesPanel.Normal)

            Dim T1 As Parseur.GeoProjections.MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)

            mCC.onAffichePanel(mCC.mCarte, 1, "X= " & Format(T1.X, "# ### ###.0") & " ; Y= " & Format(T1.Y, "# ### ###.0"), Carte.Base.Divers.ModeDonneesPanel.Normal)
            mCC.onAffichePanel(mCC.mCarte, 3, mCC.Mode.ToString, Carte.Base.Divers.ModeDonneesPanel.Normal)

            If mCC.mCarte.Projection Is Nothing Then
                Dim v2 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(T1)
                mCC.onAffichePanel(mCC.mCarte, 2, "X= " & Format(v2.X, "0") & " ; Y= " & Format(v2.Y, "0"), Carte.Base.Divers.ModeDonneesPanel.Normal)
            Else
                Dim T2 As Parseur.GeoProjections.MyTriPoint = mCC.GetLongLat(T1)
                mCC.onAffichePanel(mCC.mCarte, 2, "GPS: Long= " & Format(T2.X, "0.00") & " ; Lat= " & Format(T2.Y, "0.00"), Carte.Base.Divers.ModeDonneesPanel.Normal)
            End If

        Catch ex As Exception

        End Try

        ' Dragging with the left button keeps CX/CY, and through them the conversion and the mark,
        ' following the cursor.
        If e.Button = MouseButtons.Left Then
            Dim T1 As Selrazo.Parseur.GeoProjections.MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
            CX.Text = T1.X.ToString
            CY.Text = T1.Y.ToString
        End If
    End Sub

#End Region

#Region "TextChanged"

    Private Sub X_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.TextChanged, Y.TextChanged
        ' Conversion errors while typing are swallowed, so half-typed input simply shows no
        ' result.
        Try
            RechercheCoordonnees()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CX.TextChanged, CY.TextChanged
        Try
            RechercheLongLat()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub IsParalleles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsParalleles.CheckedChanged, IsMeridiens.CheckedChanged
        ' These handlers can fire during InitializeComponent, before mCC is set, hence the check.
        ' A repaint redraws the graticule with the new settings.
        If mCC Is Nothing Then Exit Sub
        mCC.P.Invalidate()
    End Sub

    Private Sub LN_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LS.ValueChanged, LN.ValueChanged, _
                                                                           MO.ValueChanged, MEst.ValueChanged, LP.ValueChanged, MP.ValueChanged
        If mCC Is Nothing Then Exit Sub
        mCC.P.Invalidate()
    End Sub

    Private Sub Datum_WGS84_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Datum_WGS84.CheckedChanged
        If mCC Is Nothing Then Exit Sub
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Saves the parallels LS to LN as a new network layer on the map. Unlike DrawParalleles, it
    ''' always uses the map's own datum.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If mCC.mCarte.Projection Is Nothing Then Exit Sub
        If Not IsParalleles.Checked Then Exit Sub
        If LS.Value >= LN.Value Then Exit Sub

        Dim T0 As New MyProjectionTransform
        Dim ProjSrc0, ProjDst0 As IProjection
        Dim TypeSourceCoord As Parseur.GeoProjections.IProjection.TypeCoordonnees
        ' T0 first maps the map's coordinates to longitude/latitude in the same projection. The
        ' original coordinate type is kept so the transform can be turned round afterwards.
        ProjSrc0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        TypeSourceCoord = ProjSrc0.TypeCoord

        ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        T0.ProjectionSource = ProjSrc0
        T0.ProjectionDestination = ProjDst0
        Dim Pt0, PT1 As Parseur.GeoProjections.MyTriPoint
        ' These are the longitudes of the panel's top-left and top-right corners; only their
        ' difference is used, as the sampling step.
        Pt0 = mCC.mCarte.GetReelCoordonneesFromPTPBox(0, 0)
        PT1 = mCC.mCarte.GetReelCoordonneesFromPTPBox(mCC.P.Width, 0)
        Pt0 = T0.Transform(Pt0)
        PT1 = T0.Transform(PT1)
        ' The transform's own projections are flipped in place, so from here T0 maps
        ' longitude/latitude back to map coordinates, as GetArrayLatitude needs.
        T0.mProjSource.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        T0.mProjDestination.TypeCoord = TypeSourceCoord


        Dim j As Integer
        Dim l1 As Integer = Convert.ToInt32(LS.Value)
        Dim l2 As Integer = Convert.ToInt32(LN.Value)
        Dim Pas As Integer = Convert.ToInt32(LP.Value)
        Dim Array As ArrayList
        Dim MR As New Carte.Couches.MyReseaux()
        For j = l1 To l2 Step Pas
            Array = GetArrayLatitude(j, Pt0.X, PT1.X, T0)
            Dim MReseau As New Carte.Couches.MyReseau()
            MReseau.Identifiant = "Latitude " & j.ToString
            Dim R As MyRectangleF = mCC.mCarte.OrigineBounds
            MReseau.mPts.Item("0").mOp = Nothing
            Dim Tab(Array.Count - 1) As Parseur.GeoProjections.MyTriPoint
            Dim i As Integer
            For i = 0 To Array.Count - 1
                ' Each panel point goes back to map coordinates and is stored relative to
                ' OrigineBounds, with Y turned over. For example, with Left 0, Width 1000, Top 0
                ' and Height 500, the point (250, 100) becomes (0.25, 0.8).
                Tab(i) = mCC.mCarte.GetReelCoordonneesFromPTPBox(Array.Item(i))
                Dim PX As Single = (Tab(i).X - R.Left) / R.Width
                Dim PY As Single = 1 - ((Tab(i).Y - R.Top) / R.Height)
                MReseau.mPts.Item("0").AddPoint(PX, PY, True)
            Next
            MReseau.IsDessine = True
            MR.AddIfNotExist(MReseau)
        Next
        MR.SetParentCarte(mCC.mCarte)

        ' The layer takes the first free name among PARALLELES1, PARALLELES2 and so on, and is
        ' saved straight away.
        Dim Nom As String = "PARALLELES"
        Dim i2 As Integer = 1
        While mCC.mCarte.mListeCouches.CleExiste(Nom & i2.ToString)
            i2 += 1
        End While
        mCC.mCarte.mListeCouches.Add(Nom & i2.ToString, MR)
        mCC.mCarte.mListeCouches.Item(Nom & i2.ToString).SaveAs(Nom & i2.ToString, mCC.mCarte, True, True)
    End Sub

    ''' <summary>
    ''' Saves the meridians MO to MEst as a layer, built like Button1_Click but sampled along
    ''' latitude and likewise in the map's own datum.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If mCC.mCarte.Projection Is Nothing Then Exit Sub
        If Not IsMeridiens.Checked Then Exit Sub
        If MO.Value >= MEst.Value Then Exit Sub

        Dim T0 As New MyProjectionTransform
        Dim ProjSrc0, ProjDst0 As IProjection
        Dim TypeSourceCoord As Parseur.GeoProjections.IProjection.TypeCoordonnees
        ProjSrc0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        TypeSourceCoord = ProjSrc0.TypeCoord

        ProjDst0 = DirectCast(mCC.mCarte.Projection.Clone(), IProjection)
        ProjDst0.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        T0.ProjectionSource = ProjSrc0
        T0.ProjectionDestination = ProjDst0
        Dim Pt0, PT1 As Parseur.GeoProjections.MyTriPoint
        Pt0 = mCC.mCarte.GetReelCoordonneesFromPTPBox(0, 0)
        ' The latitudes of the top-left and bottom-left corners set the sampling step of each
        ' meridian.
        PT1 = mCC.mCarte.GetReelCoordonneesFromPTPBox(0, mCC.P.Height)
        Pt0 = T0.Transform(Pt0)
        PT1 = T0.Transform(PT1)
        T0.mProjSource.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        T0.mProjDestination.TypeCoord = TypeSourceCoord

        Dim j As Integer
        Dim l1 As Integer = Convert.ToInt32(MO.Value)
        Dim l2 As Integer = Convert.ToInt32(MEst.Value)
        Dim Pas As Integer = Convert.ToInt32(MP.Value)
        Dim Array As ArrayList
        Dim MR As New Carte.Couches.MyReseaux()
        For j = l1 To l2 Step Pas
            Array = GetArrayLongitude(j, Pt0.Y, PT1.Y, T0)
            Dim MReseau As New Carte.Couches.MyReseau()
            MReseau.Identifiant = "Longitude " & j.ToString
            Dim R As MyRectangleF = mCC.mCarte.OrigineBounds
            MReseau.mPts.Item("0").mOp = Nothing
            Dim Tab(Array.Count - 1) As Parseur.GeoProjections.MyTriPoint
            Dim i As Integer
            For i = 0 To Array.Count - 1
                Tab(i) = mCC.mCarte.GetReelCoordonneesFromPTPBox(Array.Item(i))
                Dim PX As Single = (Tab(i).X - R.Left) / R.Width
                Dim PY As Single = 1 - ((Tab(i).Y - R.Top) / R.Height)
                MReseau.mPts.Item("0").AddPoint(PX, PY, True)
            Next
            MReseau.IsDessine = True
            MR.AddIfNotExist(MReseau)
        Next
        MR.SetParentCarte(mCC.mCarte)

        ' Names follow the same first-free numbering as the parallels; for example, MERIDIENS3 is
        ' used when MERIDIENS1 and MERIDIENS2 exist.
        Dim Nom As String = "MERIDIENS"
        Dim i2 As Integer = 1
        While mCC.mCarte.mListeCouches.CleExiste(Nom & i2.ToString)
            i2 += 1
        End While
        mCC.mCarte.mListeCouches.Add(Nom & i2.ToString, MR)
        mCC.mCarte.mListeCouches.Item(Nom & i2.ToString).SaveAs(Nom & i2.ToString, mCC.mCarte, True, True)

    End Sub

    ''' <summary>
    ''' Keeps the current green mark as a saved point in panel coordinates. The same
    ''' positive-coordinates test as DrawSelectedPoints means an unmarked (0, 0) is never added, and
    ''' a point the list already contains is skipped.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim p As System.Drawing.PointF = mCC.mSelPoint
        If p.X > 0 And p.Y > 0 Then
            Dim v As New Parseur.GeoProjections.MyTriPoint(p)
            If Not mCC.mSelPoints.Contains(v) Then
                mCC.mSelPoints.Add(v)
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the saved panel points back into map coordinates and stores them as MyVille items
    ''' named "Point GPS 0", "Point GPS 1" and so on. They go in a new layer POINTS_GPS1,
    ''' POINTS_GPS2 and so on, the first free name; with no saved points nothing is created.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mCC.mSelPoints.Count <= 0 Then Exit Sub
        Dim MV As New Carte.Couches.MyVilles
        Dim Rect As MyRectangleF
        Rect = mCC.mCarte.OrigineBounds
        Dim ida As Integer
        For ida = 0 To mCC.mSelPoints.Count - 1
            Dim MVI As New Carte.Couches.MyVille
            MVI.Identifiant = "Point GPS " & ida.ToString
            Dim Pt As PointF = mCC.mSelPoints.Item(ida).ToPointF()
            Dim v2 As Parseur.GeoProjections.MyTriPoint
            v2 = mCC.mCarte.GetReelCoordonneesFromPTPBox(Pt)
            MVI.Coord = v2
            MV.AddIfNotExist(MVI)
        Next
        Dim Nom As String = "POINTS_GPS"
        Dim i As Integer = 1
        While mCC.mCarte.mListeCouches.CleExiste(Nom & i.ToString)
            i += 1
        End While
        mCC.mCarte.mListeCouches.Add(Nom & i.ToString, MV)
        mCC.mCarte.mListeCouches.Item(Nom & i.ToString).SaveAs(Nom & i.ToString, mCC.mCarte, False, True)

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The form is topmost, so it is hidden while ImportGPS runs and shown again afterwards.
        Me.Visible = False
        mCC.ImportGPS()
        Me.Visible = True
    End Sub

#End Region

End Class
End Namespace
