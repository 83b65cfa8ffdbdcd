' Draws a flow symbol as an arrowed curve through its stored points, using the background's
' interior to stroke it and the border for width and arrow cap. The two Draw overloads that take a
' source rectangle RF and a target rectangle R first map every point from RF into R, while the
' third draws at stored coordinates. Each overload turns the curve about the centre of the points'
' bounds when Rotation is nonzero. Editing goes through the background, and serialization and
' cloning carry this class's fields alongside what the base handles.
#Region " Imports "

Imports Selrazo.Utilities.Formats.MIS.MyMIS
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Serialisation
Imports System.Reflection
Imports Selrazo.Utilities.Dessin
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Symboles
#End Region

Namespace Symboles

    <Serializable()> _
   Public Class MySymboleItemFlu
        Inherits MySymboleItemFactory

        Public Sub New()
        End Sub

#Region " Type "
        Public Overrides ReadOnly Property TypeItem() As ShapesEnum
            Get
                Return ShapesEnum.Flux
            End Get
        End Property


#End Region

#Region " Draw "

        ''' <summary>
        ''' Each stored point is scaled per axis from RF into R: with RF = (0,0,100,50) and R =
        ''' (10,20,200,100), the point (25,10) becomes (10+25*2, 20+10*2) = (60,40). Fewer than two
        ''' points draws nothing, and the caller's smoothing mode S is applied before drawing.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As Drawing2D.SmoothingMode)
            If Me.Points.mOp.Count > 1 Then
                Dim mOverview As New MyTriPointArray
                For i As Integer = 0 To Me.Points.mOp.Count - 1
                    mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
                Next
                g.SmoothingMode = S
                ' With a rotation, the origin of g moves to the centre of the mapped bounds and
                ' rotates there, and the points are shifted by that centre so they sit around the
                ' new origin. Restoring the saved state keeps the transform from leaking into
                ' later drawing on g.
                If Me.Rotation <> 0 Then
                    Dim sv As Drawing2D.GraphicsState = g.Save
                    g.TranslateTransform(mOverview.Bounds.Centre.X, mOverview.Bounds.Centre.Y)
                    g.RotateTransform(Me.Rotation)
                    For i As Integer = 0 To Me.Points.mOp.Count - 1
                        mOverview(i).X -= mOverview.Bounds.Centre.X
                        mOverview(i).Y -= mOverview.Bounds.Centre.Y
                    Next
                    ' The border supplies the arrow cap and pen width, and the interior strokes
                    ' the points with the item's Tension.
                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, mOverview.ToTableauPointf, Me.Tension, fg)
                    g.Restore(sv)
                Else
                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, mOverview.ToTableauPointf, Me.Tension, fg)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same mapping and rotation as the overload above, but smoothing is always antialiasing.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
            If Me.Points.mOp.Count > 1 Then
                Dim mOverview As New MyTriPointArray
                For i As Integer = 0 To Me.Points.mOp.Count - 1
                    mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
                Next
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                If Me.Rotation <> 0 Then
                    Dim sv As Drawing2D.GraphicsState = g.Save
                    g.TranslateTransform(mOverview.Bounds.Centre.X, mOverview.Bounds.Centre.Y)
                    g.RotateTransform(Me.Rotation)
                    For i As Integer = 0 To Me.Points.mOp.Count - 1
                        mOverview(i).X -= mOverview.Bounds.Centre.X
                        mOverview(i).Y -= mOverview.Bounds.Centre.Y
                    Next
                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, mOverview.ToTableauPointf, Me.Tension, fg)
                    g.Restore(sv)
                Else
                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, mOverview.ToTableauPointf, Me.Tension, fg)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws at stored coordinates with no RF-to-R mapping.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            If Me.Points.mOp.Count > 1 Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                If Me.Rotation <> 0 Then
                    Dim sv As Drawing2D.GraphicsState
                    ' The points are cloned before being shifted so the rotation offset does not
                    ' alter the item's stored coordinates.
                    Dim mOverview As New MyTriPointArray
                    For i As Integer = 0 To Me.Points.mOp.Count - 1
                        mOverview.Add(Me.Points.mOp(i).Clone)
                    Next
                    sv = g.Save
                    g.TranslateTransform(mOverview.Bounds.Centre.X, mOverview.Bounds.Centre.Y)
                    g.RotateTransform(Me.Rotation)
                    For i As Integer = 0 To Me.Points.mOp.Count - 1
                        mOverview(i).X -= mOverview.Bounds.Centre.X
                        mOverview(i).Y -= mOverview.Bounds.Centre.Y
                    Next

                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, mOverview.ToTableauPointf, Me.Tension, fg)
                    g.Restore(sv)
                Else
                    ' Without rotation no shift is needed, so the stored points go straight to the
                    ' drawing call.
                    Dim fg As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
                    Back.Interieur.DrawFleche(g, Back.Bord.DWidth1, Me.Points.mOp.ToTableauPointf, Me.Tension, fg)
                End If
            End If
        End Sub

#End Region


#Region " Proprietes "

        ''' <summary>
        ''' Returns the background editor's result unchanged.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            If Me.Back.SetBackground Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region


#Region " Serialization "


        ''' <summary>
        ''' After the base restores its state, each field listed by MySerialiseur.GetMembres for the
        ''' runtime type is read back by name. A field that cannot be read or set throws, and the
        ''' exception is caught and dropped, so that field keeps its initial value and the rest of
        ''' the load goes on.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Dim mType As Type = Me.[GetType]()
            Dim FinalList As ArrayList = MySerialiseur.GetMembres(mType)
            For Each myField As FieldInfo In FinalList
                Try
                    myField.SetValue(Me, info.GetValue(myField.Name, myField.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the same member list under each field's name, so the names match what the
        ''' constructor above reads.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim mType As Type = Me.[GetType]()
            Dim FinalList As ArrayList = MySerialiseur.GetMembres(mType)
            For Each myField As FieldInfo In FinalList
                info.AddValue(myField.Name, myField.GetValue(Me))
            Next
        End Sub
#End Region

#Region " Clonage "

        ''' <summary>
        ''' Background and points are copied through their Clone methods, plus Index, Rotation and
        ''' Tension.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim mClasseFigure As MySymboleItemFlu
            mClasseFigure = New MySymboleItemFlu
            mClasseFigure.Back = Me.Back.Clone
            mClasseFigure.Points = Me.Points.Clone
            mClasseFigure.Index = Me.Index
            mClasseFigure.Rotation = Me.Rotation
            mClasseFigure.Tension = Me.Tension
            Return mClasseFigure
        End Function


#End Region

    End Class


End Namespace
