' Holds an image as raw file bytes and draws it stretched into the rectangle spanned by the item's
' points, with an opacity and an optional transparent colour. OpenImage reads a file into mBytes
' and seeds the points from the picture's size. Every public Draw override reduces the points to a
' destination rectangle and hands it to the overload taking a Rectangle, which decodes the bytes
' on each call. The properties dialog and Clone both copy the byte array, so the two items do not
' share it.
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
   Public Class MySymboleItemImage
        Inherits MySymboleItemFactory

        ''' <summary>
        ''' Pixel size of the image last loaded by OpenImage.
        ''' </summary>
        Public OriWidth As Integer
        Public OriHeight As Integer
        Public FullPath As String
        ''' <summary>
        ''' Encoded file contents as read from disk; Nothing means there is nothing to draw.
        ''' </summary>
        Public mBytes() As Byte
        Public Visible As Boolean = True
        Public ConserveProportion As Boolean = True
        ''' <summary>
        ''' Opacity as a percentage that scales each pixel's alpha in Draw: 100 keeps it, 50 halves
        ''' it.
        ''' </summary>
        Public Opacite As Single = 100
        ''' <summary>
        ''' Colour turned transparent in the drawn copy, used only while IsTransparent is set.
        ''' </summary>
        Public ColorTransparent As Color = Color.White
        Public IsTransparent As Boolean = False

        Public Sub New()
        End Sub

#Region " Type "
        Public Overrides ReadOnly Property TypeItem() As ShapesEnum
            Get
                Return ShapesEnum.Image
            End Get
        End Property


#End Region

#Region " Draw "

        ''' <summary>
        ''' Only the first two stored points are mapped from RF into R, and their bounding rectangle
        ''' becomes the destination. S is not used. Any error from decoding or drawing is caught and
        ''' dropped, so a failure draws nothing and does not propagate.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As Drawing2D.SmoothingMode)
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.mOp Is Nothing Then Exit Sub
            If Me.Points.mOp.Count > 1 Then
                Dim mOverview As New MyTriPointArray
                mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(0).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))
                mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(1).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(1).Y - RF.Y) * R.Height / RF.Height))
                Try
                    Me.Draw(g, mOverview.Bounds.ToRectangle)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.mOp Is Nothing Then Exit Sub
            If Me.Points.mOp.Count > 1 Then
                Dim mOverview As New MyTriPointArray
                mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(0).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))
                mOverview.Add(New MyTriPoint(R.X + (Me.Points.mOp(1).X - RF.X) * R.Width / RF.Width, R.Y + (Me.Points.mOp(1).Y - RF.Y) * R.Height / RF.Height))
                Try
                    Me.Draw(g, mOverview.Bounds.ToRectangle)
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The bounds of all stored points, unmapped, serve as the destination rectangle.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.mOp Is Nothing Then Exit Sub
            If Me.Points.mOp.Count > 1 Then
                Me.Draw(g, Me.Points.mOp.Bounds.ToRectangle)
            End If
        End Sub

        ''' <summary>
        ''' Nothing is drawn when there are no bytes or the item is hidden.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R2 As Rectangle)
            If mBytes Is Nothing Or Visible = False Then Exit Sub
            Dim imgAttr As New ImageAttributes
            Dim cm As New ColorMatrix
            ' Identity colour matrix except for the alpha diagonal, which multiplies alpha by
            ' Opacite/100, so 40 gives 0.4.
            Dim Matrix As Single(,) = {{1, 0, 0, 0, 0},
                                           {0, 1, 0, 0, 0},
                                           {0, 0, 1, 0, 0},
                                           {0, 0, 0, Opacite / 100, 0},
                                           {0, 0, 0, 0, 1}}

            For i As Int16 = 0 To 4
                For j As Int16 = 0 To 4
                    cm(i, j) = Matrix(i, j)
                Next
            Next
            imgAttr.SetColorMatrix(cm)

            Dim Dest As New Rectangle(R2.X, R2.Y, R2.Width, R2.Height)

            ' The bytes are decoded again on every draw. The result is copied to 32-bit
            ' premultiplied ARGB so MakeTransparent works on the copy, and both bitmaps are
            ' disposed after drawing.
            Dim bmp As Bitmap = GetImageFromBytes(Me.mBytes)
            If bmp IsNot Nothing Then
                Dim bmp2 As Bitmap = bmp
                Dim R As New Rectangle(0, 0, bmp.Width, bmp.Height)
                Dim B2 As Bitmap = bmp2.Clone(R, Imaging.PixelFormat.Format32bppPArgb)
                If Me.IsTransparent Then
                    B2.MakeTransparent(Me.ColorTransparent)
                End If
                ' The whole source bitmap is stretched into Dest, so the image takes the
                ' rectangle's shape whatever its original proportions.
                g.DrawImage(B2, Dest, 0, 0, B2.Width, B2.Height, GraphicsUnit.Pixel, imgAttr)
                B2.Dispose()
                bmp.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Encodes the bitmap as BMP and disposes it, so the caller must not use bmp afterwards.
        ''' </summary>
        Public Function GetBytesFromBitmap(ByVal bmp As Bitmap) As Byte()
            Dim ms As New System.IO.MemoryStream
            bmp.Save(ms, Imaging.ImageFormat.Bmp)
            Dim ar As Byte() = ms.GetBuffer
            bmp.Dispose()
            ms.Close()
            Return ar
        End Function

        ''' <summary>
        ''' The stream stays open because a Bitmap built from a stream reads from it for as long as
        ''' the image is alive.
        ''' </summary>
        Public Function GetImageFromBytes(ByVal bmpBytes As Byte()) As Bitmap
            Dim ms As New System.IO.MemoryStream(bmpBytes)
            Dim bmp As Bitmap = Bitmap.FromStream(ms)
            Return bmp
        End Function

        ''' <summary>
        ''' Reads the whole file into mBytes and decodes it to record its size, then adds two
        ''' points: the origin and the far corner. For a 400 by 200 picture fr is 2, so the corner
        ''' is (400, 400/2) = (400, 200). FullPath is set only when decoding yields a bitmap.
        ''' </summary>
        Public Function OpenImage(ByVal Path As String, ByVal TailleReelle As Boolean)
            Dim mStr As System.IO.Stream
            mStr = New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            ReDim Me.mBytes(mStr.Length - 1)
            mStr.Read(Me.mBytes, 0, mStr.Length)
            mStr.Close()
            Dim bmp As Bitmap = Me.GetImageFromBytes(Me.mBytes)
            If bmp Is Nothing = False Then
                Dim fr As Double = (bmp.Width / bmp.Height)
                Me.OriWidth = bmp.Width
                Me.OriHeight = bmp.Height
                Me.Points.AddPoint(0, 0, False)
                If TailleReelle Then
                    Me.Points.AddPoint(bmp.Width, bmp.Height, True)
                Else
                    Me.Points.AddPoint(bmp.Width, bmp.Width / fr, True)
                End If

                Me.FullPath = Path
                bmp.Dispose()
            End If
        End Function


#End Region

#Region " Proprietes "

        ''' <summary>
        ''' Copies every image setting from the dialog's edited item. mBytes is cloned so this item
        ''' does not share the dialog's array, and when the source has no bytes the current ones are
        ''' kept.
        ''' </summary>
        Private Sub GetProprietesFrom(ByVal M As MySymboleItemImage)
            Me.OriWidth = M.OriWidth
            Me.OriHeight = M.OriHeight
            Me.FullPath = M.FullPath
            If M.mBytes IsNot Nothing Then
                Me.mBytes = M.mBytes.Clone
            End If
            Me.Visible = M.Visible
            Me.ConserveProportion = M.ConserveProportion
            Me.Opacite = M.Opacite
            Me.ColorTransparent = M.ColorTransparent
            Me.IsTransparent = M.IsTransparent
            Me.Bounds = M.Bounds
        End Sub

        ''' <summary>
        ''' Opens the image properties dialog on this item and applies its edited copy only when the
        ''' user confirms with OK. The return value says whether anything was applied.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            Dim M As New Selrazo.Utilities.Formes.Proprietes.SymboleImageProprietes(Me)
            If M.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.GetProprietesFrom(M.mImage)
                Return True
            Else
                Return False
            End If
        End Function


#End Region

#Region " Inflate Symbol "

        ''' <summary>
        ''' Scales every point about the first point by factor R. With point 0 at (10,10) and R = 2,
        ''' a point at (20,30) moves to (30,50). Point 0 stays put because its offset from itself is
        ''' zero, and an empty list returns at once.
        ''' </summary>
        Public Sub Inflate(ByVal R As Double)
            If Me.Points Is Nothing Then Exit Sub
            If Me.Points.mOp Is Nothing Then Exit Sub
            If Me.Points.mOp.Count < 1 Then Exit Sub
            For i As Integer = 0 To Me.Points.mOp.Count - 1

                Me.Points.mOp(i) = New MyTriPoint( _
                Me.Points.mOp(0).X + R * (Me.Points.mOp(i).X - Me.Points.mOp(0).X), _
                Me.Points.mOp(0).Y + R * (Me.Points.mOp(i).Y - Me.Points.mOp(0).Y))
            Next
        End Sub

#End Region

#Region " Serialization "


        ''' <summary>
        ''' Restores the fields listed by MySerialiseur.GetMembres after the base, ignoring any
        ''' field that fails to read or set so it keeps its initial value.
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
        ''' Writes each listed field under its own name, matching what the constructor above reads.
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
        ''' Copies the base state and the image settings. mBytes is cloned so the two items do not
        ''' share one array, and it stays Nothing when the source has none.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim mClasseFigure As MySymboleItemImage
            mClasseFigure = New MySymboleItemImage
            mClasseFigure.Back = Me.Back.Clone
            mClasseFigure.Points = Me.Points.Clone
            mClasseFigure.Index = Me.Index
            mClasseFigure.Rotation = Me.Rotation
            mClasseFigure.OriWidth = Me.OriWidth
            mClasseFigure.OriHeight = Me.OriHeight
            mClasseFigure.FullPath = Me.FullPath
            mClasseFigure.Visible = Me.Visible
            mClasseFigure.ConserveProportion = Me.ConserveProportion
            mClasseFigure.Opacite = Me.Opacite
            mClasseFigure.ColorTransparent = Me.ColorTransparent
            mClasseFigure.IsTransparent = Me.IsTransparent
            If Me.mBytes IsNot Nothing Then
                mClasseFigure.mBytes = Me.mBytes.Clone
            End If
            Return mClasseFigure
        End Function


#End Region

    End Class


End Namespace
