' Builds and runs the application's tool strips. GetToolBar and AddButtons turn a list of coded
' strings into buttons, split buttons, labels, combos and separators, each tagged with its key.
' AddButtons then looks each button's tag up in LANGTOOLTIPS to set its tooltip, its optional
' short text and its image. MyToolStrip also paints checked or selected MyToolStripButton items
' with its own renderer. Its WndProc makes sure the base strip sees a button-down before every
' button-up.
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Drawing.Design
Imports Selrazo.Config

Namespace ToolStrip
    Public Class MyToolStrip
        Inherits System.Windows.Forms.ToolStrip
        Const WM_LBUTTONDOWN As UInt32 = &H201
        Const WM_LBUTTONUP As UInt32 = &H202

        ''' <summary>
        ''' A left-button-up that arrives with no recorded down is preceded by a synthetic
        ''' WM_LBUTTONDOWN, so the base strip receives a full down/up pair. The message code is
        ''' restored before the normal dispatch at the end. The down flag is Shared, so every
        ''' MyToolStrip instance reads and writes the same value.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If m.Msg = WM_LBUTTONUP AndAlso Not down Then
                m.Msg = WM_LBUTTONDOWN
                MyBase.WndProc(m)
                m.Msg = WM_LBUTTONUP
            End If

            If m.Msg = WM_LBUTTONDOWN Then
                down = True
            End If

            If m.Msg = WM_LBUTTONUP Then
                down = False
            End If

            MyBase.WndProc(m)
        End Sub


        Sub New()
            MyBase.New()
            Dim r As New MyRenderer
            Renderer = r
        End Sub

        Private Class MyRenderer
            Inherits ToolStripProfessionalRenderer


            Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
                ' The cast result is held as Object, so CheckOnClick, Checked and Selected are
                ' resolved late at run time. Items that are not MyToolStripButton fall through to
                ' the default background.
                Dim bouton As Object = TryCast(e.Item, MyToolStripButton)
                If bouton IsNot Nothing AndAlso ((bouton.CheckOnClick AndAlso bouton.Checked) Or bouton.Selected) Then
                    ' The rectangle is two pixels smaller than the item because DrawRectangle
                    ' paints one pixel past its width and height. On a 28x28 button the rectangle
                    ' is 26x26 and the outline covers pixels 0 to 26, inside the item.
                    Dim rec As New Rectangle(Point.Empty, New Size(e.Item.Size.Width - 2, e.Item.Size.Height - 2))

                    Using BB As New SolidBrush(SystemColors.GradientActiveCaption)
                        e.Graphics.FillRectangle(BB, rec)
                    End Using
                    Using p As New Pen(Color.SteelBlue)
                        e.Graphics.DrawRectangle(p, rec)
                    End Using
                Else
                    MyBase.OnRenderButtonBackground(e)
                End If

            End Sub
        End Class
        ''' <summary>
        ''' Shared across all instances and toggled only by WndProc. It tells whether the last
        ''' left-button message seen was a down.
        ''' </summary>
        Private Shared down As Boolean = False

        ''' <summary>
        ''' The function's own name is the result variable. It is fully configured before AddButtons
        ''' fills it.
        ''' </summary>
        Shared Function GetToolBar(ByVal Nom As String, ByVal l As List(Of String), ByVal prefix As String) As MyToolStrip
            GetToolBar = New MyToolStrip
            GetToolBar.Name = Nom
            GetToolBar.GripMargin = New Padding(0)
            GetToolBar.Height = 32
            AddButtons(GetToolBar, l, prefix)
        End Function

        ''' <summary>
        ''' Each entry is tested in order. An entry starting with prefix becomes an image-only
        ''' button. An empty entry becomes a separator and "L_" a 60-pixel label. "DD_"/"DDB_" give
        ''' split buttons with or without text, "TB_"/"TK_" give text buttons (normal or check),
        ''' "CK_" gives an image-only check button and "CB_" a 150-pixel combo. Entries matching
        ''' none of these are ignored.
        ''' </summary>
        Shared Sub AddButtons(ByVal T As System.Windows.Forms.ToolStrip, ByVal l As List(Of String), ByVal prefix As String)
            ' Maps each created button tag to whether its caption text is shown. Add throws on a
            ' duplicate tag, so each resulting tag must occur once in the list. Labels, separators
            ' and combos get no entry.
            Dim LETEXTE As New Dictionary(Of String, Boolean)
            For i As Integer = 0 To l.Count - 1
                If l.Item(i).StartsWith(prefix) Then
                    AddBoutonBand(T, l.Item(i))
                    LETEXTE.Add(l.Item(i), False)
                ElseIf l.Item(i) = "" Then
                    AddSeparateur(T)
                ElseIf l.Item(i).StartsWith("L_") Then
                    AddLabel(T, l.Item(i).Substring(2), 60)
                ElseIf l.Item(i).StartsWith("DD_") Then
                    ' Replace swaps the code for the prefix. With prefix "X_", "DD_Open" yields
                    ' tag "X_Open". Replace changes every occurrence, not only the leading one.
                    AddDropDown(T, l.Item(i).Replace("DD_", prefix))
                    LETEXTE.Add(l.Item(i).Replace("DD_", prefix), True)
                ElseIf l.Item(i).StartsWith("DDB_") Then
                    AddDropDown(T, l.Item(i).Replace("DDB_", prefix))
                    LETEXTE.Add(l.Item(i).Replace("DDB_", prefix), False)

                ElseIf l.Item(i).StartsWith("TB_") Then
                    AddBoutonBandWithText(T, l.Item(i).Replace("TB_", prefix))
                    LETEXTE.Add(l.Item(i).Replace("TB_", prefix), True)
                ElseIf l.Item(i).StartsWith("CK_") Then
                    AddBoutonBand(T, l.Item(i).Replace("CK_", prefix), ButtonType.Check)
                    LETEXTE.Add(l.Item(i).Replace("CK_", prefix), False)
                ElseIf l.Item(i).StartsWith("TK_") Then
                    AddBoutonBandWithText(T, l.Item(i).Replace("TK_", prefix), ButtonType.Check)
                    LETEXTE.Add(l.Item(i).Replace("TK_", prefix), True)
                ElseIf l.Item(i).StartsWith("CB_") Then
                    AddCombo(T, l.Item(i).Replace("CB_", prefix), 150)
                End If
            Next
            ' Second pass over every item on the strip. Only MyToolStripButton and
            ' MyToolStripSplitButton are filled from the language table. Items whose tag has no
            ' table entry keep their bare, text-free look.
            For Each s As ToolStripItem In T.Items
                If TypeOf s Is MyToolStripButton Then

                    Dim item As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(CStr(s.Tag))
                    If item Is Nothing Then Continue For

                    ' Shown text is the item's short form. The tooltip always gets the full form.
                    If LETEXTE(CStr(s.Tag)) Then s.Text = item.ToShortString()

                    s.ToolTipText = item.ToString()

                    ' ImageString sets an image first. A named resource icon, when present, then
                    ' replaces it. If the resource lookup or cast fails, the ImageString image
                    ' stays.
                    DirectCast(s, MyToolStripButton).ImageString = item.ImageString

                    If Not String.IsNullOrEmpty(item.ResourceIcon) Then
                        Try
                            DirectCast(s, MyToolStripButton).SetImage(DirectCast(My.Resources.ResourceManager.GetObject(item.ResourceIcon, My.Resources.Culture), Bitmap))
                        Catch ex As Exception

                        End Try
                    End If

                ElseIf TypeOf s Is MyToolStripSplitButton Then

                    Dim item As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(CStr(s.Tag))
                    If item Is Nothing Then Continue For

                    If LETEXTE(CStr(s.Tag)) Then s.Text = item.ToShortString()

                    s.ToolTipText = item.ToString()
                    DirectCast(s, MyToolStripSplitButton).ImageString = item.ImageString

                    ' Split buttons also switch display style, because AddDropDown creates them
                    ' image-only.
                    If LETEXTE(CStr(s.Tag)) Then
                        s.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    Else
                        s.DisplayStyle = ToolStripItemDisplayStyle.Image
                    End If

                    If Not String.IsNullOrEmpty(item.ResourceIcon) Then
                        Try
                            DirectCast(s, MyToolStripSplitButton).SetImage(DirectCast(My.Resources.ResourceManager.GetObject(item.ResourceIcon, My.Resources.Culture), Bitmap))
                        Catch ex As Exception

                        End Try
                    End If


                End If
            Next
        End Sub
        ''' <summary>
        ''' The combo keeps a fixed width x 28 size. Its tag doubles as its Name so it can be found
        ''' by key.
        ''' </summary>
        Shared Sub AddCombo(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String, ByVal width As Integer)
            Dim B As New ToolStripComboBox
            B.AutoSize = False
            B.Size = New Size(width, 28)


            B.Margin = New Padding(3, 0, 3, 0)
            B.Tag = Tag
            B.Name = Tag
            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' Labels get no tag, so the language pass in AddButtons leaves them untouched.
        ''' </summary>
        Shared Sub AddLabel(ByVal T As System.Windows.Forms.ToolStrip, ByVal Label As String, ByVal width As Integer)
            Dim B As New ToolStripLabel(Label)
            B.AutoSize = False
            B.Size = New Size(width, 28)
            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            T.Items.Add(B)
        End Sub
        Shared Sub AddSeparateur(ByVal T As System.Windows.Forms.ToolStrip)
            T.Items.Add(New ToolStripSeparator)
        End Sub

        ''' <summary>
        ''' Starts image-only at 28x28, but AutoSize lets it grow when AddButtons adds text.
        ''' </summary>
        Shared Sub AddDropDown(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String)
            Dim B As New MyToolStripSplitButton
            B.AutoSize = True
            B.Size = New Size(28, 28)
            B.DisplayStyle = ToolStripItemDisplayStyle.Image
            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            B.Tag = Tag
            B.Name = Tag

            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' Auto-sized so it widens to fit the caption, with the image left of the text.
        ''' </summary>
        Shared Sub AddBoutonBandWithText(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String)
            Dim B As New MyToolStripButton
            B.AutoSize = True
            B.Size = New Size(100, 28)
            B.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            B.TextImageRelation = TextImageRelation.ImageBeforeText
            B.ImageAlign = ContentAlignment.MiddleLeft
            B.TextAlign = ContentAlignment.MiddleRight
            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            B.Tag = Tag
            B.Name = Tag

            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' Fixed 28x28 image-only button. Its text, if any, is set later and is not displayed.
        ''' </summary>
        Shared Sub AddBoutonBand(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String)
            Dim B As New MyToolStripButton
            B.AutoSize = False
            B.Size = New Size(28, 28)
            B.DisplayStyle = ToolStripItemDisplayStyle.Image
            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            B.Tag = Tag
            B.Name = Tag

            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' Same fixed 28x28 layout, with a ButtonType.
        ''' </summary>
        Shared Sub AddBoutonBand(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String, ByVal typ As ButtonType)
            Dim B As New MyToolStripButton
            B.AutoSize = False
            B.ButtonType = typ
            B.DisplayStyle = ToolStripItemDisplayStyle.Image
            B.Size = New Size(28, 28)

            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            B.Tag = Tag
            B.Name = Tag

            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' No DisplayStyle is set here, so the ToolStripButton default applies. Text set later by
        ''' AddButtons appears beside the image.
        ''' </summary>
        Shared Sub AddBoutonBandWithText(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String, ByVal typ As ButtonType)
            Dim B As New MyToolStripButton
            B.AutoSize = True
            B.ButtonType = typ

            B.TextImageRelation = TextImageRelation.ImageBeforeText
            B.ImageAlign = ContentAlignment.MiddleLeft
            B.TextAlign = ContentAlignment.MiddleRight
            B.Size = New Size(28, 28)

            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)

            B.Tag = Tag
            B.Name = Tag

            T.Items.Add(B)
        End Sub
        ''' <summary>
        ''' Square button of the given width. Its tooltip and image come from the arguments rather
        ''' than from the language table.
        ''' </summary>
        Shared Sub AddBoutonBand(ByVal T As System.Windows.Forms.ToolStrip, ByVal Tag As String, ByVal width As Integer, ByVal ToolTip As String, ByVal ImageString As String)
            Dim B As New MyToolStripButton
            B.AutoSize = False
            B.Size = New Size(width, width)
            B.DisplayStyle = ToolStripItemDisplayStyle.Image
            B.ImageScaling = ToolStripItemImageScaling.None
            B.Margin = New Padding(3, 0, 3, 0)
            B.ImageString = ImageString
            B.Tag = Tag
            B.Name = Tag
            B.ToolTipText = ToolTip
            T.Items.Add(B)
        End Sub
    End Class

End Namespace
