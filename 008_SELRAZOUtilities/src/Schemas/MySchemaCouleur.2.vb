' Paints a colour scheme held in one MyPathBackground onto a Graphics surface, and loads or stores
' its properties through that background. Every Draw overload turns its target (the clip bounds, a
' rectangle or an array of paths) into a GraphicsPath and ends in Draw(g, P), which fills the path
' and then draws the background's icon on it.
Imports System.Xml.XPath
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Dessin

Namespace Schemas

   <Serializable()> Public Class MySchemaCouleur
      Implements ICloneable

      Public mBack As New MyPathBackground(False)
      Public Sub SetProprietesToVars(ByRef Vars As SELRAZO.Parseur.MyVariables)
         mBack.SetProprietesToVars(Vars)
      End Sub
      Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As SELRAZO.Parseur.MyVariables)
         mBack.GetProprietesFromLigneTable(St, Vars)
      End Sub

      Public Sub Draw(ByVal g As Graphics)
         Dim Rec As RectangleF = g.ClipBounds
         Dim P As New Drawing2D.GraphicsPath()
         P.AddRectangle(Rec)
         Draw(g, P)
         P.Dispose()
      End Sub
      Public Sub Draw(ByVal g As Graphics, ByVal R As RectangleF)
         Dim P As New Drawing2D.GraphicsPath()
         P.AddRectangle(R)
         Draw(g, P)
         P.Dispose()
      End Sub
      ''' <summary>
      ''' Paths with no points are skipped, so empty entries in the array draw nothing.
      ''' </summary>
      Public Sub Draw(ByVal g As Graphics, ByVal P() As Drawing2D.GraphicsPath)
         For i As Integer = 0 To P.Length - 1
            If P(i).PointCount > 0 Then
               Draw(g, P(i))
            End If
         Next
      End Sub

      Public Sub Draw(ByVal g As Graphics, ByVal P As Drawing2D.GraphicsPath)
         Dim Rec As RectangleF = P.GetBounds()
         mBack.Draw(g, P, True)
         ' The icon is centred on the path's bounds: for bounds X=10, Width=50, Y=0, Height=20 it
         ' is drawn at (35, 10).
         mBack.Back.mIcone.Draw(g, CInt(Rec.X + Rec.Width / 2), CInt(Rec.Y + Rec.Height / 2), mBack)
      End Sub

      Public Function Clone() As Object Implements System.ICloneable.Clone
         Dim C As New MySchemaCouleur
         ' Only the background is cloned, since it holds all of this scheme's state.
         C.mBack = CType(mBack.Clone(), MyPathBackground)
         Return C
      End Function
   End Class
End Namespace
