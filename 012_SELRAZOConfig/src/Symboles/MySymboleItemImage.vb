' Draws a picture item whose image is kept as raw file bytes in mBytes and decoded again on each
' draw. The first two points are the corners of the target rectangle. The Draw overloads map those
' two points and pass their bounding rectangle to the Rectangle overload, which applies opacity
' and optional colour transparency. OpenImage fills mBytes from a file, records the original size
' and appends the corner points. Until bytes and two points exist, nothing is drawn. Clone copies
' Rotation, but drawing does not use it.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace Symboles
<Serializable()> _
Public Class MySymboleItemImage
    Inherits MySymboleItemFactory
#Region "Proprietes"
    Public OriWidth As Integer 'Largeur de l'image pour ne pas ouvrir l'image lors de la sauvegarde du fichier 
    Public OriHeight As Integer
    Public FullPath As String  'chemin complet vers l'image
    ''' <summary>
    ''' Holds the encoded image file bytes as read from disk. When this is Nothing, nothing is
    ''' drawn.
    ''' </summary>
    Public mBytes() As Byte
    Public Visible As Boolean = True
    Public ConserveProportion As Boolean = True
    ''' <summary>
    ''' Read as a percentage and divided by 100 to give the alpha factor of the colour matrix.
    ''' </summary>
    Public Opacite As Single = 100.0F
    ''' <summary>
    ''' This colour is made transparent only when IsTransparent is True.
    ''' </summary>
    Public ColorTransparent As Color = System.Drawing.Color.White
    Public IsTransparent As Boolean = False
    Public Overrides ReadOnly Property TypeItem() As Selrazo.Config.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Formats.MIS.MyMIS.ShapesEnum.Image
        End Get
    End Property
#End Region
#Region "Methodes Draw"
    ''' <summary>
    ''' Only points 0 and 1 are mapped, as opposite corners, and any further points are ignored. The
    ''' smoothing mode S is not used.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                                ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
        If Me.Points Is Nothing = True Then Exit Sub
        If Me.Points.mOp Is Nothing = True Then Exit Sub
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(0).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))
        P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(1).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(1).Y - RF.Y) * R.Height / RF.Height))
        ' Any failure while decoding or drawing is caught and ignored, so the caller carries on
        ' drawing.
        Try
            Me.Draw(g, P.Bounds.ToRectangle)
        Catch ex As Exception

        End Try
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Me.Points Is Nothing = True Then Exit Sub
        If Me.Points.mOp Is Nothing = True Then Exit Sub
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(0).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))
        P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(1).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(1).Y - RF.Y) * R.Height / RF.Height))
        Try
            Me.Draw(g, P.Bounds.ToRectangle)
        Catch ex As Exception

        End Try
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics)
        If Me.Points Is Nothing = True Then Exit Sub
        If Me.Points.mOp Is Nothing = True Then Exit Sub
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        ' This overload has no Try, so decoding errors reach the caller.
        Me.Draw(g, Me.Points.mOp.Bounds.ToRectangle)
    End Sub
    'création de l'image depuis un tableau de bytes
    Public Overloads Sub Draw(ByVal g As Graphics, ByVal R2 As Rectangle)
        ' Nothing is drawn without bytes or when Visible is False.
        If mBytes Is Nothing = True Or Visible = False Then Exit Sub
        Dim CA As New ImageAttributes
        Dim cm As New ColorMatrix
        ' Builds an identity 5x5 colour matrix except for entry (3,3), which scales alpha. For
        ' example, Opacite 40 gives 0.4, so a fully opaque pixel is drawn at 40% alpha.
        Dim Coldef(4, 4) As Single
        Coldef(0, 0) = 1.0F
        Coldef(0, 1) = 0.0F
        Coldef(0, 2) = 0.0F
        Coldef(0, 3) = 0.0F
        Coldef(0, 4) = 0.0F
        Coldef(1, 0) = 0.0F
        Coldef(1, 1) = 1.0F
        Coldef(1, 2) = 0.0F
        Coldef(1, 3) = 0.0F
        Coldef(1, 4) = 0.0F
        Coldef(2, 0) = 0.0F
        Coldef(2, 1) = 0.0F
        Coldef(2, 2) = 1.0F
        Coldef(2, 3) = 0.0F
        Coldef(2, 4) = 0.0F
        Coldef(3, 0) = 0.0F
        Coldef(3, 1) = 0.0F
        Coldef(3, 2) = 0.0F
        Coldef(3, 3) = (Me.Opacite / 100)
        Coldef(3, 4) = 0.0F
        Coldef(4, 0) = 0.0F
        Coldef(4, 1) = 0.0F
        Coldef(4, 2) = 0.0F
        Coldef(4, 3) = 0.0F
        Coldef(4, 4) = 1.0F

        Dim B As Short, B2 As Short
        For B = 0 To 4
            For B2 = 0 To 4
                cm.Item(B, B2) = Coldef(B, B2)
            Next
        Next
        'Ajout de la matrice des coefficients de transparence
        CA.SetColorMatrix(cm)

        Dim recdest As New Rectangle(R2.X, R2.Y, R2.Width, R2.Height)
        ' The bytes are decoded on every call, and both bitmaps are disposed before returning.
        Dim Bmp As Bitmap = Me.GetImageFromBytes(mBytes)
        If Bmp Is Nothing = False Then

            Dim I As Bitmap = Bmp
            Dim R1 As New Rectangle(0, 0, Bmp.Width, Bmp.Height)
            ' The copy in 32-bit premultiplied ARGB has an alpha channel for MakeTransparent and
            ' the alpha matrix, whatever the format of the file.
            Dim BB = I.Clone(R1, Imaging.PixelFormat.Format32bppPArgb)

            If Me.IsTransparent Then BB.MakeTransparent(Me.ColorTransparent)
            ' The whole source image is stretched into recdest, so the picture takes the shape of
            ' the rectangle from the two points.
            g.DrawImage(BB, recdest, 0, 0, BB.Width, BB.Height, GraphicsUnit.Pixel, CA)
            BB.Dispose()
            Bmp.Dispose()

        End If
    End Sub

#End Region
#Region "Methodes Images"
    ''' <summary>
    ''' Encodes as BMP whatever the source format was. The bitmap passed in is disposed here, so the
    ''' caller must not use it afterwards.
    ''' </summary>
    Public Function GetBytesFromBitmap(ByVal bmp As Bitmap) As Byte()
        Dim arrPic() As Byte
        Dim strmPic As MemoryStream = New MemoryStream
        bmp.Save(strmPic, ImageFormat.Bmp)
        arrPic = strmPic.ToArray()
        bmp.Dispose()
        strmPic.Close()
        Return arrPic
    End Function
    ''' <summary>
    ''' The MemoryStream is left open because Image.FromStream needs its stream for the lifetime of
    ''' the image. The callers here dispose the returned bitmap.
    ''' </summary>
    Public Function GetImageFromBytes(ByVal bmpBytes() As Byte) As Bitmap
        Dim strmPic As MemoryStream = New MemoryStream(bmpBytes)
        Dim bmp As Bitmap
        bmp = System.Drawing.Image.FromStream(strmPic)
        Return bmp
    End Function
    ''' <summary>
    ''' Reads the whole file into mBytes, then decodes it once only to get its size. The two points
    ''' are appended, so they are the corners only on an item with no points yet.
    ''' </summary>
    Public Sub OpenImage(ByVal Path As String, ByVal TailleReelle As Boolean)
        'Ouverture d'un fichier image dans un byte
        Dim stream As Stream = New FileStream(Path, FileMode.Open, FileAccess.Read)
        ReDim mBytes(stream.Length - 1)

        stream.Read(mBytes, 0, stream.Length)
        stream.Close()
        'Création de l'objet bitmap
        Dim B As Bitmap = Me.GetImageFromBytes(mBytes)
        If B Is Nothing = False Then
            ' hw is the ratio of width to height, and in the second branch B.Width / hw gives back
            ' the height. For example, 400x200 gives hw = 2 and the point (400, 200).
            Dim hw As Double = B.Width / B.Height
            Me.OriWidth = B.Width
            Me.OriHeight = B.Height
            Me.Points.AddPoint(0, 0, False)
            If TailleReelle Then
                Me.Points.AddPoint(B.Width, B.Height, True)
            Else
                Me.Points.AddPoint(B.Width, B.Width / hw, True)
            End If
            Me.FullPath = Path
            B.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Copies M's image settings and clones the byte array so the two items do not share it. Bounds
    ''' is set last through the base setter, which rescales this item's existing points to M's size
    ''' about their centre.
    ''' </summary>
    Private Sub GetProprietesFrom(ByVal M As MySymboleItemImage)
        Me.OriWidth = M.OriWidth
        Me.OriHeight = M.OriHeight
        Me.FullPath = M.FullPath
        If M.mBytes Is Nothing = False Then Me.mBytes = M.mBytes.Clone
        Me.Visible = M.Visible
        Me.ConserveProportion = M.ConserveProportion
        Me.Opacite = M.Opacite
        Me.ColorTransparent = M.ColorTransparent
        Me.IsTransparent = M.IsTransparent
        Me.Bounds = M.Bounds
    End Sub
    Public Function SetProprietes() As Boolean

        Return False
    End Function
#End Region
    ''' <summary>
    ''' Scales about the first point instead of the bounds centre, so point 0 stays where it is. For
    ''' example, the points (0,0) and (100,50) with R = 2 become (0,0) and (200,100). Because it is
    ''' declared Overloads, it replaces the base Inflate(Double) only when called through this type.
    ''' </summary>
    Public Overloads Sub Inflate(ByVal R As Double)
        If Me.Points Is Nothing = True Then Exit Sub
        If Me.Points.mOp Is Nothing = True Then Exit Sub
        If Me.Points.mOp.Count < 1 Then Exit Sub

        Dim i As Integer
        For i = 0 To Me.Points.mOp.Count - 1
            Me.Points.mOp(i) = New MyTriPoint(Me.Points.mOp(0).X + R * (Me.Points.mOp(i).X - Me.Points.mOp(0).X), _
                                              Me.Points.mOp(0).Y + R * (Me.Points.mOp(i).Y - Me.Points.mOp(0).Y))
        Next
    End Sub
    ''' <summary>
    ''' Copies every image setting and clones the byte array. ID, Groupe and Tension are not copied.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim SC As New MySymboleItemImage
        SC.Back = Me.Back.Clone
        SC.Points = Me.Points.Clone
        SC.Index = Me.Index
        SC.Rotation = Me.Rotation
        SC.OriWidth = Me.OriWidth
        SC.OriHeight = Me.OriHeight
        SC.FullPath = Me.FullPath
        If Me.mBytes Is Nothing = False Then SC.mBytes = Me.mBytes.Clone
        SC.Visible = Me.Visible
        SC.ConserveProportion = Me.ConserveProportion
        SC.Opacite = Me.Opacite
        SC.ColorTransparent = Me.ColorTransparent
        SC.IsTransparent = Me.IsTransparent
        Return SC
    End Function

End Class
End Namespace
