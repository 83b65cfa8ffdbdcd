' Represents a point feature on a map as a real-world coordinate drawn with a bullet (MyPuce). Its
' screen extent is derived from the bullet's size around the projected coordinate. RecalculBounds
' reloads the coordinate from the parent layer's MSH file. Bounds feeds hit testing, visibility
' tests and map bounds, converting between real coordinates and the PTPBox space through
' ParentCarte. The drawing methods read the position through GetPosition. DrawPuce scales shared
' bullet state temporarily and scales it back after drawing.
Imports System.drawing
Imports System.drawing.Drawing2D
Imports Selrazo.Graph
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections
Imports System.IO
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Couches.Traces


Namespace Couches
Public Class MyVille
    Inherits MyCoucheItemFactory

    Public Sub New()
        Puce = New MyPuce
        mCoord = New MyTriPoint
    End Sub

    ''' <summary>
    ''' Always reports True and ignores assignments, so callers that check it before calling OpenPTS
    ''' never open anything for this item.
    ''' </summary>
    Public Overrides Property IsOpenPTS() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Dim mCoord As MyTriPoint
    Property Coord() As MyTriPoint
        Get
            Return mCoord
        End Get
        Set(ByVal value As MyTriPoint)
            mCoord = value
        End Set
    End Property

    ''' <summary>
    ''' Clone copies this list shallowly: the clone gets its own list, but both lists hold the same
    ''' elements.
    ''' </summary>
    Public Successeurs As New ArrayList

    Public Sub Rotate(ByVal R As Fonctions.TypeRotation)
    End Sub
    ''' <summary>
    ''' These three members copy style properties into this item's own bullet and change nothing on
    ''' the sources passed in.
    ''' </summary>
    Public Sub GetProprietesFromBackground(ByVal B As MyInterieur)
        Puce.mPuce.Back.Interieur.GetProprietesFromBackground(B)
    End Sub

    Public Sub GetProprietesFromBord(ByVal B As MyBord)
        Puce.mPuce.Back.Bord.GetProprietesFromBord(B)
    End Sub
    Public Sub GetProprietesFrom(ByVal R As MyPuce)
        Puce.GetProprietesFromPuce(R)
    End Sub

    ''' <summary>
    ''' (x, y) is in PTPBox space and is converted to real coordinates, then tested against the
    ''' bullet-sized Bounds rather than the bare point.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        Dim P As MyTriPoint

        P = ParentCarte.GetReelCoordonneesFromPTPBox(x, y)
        If Bounds.Contains(P.X, P.Y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only a non-drawn item with positive width and height can be rejected; items that are already
    ''' drawn, or that have no or degenerate bounds, are treated as drawable.
    ''' </summary>
    Public Overrides Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        If IsDessine = False Then
            If Bounds IsNot Nothing Then
                If Bounds.Width > 0.0# And Bounds.Height > 0.0# Then


                    Dim r As New RectangleF
                    Dim Bounds2 As RectangleF = Bounds.ToRectangleF
                    r = RectangleF.Intersect(Bounds2, RealScreenBounds)

                    ' Both sides must be zero to reject, so an intersection that is zero in one
                    ' dimension only still counts as drawable.
                    If r.Width = 0 And r.Height = 0 Then
                        Return False
                    End If
                End If
            End If
        End If

        Return True
    End Function
    Public Overrides Function GetPositionCarte() As System.Drawing.Point
        GetPositionCarte = Point.Round(ParentCarte.GetPTPBoxFromReelCoordonnees(Coord))
        Exit Function

    End Function

    Public Overrides Function GetPosition() As MyTriPoint
        Return Coord
    End Function

    ''' <summary>
    ''' Bounds is already a box around the point in real coordinates; this converts it back to
    ''' PTPBox space.
    ''' </summary>
    Public Overrides Function GetCarteBounds() As MyRectangleF
        Dim P As RectangleF = ParentCarte.GetBoundsPBoxFromReelCoordonnees(Bounds)
        Return New MyRectangleF(P)
    End Function
    Public Overrides Sub RecalculBounds()
        Dim M3D As Boolean = True

        ' Items that have been drawn by hand keep their coordinate; only file-backed items are
        ' reloaded.
        If IsDessine Then Exit Sub
        If Parent Is Nothing = False Then
            If File.Exists(Parent.FichierSourceMSH) = True Then
                If Parent.MSH Is Nothing = False Then
                    Try
                        ' The layer's 3D flag selects a Point3D or a Point shape record at
                        ' IndexPostionDansFichier. Any read error is swallowed and the previous
                        ' Coord is kept.
                        Select Case Parent.ToVilles.mIs3D
                            Case False
                                Coord = Parent.MSH.GetPoint(Parent.FichierSourceMSH, IndexPostionDansFichier, ParentCarte.OrigineBounds, Selrazo.Carte.Formats.MSH.MyMSH.ShapesEnum.Point, ParentCarte.Projection, ParentCarte.IsReflected)
                            Case M3D
                                Coord = Parent.MSH.GetPoint(Parent.FichierSourceMSH, IndexPostionDansFichier, ParentCarte.OrigineBounds, Selrazo.Carte.Formats.MSH.MyMSH.ShapesEnum.Point3D, ParentCarte.Projection, ParentCarte.IsReflected)
                        End Select
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Sub

    Public Overrides Sub OpenPTS()

    End Sub
    Public Overrides Sub ClosePTS()

    End Sub
    Public Overrides Sub OpenPath()
    End Sub

    ''' <summary>
    ''' Returns False when no download connection is available or the map has no projection.
    ''' Otherwise it overwrites Coord.Z and returns True.
    ''' </summary>
    Public Function SetAltitude() As Boolean
        If Selrazo.Config.MyTelechargement.IsConnected Then
            If Me.IsOpenPTS = False Then Me.OpenPTS()
            If ParentCarte.Projection Is Nothing Then Return False

            Dim P As MyTriPoint
            ' Projection 1000, set to longitude/latitude output, gives the X/Y pair passed to
            ' getAltitude.
            Dim Proj As IProjection = Projections.ProjByID(1000)
            Proj.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            P = Coord.GetTransfromProjection(ParentCarte.Projection, Proj)
            Coord.Z = MyTraceGPS.getAltitude(P.X, P.Y)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Draws the bullet centred in the legend cell. The bullet's bounds are swapped for an
    ''' origin-centred box the size of the cell and restored afterwards, so map drawing is
    ''' unaffected.
    ''' </summary>
    Public Overrides Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
        Dim Tmp As RectangleF

        Tmp = Puce.mPuce.Bounds
        Puce.mPuce.Bounds = New RectangleF(-RealScreenBounds.Width / 2, -RealScreenBounds.Height / 2, RealScreenBounds.Width, RealScreenBounds.Height)
        If Me.PuceSchema Is Nothing = False Then
            PuceSchema.draw(g, CInt(RealScreenBounds.X + RealScreenBounds.Width / 2), CInt(RealScreenBounds.Y + RealScreenBounds.Height / 2))
        Else
            Me.Puce.Draw(g, CInt(RealScreenBounds.X + RealScreenBounds.Width / 2), CInt(RealScreenBounds.Y + RealScreenBounds.Height / 2))
        End If
        Puce.mPuce.Bounds = Tmp
    End Sub
    ''' <summary>
    ''' The position is used directly as graphics coordinates, and the icon is skipped when the
    ''' point is outside the visible clip.
    ''' </summary>
    Public Sub DrawIcone(ByVal g As Graphics)

        Dim Tmp As MyTriPoint

        Tmp = GetPosition()


        If g.VisibleClipBounds.Contains(Tmp.X, Tmp.Y) Then

            Puce.mPuce.Back.Interieur.mIcone.Draw(g, Tmp.X, Tmp.Y, Puce.mPuce.Back)

        End If


    End Sub
    ''' <summary>
    ''' When IsInflate is set, every style object involved is scaled by the map's stroke ratio R
    ''' before drawing and by 1/R afterwards. Example: R = 2 doubles the sizes, then halves them
    ''' back. The parent layer and its shared ToVilles bullet are scaled too, so other items see the
    ''' change until it is undone.
    ''' </summary>
    Public Sub DrawPuce(ByVal g As Graphics, ByVal IsInflate As Boolean)
        Dim tmp As MyTriPoint
        Dim TmpClip As RectangleF
        Dim R As Single
        Dim Epaisseur As Single

        tmp = GetPosition()

        R = ParentCarte.GetTransformRapportTrait
        If IsInflate Then
            If Parent Is Nothing = False Then Parent.Inflate(R)
            Me.Puce.mPuce.Inflate(R)
            Parent.ToVilles.Puce.mPuce.Inflate(R)

            Me.Puce.mPuce.Back.Bord.Inflate(R)
            If Me.PuceSchema Is Nothing = False Then Me.PuceSchema.Inflate(R)
        End If

        ' The drawing box is a square of side Epaisseur centred on the point. Example: Epaisseur
        ' 20 gives (-10,-10,20,20).
        Epaisseur = GetEpaisseur(Puce.mPuce.Bounds.Height)
        ' In proportional analysis the schema bullet is bypassed, and the item's own bullet draws
        ' it.
        If Me.PuceSchema Is Nothing = False And Parent.TypeAnalyse <> MyCoucheFactory.TypeAnalyseEnum.Proportionnelle Then
            PuceSchema.draw(g, tmp.X, tmp.Y, New RectangleF(-Epaisseur / 2, -Epaisseur / 2, Epaisseur, Epaisseur))
        ElseIf Puce.mPuce.IsSymbol Then
            ' g draws in map units: a symbol is drawn in pixels, at the point's place on the image,
            ' at the bullet's size in pixels (R map units to a pixel).
            Dim Pixel() As PointF = {New PointF(tmp.X, tmp.Y)}
            g.Transform.TransformPoints(Pixel)
            Dim Etat As Drawing2D.GraphicsState = g.Save()
            g.ResetTransform()
            ' Dividing by R turns the map-unit size into pixels. Example: Epaisseur 20 with R 2
            ' gives a 10-pixel box from -5 to 5.
            Puce.Draw(g, Pixel(0).X, Pixel(0).Y, New RectangleF(-Epaisseur / R / 2, -Epaisseur / R / 2, Epaisseur / R, Epaisseur / R))
            g.Restore(Etat)
        Else
            TmpClip = g.VisibleClipBounds
            Puce.Draw(g, tmp.X, tmp.Y, New RectangleF(-Epaisseur / 2, -Epaisseur / 2, Epaisseur, Epaisseur))
        End If


        ' Restores the sizes scaled above. This must stay paired with the first block or the
        ' shared styles keep growing.
        If IsInflate Then
            If Parent Is Nothing = False Then Parent.Inflate(1 / R)
            Me.Puce.mPuce.Inflate(1 / R)
            Parent.ToVilles.Puce.mPuce.Inflate(1 / R)
            Me.Puce.mPuce.Back.Bord.Inflate(1 / R)
            If Me.PuceSchema Is Nothing = False Then Me.PuceSchema.Inflate(1 / R)

        End If

    End Sub
    ''' <summary>
    ''' Draws a caller-supplied bullet instead of this item's own, and only when the point is inside
    ''' the visible clip.
    ''' </summary>
    Public Sub DrawPuce(ByVal g As Graphics, ByVal P As Selrazo.Utilities.Dessin.MyPuce)
        Dim tmp As MyTriPoint

        tmp = GetPosition()
        If g.VisibleClipBounds.Contains(tmp.X, tmp.Y) Then
            P.Draw(g, tmp.X, tmp.Y)
        End If

    End Sub

    Public Overrides Function Clone() As MyCoucheItemFactory
        Dim X As MyVille

        X = MyBase.Clone

        ' Coord is cloned so moving the copy does not move the original.
        X.Coord = Me.Coord.Clone
        X.Successeurs = CType(Successeurs.Clone, ArrayList)
        Return X
    End Function


    ''' <summary>
    ''' Clears the group names and releases the symbol objects of both bullets when present. The
    ''' item should not be drawn afterwards.
    ''' </summary>
    Public Overrides Sub Dispose()
        CType(Groupes, List(Of String)).Clear()
        If Me.Puce.mPuce Is Nothing = False Then
            If Me.Puce.mPuce.Symbol Is Nothing = False Then
                Me.Puce.mPuce.Symbol.Dispose()
            End If
        End If
        If Me.PuceSchema Is Nothing = False Then
            If Me.PuceSchema.Symbol Is Nothing = False Then
                Me.PuceSchema.Symbol.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Computed on every read and never stored; assignments are ignored.
    ''' </summary>
    Public Overrides Property Bounds() As Parseur.GeoProjections.MyRectangleF
        Get
            Dim P As PointF

            P = ParentCarte.GetPTPBoxFromReelCoordonnees(Coord)
            ' Each side is at least 1 unit. Example: projected point (100,50) with a 10x6 bullet
            ' gives (95,47,10,6); a 0x0 bullet gives (99.5,49.5,1,1).
            Dim R As New RectangleF(P.X - Math.Max(Me.Puce.mPuce.Bounds.Width, 1) / 2, P.Y - Math.Max(Me.Puce.mPuce.Bounds.Height, 1) / 2, Math.Max(Me.Puce.mPuce.Bounds.Width, 1), Math.Max(Me.Puce.mPuce.Bounds.Height, 1))
            Return ParentCarte.GetReelBoundsFromPTPBox(R)
        End Get
        Set(ByVal value As Parseur.GeoProjections.MyRectangleF)

        End Set
    End Property

End Class
End Namespace
