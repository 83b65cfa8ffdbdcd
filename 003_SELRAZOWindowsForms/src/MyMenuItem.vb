' Owner-drawn WinForms menu item that measures and paints its own text, shortcut, highlight and
' left-column image. Constructors and the SetNew overloads store a style, text and an image
' source: an icon, a bitmap, or a name that ImageString resolves to either a MySymbole symbol or
' an embedded bitmap resource. OnMeasureItem sizes the item from GetRealText and mFont, then
' OnDrawItem dispatches by style to DrawSEPARATEUR or DrawNormal. Items whose Parent is a MainMenu
' are painted flat and centered with no image, while popup items keep a 25-pixel left column for a
' 16x16 image. mText is shared state: measure and draw refresh it from GetRealText, and its value
' "--" is what marks a separator.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports SELRAZO.Config.Symboles


Public Class MyMenuItem
    Inherits System.Windows.Forms.MenuItem

    Public Enum StyleItem
        Normal = 0
        CheckBox = 1
        Radio = 2
        Separateur = 3
    End Enum

    ''' <summary>
    ''' Icon drawn in the left column. DrawNormal uses it only when IsMis is False, and prefers it
    ''' over m_Bmp.
    ''' </summary>
    Private m_Icon As Drawing.Icon
    ''' <summary>
    ''' Bitmap drawn in the left column when neither a symbol nor an icon applies. The ImageString
    ''' setter can also fill it from an embedded resource.
    ''' </summary>
    Private m_Bmp As Drawing.Bitmap
    Private mStyle As StyleItem
    ''' <summary>
    ''' One font shared by OnMeasureItem and the draw methods, so measured sizes match what is
    ''' painted.
    ''' </summary>
    Private mFont As New Drawing.Font("Arial", 8)
    Private mColorFond As Drawing.Color
    Private mColorBord As Drawing.Color
    ''' <summary>
    ''' Cached result of GetRealText, including any tab and shortcut suffix. OnDrawItem compares it
    ''' with "--" to decide whether a Normal item is a separator.
    ''' </summary>
    Private mText As String
    ''' <summary>
    ''' Name given to ImageString. The CheckBox branch of OnDrawItem also overwrites it before each
    ''' paint.
    ''' </summary>
    Private mImageString As String

    ''' <summary>
    ''' True only when mImageString names a symbol that MySymbole accepted. DrawNormal then paints
    ''' through MySymbole.DrawMIS and ignores m_Icon and m_Bmp.
    ''' </summary>
    Private IsMis As Boolean

    ''' <summary>
    ''' Unlike the other constructors, this one leaves OwnerDraw at the MenuItem default of False
    ''' until SetNew or ImageString turns it on.
    ''' </summary>
    Public Sub New()
        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
    End Sub

    ''' <summary>
    ''' This resolves to the (StyleItem, String, EventHandler, Shortcut) overload, which also sets
    ''' Checked. Whatever Style is passed, the item ends up with text "--", no handler, no shortcut
    ''' and the Separateur style.
    ''' </summary>
    Public Sub New(ByVal Style As StyleItem)
        MyClass.New(StyleItem.Separateur, "--", Nothing, System.Windows.Forms.Shortcut.None)
        mStyle = StyleItem.Separateur
    End Sub


    Public Sub New(ByVal text As String, ByVal Col As System.Drawing.Color, ByVal icon As Drawing.Icon, ByVal onClick As EventHandler, ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        ' Alpha 125 out of 255 gives a roughly half-transparent version of the passed colour. The
        ' border keeps the colour fully opaque.
        mColorFond = Drawing.Color.FromArgb(125, Col)

        mColorBord = Col

        m_Icon = icon
        mStyle = StyleItem.Normal
    End Sub

    Public Sub New(ByVal text As String, ByVal Col As System.Drawing.Color, ByVal bmp As Drawing.Bitmap, ByVal onClick As EventHandler, ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        mColorFond = Drawing.Color.FromArgb(125, Col)

        mColorBord = Col

        m_Bmp = bmp
        mStyle = StyleItem.Normal
    End Sub

    Public Sub New(ByVal text As String, ByVal icon As Drawing.Icon, ByVal onClick As System.EventHandler, ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        m_Icon = icon
        mStyle = StyleItem.Normal
    End Sub

    Public Sub New(ByVal text As String, ByVal bmp As Drawing.Bitmap, ByVal onClick As System.EventHandler, ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        m_Bmp = bmp
        mStyle = StyleItem.Normal

    End Sub


    ''' <summary>
    ''' The image is given by name. The ImageString setter decides whether that name is a symbol or
    ''' an embedded bitmap, and sets IsMis accordingly.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal Strbmp As String, ByVal onClick As System.EventHandler, ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True
        Me.ImageString = Strbmp
        mStyle = StyleItem.Normal

    End Sub

    Public Sub New(ByVal Style As StyleItem, ByVal text As String,
                   ByVal onClick As System.EventHandler,
                   ByVal shortcut As System.Windows.Forms.Shortcut)
        MyBase.New(text, onClick, shortcut)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        mStyle = Style

        ' The item starts checked. For CheckBox style, each click then flips the state in OnClick.
        Me.Checked = True
    End Sub

    Public Sub New(ByVal Style As StyleItem, ByVal text As String,
                 ByVal onClick As System.EventHandler)
        MyBase.New(text, onClick)

        mColorFond = System.Drawing.Color.SteelBlue
        mColorBord = System.Drawing.Color.LightSteelBlue
        IsMis = False
        Me.OwnerDraw = True

        mStyle = Style

    End Sub
    ''' <summary>
    ''' Resolves an image name in two steps. A name MySymbole recognises sets IsMis to whether Open
    ''' returned a symbol. Otherwise IsMis is cleared, and a matching embedded .bmp, if any, is
    ''' loaded into m_Bmp. An empty name only clears IsMis, so a previously loaded m_Bmp or m_Icon
    ''' stays in place.
    ''' </summary>
    Public WriteOnly Property ImageString() As String
        Set(value As String)
            Me.OwnerDraw = True
            Me.mImageString = value
            If Me.mImageString <> "" Then
                If MySymbole.IsAssemblySymbol(Me.mImageString) Then
                    Dim s As MySymbole = MySymbole.Open(Me.mImageString, True)
                    If Not s Is Nothing Then
                        IsMis = True
                    Else
                        IsMis = False
                    End If
                Else
                    IsMis = False
                    If IsAssemblyBMP(Me.mImageString) Then
                        Try
                            Dim ass As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                            ' Uses the same case-insensitive "SELRAZO.WINDOWS.FORMS.<name>.BMP"
                            ' pattern as IsAssemblyBMP. A failure while loading is swallowed and
                            ' leaves m_Bmp unchanged.
                            Me.m_Bmp = New Drawing.Bitmap(ass.GetManifestResourceStream(Array.Find(ass.GetManifestResourceNames(), Function(n) n.ToUpper = "SELRAZO.WINDOWS.FORMS." & value.ToUpper & ".BMP")))
                        Catch exp As Exception


                        End Try

                    End If
                End If
            Else
                IsMis = False
            End If
        End Set
    End Property


    ''' <summary>
    ''' Resource names are compared case-insensitively. For example, "Ouvrir" matches
    ''' "SELRAZO.Windows.Forms.ouvrir.bmp". A Nothing name throws on ToUpper.
    ''' </summary>
    Public Shared Function IsAssemblyBMP(Nom As String) As Boolean
        Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim sassListe As String() = ass.GetManifestResourceNames()
        For Each s As String In sassListe
            If s.ToUpper = "SELRAZO.WINDOWS.FORMS." & (Nom.ToUpper & ".BMP") Then
                Return True
            End If
        Next
        Return False

    End Function




    ''' <summary>
    ''' Reconfigures an existing item in place and makes it visible. Any image already set is kept.
    ''' </summary>
    Public Sub SetNew(ByVal Text As String, ByVal Style As StyleItem)
        Me.OwnerDraw = True

        Me.mStyle = Style
        Me.Text = Text
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' IsMis is left as it was, so a symbol set earlier through ImageString is still drawn instead
    ''' of this bitmap. An existing m_Icon also takes precedence over it.
    ''' </summary>
    Public Sub SetNew(ByVal Text As String, ByVal Bmp As Drawing.Bitmap)
        Me.OwnerDraw = True

        Me.m_Bmp = Bmp
        Me.mStyle = StyleItem.Normal
        Me.Text = Text
        Me.Visible = True

    End Sub
    Public Sub SetNew(ByVal Text As String, ByVal ImageStr As String)
        Me.OwnerDraw = True
        ' The name is resolved before the style is reset to Normal.
        Me.ImageString = ImageStr
        Me.mStyle = StyleItem.Normal
        Me.Text = Text
        Me.Visible = True

    End Sub


    ''' <summary>
    ''' Builds the measured text: Text, then a tab, seven spaces and the readable shortcut when one
    ''' is shown. For example, "&amp;Open" with Ctrl+O becomes "&amp;Open", a tab, seven spaces and
    ''' "Ctrl+O".
    ''' </summary>
    Private Function GetRealText() As String

        Dim tmp As String = Me.Text
        If Me.ShowShortcut And Me.Shortcut <> System.Windows.Forms.Shortcut.None Then

            ' Shortcut values are built from Keys combinations, so the cast lets the Keys
            ' converter format it, for example as "Ctrl+O".
            Dim k As Keys = CType(Me.Shortcut, Keys)
            tmp += vbTab & "       " & System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k)


        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Paints the plain-state label. The StringFormat leaves HotkeyPrefix at its default, which
    ''' draws an ampersand literally. Only a leading one is therefore removed: "&amp;Fichier"
    ''' becomes "Fichier", but "Save &amp;As" keeps its ampersand.
    ''' </summary>
    Private Sub DrawText(ByVal g As Drawing.Graphics, ByVal R As RectangleF, B As Drawing.SolidBrush)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim tmp As String = Me.Text
        If tmp.Length > 0 AndAlso tmp.Substring(0, 1) = "&" Then
            tmp = tmp.Remove(0, 1)
        End If

        Dim f As New StringFormat
        f.LineAlignment = StringAlignment.Center
        ' Top-level items are centered. They get their own gray or black brush depending on
        ' Enabled, so the brush passed in is not used here.
        If TypeOf Me.Parent Is MainMenu Then
            f.Alignment = StringAlignment.Center
            Dim MyFont As New Font(mFont, Drawing.FontStyle.Regular)
            If Enabled = False Then
                B = New SolidBrush(Color.Gray)
            Else
                B = New SolidBrush(Color.Black)
            End If
            g.DrawString(tmp, MyFont, B, R, f)
            B.Dispose()


            MyFont.Dispose()

        Else
            ' Popup items draw the label left-aligned and the shortcut right-aligned in the same
            ' rectangle, so both sit on one row. Me.Text is drawn here, not the tab-joined mText.
            f.Alignment = StringAlignment.Near
            g.DrawString(tmp, mFont, B, R, f)
            If Me.ShowShortcut And Shortcut <> Shortcut.None Then
                f.Alignment = StringAlignment.Far

                Dim k As Keys = CType(Me.Shortcut, Keys)

                g.DrawString(System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k), mFont, B, R, f)
            End If
        End If
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout as DrawText for the highlighted state. Top-level labels turn navy, and popup
    ''' labels and shortcuts use a bold copy of mFont with the caller's brush.
    ''' </summary>
    Private Sub DrawTextSelected(ByVal g As Drawing.Graphics, ByVal R As RectangleF, B As Drawing.SolidBrush)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim tmp As String = Me.Text
        If tmp.Length > 0 AndAlso tmp.Substring(0, 1) = "&" Then
            tmp = tmp.Remove(0, 1)
        End If

        Dim f As New StringFormat
        f.LineAlignment = StringAlignment.Center
        If TypeOf Me.Parent Is MainMenu Then
            f.Alignment = StringAlignment.Center
            Dim MyFont As New Font(mFont, Drawing.FontStyle.Regular)

            B = New SolidBrush(Color.Navy)
            g.DrawString(tmp, MyFont, B, R, f)


            MyFont.Dispose()

        Else
            f.Alignment = StringAlignment.Near
            Dim MyFont As New Font(mFont, Drawing.FontStyle.Bold)
            g.DrawString(tmp, MyFont, B, R, f)
            If Me.ShowShortcut And Shortcut <> Shortcut.None Then
                f.Alignment = StringAlignment.Far

                Dim k As Keys = CType(Me.Shortcut, Keys)

                g.DrawString(System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k), MyFont, B, R, f)
            End If
            MyFont.Dispose()
        End If
        f.Dispose()


    End Sub

    ''' <summary>
    ''' The base handler runs first. Any exception while painting is caught and dropped, so it does
    ''' not propagate out of the menu's paint.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        Try

            Select Case mStyle


                Case StyleItem.Normal

                    ' OnMeasureItem or an earlier draw set mText, so a Normal item whose text is
                    ' "--" with no shortcut paints as a separator line.
                    If Me.mText = "--" Then
                        DrawSEPARATEUR(e)
                    Else
                        DrawNormal(e)
                    End If

                ' The checked state is shown by swapping the symbol name before each paint.
                ' IsMis is recomputed here so that it matches the swapped name.
                Case StyleItem.CheckBox
                    If Checked Then
                        mImageString = "ValiderVert"
                        IsMis = MySymbole.IsAssemblySymbol(mImageString)
                        DrawNormal(e)
                    Else
                        mImageString = ""
                        IsMis = False
                        DrawNormal(e)
                    End If

                Case StyleItem.Radio
                Case StyleItem.Separateur
                    DrawSEPARATEUR(e)

            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub DrawSEPARATEUR(ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim R As New Rectangle(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)

        Dim S As New RectangleF(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)

        Dim R2 As New Rectangle(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)
        Dim B As New SolidBrush(Color.WhiteSmoke)
        e.Graphics.FillRectangle(B, R2)
        B.Dispose()
        mText = GetRealText()
        Dim P As New Pen(Color.Gray, 1)
        e.Graphics.DrawLine(P, e.Bounds.X, e.Bounds.Y + 4, e.Bounds.Width, e.Bounds.Y + 4)
        P.Dispose()


    End Sub


    ''' <summary>
    ''' Paints background, highlight, label and image in that order, so the label and image land on
    ''' top of the fill. For bounds (0,0,120,20), R is (25,0,95,20) for the text and highlight, and
    ''' R2 is (24,-1,97,22), one pixel larger on every side so the fill covers the edges.
    ''' </summary>
    Private Sub DrawNormal(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        mText = GetRealText()

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


        Dim R As New Rectangle(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)

        Dim S As New RectangleF(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)

        Dim R2 As New Rectangle(e.Bounds.X + 25 - 1, e.Bounds.Y - 1, e.Bounds.Width - 25 + 2, e.Bounds.Height + 2)

        Dim Pen As New Pen(Color.OrangeRed, 1)

        Dim B As Brush = New SolidBrush(Color.WhiteSmoke)
        ' OpacityColor at 50% gives alpha 128. This brush is replaced below by one sized to R when
        ' the item is highlighted.
        Dim G As New LinearGradientBrush(e.Bounds, OpacityColor(Color.Orange, 50), OpacityColor(Color.Gold, 50), Drawing2D.LinearGradientMode.Vertical)


        If TypeOf Me.Parent Is MainMenu = False Then
            ' Disabled items never get the highlight, even when selected.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected And Enabled = True Then

                Dim GP As New Drawing2D.GraphicsPath()
                GP.AddPath(GetRoundedRectPath(R, 4), True)

                e.Graphics.FillRectangle(B, R)


                G.Dispose()
                ' The gradient runs gold to orange over R only, so it spans the rounded highlight
                ' rather than the whole item. SetSigmaBellShape(0.7, 1) puts the strongest colour
                ' 70% of the way down.
                G = New Drawing2D.LinearGradientBrush(R, OpacityColor(Color.Gold, 50), OpacityColor(Color.Orange, 50), Drawing2D.LinearGradientMode.Vertical)
                G.SetSigmaBellShape(0.7, 1.0F)
                e.Graphics.FillPath(G, GP)
                e.Graphics.DrawPath(Pen, GP)
                GP.Dispose()
            Else
                e.Graphics.FillRectangle(B, R2)
            End If
        Else

            ' Top-level items use the full bounds with no image column. R3 is inset by one pixel
            ' so the outline drawn on it stays inside the item.
            R = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            S = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            R2 = New Rectangle(e.Bounds.X - 1, e.Bounds.Y - 1, e.Bounds.Width + 2, e.Bounds.Height + 2)
            Dim R3 As New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)

            Dim PenMenu As Pen
            Dim BMenu As Brush
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected And Enabled = True Then

                PenMenu = New Pen(Brushes.OrangeRed, 1)
                BMenu = New SolidBrush(OpacityColor(Color.Orange, 40))
                Dim GP As New Drawing2D.GraphicsPath()
                GP.AddRectangle(e.Bounds)

                e.Graphics.FillRectangle(BMenu, R)
                e.Graphics.DrawRectangle(PenMenu, R3)
                GP.Dispose()
            Else
                PenMenu = New Pen(Brushes.Navy, 1)
                BMenu = New SolidBrush(SystemColors.Control)
                e.Graphics.FillRectangle(BMenu, R2)
            End If
            BMenu.Dispose()
            PenMenu.Dispose()


        End If


        Dim f As New StringFormat
        f.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        f.LineAlignment = StringAlignment.Center


        B.Dispose()
        ' Enabled is tested first, so a disabled item draws gray even while selected. Selected
        ' items go to DrawTextSelected, and the rest draw navy.
        If Me.Enabled = False Then
            B = New SolidBrush(Color.Gray)
            Me.DrawText(e.Graphics, S, B)
        ElseIf (e.State And DrawItemState.Selected) <> 0 Then
            B = New SolidBrush(Color.Black)
            DrawTextSelected(e.Graphics, S, B)
        Else

            B = New SolidBrush(Color.Navy)
            Me.DrawText(e.Graphics, S, B)
        End If
        f.Dispose()


        ' Images appear only on popup items. A symbol wins over an icon, and an icon over a
        ' bitmap. The 16x16 slot at +5 leaves 5 + 16 + 4 = 25 pixels, matching the text offset.
        If TypeOf Me.Parent Is MainMenu = False Then
            If IsMis Then
                Dim Rct As New RectangleF(e.Bounds.Left + 5, e.Bounds.Top + 5, 16, 16)

                MySymbole.DrawMIS(e.Graphics, mImageString, True, Rct)
            ElseIf Not m_Icon Is Nothing Then


                e.Graphics.DrawIcon(m_Icon, e.Bounds.Left + 5, e.Bounds.Top + 5)
            ElseIf Not m_Bmp Is Nothing Then

                DrawBmp(e.Graphics, m_Bmp, e.Bounds.Left + 5, e.Bounds.Top + 5)
            End If
        End If

        G.Dispose()
        B.Dispose()
        Pen.Dispose()


    End Sub


    ''' <summary>
    ''' Alpha is 255 * PctOpacity / 100 computed as a Double and rounded when converted. For
    ''' example, 50 gives 127.5, which becomes 128, and 40 gives 102. Values outside 0..100 produce
    ''' an alpha outside 0..255, which FromArgb rejects. Transparent is returned unchanged.
    ''' </summary>
    Public Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        If Col.Equals(Color.Transparent) Then
            Return Col
        Else
            Dim R As Color = Color.FromArgb(255 * PctOpacity / 100, Col)
            Return R
        End If

    End Function
    ''' <summary>
    ''' Draws m_Bmp at its own pixel size. The only caller passes m_Bmp as bmp, so both refer to the
    ''' same image. The Integer coordinates from the caller are narrowed to Short.
    ''' </summary>
    Private Sub DrawBmp(ByVal g As Drawing.Graphics, ByVal bmp As Drawing.Bitmap, ByVal left As Short, ByVal top As Short)


        g.DrawImage(m_Bmp, left, top)

    End Sub

    ''' <summary>
    ''' Radio-button look for an item: a WhiteSmoke fill, then a rounded blue or gray background, a
    ''' dot in the left column and the label, chosen by Checked.
    ''' </summary>
    Private Sub DrawCheckBox(ByVal e As System.Windows.Forms.DrawItemEventArgs)


        Dim R As New Rectangle(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)
        Dim S As New RectangleF(e.Bounds.X + 25, e.Bounds.Y, e.Bounds.Width - 25, e.Bounds.Height)

        Dim R2 As New Rectangle(e.Bounds.X + 24, e.Bounds.Y - 1, e.Bounds.Width - 24, e.Bounds.Height + 2)
        Dim B As New Drawing.SolidBrush(Color.WhiteSmoke)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

            Dim GP As New Drawing2D.GraphicsPath()
            GP.AddPath(GetRoundedRectPath(R, 5), True)

            e.Graphics.FillRectangle(B, R)
            GP.Dispose()
        Else
            e.Graphics.FillRectangle(B, R2)
        End If
        B.Dispose()
        mText = GetRealText()
        If Checked = True Then

            Me.DrawCheckedFond(e, R)
            Me.DrawCheckedPoint(e)
            Me.DrawCheckedText(e.Graphics, S, mText)
        Else

            Me.DrawUnCheckedFond(e, R)
            Me.DrawUnCheckedPoint(e)
            Me.DrawUnCheckedText(e.Graphics, S, mText)

        End If


    End Sub

    ''' <summary>
    ''' Draws the label and any shortcut in SteelBlue. It strips a leading "&amp;" the same way
    ''' DrawText does.
    ''' </summary>
    Private Sub DrawCheckedText(ByVal g As Drawing.Graphics, ByVal R As RectangleF, ByVal Text As String)
        Dim tmp As String = Text
        If tmp.Substring(0, 1) = "&" Then
            tmp = tmp.Remove(0, 1)
        End If

        Dim f As New StringFormat()
        f.LineAlignment = StringAlignment.Center
        f.Alignment = StringAlignment.Near

        g.DrawString(tmp, mFont, New System.Drawing.SolidBrush(Color.SteelBlue), R, f)
        If Me.ShowShortcut And Shortcut <> Shortcut.None Then
            f.Alignment = StringAlignment.Far

            Dim k As Keys = CType(Me.Shortcut, Keys)

            g.DrawString(System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k), mFont, New System.Drawing.SolidBrush(Color.SteelBlue), R, f)
        End If

        f.Dispose()


    End Sub
    ''' <summary>
    ''' Unchecked counterpart of DrawCheckedText, using the system gray text colour.
    ''' </summary>
    Private Sub DrawUnCheckedText(ByVal g As Drawing.Graphics, ByVal R As RectangleF, ByVal Text As String)
        Dim tmp As String = Text
        If tmp.Substring(0, 1) = "&" Then
            tmp = tmp.Remove(0, 1)
        End If

        Dim f As New StringFormat()
        f.LineAlignment = StringAlignment.Center
        f.Alignment = StringAlignment.Near
        g.DrawString(tmp, mFont, New System.Drawing.SolidBrush(SystemColors.GrayText), R, f)
        If Me.ShowShortcut And Shortcut <> Shortcut.None Then
            f.Alignment = StringAlignment.Far
            Dim k As Keys = CType(Me.Shortcut, Keys)

            g.DrawString(System.ComponentModel.TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(k), mFont, New System.Drawing.SolidBrush(SystemColors.GrayText), R, f)
        End If

        f.Dispose()


    End Sub

    ''' <summary>
    ''' Rounded background with radius 5, shaded from white to LightSkyBlue and peaking 70% of the
    ''' way down.
    ''' </summary>
    Private Sub DrawCheckedFond(ByVal e As System.Windows.Forms.DrawItemEventArgs, ByVal R As Drawing.Rectangle)

        Dim GP As New Drawing2D.GraphicsPath()
        GP.AddPath(GetRoundedRectPath(R, 5), True)
        Dim G As New Drawing2D.LinearGradientBrush(R, Color.White, Color.LightSkyBlue, Drawing2D.LinearGradientMode.Vertical)
        G.SetSigmaBellShape(0.7, 1.0F)
        e.Graphics.FillPath(G, GP)
        G.Dispose()


        GP.Dispose()
    End Sub
    Private Sub DrawUnCheckedFond(ByVal e As System.Windows.Forms.DrawItemEventArgs, ByVal R As Drawing.Rectangle)

        Dim GP As New Drawing2D.GraphicsPath()
        GP.AddPath(GetRoundedRectPath(R, 5), True)
        Dim G As New Drawing2D.LinearGradientBrush(R, Color.White, Color.LightGray, Drawing2D.LinearGradientMode.Vertical)
        G.SetSigmaBellShape(0.7, 1.0F)
        e.Graphics.FillPath(G, GP)
        G.Dispose()


        GP.Dispose()
    End Sub

    ''' <summary>
    ''' A 10x10 dot with an orange-red center fading to faint yellow at its edge. Its x position is
    ''' absolute, not offset by Bounds.X. With Height 20, the top is Y + 5, so the dot is vertically
    ''' centered.
    ''' </summary>
    Private Sub DrawCheckedPoint(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim R As New RectangleF(5 + 2.5, e.Bounds.Y + ((e.Bounds.Height - 10) / 2), 10, 10)


        Dim GP As New Drawing2D.GraphicsPath()
        GP.AddEllipse(R)
        Dim PB As New Drawing2D.PathGradientBrush(GP)
        PB.CenterColor = Color.OrangeRed
        Dim ColorArray() As Color = { _
                       Color.FromArgb(30, Color.Yellow)}
        PB.SurroundColors = ColorArray
        e.Graphics.FillEllipse(PB, R)
        PB.Dispose()


        GP.Dispose()


    End Sub

    Private Sub DrawUnCheckedPoint(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' A 6x6 dot starting at x 9.5. Its center is 9.5 + 3 = 12.5, the same as the checked dot's
        ' 7.5 + 5, so both states share one center point.
        Dim R As New RectangleF(5 + 4.5, e.Bounds.Y + ((e.Bounds.Height - 6) / 2), 6, 6)

        Dim GP As New Drawing2D.GraphicsPath()
        GP.AddEllipse(R)
        Dim PB As New Drawing2D.PathGradientBrush(GP)
        PB.CenterColor = Color.LightGray
        Dim ColorArray() As Color = { _
                       Color.FromArgb(30, Color.Gray)}
        PB.SurroundColors = ColorArray
        e.Graphics.FillEllipse(PB, R)
        PB.Dispose()


        GP.Dispose()
    End Sub

    ''' <summary>
    ''' The base call raises Click first, so handlers see Checked before this toggle. The next paint
    ''' then shows the new state.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)


        If Me.mStyle = StyleItem.CheckBox Then
            Me.Checked = Not Me.Checked

        End If
    End Sub

    ''' <summary>
    ''' Separators are 8 pixels high. Other items get their measured text height plus 8. Popup items
    ''' also get 25 extra pixels of width for the image column.
    ''' </summary>
    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)

        Dim mySF As StringFormat = New StringFormat()
        ' With HotkeyPrefix.Show, an ampersand is not measured as a visible character, so
        ' "&Ouvrir" is sized like "Ouvrir".
        mySF.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        MyBase.OnMeasureItem(e)


        mText = GetRealText()
        If mText = "--" Then
            e.ItemHeight = 8
        Else
            ' GetRealText includes the tab and shortcut, so the measured width leaves room for the
            ' right-aligned shortcut. The 10000 layout width keeps the text from wrapping.
            e.ItemHeight = CInt(e.Graphics.MeasureString(GetRealText(), mFont, 10000, mySF).Height) + 8
            If TypeOf Me.Parent Is MainMenu = False Then
                e.ItemWidth = CInt(e.Graphics.MeasureString(GetRealText(), mFont, 10000, mySF).Width) + 25
            Else
                e.ItemWidth = CInt(e.Graphics.MeasureString(GetRealText(), mFont, 10000, mySF).Width)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed rounded rectangle from four quarter arcs in a diameter-sized square moved
    ''' clockwise from corner to corner. CloseFigure supplies the straight sides between them. For R
    ''' (25,0,95,20) with radius 4, the squares sit at x 25 or 112 and y 0 or 12.
    ''' </summary>
    Private Function GetRoundedRectPath(ByVal rect As Drawing.Rectangle, ByVal radius As Integer) As Drawing.Drawing2D.GraphicsPath
        Dim diameter As Integer = 2 * radius
        Dim arcRect As New Drawing.Rectangle(rect.Location, New Drawing.Size(diameter, diameter))

        Dim path As New Drawing2D.GraphicsPath()
        path.StartFigure()
        path.AddArc(arcRect, 180, 90)
        arcRect.X = rect.Right - diameter
        path.AddArc(arcRect, 270, 90)
        arcRect.Y = rect.Bottom - diameter
        path.AddArc(arcRect, 0, 90)
        arcRect.X = rect.Left
        path.AddArc(arcRect, 90, 90)
        path.CloseFigure()
        Return path
    End Function

End Class
