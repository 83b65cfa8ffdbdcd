' Draws the outline of a longitude/latitude rectangle in the current projection of a MyCartes
' object, as a filled and bordered polygon, and exposes its settings as three layer options. Draw
' builds a transform from lon/lat into that projection, GetPathGlobe samples the four edges of the
' rectangle into screen points, and the resulting polygon is painted with the Back fill and border
' styles. SetGlobe and the ICalque members edit the settings through dialogs and then ask the
' stored oC to redraw, so they rely on Draw having stored oC first. Clone and the serialization
' constructor rebuild the same settings, while oC is never serialized.
Option Strict Off
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Parseur.GeoProjections.GeometricFunctions
Namespace Couches.Geo
    <Serializable()> Public Class MyGlobe
        Implements ICloneable, Runtime.Serialization.ISerializable, Base.Divers.ICalque
        ''' <summary>
        ''' Draw paints nothing while IsAffiche is False, which is the default, so a new globe stays
        ''' hidden until the dialog turns it on.
        ''' </summary>
        Public IsAffiche As Boolean = False
        ''' <summary>
        ''' Bounds in degrees of the rectangle drawn; the defaults cover the whole globe. The
        ''' properties below guard these fields, but GetProprietesFrom, Clone and deserialization
        ''' write them directly.
        ''' </summary>
        Public mMinLon As Single = -180
        Public mMaxLon As Single = 180
        Public mMinLat As Single = -90
        Public mMaxLat As Single = 90
        ''' <summary>
        ''' Fill (Back.Back) and outline (Back.Bord) styles, used both for the polygon in Draw and
        ''' for the option thumbnails.
        ''' </summary>
        Public Back As New Utilities.Dessin.MyPathBackground
        ''' <summary>
        ''' When True, Draw takes source lon/lat coordinates from the projection with ID 1000
        ''' instead of the map's own projection.
        ''' </summary>
        Public IsWGS84 As Boolean = False
        ''' <summary>
        ''' Set on each Draw call and kept out of serialization, so after deserialization it stays
        ''' Nothing until the next Draw; CalqueSetOption depends on it.
        ''' </summary>
        <NonSerialized()> <Base.NonSerialisable()> Private oC As Base.MyCartes

        ''' <summary>
        ''' Default style: black outline and a horizontal white-to-AliceBlue gradient fill.
        ''' </summary>
        Public Sub New()
            Back.Bord.Color1 = Color.Black
            Back.Back.Col1 = Color.White
            Back.Back.Col2 = Color.AliceBlue
            Back.Back.IsDegrade = True
            Back.Back.BackDegrade = Config.IBack.TypeDegrade.H
        End Sub
        Public Property MinLon() As Single
            Get
                Return mMinLon
            End Get
            Set(ByVal value As Single)
                ' Values outside -180..180 are ignored silently. When the new minimum exceeds the
                ' current maximum, the maximum is first raised to the same value so MinLon <=
                ' MaxLon still holds; e.g. with -10..20, setting MinLon to 30 gives 30..30.
                If value <= 180 And value >= -180 Then
                    If value > mMaxLon Then MaxLon = value
                    mMinLon = value
                End If
            End Set
        End Property
        Public Property MaxLon() As Single
            Get
                Return mMaxLon
            End Get
            Set(ByVal value As Single)
                If value <= 180 And value >= -180 Then
                    ' Mirror of MinLon: a maximum below the current minimum first lowers the
                    ' minimum to it, e.g. with 10..40, setting MaxLon to 0 gives 0..0.
                    If value < mMinLon Then MinLon = value
                    mMaxLon = value

                End If
            End Set
        End Property
        Public Property MinLat() As Single
            Get
                Return mMinLat
            End Get
            Set(ByVal value As Single)
                ' Latitude limits accept the -90..90 range and keep MinLat <= MaxLat the same way
                ' as longitudes.
                If value <= 90 And value >= -90 Then
                    If value > mMaxLat Then MaxLat = value
                    mMinLat = value
                End If
            End Set
        End Property
        Public Property MaxLat() As Single
            Get
                Return mMaxLat

            End Get
            Set(ByVal value As Single)
                If value <= 90 And value >= -90 Then
                    If value < mMinLat Then MinLat = value
                    mMaxLat = value

                End If
            End Set
        End Property
        Public Sub Draw(ByVal g As Drawing.Graphics, ByVal oC As SELRAZO.Carte.Base.MyCartes)
            ' Stored before the early exits so the option handlers can reach oC even when nothing
            ' gets drawn.
            Me.oC = oC
            If oC.mProjection Is Nothing Then Exit Sub
            If Not IsAffiche Then Exit Sub
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' T maps points from p1 (source) to p2 (destination); the settings changes below are
            ' made on p1, a clone, not on oC.mProjection itself.
            Dim T As Parseur.GeoProjections.MyProjectionTransform = New Parseur.GeoProjections.MyProjectionTransform
            Dim p1, p2 As Parseur.GeoProjections.IProjection
            p2 = oC.mProjection.Clone
            p1 = oC.mProjection.Clone
            If IsWGS84 Then
                ' With IsWGS84 the source is projection 1000, but it keeps the map's coordinate
                ' type and its length and angle units.
                p1 = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone()
                p1.TypeCoord = oC.mProjection.TypeCoord
                p1.Unite = oC.mProjection.Unite
                p1.AngleUnite = oC.mProjection.AngleUnite
            End If
            ' The source always reads X as longitude and Y as latitude, matching the
            ' MyTriPoint(lon, lat) points built in GetPathGlobe.
            p1.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LonLat
            T.ProjectionSource = p1
            T.ProjectionDestination = p2
            Dim Pth As ArrayList = GetPathGlobe(oC, T)
            If Pth.Count > 0 Then
                Dim Points(Pth.Count - 1) As PointF
                Dim i As Integer
                For i = 0 To Pth.Count - 1
                    ' Each late-bound entry is converted to PointF, which Option Strict Off
                    ' permits.
                    Points(i) = Pth(i)
                Next
                Dim gp As New Drawing2D.GraphicsPath
                gp.AddPolygon(Points)
                gp.CloseFigure()
                ' The fill is painted before the outline so the border stays on top of it.
                Back.Back.Draw(g, gp)
                Back.Bord.Draw(g, gp, True)
                gp.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Walks the rectangle's boundary in lon/lat: west edge from south to north, north edge
        ''' from west to east, east edge from north to south, south edge from east to west. Each
        ''' edge is cut into 100 steps, giving about 101 points per edge, each projected by T and
        ''' converted by oC.GetPTPBoxFromReelCoordonnees; neighbouring edges both add their shared
        ''' corner.
        ''' </summary>
        Private Function GetPathGlobe(ByVal oC As SELRAZO.Carte.Base.MyCartes, ByVal T As Parseur.GeoProjections.MyProjectionTransform) As Parseur.GeoProjections.MyPointFArray
            Dim P As New Parseur.GeoProjections.MyPointFArray

            Dim lat1, lon1, lat2, lon2 As Double

            ' stepLon is one hundredth of the latitude span and drives the west and east edges;
            ' stepLat is one hundredth of the longitude span and drives the north and south edges.
            ' With the defaults they are 180/100 = 1.8 and 360/100 = 3.6 degrees.
            Dim stepLon As Double = Math.Abs(mMinLat - mMaxLat) / 100
            Dim stepLat As Double = Math.Abs(mMinLon - mMaxLon) / 100
            ' A zero span gives a zero step, and a For loop with Step 0 would never end, so those
            ' edges are skipped.
            If stepLon > 0 Then
                For lat1 = mMinLat To mMaxLat Step stepLon
                    Dim pt As New Parseur.GeoProjections.MyTriPoint(mMinLon, lat1)
                    pt = T.Transform(pt)
                    P.Add(oC.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(pt.X, pt.Y)))
                Next
            End If

            If stepLat > 0 Then
                For lon2 = mMinLon To mMaxLon Step stepLat
                    Dim pt As New Parseur.GeoProjections.MyTriPoint(lon2, mMaxLat)
                    pt = T.Transform(pt)
                    P.Add(oC.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(pt.X, pt.Y)))
                Next
            End If

            If stepLon > 0 Then
                ' The negative step walks the east edge back down to mMinLat, keeping the points
                ' in boundary order.
                For lat2 = mMaxLat To mMinLat Step -stepLon
                    Dim pt As New Parseur.GeoProjections.MyTriPoint(mMaxLon, lat2)
                    pt = T.Transform(pt)
                    P.Add(oC.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(pt.X, pt.Y)))
                Next
            End If

            If stepLat > 0 Then
                For lon1 = mMaxLon To mMinLon Step -stepLat
                    Dim pt As New Parseur.GeoProjections.MyTriPoint(lon1, mMinLat)
                    pt = T.Transform(pt)
                    P.Add(oC.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(pt.X, pt.Y)))
                Next
            End If
            Return P
        End Function
        ''' <summary>
        ''' Requires a projection on oC, otherwise shows a message and returns False. Opens the
        ''' Globe dialog on this instance and copies its mGlobe back only on OK; True tells the
        ''' caller to redraw.
        ''' </summary>
        Public Function SetGlobe(ByVal oC As SELRAZO.Carte.Base.MyCartes) As Boolean
            If oC.mProjection Is Nothing Then
                MsgBox("Vous devez d'abord définir une projection pour la carte avant de dessiner des méridiens.", MsgBoxStyle.Information, "Méridiens")

                Return False
            End If
            Dim Frm As New Formes.Transformations.Globe(Me)
            If Frm.ShowDialog = DialogResult.OK Then
                GetProprietesFrom(Frm.mGlobe)
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Copies every setting except oC, taking Back through Clone rather than keeping the
        ''' dialog's object; fields are set directly, bypassing the range checks of the properties.
        ''' </summary>
        Private Function GetProprietesFrom(ByVal M As MyGlobe)
            IsAffiche = M.IsAffiche
            mMinLat = M.mMinLat
            mMaxLat = M.mMaxLat
            mMinLon = M.mMinLon
            mMaxLon = M.mMaxLon
            Back = M.Back.Clone
            IsWGS84 = M.IsWGS84
        End Function
        ''' <summary>
        ''' Settings are duplicated, Back through its Clone, while oC is shared with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim M As New MyGlobe
            M.mMinLat = mMinLat
            M.mMaxLat = mMaxLat
            M.mMinLon = mMinLon
            M.mMaxLon = mMaxLon
            M.IsAffiche = IsAffiche
            M.IsWGS84 = IsWGS84
            M.Back = Back.Clone
            M.oC = oC
            Return M
        End Function
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            ' Running the default constructor first applies the default style, so anything
            ' SetValues does not restore keeps those defaults.
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Three options, indexed 0 to 2 in CalqueOptionName, CalqueSetOption and
        ''' CalqueOptionVignette: general settings, fill, border.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
            Return 3
        End Function

        Public Function CalqueOptionName(Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
            ' Indexes outside 0..2 match no Case, and the function returns Nothing.
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Intérieur"
                Case 2
                    Return "Bordures"
            End Select
        End Function

        ''' <summary>
        ''' Each option opens its dialog and, only when it reports a change, redraws the globe layer
        ''' and the final bitmap and invalidates oC, which is the one stored by the last Draw.
        ''' </summary>
        Public Sub CalqueSetOption(Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If SetGlobe(oC) Then
                        oC.RedrawGlobe()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 1
                    If Back.SetInterieur() Then
                        oC.RedrawGlobe()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 2
                    If Back.Bord.SetBordure() Then
                        oC.RedrawGlobe()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Thumbnail of W by H pixels on a transparent background: nothing for option 0, the fill
        ''' over the whole rectangle for 1, and a horizontal line at mid-height in the border style
        ''' for 2.
        ''' </summary>
        Public Function CalqueOptionVignette(Index As Integer, W As Short, H As Short) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
            Dim Result As Bitmap = New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(Result)
            g.Clear(Color.Transparent)
            Select Case Index
                Case 0
                Case 1
                    Dim gp As Drawing2D.GraphicsPath
                    Dim R As New Rectangle(0, 0, W, H)
                    gp = New Drawing2D.GraphicsPath
                    gp.AddRectangle(R)
                    Back.Back.Draw(g, gp)
                    gp.Dispose()
                Case 2
                    Dim gp As New Drawing2D.GraphicsPath
                    gp.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                    Back.Bord.Draw(g, gp, False)
                    gp.Dispose()
            End Select
            g.Dispose()
            Return Result
        End Function

        Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
            Return 84
        End Function

        Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
            Return 84
        End Function

        Public Function CalqueIndexFromX(x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
            ' Maps a horizontal position to an option index in bands of 16 starting at 36: x =
            ' 36..51 gives 0, x = 68 gives 2, and any x below 36 gives a negative index because
            ' Int rounds down.
            Return Int((x - 36) / 16)
        End Function
    End Class
End Namespace
