' Draws an arc symbol from the first three stored points, using the border of its background. The
' two mapped Draw overloads first scale the points from a source rectangle into a destination one.
' The first uses the caller's smoothing mode and the second forces anti-aliasing, while the last
' draws the stored points as they are. Serialization writes and reads this class's fields after
' the base class's.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Geometrie
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Formats.MIS
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Serialisation

Namespace Symboles
    <Serializable()> _
    Public Class MySymboleItemArc : Inherits MySymboleItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeItem As MyMIS.ShapesEnum
            Get
                Return MyMIS.ShapesEnum.Arc
            End Get
        End Property

        Public Overloads Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As Drawing2D.SmoothingMode)
            ' Three points are needed to define the arc; any points after the third are mapped but
            ' not used.
            If Points.mOp.Count > 2 Then
                Dim A As MyArc
                Dim Pts As New MyTriPointArray
                For j As Integer = 0 To Points.mOp.Count - 1
                    ' Maps each point from RF to R by offset and per-axis scale: with RF =
                    ' (0,0,100,100) and R = (10,20,200,50), the point (50,50) becomes (10 + 50*2,
                    ' 20 + 50*0.5) = (110, 45).
                    Pts.Add(New MyTriPoint(R.X + (Points.mOp(j).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(j).Y - RF.Y) * R.Height / RF.Height))
                Next
                g.SmoothingMode = S
                A = New MyArc(Pts(0).ToPointF, Pts(1).ToPointF, Pts(2).ToPointF)
                ' The arc is drawn in the rectangle computed by MyArc, rounded to whole pixels,
                ' with the start and sweep angles it derived from the three points.
                Back.Bord.DrawArc(g, Rectangle.Round(A.rectCercle), A.startAngle, A.sweepAngle)
            End If
        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
            If Points.mOp.Count > 2 Then
                Dim A As MyArc
                Dim Pts As New MyTriPointArray
                For j As Integer = 0 To Points.mOp.Count - 1
                    Pts.Add(New MyTriPoint(R.X + (Points.mOp(j).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(j).Y - RF.Y) * R.Height / RF.Height))
                Next
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                A = New MyArc(Pts(0).ToPointF, Pts(1).ToPointF, Pts(2).ToPointF)
                Back.Bord.DrawArc(g, Rectangle.Round(A.rectCercle), A.startAngle, A.sweepAngle)
            End If
        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As Graphics)
            If Points.mOp.Count > 2 Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Dim A As New MyArc(Points.mOp(0).ToPointF, Points.mOp(1).ToPointF, Points.mOp(2).ToPointF)
                Back.Bord.DrawArc(g, Rectangle.Round(A.rectCercle), A.startAngle, A.sweepAngle)
            End If
        End Sub

        Public Overrides Function SetProprietes() As Boolean
            If Back.Bord.SetBordureSimple() Then
                Return True
            End If
            Return False
        End Function

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base constructor restores the base-type fields first; this loop then restores
            ' the fields listed for this type, and any entry that fails to read is skipped,
            ' leaving that field at its default.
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
            Dim Item As New MySymboleItemArc
            ' Back and Points are cloned so the copy can be edited without touching this item;
            ' Index and Rotation are copied, while ID, Groupe and Tension keep their defaults.
            Item.Back = CType(Back.Clone, MyBackground)
            Item.Points = CType(Points.Clone, MyPoint)
            Item.Index = Index
            Item.Rotation = Rotation
            Return Item
        End Function

    End Class
End Namespace
