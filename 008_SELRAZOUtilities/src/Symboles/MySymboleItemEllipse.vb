' Draws an ellipse symbol in the bounding box of its stored points, painting the interior first
' and the border on top, optionally rotated about that box's centre. The mapped Draw overloads
' scale the points from a source rectangle into a destination one before drawing. The last
' overload works in stored coordinates and clones the points before shifting them. Rotation moves
' the Graphics origin to the box centre and turns it, re-expresses the points relative to that
' centre, and restores the saved Graphics state afterwards.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Geometrie
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Formats.MIS
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Serialisation

Namespace Symboles
    <Serializable()> _
    Public Class MySymboleItemEllipse : Inherits MySymboleItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeItem As MyMIS.ShapesEnum
            Get
                Return MyMIS.ShapesEnum.Ellipse
            End Get
        End Property

        Public Overloads Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As Drawing2D.SmoothingMode)
            ' Two points are enough because only their bounding box is drawn into.
            If Points.mOp.Count > 1 Then
                Dim Pts As New MyTriPointArray
                Dim GS As Drawing2D.GraphicsState
                For j As Integer = 0 To Points.mOp.Count - 1
                    Pts.Add(New MyTriPoint(R.X + (Points.mOp(j).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(j).Y - RF.Y) * R.Height / RF.Height))
                Next
                g.SmoothingMode = S
                ' Rotation is in degrees, as GDI+ RotateTransform expects; zero skips the
                ' transform and draws straight into the mapped bounds.
                If Rotation <> 0 Then
                    ' Saving the state lets Restore undo the translate and rotate, so later
                    ' drawing on g is not turned.
                    GS = g.Save
                    g.TranslateTransform(Pts.Bounds.Centre.X, Pts.Bounds.Centre.Y)
                    g.RotateTransform(Rotation)
                    For k As Integer = 0 To Points.mOp.Count - 1
                        ' Re-expresses each point relative to the box centre, which is now the
                        ' origin: with centre (20,15), points (10,10) and (30,20) become (-10,-5)
                        ' and (10,5), so the recomputed box is centred on the rotation pivot.
                        Pts(k).X -= Pts.Bounds.Centre.X
                        Pts(k).Y -= Pts.Bounds.Centre.Y
                    Next
                    Pts.CalculBounds()
                    ' The interior is painted before the border so the outline stays visible over
                    ' the fill.
                    Back.Interieur.DrawDisque(g, Pts.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Pts.Bounds.ToRectangle)
                    g.Restore(GS)
                Else
                    Back.Interieur.DrawDisque(g, Pts.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Pts.Bounds.ToRectangle)
                End If
            End If
        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
            If Points.mOp.Count > 1 Then
                Dim Pts As New MyTriPointArray
                Dim GS As Drawing2D.GraphicsState
                For j As Integer = 0 To Points.mOp.Count - 1
                    Pts.Add(New MyTriPoint(R.X + (Points.mOp(j).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(j).Y - RF.Y) * R.Height / RF.Height))
                Next
                ' Same as the first overload, but always anti-aliased.
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                If Rotation <> 0 Then
                    GS = g.Save
                    g.TranslateTransform(Pts.Bounds.Centre.X, Pts.Bounds.Centre.Y)
                    g.RotateTransform(Rotation)
                    For k As Integer = 0 To Points.mOp.Count - 1
                        Pts(k).X -= Pts.Bounds.Centre.X
                        Pts(k).Y -= Pts.Bounds.Centre.Y
                    Next
                    Pts.CalculBounds()
                    Back.Interieur.DrawDisque(g, Pts.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Pts.Bounds.ToRectangle)
                    g.Restore(GS)
                Else
                    Back.Interieur.DrawDisque(g, Pts.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Pts.Bounds.ToRectangle)
                End If
            End If
        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As Graphics)
            If Points.mOp.Count > 1 Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                If Rotation <> 0 Then
                    Dim GS As Drawing2D.GraphicsState
                    Dim Pts As New MyTriPointArray
                    For j As Integer = 0 To Points.mOp.Count - 1
                        ' Clones the stored points so the centring below does not alter the item's
                        ' own geometry.
                        Pts.Add(Points.mOp(j).Clone)
                    Next
                    GS = g.Save
                    g.TranslateTransform(Pts.Bounds.Centre.X, Pts.Bounds.Centre.Y)
                    g.RotateTransform(Rotation)
                    For k As Integer = 0 To Points.mOp.Count - 1
                        Pts(k).X -= Pts.Bounds.Centre.X
                        Pts(k).Y -= Pts.Bounds.Centre.Y
                    Next
                    Pts.CalculBounds()
                    Back.Interieur.DrawDisque(g, Pts.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Pts.Bounds.ToRectangle)
                    g.Restore(GS)
                Else
                    ' Without rotation the stored bounds are used directly, so no copy is needed.
                    Back.Interieur.DrawDisque(g, Points.mOp.Bounds.ToRectangle)
                    Back.Bord.DrawDisque(g, Points.mOp.Bounds.ToRectangle)
                End If
            End If
        End Sub

        Public Overrides Function SetProprietes() As Boolean
            ' The ellipse edits its whole background rather than only the border; the result is
            ' True only when that edit returns True.
            If Back.SetBackgroundSimple() Then
                Return True
            End If
            Return False
        End Function

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Restores the base fields, then this type's listed fields, skipping any that fail to
            ' read.
            MyBase.New(info, context)
            Dim L As ArrayList
            Dim t As Type = Me.GetType
            L = MySerialiseur.GetMembres(t)
            Dim FIc As Reflection.FieldInfo
            For Each FIc In L
                Try
                    FIc.SetValue(Me, info.GetValue(FIc.Name, FIc.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim L As ArrayList
            Dim t As Type = Me.GetType
            L = MySerialiseur.GetMembres(t)
            Dim FIc As Reflection.FieldInfo
            For Each FIc In L
                info.AddValue(FIc.Name, FIc.GetValue(Me))
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim Item As New MySymboleItemEllipse
            Item.Back = CType(Back.Clone, MyBackground)
            ' Back and Points are cloned so the copy is independent of this item; Index and
            ' Rotation are copied by value.
            Item.Points = CType(Points.Clone, MyPoint)
            Item.Index = Index
            Item.Rotation = Rotation
            Return Item
        End Function

    End Class
End Namespace
