' Shows a drop-down list of names with pictures in which the row under the mouse is highlighted, a
' click closes the drop-down, and leaving without a click clears the highlight. Texte reports the
' highlighted name, or the starting name when nothing is highlighted, which makes leaving act as a
' cancel. IsClosed stops hover and leave handling once a click has closed the list, so the clicked
' choice survives.
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace TypeConverters
    Friend Class ListeGraphControl
        Inherits UserControl
        Public Nom As String = ""
        ''' <summary>
        ''' Set by a click so that the mouse-leave fired while the drop-down closes cannot clear the
        ''' chosen row.
        ''' </summary>
        Dim IsClosed As Boolean = False

        Public IL As New ImageList

        ''' <summary>
        ''' Row height used to map mouse position to a row; it stays 16 unless images give another
        ''' height.
        ''' </summary>
        Public HItem As Integer = 16
        Public Liste As New Selrazo.Windows.Forms.MyListView

        ' editorService can be used to close the dropdown editor when 
        ' the value selection is complete.
        Dim edsvc As IWindowsFormsEditorService

        Public Sub New(ByVal Nom As String, ByVal A As List(Of String), ByVal AImages As List(Of Bitmap), ByVal editorService As IWindowsFormsEditorService)
            ' You need to set the IWindowsFormsEditorService before you add the 
            ' ValueSelector to the drop down editor.
            Me.Nom = Nom
            ' Kept so that ListeClick can close the drop-down.
            edsvc = editorService

            Liste.Name = "Liste"
            Liste.Dock = DockStyle.Fill

            Liste.MultiSelect = False
            Liste.FullRowSelect = True
            Liste.BorderStyle = BorderStyle.None

            Liste.T.BorderStyle = BorderStyle.None
            Liste.T.View = View.SmallIcon
            Liste.T.AllowDrop = False

            AddHandler Liste.Click, AddressOf ListeClick
            AddHandler Liste.MouseMove, AddressOf ListeMouseMove
            AddHandler Liste.MouseLeave, AddressOf ListeMouseLeave
            Me.Controls.Add(Liste)

            ' This sets up the initial size of the drop down editor.
            Me.Width = 200
            Me.Height = 350

            ' Double buffering limits flicker from the repaints that hover selection triggers.
            Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
            Me.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
            Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)

            ' With no images the list is left empty. Otherwise every image must match the first
            ' one's size and AImages must hold at least as many entries as A.
            If AImages.Count > 0 Then
                Dim B As Bitmap = AImages(0)
                IL.ImageSize = B.Size
                IL.ColorDepth = ColorDepth.Depth32Bit
                Liste.SmallImageList = IL

                HItem = B.Height

                Liste.Items.Clear()


                Dim Index_Select As Integer = 0
                For i As Integer = 0 To A.Count - 1
                    IL.Images.Add(AImages(i))
                    Liste.Items.Add(New ListViewItem(A(i), i))

                    If A(i) = Nom Then
                        Index_Select = i
                    End If

                Next
                ' When no name matches Nom, the first row is selected.
                Liste.Items(Index_Select).Selected = True
            End If


        End Sub

        ''' <summary>
        ''' Nom is returned when nothing is selected, such as after the mouse left the list without
        ''' a click.
        ''' </summary>
        Public ReadOnly Property Texte As String
            Get
                For i As Integer = 0 To Liste.Items.Count - 1
                    If Liste.Items(i).Selected Then
                        Return Liste.Items(i).Text
                    End If
                Next
                Return Nom
            End Get
        End Property

        Public Sub ListeClick(ByVal Sender As Object, ByVal e As EventArgs)
            For i As Integer = 0 To Liste.Items.Count - 1
                If Liste.Items(i).Selected Then
                    IsClosed = True
                    Me.edsvc.CloseDropDown()
                End If
            Next

        End Sub

        Public Sub ListeMouseLeave(ByVal Sender As Object, ByVal e As EventArgs)
            ' Clearing the selection here is what lets leaving the list without a click keep the
            ' original value.
            If IsClosed Then Exit Sub

            For i As Integer = 0 To Liste.Items.Count - 1
                If Liste.Items(i).Selected Then
                    Liste.Items(i).Selected = False
                End If
            Next

        End Sub

        Public Sub ListeMouseMove(ByVal Sender As Object, ByVal e As MouseEventArgs)
            If IsClosed Then Exit Sub
            Dim i As Integer = HItem
            Dim IndexSel As Integer = 0
            ' Counts whole rows above the pointer: with HItem 16 and Y = 40, i goes 16, 32, 48, so
            ' row 2 is chosen, and any Y up to 16 gives row 0. Rows are assumed to start at the
            ' top with no scroll offset.
            While i < (e.Y)
                i += HItem
                IndexSel += 1
            End While

            ' A pointer below the last row changes nothing.
            If IndexSel < Liste.Items.Count Then
                If Not Liste.Items(IndexSel).Selected Then
                    Liste.Items(IndexSel).Selected = True
                    Liste.Invalidate(True)
                End If
            End If
        End Sub
    End Class
End Namespace
