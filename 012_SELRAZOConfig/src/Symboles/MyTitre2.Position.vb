Imports System.Drawing.Drawing2D
Namespace Symboles
Partial Public Class MyTexteArc
    ''' <summary>
    ''' Draws one line of the text letter by letter along the arc Pts, centred on its length, each
    ''' letter turned to the arc's direction. Offset moves the line down across the arc.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTitre2, ByVal Ligne As String, ByVal Offset As Integer, ByVal PathRect As RectangleF, ByVal Pts() As PointF)
        If Ligne = "" OrElse Pts.Length < 2 Then Exit Sub
        Dim SdtState As GraphicsState = g.Save()
        g.TranslateTransform(T.PosTemp.X, T.PosTemp.Y)
        g.RotateTransform(T.Angle)
        Dim Largeurs(Ligne.Length - 1) As Single
        Dim Total As Double = (Ligne.Length - 1) * Espace
        For i As Integer = 0 To Ligne.Length - 1
            Largeurs(i) = g.MeasureString(Ligne.Substring(i, 1), T.F, PointF.Empty, StringFormat.GenericTypographic).Width
            Total += Largeurs(i)
        Next
        Dim StAli As New StringFormat(StringFormat.GenericTypographic)
        StAli.Alignment = StringAlignment.Center
        StAli.LineAlignment = StringAlignment.Center
        Dim Brosse As New SolidBrush(MyColor.OpacityColor(T.ForeColor, CShort(T.Opacite)))
        Dim d As Double = (mLongueurPath - Total) / 2
        For i As Integer = 0 To Ligne.Length - 1
            Dim P As AnglePosition = GetPosition(Pts, d + Largeurs(i) / 2)
            Dim Etat As GraphicsState = g.Save()
            g.TranslateTransform(P.Position.X, P.Position.Y + Offset - PathRect.Height / 2)
            g.RotateTransform(CSng(P.Angle))
            g.DrawString(Ligne.Substring(i, 1), T.F, Brosse, 0, 0, StAli)
            g.Restore(Etat)
            d += Largeurs(i) + Espace
        Next
        Brosse.Dispose()
        StAli.Dispose()
        g.Restore(SdtState)
    End Sub

    ''' <summary>
    ''' Point at distance D along the polyline and its direction in degrees; D past either end is
    ''' taken on the prolonged first or last segment.
    ''' </summary>
    Private Function GetPosition(ByVal Pts() As PointF, ByVal D As Double) As AnglePosition
        Dim i As Integer = 0
        Dim Lg As Double = Distance(Pts(0), Pts(1))
        Do While D > Lg AndAlso i < Pts.Length - 2
            D -= Lg
            i += 1
            Lg = Distance(Pts(i), Pts(i + 1))
        Loop
        Dim R As AnglePosition
        Dim k As Double = If(Lg = 0, 0, D / Lg)
        R.Position = New PointF(CSng(Pts(i).X + k * (Pts(i + 1).X - Pts(i).X)), CSng(Pts(i).Y + k * (Pts(i + 1).Y - Pts(i).Y)))
        R.Angle = Math.Atan2(Pts(i + 1).Y - Pts(i).Y, Pts(i + 1).X - Pts(i).X) * 180 / Math.PI
        Return R
    End Function
End Class

Partial Public Class MyTitre2
    ''' <summary>
    ''' Places a text of size S: PosTemp is Position, or a corner or edge middle of ParentBounds
    ''' when Automatique says so; RText is centred on PosTemp, REtiq is RText on the page.
    ''' </summary>
    Public Sub GetRectangle(ByVal S As SizeF)
        Dim P As Point = Position
        If Automatique <> TextePosition.Libre AndAlso Not ParentBounds.IsEmpty Then
            Dim Marge As Integer = 5
            Dim x As Single, y As Single
            Select Case Automatique
                Case TextePosition.GaucheHaut, TextePosition.GaucheBas
                    x = ParentBounds.Left + Marge + S.Width / 2
                Case TextePosition.DroiteHaut, TextePosition.DroiteBas
                    x = ParentBounds.Right - Marge - S.Width / 2
                Case Else
                    x = ParentBounds.Left + ParentBounds.Width / 2.0F
            End Select
            Select Case Automatique
                Case TextePosition.GaucheHaut, TextePosition.CentreHaut, TextePosition.DroiteHaut
                    y = ParentBounds.Top + Marge + S.Height / 2
                Case Else
                    y = ParentBounds.Bottom - Marge - S.Height / 2
            End Select
            P = Point.Round(New PointF(x, y))
        End If
        PosTemp = P
        RText = New RectangleF(-S.Width / 2, -S.Height / 2, S.Width, S.Height)
        REtiq = RText
        REtiq.Offset(P)
    End Sub

    ''' <summary>
    ''' Size of the expanded text measured with g, at the origin.
    ''' </summary>
    Public Function GetBounds(ByVal g As Graphics) As Rectangle
        Dim S As SizeF = g.MeasureString(GetTexte(MacroTexte), F)
        Return New Rectangle(0, 0, CInt(Math.Ceiling(S.Width)), CInt(Math.Ceiling(S.Height)))
    End Function
End Class
End Namespace
