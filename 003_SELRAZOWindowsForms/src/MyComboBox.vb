' An owner-drawn combo box whose items can show a bitmap beside their text. Initialize stores the
' image list and fills Items with MyComboBoxItem entries. OnDrawItem then takes the bitmap at the
' same position as each item, so a list with fewer images than items ends up in its Catch
' fallback. MyComboBoxItem holds the text and its position, and its ToString gives that text for
' plain drawing.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Public Class MyComboBox
    Inherits ComboBox

    Dim AImages As New List(Of Bitmap)
    Dim mShowText As Boolean = True

    Public Property ShowText() As Boolean
        Get
            Return Me.mShowText
        End Get
        Set(ByVal value As Boolean)
            mShowText = Value
        End Set
    End Property
    Public Property Images() As List(Of Bitmap)
        Get
            Return Me.AImages
        End Get
        Set(ByVal value As List(Of Bitmap))
            AImages = value
        End Set
    End Property

    Public Sub New()
        ' Fixed owner drawing routes the painting of every item through OnDrawItem, with all rows
        ' at ItemHeight.
        DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    End Sub
    Public Sub Initialize(ByVal A As List(Of String), ByVal AImages As List(Of Bitmap), ByVal Defaut As String)
        Dim r As Integer

        Images = AImages

        ' The first bitmap sets the height of every row, and the drop-down becomes 150 pixels
        ' wider than that bitmap. With no images, rows are 16 pixels high and the drop-down width
        ' is left as it was.
        If AImages.Count > 0 Then
            ItemHeight = Me.Images(0).Height
            Me.DropDownWidth = Me.Images(0).Width + 150
        Else   'Taille par défaut
            ItemHeight = 16
        End If

        Items.Clear()
        For r = 0 To A.Count - 1
            ' Each item records its position r as ImageIndex.
            Items.Add(New MyComboBoxItem(A(r), r))
        Next

        If Defaut <> "" Then Me.Text = Defaut

    End Sub

    ''' <summary>
    ''' Same as the other overload, but it also sets ShowText, and the drop-down is only as wide as
    ''' the first bitmap, with no extra room for text.
    ''' </summary>
    Public Sub Initialize(ByVal A As List(Of String), ByVal AImages As List(Of Bitmap), ByVal Defaut As String, ByVal ShowText As Boolean)
        Dim r As Integer

        Images = AImages
        Me.ShowText = ShowText

        If AImages.Count > 0 Then
            ItemHeight = Me.Images(0).Height
            Me.DropDownWidth = Me.Images(0).Width
        Else   'Taille par défaut
            ItemHeight = 16
        End If

        Items.Clear()
        For r = 0 To A.Count - 1
            Items.Add(New MyComboBoxItem(A(r), r))
        Next

        If Defaut <> "" Then Me.Text = Defaut

    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()

        Dim item As New MyComboBoxItem()
        Dim dItem As New Rectangle

        dItem = e.Bounds 'Sans cela, il y a un débordement de dessin (symbole suivant)
        Dim foreBrush As New SolidBrush(e.ForeColor)
        Dim boldFont As Font = Nothing
        Try
            Dim font As Font = e.Font

            ' Only the exact state NoAccelerator plus NoFocusRect gets a white background. Any
            ' other combination, such as selected or focused, is filled steel blue and drawn with
            ' a bold copy of the font.
            If e.State = (DrawItemState.NoAccelerator Or DrawItemState.NoFocusRect) Then
                e.Graphics.FillRectangle(Brushes.White, dItem)
            Else
                e.Graphics.FillRectangle(Brushes.SteelBlue, dItem)
                boldFont = New Font(font.FontFamily, font.Size, FontStyle.Bold)
                font = boldFont
            End If

            If TypeOf (Items(e.Index)) Is MyComboBoxItem Then
                item = DirectCast(Items(e.Index), MyComboBoxItem)

                ' Bitmaps are looked up by e.Index, not ImageIndex. With a 30-pixel-wide bitmap,
                ' the text starts 30 pixels right of the row's left edge.
                If AImages.Count > 0 Then
                    Dim siImageT As Size = AImages(e.Index).Size
                    e.Graphics.DrawImage(AImages(e.Index), dItem.Left, dItem.Top, AImages(e.Index).Width, ItemHeight)
                    If mShowText = True Then e.Graphics.DrawString(item.Text, font, foreBrush, dItem.Left + siImageT.Width, dItem.Top)
                Else
                    e.Graphics.DrawString(item.Text, font, foreBrush, dItem.Left, dItem.Top)
                End If
            Else
                ' Entries that are not MyComboBoxItem are drawn through their ToString.
                If e.Index <> -1 Then
                    e.Graphics.DrawString(Items(e.Index).ToString(), font, foreBrush, dItem.Left, dItem.Top)
                Else
                    e.Graphics.DrawString(Text, font, foreBrush, dItem.Left, dItem.Top)
                End If
            End If


        Catch ex As Exception

            ' Any exception above, such as an index of -1 or an index past the end of the image
            ' list, lands here. The handler falls back to the item's text, or Text for -1, in the
            ' event's regular font.
            If e.Index <> -1 Then
                e.Graphics.DrawString(Items(e.Index).ToString(), e.Font, foreBrush, dItem.Left, dItem.Top)
            Else
                e.Graphics.DrawString([Text], e.Font, foreBrush, dItem.Left, dItem.Top)
            End If

        Finally
            ' The brush and any bold font are created on every draw, so they are released on every
            ' path, the failing one included.
            foreBrush.Dispose()
            If boldFont IsNot Nothing Then boldFont.Dispose()
        End Try

        MyBase.OnDrawItem(e)
    End Sub
End Class
Public Class MyComboBoxItem
    Private _text As String
    Public Property Text() As String
        Get
            Return _text
        End Get

        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Private _imageIndex As Integer
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get

        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    Public Sub New()
        Me._text = ""
    End Sub

    Public Sub New(ByVal text As String)
        Me._text = text
    End Sub

    Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
        Me._text = text
        Me._imageIndex = imageIndex
    End Sub

    Public Overrides Function ToString() As String
        Return Me._text
    End Function
End Class
