' Draws one straight segment between the graph points Coord1 and Coord2 and lets it be picked with
' the mouse. Draw first calls InitRectangle, which derives the item's bounds in real units
' (RectVrai) and then in display units (Rect) through the Rapport scale. It then draws inside a
' transform shifted to the top-left of RectCentre. IsOnObject hit-tests against the same
' endpoints, shifted by RectCentre and scaled by Rapport, so both methods rely on those members
' staying in step. Clone and GetProprietesFrom copy state between items.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.XML

<Serializable()> _
Public Class MyGradX
    Inherits MyGraphItemFactory
    Public Sub New()
    End Sub

    Public Overrides Function IsNamed() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Reads nothing from the iterator, so loading through this overload leaves the item unchanged.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)

    End Sub
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
    End Sub
    ''' <summary>
    ''' Writes no XML for this item: the result is always the empty string.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim Tmp As String = ""

        Return Tmp
    End Function
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim Tmp As String = ""

        Return Tmp
    End Function
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.GradX
        End Get
    End Property
    ''' <summary>
    ''' Exposes the inner fill of mBack. It is hidden from property grids by Browsable(False).
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Back() As MyInterieur
        Get
            Return mBack.Interieur
        End Get
        Set(ByVal value As MyInterieur)
            mBack.Interieur = value
        End Set
    End Property
    ''' <summary>
    ''' Bounds are recomputed on every draw, so Rect follows any change to Coord1, Coord2 or Rapport
    ''' before OnDrawItem observes the item.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)


        InitRectangle()
        OnDrawItem(Me)

        ' The saved state is restored after drawing, so the translation and smoothing mode do not
        ' leak into items drawn later on the same Graphics.
        Dim save As System.Drawing.Drawing2D.GraphicsState = g.Save()
        Dim myMatrix As New System.Drawing.Drawing2D.Matrix()

        ' CoordX and CoordY yield positions relative to the central plot area, and this
        ' translation places them inside RectCentre.
        myMatrix.Translate(RectCentre.Left, RectCentre.Top)

        g.MultiplyTransform(myMatrix)

        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Bord.DrawLine(g, CoordX(Coord1.X), CoordY(Coord1.Y), _
                        CoordX(Coord2.X), CoordY(Coord2.Y))

        g.Restore(save)
        myMatrix.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a rectangle with non-negative width and height whatever the order of the endpoints.
    ''' For example, endpoints at real x 40 and 10 give X = 10 and Width = 30. If none of the
    ''' branches matches, RectVrai keeps its previous value.
    ''' </summary>
    Public Sub InitRectangle()

        Dim Rcx As Boolean = CoordX(Coord1.X) > CoordX(Coord2.X) 'inverse horizonal
        Dim Rcy As Boolean = CoordY(Coord1.Y) > CoordY(Coord2.Y)  'inverse vertical
        If Rcx And Rcy Then
            'On inverse
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord2.X), CoordY(Coord2.Y), _
                   CoordX(Coord1.X) - CoordX(Coord2.X), CoordY(Coord1.Y) - CoordY(Coord2.Y))
        ElseIf CoordX(Coord1.X) > CoordX(Coord2.X) And _
          CoordY(Coord1.Y) < CoordY(Coord2.Y) Then
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord2.X), CoordY(Coord1.Y), _
                   CoordX(Coord1.X) - CoordX(Coord2.X), CoordY(Coord2.Y) - CoordY(Coord1.Y))
        ElseIf CoordX(Coord1.X) < CoordX(Coord2.X) And _
         CoordY(Coord1.Y) > CoordY(Coord2.Y) Then
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord1.X), CoordY(Coord2.Y), _
                   CoordX(Coord2.X) - CoordX(Coord1.X), CoordY(Coord1.Y) - CoordY(Coord2.Y))
        ElseIf CoordX(Coord1.X) < CoordX(Coord2.X) And _
         CoordY(Coord1.Y) < CoordY(Coord2.Y) Then
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord1.X), CoordY(Coord1.Y), _
                   CoordX(Coord2.X) - CoordX(Coord1.X), CoordY(Coord2.Y) - CoordY(Coord1.Y))
        ElseIf Coord1.X = Coord2.X Then
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord1.X) - 3, CoordY(Coord1.Y), _
               6, CoordY(Coord2.Y) - CoordY(Coord1.Y))
        ElseIf Coord1.Y = Coord2.Y Then
            RectVrai = New System.Drawing.RectangleF(CoordX(Coord1.X), CoordY(Coord1.Y) - 2, _
               CoordX(Coord2.X) - CoordX(Coord1.X), 4)
        End If

        ' Converts from real units to display units by dividing by Rapport. With RectVrai.X = 30
        ' and Rapport.X = 1.5, Rect.X becomes 20. The Single results are converted to Integer by
        ' the Rectangle constructor.
        Me.Rect = New Rectangle(RectVrai.X / Rapport.X, RectVrai.Y / Rapport.Y, _
                                         RectVrai.Width / Rapport.X, RectVrai.Height / Rapport.Y)
    End Sub

    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        ' Throws InvalidCastException if the source item is not a MyGradX.
        Dim S As MyGradX = CType(It, MyGradX)

            ' Copies only the background and the endpoints. The layout rectangles and scales of
            ' this item are kept.
            Me.mBack = S.mBack.Clone()

            Me.Coord1 = S.Coord1
            Me.Coord2 = S.Coord2
    End Sub
    Public Overrides Function GetSyntaxe() As String
        Dim Tmp As String = Me.GetSyntaxeBackground() & vbCrLf

        Return Tmp
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
    ''' <summary>
    ''' Tests whether the point lies inside a thin ellipse whose foci are the endpoints. The sum of
    ''' the distances to the two endpoints may exceed the segment length by at most epaisseur. For a
    ''' segment from (0,0) to (10,0), the point (5,1) gives 5.10 + 5.10 = 10.20, which is less than
    ''' 11, so it is a hit. The point (5,3) gives 11.66, so it is a miss.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Rect) Then Return False

        Const epaisseur As Single = 1.0F

        Dim Px As Single = x * Rapport.X 'on passe en cordonnée reelles Rcentre est en réelles
        Dim Py As Single = y * Rapport.Y

        ' Adding RectCentre repeats the translation that Draw applies, so the endpoints and the
        ' scaled mouse point share one frame.
        Dim D1 As New System.Drawing.PointF(CoordX(Coord1.X) + RectCentre.X, CoordY(Coord1.Y) + RectCentre.Y)
        Dim D2 As New System.Drawing.PointF(CoordX(Coord2.X) + RectCentre.X, CoordY(Coord2.Y) + RectCentre.Y)

        Dim a As Single = ((D1.X - D2.X) ^ 2 + (D1.Y - D2.Y) ^ 2) ^ 0.5F

        Dim b As Single = ((Px - D1.X) ^ 2 + (Py - D1.Y) ^ 2) ^ 0.5F
        Dim c As Single = ((Px - D2.X) ^ 2 + (Py - D2.Y) ^ 2) ^ 0.5F

        If b + c < a + epaisseur Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' mBack is copied through its own Clone call, while the other members are assigned directly.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim RS As MyGradX = New MyGradX
            RS.Groupe = Me.Groupe
            RS.mBack = Me.mBack.Clone()

            RS.RectCentre = Me.RectCentre 'le plus petit rectangle qui entoure le graphique
            RS.RectBas = Me.RectBas
            RS.RectGauche = Me.RectGauche
            RS.RectTitre = Me.RectTitre

            RS.Unite = Me.Unite 'agit sur le rectvrai

            RS.Coord1 = Me.Coord1
            RS.Coord2 = Me.Coord2

            RS.Min = Me.Min
            RS.Max = Me.Max

            RS.Rapport = Me.Rapport
            RS.RapportImpression = Me.RapportImpression

        Return RS
    End Function
End Class
