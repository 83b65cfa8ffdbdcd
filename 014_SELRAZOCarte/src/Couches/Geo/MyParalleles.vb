' Draws parallels as a configurable, serialisable map layer: one line per whole-degree latitude
' from Min to Max in steps of Pas, each sampled across a second range and projected into the map.
' Draw builds a geographic-to-map projection transform, GetArrayLatitude turns each latitude into
' drawing points, and Bord strokes them as open lines. Settings come from SetParalleles or the
' ICalque entries, which redraw the map stored by the last Draw or copied by Clone. Serialisation
' goes through MySerialiseur, starting from the constructor's defaults.
Imports System.Runtime.Serialization
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Datas
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.GeoProjections.Declarations
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Serialisation

Namespace Couches.Geo

Partial Public Class MyParalleles

    Implements ICloneable
    Implements ISerializable
    Implements Base.Divers.ICalque

    Public IsAffiche As Boolean = False
    <Base.NonSerialisable()> Private oC As Base.MyCartes
    ''' <summary>
    ''' Spacing and latitude range in degrees; Draw rounds them to integers.
    ''' </summary>
    Public mPas As Single = 10
    Public mMin As Single = -90
    Public mMax As Single = 90
    ''' <summary>
    ''' Range of the first coordinate sampled along each parallel. This class never assigns them
    ''' after construction, and Clone and GetProprietesFrom do not copy them.
    ''' </summary>
    Public mMinLatitude As Single = -90
    Public mMaxLatitude As Single = 90

    ''' <summary>
    ''' Accepts only a step no larger than |Min - Max|, which is 180 by default.
    ''' </summary>
    Public Property Pas() As Single
        Get
            Return mPas
        End Get
        Set(ByVal Value As Single)
            If Value <= Math.Abs(mMin - mMax) Then
                mPas = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts -180..180. A new value above Max first raises Max to it, keeping Min &lt;= Max.
    ''' </summary>
    Public Property Min() As Single
        Get
            Return mMin
        End Get
        Set(ByVal Value As Single)
            If Value <= 180 And Value >= -180 Then
                If Value > mMax Then
                    Max = Value
                End If
                mMin = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirror of Min: a new value below Min first lowers Min to it.
    ''' </summary>
    Public Property Max() As Single
        Get
            Return mMax
        End Get
        Set(ByVal Value As Single)
            If Value <= 180 And Value >= -180 Then
                If Value < mMin Then
                    Min = Value
                End If
                mMax = Value
            End If
        End Set
    End Property

    Public Bord As New MyBord
    ''' <summary>
    ''' When True, the parallels are laid out in the projection registered under ID 1000, using the
    ''' map's units.
    ''' </summary>
    Public IsWGS84 As Boolean = False

    Public Sub New()
        Bord.Color1 = System.Drawing.Color.Gray
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal oC As Base.MyCartes)

        ' Recorded before the early exits so the option entries can use it.
        Me.oC = oC

        If oC.Projection Is Nothing Then
            Exit Sub
        End If

        If Not IsAffiche Then
            Exit Sub
        End If

        g.SmoothingMode = SmoothingMode.HighQuality

        Dim Trans As New MyProjectionTransform()
        Dim ProjDest As IProjection
        Dim ProjSrc As IProjection

        ProjDest = oC.Projection.Clone()

        ' Only the coordinate type and the units are taken from the map.
        If IsWGS84 Then
            ProjDest = Projections.ProjByID(1000).Clone()
            ProjDest.TypeCoord = oC.Projection.TypeCoord
            ProjDest.Unite = oC.Projection.Unite
            ProjDest.AngleUnite = oC.Projection.AngleUnite
        End If

        ProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        ProjSrc = oC.Projection.Clone()


        ' The geographic projection is the source and the map projection the destination, so
        ' Transform maps degrees to map coordinates.
        Trans.ProjectionSource = ProjDest
        Trans.ProjectionDestination = ProjSrc


        Dim P As ArrayList
        Dim line() As PointF

        ' A step that rounds to 0 (below 0.5) draws nothing and avoids a zero-step loop.
        If CInt(mPas) = 0 Then
            Exit Sub
        End If

        ' The defaults, -90 to 90 in steps of 10, give 19 parallels with both ends included.
        For Lat As Integer = CInt(mMin) To CInt(mMax) Step CInt(mPas)

            P = GetArrayLatitude(oC, Lat, Trans)

            If P.Count > 0 Then

                ReDim line(P.Count - 1)

                For i As Integer = 0 To P.Count - 1
                    line(i) = P(i)
                Next i

                Bord.Draw(g, line, False)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Holds the latitude fixed and steps the first coordinate from mMinLatitude to mMaxLatitude in
    ''' hundredths of that span, 1.8 by default. Points whose projected X or Y is infinite are left
    ''' out, and the rest are joined directly.
    ''' </summary>
    Private Function GetArrayLatitude(ByVal oC As Base.MyCartes, ByVal Lat As Double, ByVal T As MyProjectionTransform) As MyPointFArray
        Dim ArrPT As New MyPointFArray
        Dim Pas As Double
        Pas = Math.Abs(mMaxLatitude - mMinLatitude) / 100
        If Pas > 0 Then
            Dim d1, d2 As MyTriPoint
            For Lon As Double = mMinLatitude To mMaxLatitude Step Pas
                d1 = New MyTriPoint(Lon, Lat)
                d2 = T.Transform(d1)
                If Not (Double.IsInfinity(d2.X) Or Double.IsInfinity(d2.Y)) Then
                    ArrPT.Add(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(d2.X, d2.Y)))
                End If
            Next
        End If
        Return ArrPT
    End Function

    ''' <summary>
    ''' Same dialog flow as the other layers: the result is copied only on OK, and when the map has
    ''' no projection it shows warning Carte.150 and returns False.
    ''' </summary>
    Public Function SetParalleles(ByVal oC As Base.MyCartes) As Boolean
        If Not oC.Projection Is Nothing Then
            Dim F As New Selrazo.Carte.Formes.Transformations.Paralleles(Me)
            If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                GetProprietesFrom(F.mParalleles)
                Return True
            Else
                Return False
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.150")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies visibility, step, range and the WGS84 flag, plus a cloned border, from the dialog's
    ''' instance.
    ''' </summary>
    Private Function GetProprietesFrom(ByVal M As MyParalleles)
        IsAffiche = M.IsAffiche

        mPas = M.mPas
        mMin = M.mMin
        mMax = M.mMax
        Bord = CType(M.Bord.Clone(), MyBord)
        IsWGS84 = M.IsWGS84
    End Function

#Region "Implémentation ICloneable"
    ''' <summary>
    ''' Clones the border and shares the map reference.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New MyParalleles
        M.mMax = mMax
        M.mMin = mMin
        M.IsAffiche = IsAffiche
        M.IsWGS84 = IsWGS84
        M.mPas = mPas
        M.Bord = CType(Bord.Clone(), MyBord)
        M.oC = oC
        Return M
    End Function
#End Region

#Region "Implémentation ISerializable"
    ''' <summary>
    ''' Deserialisation constructor. Me.New sets the default gray border before
    ''' MySerialiseur.SetValues reads the stored values, so fields it does not set keep their
    ''' defaults.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
    ''' <summary>
    ''' Passes the object and info to MySerialiseur.GetValues, which writes the stored values.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                          ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

#Region "Implémentation Base.ICalque"
    Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
        Return 2
    End Function

    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                Return "Générales"
            Case 1
                Return "Bordures"
        End Select
    End Function

    ''' <summary>
    ''' A general change also redraws the meridians layer, while a border change redraws only the
    ''' parallels; both then rebuild the final bitmap and invalidate the map.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
        Select Case Index
            Case 0 'Générales
                If Me.SetParalleles(oC) Then
                    oC.RedrawParalleles()
                    oC.RedrawMeridiens()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 1 'bordures
                If Bord.SetBordureSimple Then
                    oC.RedrawParalleles()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds a transparent W by H thumbnail that the caller owns. Only entry 1 draws anything: a
    ''' mid-height line in the border style.
    ''' </summary>
    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
        Dim Bmp As New Bitmap(W, H)
        Dim g As Graphics = Graphics.FromImage(Bmp)
        g.Clear(Color.Transparent)
        Select Case Index
            Case 0 'Générales
            Case 1 'Bordures
                Dim GP As New GraphicsPath
                GP.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                Bord.Draw(g, GP, False)
                GP.Dispose()
        End Select
        g.Dispose()
        Return Bmp
    End Function

    Public Function CalqueHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueHeight
        Return 68
    End Function

    Public Function CalqueOptionHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueOptionHeight
        Return 68
    End Function

    ''' <summary>
    ''' Computes (x - 36) / 16 and floors it: x = 40 gives 0.25, so index 0.
    ''' </summary>
    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueIndexFromX
        Return Int(((x - 2 * (3 + 15)) / (10 + 2 * 3)))
    End Function

#End Region

End Class

End Namespace
