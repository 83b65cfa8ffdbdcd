' Paints a symbol's background. MyBackground pairs an interior fill, MyInterieur, with a border,
' MyBordReseau, and draws the fill before the border so the border lands on top. MyInterieur turns
' its settings into a brush, choosing a gradient, then a hatch, then a solid colour, and each draw
' method builds a brush for the shape's bounds and disposes it after use. Both classes write a
' COUCHEMSH text description, compare field by field in Egale, copy through Clone, and pass
' serialization to MySerialiseur.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Config.Serialisation
Imports Microsoft.VisualBasic

Namespace Symboles
<Serializable()> _
Public Class MyBackground
  Implements System.ICloneable, System.Runtime.Serialization.ISerializable

  Public Bord As MyBordReseau
  Public Back As MyInterieur

  ''' <summary>
  ''' Creates both parts so a fresh instance can draw and describe itself at once.
  ''' </summary>
  Public Sub New()
    Bord = New MyBordReseau
    Back = New MyInterieur
  End Sub

  ''' <summary>
  ''' Closed reaches only the border; the interior fills every path regardless.
  ''' </summary>
  Public Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean)
    Back.Draw(g, P)
    Bord.Draw(g, P, Closed)
  End Sub

  Public Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)
    Back.Draw(g, P)
    Bord.Draw(g, P, Closed)
  End Sub
  ''' <summary>
  ''' Retourne la syntaxe COUCHEMSH permettant de décrire l'objet.
  ''' </summary>
  Public Overloads Function GetSyntaxeCOUCHEMSH(ByVal PrefixeBord As String) As String
    ' The interior text starts with a space, and the border text follows with PrefixeBord.
    GetSyntaxeCOUCHEMSH = ""
    GetSyntaxeCOUCHEMSH += Back.GetSyntaxeCOUCHEMSH
    GetSyntaxeCOUCHEMSH += Bord.GetSyntaxeCOUCHEMSH(PrefixeBord)
  End Function

  ''' <summary>
  ''' Takes clones rather than B's own part objects, so the two backgrounds never share a part.
  ''' </summary>
  Friend Overloads Sub GetProprietesFromBackground(ByVal B As MyBackground)
    Bord = CType(B.Bord.Clone, MyBordReseau)
    Back = CType(B.Back.Clone, MyInterieur)
  End Sub

  Public Overloads Function Egale(ByVal Ob As MyBackground) As Boolean
    Dim O As MyBackground = CType(Ob, MyBackground)
    If Not Back.Egale(O.Back) Then Return False
    If Not Bord.Egale(O.Bord) Then Return False
    Return True
  End Function

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim O As New MyBackground
    O.Bord = CType(Bord.Clone, MyBordReseau)
    O.Back = CType(Back.Clone, MyInterieur)
    Return O
  End Function

  ''' <summary>
  ''' Builds default parts first, then MySerialiseur.SetValues applies the stored data from info.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    Me.New()
    MySerialiseur.SetValues(Me, info)
  End Sub

  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    MySerialiseur.GetValues(Me, info)
  End Sub


  <Serializable()> _
  Partial Public Class MyInterieur
    Implements System.ICloneable, System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' When False, every draw method of this class does nothing and the description reads IsVide.
    ''' </summary>
    Public IsBack As Boolean
    ''' <summary>
    ''' BackDegradeVitesse is the scale and BackDegradeSigma the focus passed to SetSigmaBellShape
    ''' for the Centre gradients, and GDI+ accepts only values from 0 to 1.
    ''' </summary>
    Public BackDegradeVitesse As Single
    Public BackDegradeSigma As Single
    Public BackDegrade As TypeDegrade
    ''' <summary>
    ''' Col1 is the solid colour, the gradient start or centre, and the hatch foreground. Col2 is
    ''' the gradient end or surround, and the hatch background.
    ''' </summary>
    Public Col1 As Color
    Public Col2 As Color
    Public Opacite As Integer
    ''' <summary>
    ''' When both flags are set, GetBrush picks the gradient.
    ''' </summary>
    Public IsDegrade As Boolean
    Public IsHachure As Boolean
    Public TypeHachure As HatchStyle
    ''' <summary>
    ''' The radial centre, in percent of the brush rectangle; (50, 50) is its middle.
    ''' </summary>
    Public Centre As Point

    Public Enum TypeDegrade As Integer
      Horizontal = 0
      Vertical = 1
      Aucun = 3
      CentreVertical = 4
      CentreHorizontal = 5
      Radial = 6
    End Enum

    ''' <summary>
    ''' Retourne la syntaxe COUCHEMSH permettant de décrire l'objet.
    ''' </summary>
    Public Overloads Function GetSyntaxeCOUCHEMSH() As String
      ' Names come from MyColor.GetNearestNamedColor. Centre, sigma and scale are not written.
      GetSyntaxeCOUCHEMSH = " "
      If IsBack Then
        ' Color.Equals also compares whether the colour is named, so only the named Transparent
        ' value takes this branch.
        If Col1.Equals(Color.Transparent) Then
          GetSyntaxeCOUCHEMSH += "COLOR1 = Transparent "
        Else
          GetSyntaxeCOUCHEMSH += "COLOR1 = " & MyColor.GetNearestNamedColor(Col1).Name & " "
        End If
        If Col2.Equals(Color.Transparent) Then
          GetSyntaxeCOUCHEMSH += "COLOR2 = Transparent "
        Else
          GetSyntaxeCOUCHEMSH += "COLOR2 = " & MyColor.GetNearestNamedColor(Col2).Name & " "
        End If

        GetSyntaxeCOUCHEMSH += "OPACITE = " & Opacite.ToString & " "

        If IsDegrade Then
          GetSyntaxeCOUCHEMSH += "IsDegrade "
          GetSyntaxeCOUCHEMSH += "DEGRADE = " & BackDegrade.ToString & " "
        End If

        If IsHachure Then
          GetSyntaxeCOUCHEMSH += "IsHachure "
          GetSyntaxeCOUCHEMSH += "STYLEHACHURE = " & TypeHachure.ToString & " "
        End If

      Else
        GetSyntaxeCOUCHEMSH += "IsVide"
      End If
    End Function

    Friend Overloads Sub GetProprietesFromBackground(ByVal B As MyInterieur)
      IsBack = B.IsBack
      BackDegradeVitesse = B.BackDegradeVitesse
      BackDegradeSigma = B.BackDegradeSigma
      BackDegrade = B.BackDegrade
      Col1 = B.Col1
      Col2 = B.Col2
      Opacite = B.Opacite
      IsDegrade = B.IsDegrade
      IsHachure = B.IsHachure
      TypeHachure = B.TypeHachure
      Centre = B.Centre
    End Sub

    Friend Overloads Function Egale(ByVal Ob As MyBackground.MyInterieur) As Boolean
      ' Nothing fails the TypeOf test, so comparing with Nothing returns False.
      If TypeOf Ob Is MyBackground.MyInterieur Then
        Dim O As MyBackground.MyInterieur = CType(Ob, MyBackground.MyInterieur)

        If IsBack <> O.IsBack Then Return False
        If BackDegradeVitesse <> O.BackDegradeVitesse Then Return False
        If BackDegradeSigma <> O.BackDegradeSigma Then Return False
        If Not BackDegrade = O.BackDegrade Then Return False
        If Not Col1.Equals(O.Col1) Then Return False
        If Not Col2.Equals(O.Col2) Then Return False
        If Not Opacite = O.Opacite Then Return False
        If IsDegrade <> O.IsDegrade Then Return False
        If IsHachure <> O.IsHachure Then Return False
        If TypeHachure <> O.TypeHachure Then Return False
        If Not Centre.Equals(O.Centre) Then Return False

        Return True
      Else
        Return False
      End If
    End Function



    Public Overloads Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath)
      For K As Integer = 0 To P.Length - 1
        If P(K) IsNot Nothing Then Draw(g, P(K))
      Next
    End Sub

    Public Overloads Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath)
      If IsBack AndAlso P IsNot Nothing Then
        Dim R As RectangleF = P.GetBounds
        ' A zero-height or zero-width path, such as a horizontal line, draws nothing.
        If R.Width = 0 Or R.Height = 0 Then Exit Sub
        Dim C As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
        ' The one-pixel outline uses the fill brush, so the fill grows by half a pixel around the
        ' edge.
        Dim OColor As New Pen(C, 1)
        Dim Brush As Brush = GetBrush(R)
        OColor.Brush = Brush
        g.DrawPath(OColor, P)
        g.FillPath(Brush, P)
        Brush.Dispose() : OColor.Dispose()
      End If
    End Sub

    Public Overloads Sub Draw(ByVal g As Graphics, ByVal R As Region)
      If IsBack AndAlso R IsNot Nothing Then
        Dim Re As RectangleF = R.GetBounds(g)
        If Re.Width = 0 Or Re.Height = 0 Then Exit Sub
        Dim C As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
        Dim OColor As New Pen(C, 1)
        Dim Brush As Brush = GetBrush(Re)
        OColor.Brush = Brush

        ' For a region, only the fill is painted and no outline is drawn.
        g.FillRegion(Brush, R)
        Brush.Dispose() : OColor.Dispose()
      End If
    End Sub

    Public Function GetBrush(ByVal R As RectangleF) As Brush
      Return GetBrush(Rectangle.Round(R))
    End Function

    Public Function GetBrush(ByVal R As Rectangle) As Brush
      ' The brush order is gradient, then hatch, then solid.
      If IsDegrade Then Return GetLinearGradientBrush(R)
      If IsHachure Then Return GetHatchBrush()
      Return GetSolidBrush()
    End Function

    Public Function GetSolidBrush() As Brush
      Dim C1 As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
      Return New SolidBrush(C1)
    End Function


    Public Function GetLinearGradientBrush(ByVal R As RectangleF) As Brush
      Return GetLinearGradientBrush(Rectangle.Round(R))
    End Function

    Public Function GetLinearGradientBrush(ByVal R As Rectangle) As Brush
      Dim C1 As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
      Dim C2 As Color = MyColor.OpacityColor(Col2, CShort(Opacite))
      ' LinearGradientBrush refuses an empty rectangle, so a zero-size area gets a solid Col1
      ' brush instead.
      If R.Width = 0 Or R.Height = 0 Then
        Return New SolidBrush(C1)
      End If

      ' A BackDegrade value outside the listed members matches no case, so the function returns
      ' Nothing.
      Select Case BackDegrade
        Case TypeDegrade.Aucun
          Dim OLinearGradientBrush As New SolidBrush(C1)
          Return OLinearGradientBrush
        Case TypeDegrade.Horizontal
          Dim OLinearGradientBrush As New LinearGradientBrush(R, C1, C2, LinearGradientMode.Horizontal)
          Return OLinearGradientBrush
        Case TypeDegrade.Vertical
          Dim OLinearGradientBrush As New LinearGradientBrush(R, C1, C2, LinearGradientMode.Vertical)
          Return OLinearGradientBrush
        Case TypeDegrade.CentreHorizontal
          Dim OLinearGradientBrush As New LinearGradientBrush(R, C1, C2, LinearGradientMode.Horizontal)
          ' Col2 peaks at the BackDegradeSigma fraction across the rectangle and fades to Col1 on
          ' both sides, and BackDegradeVitesse sets its strength there.
          OLinearGradientBrush.SetSigmaBellShape(BackDegradeSigma, BackDegradeVitesse)
          Return OLinearGradientBrush
        Case TypeDegrade.CentreVertical
          Dim OLinearGradientBrush As New LinearGradientBrush(R, C1, C2, LinearGradientMode.Vertical)
          OLinearGradientBrush.SetSigmaBellShape(BackDegradeSigma, BackDegradeVitesse)
          Return OLinearGradientBrush
        Case TypeDegrade.Radial
          Dim OGraph As New GraphicsPath()
          ' The circle passes through the rectangle's corners, so with Clamp the whole rectangle
          ' lies inside the painted path.
          OGraph.AddEllipse(GetRectangleEllipse(R))
          Dim OPathGradientBrush As New PathGradientBrush(OGraph)
          OGraph.Dispose()
          OPathGradientBrush.CenterColor = C1
          OPathGradientBrush.SurroundColors = New Color() {C2}
          OPathGradientBrush.WrapMode = WrapMode.Clamp
          ' With R = (10, 20, 200, 100) and Centre (50, 50), the centre point is (110, 70).
          OPathGradientBrush.CenterPoint = New PointF(CSng(R.X + Centre.X * R.Width / 100), CSng(R.Y + Centre.Y * R.Height / 100))
          Return OPathGradientBrush

      End Select
    End Function

    Public Function GetRectangleEllipse(ByVal R As Rectangle) As RectangleF
      ' The radius reaches the top-left corner: (0, 0, 200, 100) gives centre (100, 50), radius
      ' about 111.8, and a box of about (-11.8, -61.8, 223.6, 223.6).
      Dim C As New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
      Dim Rayon As Double = Math.Sqrt((R.X - C.X) ^ 2 + (R.Y - C.Y) ^ 2)
      Dim Re As New RectangleF(CSng(C.X - Rayon), CSng(C.Y - Rayon), CSng(2 * Rayon), CSng(2 * Rayon))
      Return Re
    End Function

    Public Function GetHatchBrush() As Brush
      Dim C1 As Color = MyColor.OpacityColor(Col1, CShort(Opacite))
      Dim C2 As Color = MyColor.OpacityColor(Col2, CShort(Opacite))
      Return New HatchBrush(TypeHachure, C1, C2)
    End Function

    ''' <summary>
    ''' This method and the shape methods below draw nothing for a zero-size rectangle, and size the
    ''' brush to the rectangle so gradients span the shape.
    ''' </summary>
    Public Sub DrawDisque(ByVal g As Graphics, ByVal R As Rectangle)
      If IsBack Then
        If R.Width = 0 Or R.Height = 0 Then Exit Sub
        Dim Brush As Brush = GetBrush(R)
        g.FillEllipse(Brush, R)
        Brush.Dispose()
      End If
    End Sub

    Public Sub DrawRectangle(ByVal g As Graphics, ByVal R As Rectangle)
      If IsBack Then
        If R.Width = 0 Or R.Height = 0 Then Exit Sub
        Dim Brush As Brush = GetBrush(R)
        g.FillRectangle(Brush, R)
        Brush.Dispose()
      End If
    End Sub

    Public Sub DrawArc(ByVal g As Graphics, ByVal R As Rectangle, ByVal StartAngle As Single, ByVal SweepAngle As Single)
      If IsBack Then
        If R.Width = 0 Or R.Height = 0 Then Exit Sub
        Dim Brush As Brush = GetBrush(R)
        Dim OP As New GraphicsPath
        ' FillPath closes the arc with a straight chord, which paints a circle segment rather than
        ' DrawPie's wedge.
        OP.AddArc(R, StartAngle, SweepAngle)
        g.FillPath(Brush, OP)
        OP.Dispose()
        Brush.Dispose()
      End If
    End Sub

    Public Sub DrawPie(ByVal g As Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
      If IsBack Then
        If R.Width = 0 Or R.Height = 0 Then Exit Sub
        Dim Brush As Brush = GetBrush(R)
        ' Angle1 is the start angle and Angle2 the sweep, both in degrees clockwise from the x
        ' axis.
        g.FillPie(Brush, R, Angle1, Angle2)
        Brush.Dispose()
      End If
    End Sub

    Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal AAC As AdjustableArrowCap)
      If IsBack Then
        If Epaisseur = 0 Then Exit Sub
        Dim OGraphics As New GraphicsPath
        OGraphics.AddCurve(oP, 0.5F)
        Dim R As RectangleF = OGraphics.GetBounds
        ' Grows the bounds by Epaisseur on each side, then shifts them up and left by half of it,
        ' so (10, 10, 100, 50) with 4 becomes (4, 4, 108, 58) and the gradient covers the stroke.
        R.Inflate(Epaisseur, Epaisseur)
        R.Offset(CSng(-Epaisseur / 2), CSng(-Epaisseur / 2))
        Dim Brush As Brush = GetBrush(R)
        Dim OPen As New Pen(Brush, Epaisseur)
        OPen.CustomEndCap = AAC
        g.DrawPath(OPen, OGraphics)
        OGraphics.Dispose()
        Brush.Dispose()
        OPen.Dispose()
      End If
    End Sub

    ''' <summary>
    ''' Tension is given in hundredths, so 50 gives the 0.5 that the other overload uses.
    ''' </summary>
    Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal Tension As Integer, ByVal AAC As AdjustableArrowCap)
      If IsBack Then
        If Epaisseur = 0 Then Exit Sub
        Dim OGraphics As New GraphicsPath
        OGraphics.AddCurve(oP, CSng(Tension / 100))
        Dim R As RectangleF = OGraphics.GetBounds
        R.Inflate(Epaisseur, Epaisseur)
        R.Offset(CSng(-Epaisseur / 2), CSng(-Epaisseur / 2))
        Dim Brush As Brush = GetBrush(R)
        Dim OPen As New Pen(Brush, Epaisseur)
        OPen.CustomEndCap = AAC
        g.DrawPath(OPen, OGraphics)
        OGraphics.Dispose()
        Brush.Dispose()
        OPen.Dispose()
      End If
    End Sub


    ''' <summary>
    ''' Each field is a value type, so the copy shares nothing with this instance.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
      Dim O As New MyInterieur
      O.IsBack = IsBack
      O.BackDegradeVitesse = BackDegradeVitesse
      O.BackDegradeSigma = BackDegradeSigma
      O.BackDegrade = BackDegrade
      O.Col1 = Col1
      O.Col2 = Col2
      O.Opacite = Opacite
      O.IsDegrade = IsDegrade
      O.IsHachure = IsHachure
      O.TypeHachure = TypeHachure
      O.Centre = Centre
      Return O
    End Function

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      Me.New()
      MySerialiseur.SetValues(Me, info)
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
      MySerialiseur.GetValues(Me, info)
    End Sub

  End Class

End Class
End Namespace
