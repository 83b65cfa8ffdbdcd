' Represents a circular map item defined by a centre (Coord) and a radius (Rayon), from which
' Bounds, the ellipse path and the hit-test region are all derived. RecalculBounds reads the
' centre and radius from the MSH file unless the item is drawn, and SetVarRayonIndex can take the
' radius from a table cell instead. Draw paints either the schema symbol or a filled disc, then a
' border scaled by the map's stroke ratio.
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities
Imports Selrazo.Parseur

Namespace Couches
Partial Public Class MyCercle
    Inherits Selrazo.Carte.Couches.MyCoucheItemFactory

    Public Coord As Selrazo.Parseur.GeoProjections.MyTriPoint
    Public Rayon As Double

    Public Sub New()
        Back = New Utilities.Dessin.MyBackground("Legende")
    End Sub

    ''' <summary>
    ''' The ellipse fills Bounds, so it is a circle of radius Rayon in real coordinates; the caller
    ''' must dispose the path.
    ''' </summary>
    Public Function GetPath() As Drawing2D.GraphicsPath
        Dim path As New Drawing2D.GraphicsPath
        Dim R As RectangleF = Bounds.ToRectangleF()
        path.AddEllipse(R)
        Return path
    End Function
    ''' <summary>
    ''' Starts from an empty region and adds the ellipse only when the path has more than one point,
    ''' so a degenerate path yields an empty region; the caller owns the returned region.
    ''' </summary>
    Public Function GetRegion() As Region
        Dim path As Drawing2D.GraphicsPath = GetPath()
        Dim Reg As New Region
        Reg.MakeEmpty()
        If path IsNot Nothing AndAlso path.PointCount <> 0 AndAlso path.PathPoints.Length > 1 Then
            Reg.Union(path)
        End If
        If path IsNot Nothing Then path.Dispose()
        Return Reg
    End Function
    ''' <summary>
    ''' Reads the cell at row IndexPostionDansFichier and column Index + 1; a non-numeric cell or
    ''' any exception leaves Rayon unchanged.
    ''' </summary>
    Public Sub SetVarRayonIndex(ByVal Index As Integer)
        If Parent.TableSELRAZO IsNot Nothing Then
            Try
                Dim TexteCell As String = Parent.TableSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                If IsNumeric(TexteCell) Then
                    SetRayon(CDbl(TexteCell))
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Sub SetRayon(ByVal R As Double)
        Rayon = R
    End Sub
    Public Sub ChangeRapport(ByVal R As Double)

    End Sub


    Public Sub Translate(x As Double, y As Double)

    End Sub


    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

        ' Converts the picture-box point to real coordinates, then tests it against the ellipse
        ' region, which the Using block disposes.
        Dim T = ParentCarte.GetReelCoordonneesFromPTPBox(x, y)
        Using Reg = GetRegion()
            Return Reg.IsVisible(CSng(T.X), CSng(T.Y))
        End Using

    End Function

    Public Overrides Function GetPositionCarte() As Point
        Return Point.Round(ParentCarte.GetPTPBoxFromReelCoordonnees(Coord))
    End Function
    Public Overrides Function GetPosition() As Selrazo.Parseur.GeoProjections.MyTriPoint
        Return Coord
    End Function

    Public Overrides Function GetCarteBounds() As Selrazo.Parseur.GeoProjections.MyRectangleF
        Dim R1 = ParentCarte.GetBoundsPBoxFromReelCoordonnees(Bounds)
        Return New Selrazo.Parseur.GeoProjections.MyRectangleF(R1)
    End Function
    Public Overrides Sub RecalculBounds()
        ' Drawn items keep their own centre and radius and are never reloaded from the file.
        If IsDessine Then Return
        If Parent IsNot Nothing AndAlso IO.File.Exists(Parent.FichierSourceMSH) Then
            Try
                Coord = Parent.MSH.GetCercle(Parent.FichierSourceMSH, IndexPostionDansFichier, ParentCarte.OrigineBounds, Formats.MSH.MyMSH.ShapesEnum.Cercle, ParentCarte.Projection, ParentCarte.IsReflected)
                ' The reader returns the radius in the Z component of the centre point.
                Rayon = Coord.Z
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Overrides Sub ClosePTS()

    End Sub
    Public Overrides Sub OpenPath()

    End Sub
    Public Overrides Sub OpenPTS()

    End Sub
    Public Overrides Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim p As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        p.AddRectangle(R)
        Back.Interieur.Draw(g, p)
        Back.Bord.Draw(g, p, True)
        p.Dispose()
    End Sub
    Public Sub Draw(ByVal g As Graphics)
        If Parent Is Nothing Then Exit Sub
        Dim R As RectangleF = Bounds.ToRectangleF()
        Dim Done As Boolean = False
        ' A schema symbol centred on the bounds replaces the disc fill; the border is drawn in
        ' both cases.
        If PuceSchema IsNot Nothing Then
            PuceSchema.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2)
            Done = True
        End If

        If Done = False Then

            Back.Interieur.DrawDisque(g, R)
        End If
        ' R is in map units under the map's transform: the border width is scaled by the map's
        ' stroke ratio for this pass, as a zone's contour is.
        Dim Rapport As Single = ParentCarte.GetTransformRapportTrait()
        Back.Bord.Inflate(Rapport)
        Back.Bord.DrawDisque(g, R)
        Back.Bord.Inflate(1 / Rapport)
    End Sub
    ''' <summary>
    ''' Builds a path from caller-supplied points, fills and outlines it, then places the icon at
    ''' the centre of its bounds.
    ''' </summary>
    Public Sub DrawCercleBrute(ByVal g As Graphics, ByVal Pts() As PointF)
        Dim p As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        p.AddLines(Pts)
        Back.Interieur.Draw(g, p)
        Back.Bord.Draw(g, p, True)

        Dim RF As RectangleF = p.GetBounds()
        Back.Interieur.DrawIcone(g, CInt(RF.X + RF.Width / 2), CInt(RF.Y + RF.Height / 2), Back)

        p.Dispose()
    End Sub
    Public Sub DrawCercle(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As RectangleF)
        If IsDrawable(RealScreenBounds) = False Then Exit Sub
        Draw(g)
    End Sub
    Public Overrides Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        ' Drawn items always count as drawable. Otherwise the rule matches MyCarte.IsDrawable but
        ' has no exception guard: only positive-size bounds that miss the screen rectangle return
        ' False.
        If IsDessine = False Then
            If Me.Bounds IsNot Nothing Then
                If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
                    Dim R As RectangleF = RectangleF.Intersect(Me.Bounds.ToRectangleF(), RealScreenBounds)
                    If R.Width = 0 And R.Height = 0 Then
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Public Overrides Function Clone() As MyCoucheItemFactory
        Dim NewCercle = CType(MyBase.Clone, MyCercle)
        ' Coord is cloned so the copy can move independently of the original.
        NewCercle.Coord = CType(Coord.Clone, Parseur.GeoProjections.MyTriPoint)
        NewCercle.Rayon = Rayon
        Return NewCercle
    End Function

    Public Overrides Sub Dispose()

        If PuceSchema IsNot Nothing AndAlso PuceSchema.Symbol IsNot Nothing Then
            PuceSchema.Symbol.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Bounds always follows Coord and Rayon, and assignments are ignored; e.g. a centre of (10,
    ''' 20) with radius 5 gives (5, 15, 10, 10).
    ''' </summary>
    Public Overloads Overrides Property Bounds As Parseur.GeoProjections.MyRectangleF
        Get
            Return New Parseur.GeoProjections.MyRectangleF(Coord.X - Rayon, Coord.Y - Rayon, 2 * Rayon, 2 * Rayon)
        End Get
        Set(value As Parseur.GeoProjections.MyRectangleF)

        End Set
    End Property
End Class
End Namespace
