' Draws a filled, bordered outline of a longitude/latitude box on the map and makes it available
' as a configurable layer. Draw builds a transform from geographic coordinates into the map's
' projection. GetPathGlobe then walks the four edges of the box through that transform to get
' drawing points, and the resulting polygon is filled by Back.Interieur and stroked by Back.Bord.
' The bounds, visibility flag and background are edited through SetGlobe's dialog or the ICalque
' option entries, which redraw the map afterwards. The map kept in oC is set only by Draw or
' copied by Clone, so the option entries rely on an earlier Draw.
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Datas
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.GeoProjections.Declarations
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Serialisation

Namespace Couches.Geo
''' <summary>
''' Une couche globe
''' </summary>
Partial Public Class MyGlobe

    Implements ICloneable
    Implements Base.Divers.ICalque

    ''' <summary>
    ''' When False, Draw returns before drawing anything, though it still records the map.
    ''' </summary>
    Public IsAffiche As Boolean = False
    ''' <summary>
    ''' The map last passed to Draw, excluded from serialisation by the attribute; CalqueSetOption
    ''' uses it to open dialogs and trigger redraws.
    ''' </summary>
    <Base.NonSerialisable()> Private oC As Base.MyCartes
    ''' <summary>
    ''' Bounds of the box in degrees. They are public so Clone and GetProprietesFrom can copy them
    ''' directly, and direct writes skip the range and ordering checks of the properties below.
    ''' </summary>
    Public mMinLon As Single = -180
    Public mMaxLon As Single = 180
    Public mMinLat As Single = -90
    Public mMaxLat As Single = 90

    ''' <summary>
    ''' Values outside -180..180 are ignored. A minimum above the current maximum first raises the
    ''' maximum to the same value, so Min never exceeds Max: with Max at 10, setting MinLon to 20
    ''' leaves both at 20.
    ''' </summary>
    Public Property MinLon() As Single
        Get
            Return mMinLon
        End Get
        Set(ByVal Value As Single)
            If Value <= 180 And Value >= -180 Then
                If Value > mMaxLon Then
                    MaxLon = Value
                End If
                mMinLon = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirror of MinLon: a maximum below the current minimum lowers the minimum first. That inner
    ''' call does not come back here, because its own check then fails.
    ''' </summary>
    Public Property MaxLon() As Single
        Get
            Return mMaxLon
        End Get
        Set(ByVal Value As Single)
            If Value <= 180 And Value >= -180 Then
                If Value < mMinLon Then
                    MinLon = Value
                End If
                mMaxLon = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as MinLon, over -90..90.
    ''' </summary>
    Public Property MinLat() As Single
        Get
            Return mMinLat
        End Get
        Set(ByVal Value As Single)
            If Value <= 90 And Value >= -90 Then
                If Value > mMaxLat Then
                    MaxLat = Value
                End If
                mMinLat = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as MaxLon, over -90..90.
    ''' </summary>
    Public Property MaxLat() As Single
        Get
            Return mMaxLat
        End Get
        Set(ByVal Value As Single)
            If Value <= 90 And Value >= -90 Then
                If Value < mMinLat Then
                    MinLat = Value
                End If
                mMaxLat = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Fill and border used by Draw and by the option thumbnails.
    ''' </summary>
    Public Back As New MyBackground()
    ''' <summary>
    ''' When True, Draw reads the bounds in the projection registered under ID 1000 instead of in
    ''' the map's own projection.
    ''' </summary>
    Public IsWGS84 As Boolean = False

    ''' <summary>
    ''' Default look: a black border and a white to AliceBlue centre-horizontal gradient fill.
    ''' </summary>
    Public Sub New()
        Back.Bord.Color1 = Color.Black
        Back.Interieur.Col1 = Color.White
        Back.Interieur.Col2 = Color.AliceBlue
        Back.Interieur.IsDegrade = True
        Back.Interieur.BackDegrade = IInterieur.TypeDegrade.CentreHorizontal
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal oC As Base.MyCartes)

        ' Stored before the early exits so the option entries have a map even when nothing is
        ' drawn.
        Me.oC = oC

        If oC.Projection Is Nothing Then
            Exit Sub
        End If

        If Not IsAffiche Then
            Exit Sub
        End If

        g.SmoothingMode = SmoothingMode.HighQuality

        Dim lines As ArrayList
        Dim POLY() As PointF
        Dim GP As GraphicsPath
        Dim i As Integer


        Dim Trans As New MyProjectionTransform()
        Dim ProjDest As IProjection
        Dim ProjSrc As IProjection

        ' A clone, so forcing TypeCoord below leaves the map's projection unchanged.
        ProjDest = oC.Projection.Clone()

        ' Only the coordinate type and the units are taken from the map here, so the bounds are
        ' read in that projection with the map's units.
        If IsWGS84 Then
            ProjDest = Projections.ProjByID(1000).Clone()
            ProjDest.TypeCoord = oC.Projection.TypeCoord
            ProjDest.Unite = oC.Projection.Unite
            ProjDest.AngleUnite = oC.Projection.AngleUnite
        End If

        ' Forces the input side to longitude/latitude so the box corners are read as geographic
        ' angles.
        ProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        ProjSrc = oC.Projection.Clone()


        ' The geographic projection is the transform's source and the map projection its
        ' destination, so Transform turns box corners into map coordinates.
        Trans.ProjectionSource = ProjDest
        Trans.ProjectionDestination = ProjSrc


        lines = GetPathGlobe(oC, Trans)


        ' An empty list, as when both spans are zero, leaves nothing to draw. The points are
        ' copied into a PointF array because GraphicsPath.AddPolygon takes one.
        If lines.Count > 0 Then

            'Copy de l'array
            ReDim POLY(lines.Count - 1)
            For i = 0 To lines.Count - 1
                POLY(i) = lines(i)
            Next i

            GP = New GraphicsPath()
            GP.AddPolygon(POLY)
            GP.CloseFigure()

            ' The fill is drawn before the border so the outline stays on top of the interior.
            Back.Interieur.Draw(g, GP)
            Back.Bord.Draw(g, GP, True)
            GP.Dispose()

        End If


    End Sub

    ''' <summary>
    ''' Traces the box in degrees: the west edge south to north, the north edge west to east, the
    ''' east edge north to south, then the south edge east to west. Each edge is stepped in
    ''' hundredths of its span, and each point is converted to map coordinates and then to a drawing
    ''' point. With default bounds the steps are 1.8 and 3.6 degrees. A zero span skips its two
    ''' edges.
    ''' </summary>
    Private Function GetPathGlobe(ByVal oC As Base.MyCartes, ByVal T As MyProjectionTransform) As MyPointFArray
        Dim ArrPT As New MyPointFArray
        Dim pasL, pasC As Double
        pasC = Math.Abs(mMinLat - mMaxLat) / 100
        pasL = Math.Abs(mMinLon - mMaxLon) / 100
        If pasC > 0 Then
            For Lat As Double = mMinLat To mMaxLat Step pasC
                Dim d1 As New MyTriPoint(CDbl(mMinLon), Lat)
                Dim d2 As MyTriPoint = T.Transform(d1)
                ArrPT.Add(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(d2.X, d2.Y)))
            Next
        End If
        If pasL > 0 Then
            For Lon As Double = mMinLon To mMaxLon Step pasL
                Dim d1 As New MyTriPoint(Lon, mMaxLat)
                Dim d2 As MyTriPoint = T.Transform(d1)
                ArrPT.Add(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(d2.X, d2.Y)))
            Next
        End If
        If pasC > 0 Then
            For Lat As Double = mMaxLat To mMinLat Step -pasC
                Dim d1 As New MyTriPoint(CDbl(mMaxLon), Lat)
                Dim d2 As MyTriPoint = T.Transform(d1)
                ArrPT.Add(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(d2.X, d2.Y)))
            Next
        End If
        If pasL > 0 Then
            For Lon As Double = mMaxLon To mMinLon Step -pasL
                Dim d1 As New MyTriPoint(Lon, mMinLat)
                Dim d2 As MyTriPoint = T.Transform(d1)
                ArrPT.Add(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(d2.X, d2.Y)))
            Next
        End If
        Return ArrPT
    End Function

    ''' <summary>
    ''' Opens the settings dialog on this layer and copies its result back only on OK. Without a map
    ''' projection it shows warning Carte.150 and returns False. The return value tells the caller
    ''' whether to redraw.
    ''' </summary>
    Public Function SetGlobe(ByVal oC As Base.MyCartes) As Boolean
        If Not oC.Projection Is Nothing Then
            Dim F As New Selrazo.Carte.Formes.Transformations.Globe(Me)
            If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                GetProprietesFrom(F.mGlobe)
                F.Dispose()
                Return True
            Else
                F.Dispose()
                Return False
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.150")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies each setting from the dialog's edited instance and clones the background so the two
    ''' do not share it; oC is left as is.
    ''' </summary>
    Private Function GetProprietesFrom(ByVal M As MyGlobe)
        IsAffiche = M.IsAffiche
        mMinLat = M.mMinLat
        mMaxLat = M.mMaxLat
        mMinLon = M.mMinLon
        mMaxLon = M.mMaxLon
        Back = CType(M.Back.Clone(), MyBackground)
        IsWGS84 = M.IsWGS84
    End Function

#Region "Implémentation ICloneable"
    ''' <summary>
    ''' Copies bounds and flags, clones the background and shares the same map reference.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New MyGlobe
        M.mMinLat = mMinLat
        M.mMaxLat = mMaxLat
        M.mMinLon = mMinLon
        M.mMaxLon = mMaxLon
        M.IsAffiche = IsAffiche
        M.IsWGS84 = IsWGS84
        M.Back = CType(Back.Clone(), MyBackground)
        M.oC = oC
        Return M
    End Function
#End Region

#Region "Implémentation Base.ICalque"
    ''' <summary>
    ''' Three option entries: general settings, interior and border.
    ''' </summary>
    Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
        Return 3
    End Function

    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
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
    ''' Each entry opens its editor. Only when the editor reports a change does it redraw the globe
    ''' layer, rebuild the final bitmap and invalidate the map.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
        Select Case Index
            Case 0 'Générales
                If Me.SetGlobe(oC) Then
                    oC.RedrawGlobe()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 1 'intérieur
                If Back.SetInterieurSimple Then
                    oC.RedrawGlobe()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 2 'bordures
                If Back.Bord.SetBordureSimple Then
                    oC.RedrawGlobe()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds a transparent W by H thumbnail that the caller owns. Entry 0 stays empty, entry 1
    ''' fills the whole rectangle with the interior, and entry 2 strokes a horizontal line at
    ''' mid-height with the border.
    ''' </summary>
    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
        Dim Bmp As New Bitmap(W, H)
        Dim g As Graphics = Graphics.FromImage(Bmp)
        g.Clear(Color.Transparent)
        Select Case Index
            Case 0 'Générales
            Case 1 'intérieur
                Dim C As New Rectangle(0, 0, W, H)
                Dim GP As New GraphicsPath
                GP.AddRectangle(C)
                Back.Interieur.Draw(g, GP)
                GP.Dispose()
            Case 2 'Bordures
                Dim GP As New GraphicsPath
                GP.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                Back.Bord.Draw(g, GP, False)
                GP.Dispose()
        End Select
        g.Dispose()
        Return Bmp
    End Function

    Public Function CalqueHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueHeight
        Return 84
    End Function

    Public Function CalqueOptionHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueOptionHeight
        Return 84
    End Function

    ''' <summary>
    ''' Maps a horizontal position to an option index by removing a 36-pixel offset and dividing by
    ''' a 16-pixel width, then flooring: x = 60 gives 24 / 16 = 1.5, so index 1.
    ''' </summary>
    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueIndexFromX
        Return Int(((x - 2 * (3 + 15)) / (10 + 2 * 3)))
    End Function

#End Region

End Class

End Namespace
