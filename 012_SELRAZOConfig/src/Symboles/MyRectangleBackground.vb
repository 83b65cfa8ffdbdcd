' Paints a rectangular background made of an interior fill (MyBackInterieur) and a border
' (MyBordSymbole). Draw fills first, then draws the border on top when IsAfficheBord is set. The
' fill goes through a rounded path when the border is rounded, and straight into the rectangle
' otherwise. The nested interior class picks a solid brush or a linear gradient from BackDegrade,
' applying Opacite to both colours. Both classes can copy their settings from another instance or
' from a MyBackground, and they clone by cloning their parts.
Imports System.Drawing.Drawing2D
Namespace Symboles
Public Class MyRectangleBackground
    Implements ICloneable
    Public Bord As New MyBordSymbole(MyBordSymbole.TypeBordure.Rectangle)
    Public IsAfficheBord As Boolean = True
    Public Back As New MyBackInterieur

    ''' <summary>
    ''' The fill comes before the border so the border stays visible. For rounded borders, the fill
    ''' is shaped by GetRoundedRectPath using the border's own Rayon.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal R As Rectangle)
        If Me.Bord.IsArrondi Then
            Using P As GraphicsPath = Me.Bord.GetRoundedRectPath(R, Me.Bord.Rayon)
                Me.Back.Draw(g, P)
            End Using
        Else
            Me.Back.Draw(g, R)
        End If
        If Me.IsAfficheBord Then Me.Bord.Draw(g, R)
    End Sub
    ''' <summary>
    ''' Replaces Bord and Back with clones of B's objects. The overload below instead copies values
    ''' into the existing objects.
    ''' </summary>
    Public Sub GetProprietesFromBack(ByVal B As MyRectangleBackground)
        Me.IsAfficheBord = B.IsAfficheBord
        Me.Bord = CType(B.Bord.Clone, MyBordSymbole)
        Me.Back = CType(B.Back.Clone, MyBackInterieur)
    End Sub
    Friend Sub GetProprietesFromBack(ByVal B As MyBackground)
        ' IsAfficheBord follows the source border's IsBord flag.
        Me.IsAfficheBord = B.Bord.IsBord
        Me.Bord.GetProprietesFromBord(B.Bord)
        Me.Back.GetProprietesFromBackground(B.Back)
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Temp As New MyRectangleBackground
        Temp.Bord = CType(Me.Bord.Clone, MyBordSymbole)
        Temp.IsAfficheBord = Me.IsAfficheBord
        Temp.Back = CType(Me.Back.Clone, MyBackInterieur)
        Return Temp
    End Function
    Public Class MyBackInterieur
        Implements ICloneable
        ''' <summary>
        ''' Col1 is the only colour used by a solid fill and the start colour of every gradient;
        ''' Col2 is the end colour.
        ''' </summary>
        Public Col1 As Color = Color.White
        Public Col2 As Color = Color.Gray
        Public BackDegrade As MyBackground.MyInterieur.TypeDegrade = MyBackground.MyInterieur.TypeDegrade.Radial
        ''' <summary>
        ''' Sigma is the focus and Vitesse the scale passed to SetSigmaBellShape for the centred
        ''' gradients. GDI+ reads both on a 0 to 1 range.
        ''' </summary>
        Public BackDegradeSigma As Single = 0.5F
        Public BackDegradeVitesse As Single = 0.5F

        Public IsBack As Boolean = True
        ''' <summary>
        ''' Applied to both colours through MyColor.OpacityColor before any brush is made.
        ''' </summary>
        Public Opacite As Integer = 100

        Public Sub Draw(ByVal g As Graphics, ByVal R As Rectangle)
            If Me.IsBack Then
                Me.DrawBackGround(g, R)
            End If
        End Sub
        Public Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath)
            If Me.IsBack Then
                Me.DrawBackGround(g, P)
            End If
        End Sub

        ''' <summary>
        ''' Returns before any brush is created when the rectangle has no area, because a
        ''' LinearGradientBrush cannot be built from a zero-width or zero-height rectangle.
        ''' </summary>
        Public Sub DrawBackGround(ByVal g As Graphics, ByVal R As Rectangle)
            Dim Col1 As Color = MyColor.OpacityColor(Me.Col1, Me.Opacite)
            Dim Col2 As Color = MyColor.OpacityColor(Me.Col2, Me.Opacite)
            If R.Width <= 0 Or R.Height <= 0 Then Exit Sub
            If Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Aucun Then
                Dim sB As New SolidBrush(Col1)
                g.FillRectangle(sB, R)
                sB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Horizontal Then
                ' Horizontal runs from Col1 at the left edge to Col2 at the right; the Vertical
                ' branch runs from top to bottom.
                Dim LGB As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
                g.FillRectangle(LGB, R)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Vertical Then
                Dim LGB As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
                g.FillRectangle(LGB, R)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.CentreHorizontal Then
                Dim LGB As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Horizontal)
                LGB.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                g.FillRectangle(LGB, R)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.CentreVertical Then
                Dim LGB As New LinearGradientBrush(R, Col1, Col2, LinearGradientMode.Vertical)
                LGB.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                g.FillRectangle(LGB, R)
                LGB.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Offers the same choices as the rectangle overload, but the fill follows the path
        ''' outline. Gradients span the path's bounding box, so they stretch across the whole
        ''' rounded shape.
        ''' </summary>
        Public Sub DrawBackGround(ByVal g As Graphics, ByVal P As GraphicsPath)
            Dim Col1 As Color = MyColor.OpacityColor(Me.Col1, Me.Opacite)
            Dim Col2 As Color = MyColor.OpacityColor(Me.Col2, Me.Opacite)

            If Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Aucun Then
                Dim sB As New SolidBrush(Col1)
                g.FillPath(sB, P)
                sB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Horizontal Then
                Dim LGB As New LinearGradientBrush(P.GetBounds(), Col1, Col2, LinearGradientMode.Horizontal)
                g.FillPath(LGB, P)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Vertical Then
                Dim LGB As New LinearGradientBrush(P.GetBounds(), Col1, Col2, LinearGradientMode.Vertical)
                g.FillPath(LGB, P)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.CentreHorizontal Then
                Dim LGB As New LinearGradientBrush(P.GetBounds(), Col1, Col2, LinearGradientMode.Horizontal)
                LGB.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                g.FillPath(LGB, P)
                LGB.Dispose()
            ElseIf Me.BackDegrade = MyBackground.MyInterieur.TypeDegrade.CentreVertical Then
                Dim LGB As New LinearGradientBrush(P.GetBounds(), Col1, Col2, LinearGradientMode.Vertical)
                LGB.SetSigmaBellShape(Me.BackDegradeSigma, Me.BackDegradeVitesse)
                g.FillPath(LGB, P)
                LGB.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Copies every interior setting field by field. The overload below reads the same fields
        ''' from a MyBackground.MyInterieur.
        ''' </summary>
        Friend Sub GetProprietesFromBackground(ByVal B As MyRectangleBackground.MyBackInterieur)
            Me.IsBack = B.IsBack
            Me.BackDegradeVitesse = B.BackDegradeVitesse
            Me.BackDegradeSigma = B.BackDegradeSigma
            Me.BackDegrade = B.BackDegrade
            Me.Col1 = B.Col1
            Me.Col2 = B.Col2
            Me.Opacite = B.Opacite
        End Sub
        Friend Sub GetProprietesFromBackground(ByVal B As MyBackground.MyInterieur)
            Me.IsBack = B.IsBack
            Me.BackDegradeVitesse = B.BackDegradeVitesse
            Me.BackDegradeSigma = B.BackDegradeSigma
            Me.BackDegrade = B.BackDegrade
            Me.Col1 = B.Col1
            Me.Col2 = B.Col2
            Me.Opacite = B.Opacite
        End Sub

        ''' <summary>
        ''' All fields are value types (colours, enum, Single, Boolean, Integer), so this field-wise
        ''' copy shares nothing with the source.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As New MyRectangleBackground.MyBackInterieur
            Temp.IsBack = Me.IsBack
            Temp.BackDegradeVitesse = Me.BackDegradeVitesse
            Temp.BackDegradeSigma = Me.BackDegradeSigma
            Temp.BackDegrade = Me.BackDegrade
            Temp.Col1 = Me.Col1
            Temp.Col2 = Me.Col2
            Temp.Opacite = Me.Opacite
            Return Temp
        End Function
    End Class
End Class
End Namespace
