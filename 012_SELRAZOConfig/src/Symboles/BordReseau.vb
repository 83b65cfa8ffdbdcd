' Builds and draws a two-pen line style for network edges, and supplies a property-grid editor for
' an angle value. Every drawing method asks GetPen1 and GetPen2 for a pen each, then draws with
' the second pen first and the first pen on top, and disposes both. Each pen's width comes from
' GetEpaisseur1 or GetEpaisseur2, and its CompoundArray bands or dash pattern come from the
' TypeBordure in mType plus the width, spacing and dot fields. The same public fields are copied
' by Clone and GetProprietesFromBord, compared by Egale, written as text by GetSyntaxeCOUCHEMSH,
' and passed to GetValues and SetValues for serialization. AngleEditor gives the Angle property a
' drop-down picker and a small dial preview.
Imports Selrazo.Config.Serialisation.MySerialiseur
Imports System.Runtime.Serialization
Imports Selrazo.Config.Symboles.TypeConverters
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Security.Permissions

Namespace Symboles


    ''' <summary>
    ''' All fields are public and other code sets them directly; the properties below expose only
    ''' some of them to a property grid, with categories.
    ''' </summary>
    <Serializable(), TypeConverter(GetType(MyBordReseauConverter))>
    Public Class MyBordReseau
        Implements ICloneable, System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' The numbers are not in declaration order, and several groups share one pen layout;
        ''' GetSyntaxeCOUCHEMSH writes the name of the value, not its number.
        ''' </summary>
        Enum TypeBordure As Integer
            RouteSimple = 0
            RouteSimplePointille = 4
            '----------------- Voie ferré -------------------
            VoieFerre = 2
            ZigZag = 6
            '----------------- Route -------------------
            RouteDouble = 3
            RouteDoublePointille = 5
            RouteDoubleAlterne = 8
            RouteDoubleSimpleEtPointille = 9
            RouteDoubleSimpleEtPointilleAlterne = 10
            '----------------- Autoroute -------------------
            Autoroute = 1
            AutoroutePointille = 7
            AutorouteSimpleEtPointille = 11
            '----------------- Frontieres -------------------
            Frontiere = 12
        End Enum

        ''' <summary>
        ''' Widths and gaps are in the Graphics' units; the first pen uses DWidth1 and Espace1, and
        ''' the outer bands of the second pen use DWidth2 and Espace2.
        ''' </summary>
        Public DWidth1 As Short = 1
        Public DWidth2 As Short = 1
        Public Espace1 As Short = 1
        Public Espace2 As Short = 1
        Public Color1 As Color = Color.Black
        Public Color2 As Color = Color.Black
        ''' <summary>
        ''' Opacite is combined with Color1 or Color2 through MyColor.OpacityColor each time a pen
        ''' is built; the default is 100.
        ''' </summary>
        Public Opacite As Integer = 100
        ''' <summary>
        ''' Copied, compared and serialized only; the curve Draw overload takes its own Tension
        ''' argument instead of this field.
        ''' </summary>
        Public Tension As Integer = 0
        ''' <summary>
        ''' Absolute gap and dash lengths; they are divided by the pen width before SetDash, because
        ''' GDI+ dash patterns are multiples of the width. GetAdjustableArrowCap reuses EspaceDot
        ''' for the arrow's inset.
        ''' </summary>
        Public EspaceDot As Short = 10
        Public LongueurDot As Short = 1
        ''' <summary>
        ''' Only SetDash applies this cap, and the VoieFerre and Frontiere cases of GetPen2
        ''' overwrite it with Flat.
        ''' </summary>
        Public Pointille As DashCap = DashCap.Flat
        ''' <summary>
        ''' When False, every Draw method returns at once, and GetSyntaxeCOUCHEMSH writes only a
        ''' single space.
        ''' </summary>
        Public IsBord As Boolean = True
        Public mType As TypeBordure = TypeBordure.RouteSimple

#Region "Constructors"
        ''' <summary>
        ''' Sets only the style and leaves every other field at its default; Clone relies on this
        ''' and then copies the rest.
        ''' </summary>
        Sub New(ByVal Style As TypeBordure)
            Me.mType = Style
        End Sub

        Sub New()
        End Sub

#End Region

#Region "Proprietes"

        ''' <summary>
        ''' Defaults to 90; Clone and GetProprietesFromBord do not copy it and Egale does not
        ''' compare it.
        ''' </summary>
        Public int_angle As Double = 90
        <Editor(GetType(AngleEditor), GetType(UITypeEditor)), Browsable(True)>
        Public Property Angle() As Double
            Get
                Return int_angle
            End Get
            Set(value As Double)
                int_angle = value
            End Set
        End Property


        <System.ComponentModel.Description("La largeur du bord"),
            System.ComponentModel.Category("ItemApparence")>
        Public Property Largeur1() As Short
            Get
                Return DWidth1
            End Get
            Set(ByVal Valeur As Short)
                DWidth1 = Valeur
            End Set
        End Property

        <System.ComponentModel.Category("ItemApparence"),
            System.ComponentModel.Description("La largeur du 2ème bord")>
        Public Property Largeur2() As Short
            Get
                Return DWidth2
            End Get
            Set(value As Short)
                DWidth2 = value
            End Set
        End Property

        <System.ComponentModel.Category("Couleurs"),
            System.ComponentModel.Description("La couleur du bord")>
        Public Property Couleur1() As Color
            Get
                Return Color1
            End Get
            Set(ByVal Valeur As Color)
                Color1 = Valeur
            End Set
        End Property

        <System.ComponentModel.Category("Couleurs"),
           System.ComponentModel.Description("La couleur du 2ème bord")>
        Public Property Couleur2() As Color
            Get
                Return Color2
            End Get
            Set(value As Color)
                Color2 = value
            End Set
        End Property

#End Region

#Region "Functions/Sub"
        ''' <summary>
        ''' Retourne une chaine Mygale contenant les informations de ce Contour
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal Prefixe As String) As String

            ' The result always starts with a space, so it can be appended directly. With Prefixe
            ' "B" and default fields it reads " ISBORD BCOLOR1 = <name> ... BTYPE = RouteSimple ".
            ' Each color is written as the Name of what MyColor.GetNearestNamedColor returns.
            ' Pointille, Tension and Angle are not written.
            Dim s As String = " "
            If Me.IsBord = True Then
                s += "ISBORD "
                s += Prefixe & "COLOR1 = " & MyColor.GetNearestNamedColor(Me.Color1).Name & " "
                s += Prefixe & "COLOR2 = " & MyColor.GetNearestNamedColor(Me.Color2).Name & " "
                s += Prefixe & "WIDTH1 = " & Me.DWidth1.ToString & " "
                s += Prefixe & "WIDTH2 = " & Me.DWidth2.ToString & " "
                s += Prefixe & "ESPACE1 = " & Me.Espace1.ToString & " "
                s += Prefixe & "ESPACE2 = " & Me.Espace2.ToString & " "
                s += Prefixe & "ESPACEDOT = " & Me.EspaceDot.ToString & " "
                s += Prefixe & "OPACITE = " & Me.Opacite.ToString & " "
                s += Prefixe & "LONGDOT = " & Me.LongueurDot.ToString & " "
                s += Prefixe & "TYPE = " & Me.mType.ToString & " "
            Else
                s += ""
            End If
            Return s

        End Function

        'Pour la compatibilité avec les anciennes versions
        Friend Sub GetProprietesFromBord(ByVal B As MyBordReseau)
            ' Overwrites every style field of this existing instance with those of B, but not
            ' int_angle, so the current angle is kept.
            Me.Color1 = B.Color1
            Me.Color2 = B.Color2
            Me.DWidth1 = B.DWidth1
            Me.DWidth2 = B.DWidth2
            Me.Espace1 = B.Espace1
            Me.Espace2 = B.Espace2
            Me.EspaceDot = B.EspaceDot
            Me.LongueurDot = B.LongueurDot
            Me.Pointille = B.Pointille
            Me.Opacite = B.Opacite
            Me.Tension = B.Tension
            Me.IsBord = B.IsBord
            Me.mType = B.mType
        End Sub

        ''' <summary>
        ''' Compares the same fields that GetProprietesFromBord copies, and leaves out the angle.
        ''' Color.Equals also tells a named color from the same ARGB value made with FromArgb, so
        ''' those count as different.
        ''' </summary>
        Friend Function Egale(ByVal Ob As MyBordReseau) As Boolean

            Dim b As MyBordReseau = CType(Ob, MyBordReseau)
            If Not Me.Color1.Equals(b.Color1) Then Return False
            If Not Me.Color2.Equals(b.Color2) Then Return False
            If Me.DWidth1 <> b.DWidth1 Then Return False
            If Me.DWidth2 <> b.DWidth2 Then Return False
            If Me.Espace1 <> b.Espace1 Then Return False
            If Me.Espace2 <> b.Espace2 Then Return False
            If Me.EspaceDot <> b.EspaceDot Then Return False
            If Me.LongueurDot <> b.LongueurDot Then Return False
            If Me.Pointille <> b.Pointille Then Return False
            If Me.Opacite <> b.Opacite Then Return False
            If Me.Tension <> b.Tension Then Return False
            If Me.IsBord <> b.IsBord Then Return False
            If Me.mType <> b.mType Then Return False
            Return True

        End Function
#End Region

#Region "Others Functions"

        ''' <summary>
        ''' GDI+ measures arrow cap sizes in multiples of the pen width, hence the divisions by 10.
        ''' For example, Espace1 = 10 and Espace2 = 20 give a cap 1 width wide and 2 widths high.
        ''' </summary>
        Function GetAdjustableArrowCap() As AdjustableArrowCap
            ' The width and height of the arrow cap
            Dim w As Single = Me.Espace1 / 10
            Dim h As Single = Me.Espace2 / 10
            Dim myArrowCap As New AdjustableArrowCap(w, h)
            myArrowCap.MiddleInset = Me.EspaceDot / 10
            myArrowCap.Filled = True
            Return myArrowCap
        End Function

        ''' <summary>
        ''' Total width of the first pen. Single lines use DWidth1. For RouteDouble, DWidth1 = 2 and
        ''' Espace1 = 3 give 2*2+3 = 7. The alternating kinds give DWidth1+Espace1+DWidth2.
        ''' </summary>
        Private Function GetEpaisseur1() As Short
            Select Case Me.mType
                Case TypeBordure.Autoroute, TypeBordure.VoieFerre, TypeBordure.RouteSimplePointille, _
                      TypeBordure.RouteSimple, TypeBordure.Frontiere
                    Return Me.DWidth1
                Case TypeBordure.RouteDouble, TypeBordure.RouteDoublePointille, TypeBordure.RouteDoubleSimpleEtPointille
                    Return 2 * Me.DWidth1 + Me.Espace1
                Case TypeBordure.RouteDoubleAlterne, TypeBordure.RouteDoubleSimpleEtPointilleAlterne
                    Return Me.DWidth1 + Me.Espace1 + Me.DWidth2
                Case TypeBordure.AutoroutePointille, TypeBordure.AutorouteSimpleEtPointille
                    Return Me.Espace2 + 2 * Me.DWidth2
                Case TypeBordure.ZigZag
                    Return Me.DWidth1
            End Select
        End Function

        ''' <summary>
        ''' Total width of the second pen; 0 for the kinds drawn with the first pen alone. ZigZag is
        ''' not listed, so it gets the Short default of 0.
        ''' </summary>
        Private Function GetEpaisseur2() As Short
            Select Case Me.mType
                Case TypeBordure.RouteSimple, TypeBordure.RouteDouble, TypeBordure.RouteSimplePointille, _
                    TypeBordure.RouteDoublePointille, TypeBordure.RouteDoubleSimpleEtPointille
                    Return 0
                Case TypeBordure.RouteDoubleAlterne, TypeBordure.RouteDoubleSimpleEtPointilleAlterne
                    Return Me.DWidth1 + Me.Espace1 + Me.DWidth2
                Case TypeBordure.Autoroute, TypeBordure.AutoroutePointille, TypeBordure.AutorouteSimpleEtPointille
                    Return Me.Espace2 + 2 * Me.DWidth2
                Case TypeBordure.VoieFerre, TypeBordure.Frontiere
                    Return Me.DWidth2
            End Select
        End Function


        ''' <summary>
        ''' The ratios below turn absolute sizes into fractions of Epaisseur. CompoundArray needs
        ''' positions from 0 to 1, and the dash lengths must be multiples of the pen width.
        ''' </summary>
        Private Function GetPen1() As Pen

            Dim Epaisseur As Short = Me.GetEpaisseur1
            Dim w1 As Single = Me.DWidth1 / Epaisseur
            Dim e1 As Single = Me.Espace1 / Epaisseur
            Dim d1 As Single = Me.EspaceDot / Epaisseur
            Dim ld1 As Single = Me.LongueurDot / Epaisseur
            Dim Coleur As Color = MyColor.OpacityColor(Me.Color1, Opacite)
            Dim Pen As New Pen(Coleur, Epaisseur)
            Pen.LineJoin = LineJoin.Round
            Select Case mType
                Case TypeBordure.RouteSimple, TypeBordure.Autoroute, TypeBordure.VoieFerre
                    Return Pen
                Case TypeBordure.RouteSimplePointille, TypeBordure.AutoroutePointille, TypeBordure.AutorouteSimpleEtPointille, TypeBordure.Frontiere
                    Me.SetDash(Pen, ld1, d1)
                    Return Pen
                Case TypeBordure.RouteDoublePointille
                    Me.SetDash(Pen, ld1, d1)
                    ' Two bands of DWidth1 separated by Espace1. With a width of 7, DWidth1 = 2
                    ' and Espace1 = 3, the array is {0, 0.286, 0.714, 1}.
                    Pen.CompoundArray = New Single() {0.0F, w1, w1 + e1, w1 + e1 + w1}
                    Return Pen
                Case TypeBordure.RouteDouble, TypeBordure.RouteDoubleSimpleEtPointille
                    Pen.CompoundArray = New Single() {0.0F, w1, w1 + e1, w1 + e1 + w1}
                    Return Pen
                Case TypeBordure.RouteDoubleAlterne, TypeBordure.RouteDoubleSimpleEtPointilleAlterne
                    ' The second band is {1,1}, which has zero width, so only a DWidth1 strip on
                    ' one side is stroked; GetPen2 fills the opposite side.
                    Pen.CompoundArray = New Single() {0.0F, w1, 1, 1}
                    Return Pen
            End Select
            ' Any kind not handled above, such as ZigZag, gets its pen disposed, and the function
            ' then returns Nothing, which the Draw methods skip.
            Pen.Dispose()

        End Function

        ''' <summary>
        ''' The second pen uses a Miter join where the first uses Round. Its width is GetEpaisseur2,
        ''' which is 0 for kinds with no second layer, so the ratios are then infinite; the Select
        ''' hands those kinds back Nothing anyway.
        ''' </summary>
        Private Function GetPen2() As Pen

            Dim Epaisseur As Short = Me.GetEpaisseur2
            Dim w2 As Single = Me.DWidth2 / Epaisseur
            Dim e2 As Single = Me.Espace2 / Epaisseur
            Dim d1 As Single = Me.EspaceDot / Epaisseur
            Dim ld1 As Single = Me.LongueurDot / Epaisseur
            Dim Coleur As Color = MyColor.OpacityColor(Me.Color2, Opacite)
            Dim Pen As New Pen(Coleur, Epaisseur)
            Pen.LineJoin = LineJoin.Miter
            Select Case mType
                Case TypeBordure.VoieFerre
                    Me.SetDash(Pen, ld1, d1)
                    Pen.DashCap = DashCap.Flat
                    Return Pen
                Case TypeBordure.Frontiere
                    ' Frontiere draws short cross strokes: a pen of width LongueurDot whose dashes
                    ' are Epaisseur1 long, repeating every EspaceDot+LongueurDot. Example: DWidth1
                    ' = 3, LongueurDot = 2, EspaceDot = 10 give the pattern {1.5, 4.5}, that is 3
                    ' units on and 9 off, with an offset of one unit. This needs a non-zero
                    ' LongueurDot, and it stays solid if Epaisseur1 reaches the period.
                    Pen.Width = Me.LongueurDot
                    Epaisseur = Me.GetEpaisseur1
                    d1 = Me.EspaceDot / Me.LongueurDot
                    ld1 = Me.LongueurDot / Me.LongueurDot
                    Pen.DashOffset = -ld1 / 2
                    Me.SetDash(Pen, Epaisseur / Me.LongueurDot, d1 + ld1 - Epaisseur / Me.LongueurDot)
                    Pen.DashCap = DashCap.Flat
                    Return Pen
                Case TypeBordure.Autoroute, TypeBordure.AutorouteSimpleEtPointille
                    Pen.CompoundArray = New Single() {0.0F, w2, w2 + e2, w2 + e2 + w2}
                    Return Pen
                Case TypeBordure.AutoroutePointille
                    Me.SetDash(Pen, ld1, d1)
                    Pen.CompoundArray = New Single() {0.0F, w2, w2 + e2, w2 + e2 + w2}
                    Return Pen
                Case TypeBordure.RouteDoubleAlterne
                    Me.SetDash(Pen, ld1, d1)
                    ' The first band has zero width, so only the DWidth2 strip from 1-w2 to 1 is
                    ' stroked, dashed, on the side opposite the first pen's strip.
                    Pen.CompoundArray = New Single() {0.0F, 0.0F, 1 - w2, 1}
                    Return Pen
                Case TypeBordure.RouteDoubleSimpleEtPointilleAlterne
                    Me.SetDash(Pen, ld1, d1)
                    Pen.CompoundArray = New Single() {0.0F, 0.0F, 1 - w2, 1}
                    Return Pen
                Case TypeBordure.RouteDoubleSimpleEtPointille
                    ' GetEpaisseur2 is 0 for this kind, so the pen is rebuilt at the first pen's
                    ' width and in Color1. Its dashed band then lies over the first pen's second
                    ' DWidth1 band.
                    Epaisseur = Me.GetEpaisseur1
                    w2 = Me.DWidth1 / Epaisseur
                    e2 = Me.Espace1 / Epaisseur
                    d1 = Me.EspaceDot / Epaisseur
                    ld1 = Me.LongueurDot / Epaisseur
                    Pen.Dispose()
                    Pen = New Pen(MyColor.OpacityColor(Me.Color1, Opacite), Epaisseur)
                    Me.SetDash(Pen, ld1, d1)
                    Pen.CompoundArray = New Single() {0.0F, 0.0F, 1 - w2, 1}
                    Return Pen
            End Select
            ' RouteSimple, RouteDouble, RouteSimplePointille, RouteDoublePointille and ZigZag
            ' reach this point and get Nothing.
            Pen.Dispose()

        End Function

        ''' <summary>
        ''' The pattern is applied only when both lengths are positive; otherwise the pen keeps its
        ''' previous dash settings. For example, LongueurDot 1 and EspaceDot 10 at width 5 give
        ''' {0.2, 2}, which is a 1-unit dash and a 10-unit gap.
        ''' </summary>
        Private Sub SetDash(ByRef p As Pen, ByVal LongDot As Single, ByVal EspDot As Single)
            If LongDot > 0 And EspDot > 0 Then
                p.DashStyle = DashStyle.Custom
                Dim b As Single() = New Single() {LongDot, EspDot}
                p.DashPattern = b
                p.DashCap = Pointille
                p.MiterLimit = 1
            End If
        End Sub

#End Region

#Region "Sous-programmes Pour Dessiner"
        ''' <summary>
        ''' Draws the points as straight segments. The Graphics smoothing mode is set to AntiAlias
        ''' and left that way for the caller.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF, ByVal Closed As Boolean)

            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            Dim P1 As New Drawing2D.GraphicsPath
            P1.AddLines(Pts)
            If Closed Then P1.CloseFigure()
            P1.FillMode = FillMode.Winding
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' The second pen goes first so that the first pen, often narrower or solid, is painted
            ' over it.
            If p2 IsNot Nothing Then
                g.DrawPath(p2, P1)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawPath(p, P1)
                p.Dispose()
            End If
            P1.Dispose()
        End Sub


        ''' <summary>
        ''' Same as the polyline overload, but the points are joined by a cardinal spline. The
        ''' argument runs from 0 to 100 and is scaled, so 50 becomes 0.5 and 0 gives straight
        ''' segments.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF, ByVal Tension As Integer, ByVal Closed As Boolean)
            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim P2 As Pen = Me.GetPen2
            Dim P1 As New Drawing2D.GraphicsPath
            P1.AddCurve(Pts, Tension / 100)
            If Closed Then P1.CloseFigure()
            g.SmoothingMode = SmoothingMode.AntiAlias
            If P2 IsNot Nothing Then
                g.DrawPath(P2, P1)
                P2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawPath(p, P1)
                p.Dispose()
            End If
            P1.Dispose()
        End Sub

        ''' <summary>
        ''' Each non-null path is redrawn as a polyline through its PathPoints, so the path's point
        ''' types and figure breaks are not kept.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath(), ByVal Closed As Boolean)
            If Not Me.IsBord Then Exit Sub
            For i As Integer = 0 To P.Length - 1
                If P(i) IsNot Nothing Then
                    Try
                        Draw(g, P(i).PathPoints, Closed)
                    Catch ex As Exception
                        Dim c As Integer = 0
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Single-path form of the overload above, with the same flattening and swallowing of
        ''' exceptions; a Nothing path draws nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)
            If Not Me.IsBord Then Exit Sub
            If P Is Nothing Then Exit Sub
            Try
                Draw(g, P.PathPoints, Closed)
            Catch ex As Exception
                Dim c As Integer = 0
            End Try
        End Sub

        ''' <summary>
        ''' Strokes the ellipse inscribed in R with the same two-pass order as the other Draw
        ''' methods.
        ''' </summary>
        Public Sub DrawDisque(ByVal g As Graphics, ByVal R As Rectangle)

            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            g.SmoothingMode = SmoothingMode.AntiAlias
            If p2 IsNot Nothing Then
                g.DrawEllipse(p2, R)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawEllipse(p, R)
                p.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Outline of R, second pen first.
        ''' </summary>
        Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As Rectangle)

            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            g.SmoothingMode = SmoothingMode.AntiAlias
            If p2 IsNot Nothing Then
                g.DrawRectangle(p2, R)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawRectangle(p, R)
                p.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Angle1 is the start angle and Angle2 the sweep, both in degrees, as Graphics.DrawPie
        ''' expects.
        ''' </summary>
        Public Sub DrawPie(ByVal g As Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)

            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            g.SmoothingMode = SmoothingMode.AntiAlias
            If p2 IsNot Nothing Then
                g.DrawPie(p2, R, Angle1, Angle2)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawPie(p, R, Angle1, Angle2)
                p.Dispose()
            End If

        End Sub


        ''' <summary>
        ''' Single straight segment from (x1,y1) to (x2,y2), second pen first.
        ''' </summary>
        Public Sub DrawLine(ByVal g As Graphics, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            g.SmoothingMode = SmoothingMode.AntiAlias
            If p2 IsNot Nothing Then
                g.DrawLine(p2, x1, y1, x2, y2)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawLine(p, x1, y1, x2, y2)
                p.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Arc of the ellipse in R, from StartAngle and sweeping SweepAngle degrees.
        ''' </summary>
        Public Sub DrawArc(ByVal g As Graphics, ByVal R As Rectangle, ByVal StartAngle As Single, ByVal SweepAngle As Single)

            If Not Me.IsBord Then Exit Sub
            Dim p As Pen = Me.GetPen1
            Dim p2 As Pen = Me.GetPen2
            g.SmoothingMode = SmoothingMode.AntiAlias
            If p2 IsNot Nothing Then
                g.DrawArc(p2, R, StartAngle, SweepAngle)
                p2.Dispose()
            End If
            If p IsNot Nothing Then
                g.DrawArc(p, R, StartAngle, SweepAngle)
                p.Dispose()
            End If

        End Sub

#End Region

#Region "ICloneable"

        ''' <summary>
        ''' Copies every style field; int_angle is not copied, so the clone's angle starts at 90.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim b As New MyBordReseau(mType)
            b.DWidth1 = Me.DWidth1
            b.DWidth2 = Me.DWidth2
            b.Espace1 = Me.Espace1
            b.Espace2 = Me.Espace2
            b.EspaceDot = Me.EspaceDot
            b.LongueurDot = Me.LongueurDot
            b.Pointille = Me.Pointille
            b.Color1 = Me.Color1
            b.Color2 = Me.Color2
            b.Tension = Me.Tension
            b.Opacite = Me.Opacite
            b.IsBord = Me.IsBord
            Return b
        End Function

#End Region

#Region "ISerialisable"

        ''' <summary>
        ''' Me.New() first sets the field defaults, then SetValues overwrites them from info.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' GetValues writes this instance's fields into info; it pairs with SetValues in the
        ''' constructor above.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            GetValues(Me, info)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Property-grid editor for an angle stored as Double, Single or Int32.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class AngleEditor
        Inherits UITypeEditor
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' Shows the editor as a drop-down under the grid row rather than as a modal dialog.
            Return UITypeEditorEditStyle.DropDown
        End Function
        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As [Object]) As [Object]

            ' Values of any other type are handed back unchanged.
            If (value.GetType() IsNot GetType(Double)) AndAlso (value.GetType() IsNot GetType(Single)) AndAlso (value.GetType() IsNot GetType(Int32)) Then Return value

            Dim editorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If editorService IsNot Nothing Then
                ' The drop-down control starts at the current value converted to Double, and
                ' DropDownControl blocks until it is closed.
                Dim _angleControl = New AngleControl(Convert.ToDouble(value))
                editorService.DropDownControl(_angleControl)
                ' The result is converted back to the property's own type; for Int32,
                ' Convert.ToInt32 rounds halves to even, so 44.5 becomes 44.
                If value.GetType() Is GetType(Double) Then
                    Return _angleControl.angle
                ElseIf value.GetType() Is GetType(Single) Then
                    Return Convert.ToSingle(_angleControl.angle)
                ElseIf value.GetType() Is GetType(Int32) Then
                    Return Convert.ToInt32(_angleControl.angle)
                End If
            End If
            ' Without an editor service the value is returned unchanged.
            Return value
        End Function


        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            ' Center offsets within the bounds; the Double result is rounded to even, so a width
            ' of 21 gives 10.
            Dim IntCentreX As Int32 = e.Bounds.Width / 2
            Dim IntCentreY As Int32 = e.Bounds.Height / 2

            'dessin du rond
            e.Graphics.FillRectangle(Brushes.DarkBlue, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            ' The bounds are filled dark blue, then a white disc is inset by one pixel and a
            ' 3-pixel gray dot marks the center.
            e.Graphics.FillEllipse(Brushes.White, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 3, e.Bounds.Height - 3)
            e.Graphics.FillEllipse(Brushes.SlateGray, IntCentreX + e.Bounds.X - 1, IntCentreY + e.Bounds.Y - 1, 3, 3)

            'tracé de la droite
            Dim dbleAngle As Double = Convert.ToDouble(e.Value) * Math.PI / 180
            ' Red radius from the center to the ellipse edge at the value's angle in degrees.
            ' Screen y grows downward, so 0 points right and 90 points straight down.
            e.Graphics.DrawLine(Pens.Red, _
                                CInt(IntCentreX + e.Bounds.X), _
                                CInt(IntCentreY + e.Bounds.Y), _
                                e.Bounds.X + (IntCentreX + Convert.ToInt32(Convert.ToDouble(IntCentreX) * Math.Cos(dbleAngle))), _
                                e.Bounds.Y + (IntCentreY + Convert.ToInt32(Convert.ToDouble(IntCentreY) * Math.Sin(dbleAngle))))

        End Sub
        ''' <summary>
        ''' Returning True makes the grid call PaintValue to draw the dial next to the value.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

End Namespace
