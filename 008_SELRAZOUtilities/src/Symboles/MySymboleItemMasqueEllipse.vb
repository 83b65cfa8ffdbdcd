' Acts as an elliptical mask: each Draw removes from the clipping region of g the ellipse
' inscribed in the points' bounding rectangle, so anything drawn on g afterwards skips that area.
' The exclusion stays on g after the call returns, until the caller resets or restores the clip.
' When Rotation is nonzero, the region is turned about the centre of the bounds before it is
' excluded.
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
  Public Class MySymboleItemMasqueEllipse
        Inherits MySymboleItemFactory

        Public Sub New()
        End Sub

#Region " Type "
        Public Overrides ReadOnly Property TypeItem() As ShapesEnum
            Get
                Return ShapesEnum.MasqueEllipse
            End Get
        End Property


#End Region

#Region " Draw "

        ''' <summary>
        ''' A smoothing mode has no effect on a clip, so this overload just forwards to the mapped
        ''' one.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As Drawing2D.SmoothingMode)
            Me.Draw(g, RF, R)
        End Sub

        ''' <summary>
        ''' Points are mapped per axis from RF into R before their bounds define the ellipse. Fewer
        ''' than two points leave the clip unchanged.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
            If Me.Points.mOp.Count > 1 Then
                Dim mOverview As New MyTriPointArray
                For i As Integer = 0 To Me.Points.mOp.Count - 1
                    mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
                Next
                Dim mPath As New GraphicsPath
                mPath.AddEllipse(mOverview.Bounds.ToRectangle)
                ' A new Region is infinite, so it is emptied and then united with the ellipse path
                ' to cover exactly the ellipse.
                Dim mR As New Region
                mR.MakeEmpty()
                mR.Union(mPath)
                ' The rotation is applied to the region itself about the bounds centre, leaving
                ' the transform of g untouched.
                If Me.Rotation <> 0 Then
                    Dim mTransform As New Drawing2D.Matrix
                    mTransform.RotateAt(Me.Rotation, mOverview.Bounds.Centre.ToPointF)
                    mR.Transform(mTransform)
                End If

                g.ExcludeClip(mR)

                ' The region and path are released once the exclusion has been applied to the clip
                ' of g.
                mR.Dispose()
                mPath.Dispose()

            End If
        End Sub

        ''' <summary>
        ''' Same exclusion using the stored coordinates directly, with no mapping.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            If Me.Points.mOp.Count > 1 Then
                Dim mPath As New GraphicsPath
                mPath.AddEllipse(Me.Points.mOp.Bounds.ToRectangle)
                Dim mR As New Region
                mR.MakeEmpty()
                mR.Union(mPath)
                If Me.Rotation <> 0 Then
                    Dim mTransform As New Drawing2D.Matrix
                    mTransform.RotateAt(Me.Rotation, Me.Points.mOp.Bounds.Centre.ToPointF)
                    mR.Transform(mTransform)
                End If

                g.ExcludeClip(mR)

                mR.Dispose()
                mPath.Dispose()

            End If
        End Sub

#End Region


#Region " Proprietes "

        ''' <summary>
        ''' Edits only the simple background settings and returns that editor's result.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            If Me.Back.SetBackgroundSimple Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region


#Region " Serialization "


        ''' <summary>
        ''' Restores the listed fields after the base, swallowing per-field failures so missing
        ''' entries keep their initial values.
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
        ''' Writes each listed field under its name, in the form the constructor above reads back.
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
        ''' Background and points are copied through their Clone methods, plus Index and Rotation.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim mClasseFigure As MySymboleItemMasqueEllipse
            mClasseFigure = New MySymboleItemMasqueEllipse
            mClasseFigure.Back = Me.Back.Clone
            mClasseFigure.Points = Me.Points.Clone
            mClasseFigure.Index = Me.Index
            mClasseFigure.Rotation = Me.Rotation
            Return mClasseFigure
        End Function


#End Region
    End Class


End Namespace
