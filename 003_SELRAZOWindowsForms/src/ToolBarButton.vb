' A toolbar item that keeps its own caption, colour, icon index, tag, icon size and caption
' position, measures itself and paints itself on a Graphics handed in by the owning ToolBar. The
' owner has to call setToolBar and setImageList first: the Text, Taille, PositionDuTexte, Font and
' ForeColor setters repaint through the stored toolbar, and drawing takes its icons from the
' stored image list. MesureBouton fills Size; Draw and DrawSelected then paint at the position
' held in Rectangle, which IsOnObject also hit-tests. The global ToolBarPetit setting turns every
' path into a fixed 24 x 24 icon-only button.
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Drawing.Imaging
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel

Imports Selrazo.Config.Déclarations

<Serializable(), ToolboxItem(False), DesignTimeVisible(False), TypeConverter(GetType(Selrazo.Windows.Forms.TypeConverters.ToolBarButtonConverter))> Partial Public Class ToolBarButton : Inherits Control : Implements ICloneable

    ''' <summary>
    ''' Read by DrawSelected to choose the pressed look, with a reversed gradient and a thicker
    ''' inner border.
    ''' </summary>
    Public mIsDown As Boolean
    Public mIsOnMe As Boolean
    Private mText As String
    Private mCol As Color
    Private mImageIndex As Integer
    Private mF As Font
    Private mTag As String
    ''' <summary>
    ''' Where the button sits on the toolbar; DrawSelected and IsOnObject use all of it, while Draw
    ''' only takes its X and Y.
    ''' </summary>
    Private mR As Rectangle

    ''' <summary>
    ''' Last measured natural size; Draw paints nothing while either side is zero or less, so
    ''' MesureBouton or the Size setter must run first.
    ''' </summary>
    Private mSize As Size

    ''' <summary>
    ''' Icon edge length; the enum values are the pixel counts and are used directly in the layout
    ''' arithmetic.
    ''' </summary>
    Private mTaille As TailleImages
    Private mPosText As TextPosition

    Private FTool As FToolTip
    ''' <summary>
    ''' Started by AfficheToolTipThread and waited for in CacheToolTip.
    ''' </summary>
    Dim Th As Thread

    Public Enum TailleImages
        T16 = 16
        T32 = 32
    End Enum
    Public Enum TextPosition
        Left
        Right
        Bottom
        Top
    End Enum

    ''' <summary>
    ''' NonSerialized keeps the owning toolbar and its image list out of a serialized button; they
    ''' must be supplied through setToolBar and setImageList.
    ''' </summary>
    <NonSerialized()> Private _TBar As ToolBar
    <NonSerialized()> Private _oImageList As ImageList

    ''' <summary>
    ''' An empty button: no icon, a black caption in Arial 7 under 16 px icons.
    ''' </summary>
    Sub New()
        mText = ""
        mCol = Color.Black
        mImageIndex = -1
        mF = New Font("Arial", 7, FontStyle.Regular)
        mTaille = TailleImages.T16
        mPosText = TextPosition.Bottom
    End Sub
    ''' <summary>
    ''' Natural size of the button, kept in Size: the caption with the icon beside it or above it
    ''' as PositionDuTexte says, 4 px of margin all round; 24 x 24 for the 16 px icon of compact
    ''' toolbars.
    ''' </summary>
    Function MesureBouton(ByVal g As Graphics) As Size
        ' The compact setting ignores the caption, font and icon size, so every button gets the
        ' same 24 x 24 box.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolBarPetit Then
            mSize = New Size(24, 24)
            Return mSize
        End If
        Dim T As SizeF = g.MeasureString(mText, mF)
        ' An index of -1 means no icon, which adds no space.
        Dim I As Integer = If(mImageIndex > -1, CInt(mTaille), 0)
        If mPosText = TextPosition.Bottom Or mPosText = TextPosition.Top Then
            ' Icon stacked with the caption: a 40 x 12 caption with a 32 px icon gives max(40, 32)
            ' + 8 = 48 wide and 12 + 32 + 8 = 52 high.
            mSize = New Size(CInt(Math.Max(T.Width, I)) + 8, CInt(T.Height) + I + 8)
        Else
            ' Icon beside the caption: the same 40 x 12 caption and 32 px icon give 40 + 32 + 8 =
            ' 80 wide and max(12, 32) + 8 = 40 high.
            mSize = New Size(CInt(T.Width) + I + 8, CInt(Math.Max(T.Height, I)) + 8)
        End If
        Return mSize
    End Function
    ''' <summary>
    ''' Each overload starts from the parameterless defaults and overrides only what it is given.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal TextColor As Color, ByVal iIndex As Integer)
        Me.New()
        mText = Text
        mCol = TextColor
        mImageIndex = iIndex
    End Sub
    ''' <summary>
    ''' The tag is stored as given here; only the Tag setter upper-cases it.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal TextColor As Color, ByVal iIndex As Integer, ByVal TextTag As String)
        Me.New()
        mText = Text
        mCol = TextColor
        mImageIndex = iIndex
        mTag = TextTag
    End Sub
    Sub New(ByVal Text As String, ByVal TextColor As Color, ByVal iIndex As Integer, ByVal TextTag As String, ByVal T As TailleImages)
        Me.New()
        mTaille = T
        mText = Text
        mCol = TextColor
        mImageIndex = iIndex
        mTag = TextTag
    End Sub
    ''' <summary>
    ''' ToolBarButtonConverter looks this constructor up by its exact parameter types, so its
    ''' signature and parameter order must match the arguments the converter builds.
    ''' </summary>
    Sub New(ByVal Text As String, ByVal TextColor As Color, ByVal iIndex As Integer, ByVal TextTag As String, ByVal T As TailleImages, ByVal P As TextPosition)
        Me.New()
        mPosText = P
        mTaille = T
        mText = Text
        mCol = TextColor
        mImageIndex = iIndex
        mTag = TextTag
    End Sub

    ''' <summary>
    ''' Must run before any repainting setter is used, because those setters call Invalidate on this
    ''' toolbar.
    ''' </summary>
    Protected Friend Sub setToolBar(ByVal TBar As ToolBar)
        _TBar = TBar
    End Sub
    Protected Friend Sub setImageList(ByVal oIList As ImageList)
        _oImageList = oIList
    End Sub

    <Browsable(False)> Public ReadOnly Property ToolBar() As ToolBar
        Get
            Return _TBar
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property ImageList() As ImageList
        Get
            Return _oImageList
        End Get
    End Property
    <Browsable(False)> Public Property Rectangle() As Rectangle
        Get
            Return mR
        End Get
        Set(ByVal NewRect As Rectangle)
            mR = NewRect
        End Set
    End Property
    <Browsable(False)> Public Property Size() As Size
        Get
            Return mSize
        End Get
        Set(ByVal value As Size)
            mSize = value
        End Set
    End Property

    <Category("ItemApparence"), Description("Le texte affiché")> Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
            ' Invalidate(True) repaints the whole toolbar, child controls included, so the new
            ' caption gets redrawn.
            _TBar.Invalidate(True)
        End Set
    End Property
    <Category("ItemApparence"), Description("Taille des icônes")> Public Property Taille() As TailleImages
        Get
            Return mTaille
        End Get
        Set(ByVal value As TailleImages)
            mTaille = value
            _TBar.Invalidate(True)
        End Set
    End Property
    <Category("ItemApparence"), Description("Position du texte")> Public Property PositionDuTexte() As TextPosition
        Get
            Return mPosText
        End Get
        Set(ByVal value As TextPosition)
            mPosText = value
            _TBar.Invalidate(True)
        End Set
    End Property
    <Category("ItemApparence"), Description("Tag du bouton")> Public Property Tag() As String
        Get
            Return mTag
        End Get
        Set(ByVal value As String)
            ' Stored upper-cased, so setting 'Save' keeps 'SAVE'.
            mTag = value.ToUpper
        End Set
    End Property
    <Category("ItemApparence"), Description("Police pour le texte")> Public Property Font() As Font
        Get
            Return mF
        End Get
        Set(ByVal value As Font)
            mF = value
            Try

            Catch ex As Exception
            End Try
            _TBar.Invalidate(True)
        End Set
    End Property
    <Category("ItemApparence"), Description("L'index dans l'ImageList associé"), TypeConverter(GetType(System.Windows.Forms.ImageIndexConverter)), DefaultValue(-1), Editor("System.Windows.Forms.Design.ImageIndexEditor", GetType(System.Drawing.Design.UITypeEditor))> Public Property ImageIndex() As Integer
        Get
            Return mImageIndex
        End Get
        Set(ByVal value As Integer)
            mImageIndex = value

        End Set
    End Property
    <Category("ItemApparence"), Description("La couleur du texte")> Public Property ForeColor() As Color
        Get
            Return mCol
        End Get
        Set(ByVal value As Color)
            mCol = value
            _TBar.Invalidate(True)
        End Set
    End Property
    ''' <summary>
    ''' The copy takes only the caption, colour, icon index and tag; icon size and caption position
    ''' fall back to 16 and Bottom, and it has no toolbar or image list until a collection wires it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New ToolBarButton(mText, mCol, mImageIndex, mTag)
    End Function
    ''' <summary>
    ''' The comparisons are strict, so the edges miss: with X 10 and Width 24, x from 11 to 33 hits
    ''' while 10 and 34 do not.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Int16, ByVal y As Int16) As Boolean
        If IsNothing(mR) Then Return False
        If (x > mR.X And x < mR.X + mR.Width) And (y > mR.Y And y < mR.Y + mR.Height) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Finds the button by reference among the toolbar's Items; a button not in the list falls
    ''' through and gets the Integer default 0.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property Index() As Integer
        Get
            For i% = 0 To ToolBar.Items.Count - 1
                If ToolBar.Items.Item(i%) Is Me Then Return i%
            Next
        End Get
    End Property
    ''' <summary>
    ''' Runs AfficheToolTip on a separate named thread and keeps that thread in Th so CacheToolTip
    ''' can wait for it.
    ''' </summary>
    Sub AfficheToolTipThread()
        Th = New Thread(AddressOf AfficheToolTip)
        Th.Name = "AfficheToolTip"
        Th.Start()
    End Sub
    Sub AfficheToolTip()

    End Sub
    ''' <summary>
    ''' Closes and drops the tooltip form first, then blocks until the display thread, if there is
    ''' one, has finished.
    ''' </summary>
    Sub CacheToolTip()
        If FTool IsNot Nothing Then
            FTool.Close()
            FTool = Nothing
        End If
        If Th IsNot Nothing Then
            Th.Join()
        End If
    End Sub
    ''' <summary>
    ''' Paints the highlighted look directly in toolbar coordinates taken from Rectangle, without
    ''' the translation Draw uses; the configured colours ToolWindowsC1 and ToolWindowsC2 form a
    ''' vertical gradient that is flipped while mIsDown is set.
    ''' </summary>
    Sub DrawSelected(ByVal g As Graphics)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim Brush As LinearGradientBrush
        If mIsDown = True Then
            Brush = New LinearGradientBrush(mR, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, LinearGradientMode.Vertical)
        Else
            Brush = New LinearGradientBrush(mR, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, LinearGradientMode.Vertical)
        End If
        ' A radius of 6 makes each corner a 12 px quarter circle.
        g.FillRegion(Brush, New Region(GetRoundedRectPath(mR, 6)))
        Brush.Dispose()
        Dim Pen As Pen, Rct As Rectangle
        If mIsDown = False Then
            ' Resting inner highlight: a 1 px pen inset by 1 px and made 3 px narrower, so its
            ' right and bottom strokes stay inside the button.
            Rct = New Rectangle(mR.X + 1, mR.Y + 1, mR.Width - 3, mR.Height - 3)
            Pen = New Pen(OpacityColor(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, 80), 1.0F)
            g.DrawPath(Pen, GetRoundedRectPath(Rct, 5))
            Pen.Dispose()
        Else
            ' Pressed look: a 2 px pen inset by 2 px and 4 px smaller, which makes the inner
            ' border heavier.
            Rct = New Rectangle(mR.X + 2, mR.Y + 2, mR.Width - 4, mR.Height - 4)
            Pen = New Pen(OpacityColor(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, 80), 2.0F)
            g.DrawPath(Pen, GetRoundedRectPath(Rct, 5))
            Pen.Dispose()
        End If
        ' The outer border is 1 px smaller, so the right and bottom strokes land on the last pixel
        ' row and column inside the button.
        Rct = New Rectangle(mR.X, mR.Y, mR.Width - 1, mR.Height - 1)
        Pen = New Pen(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, 1.0F)
        g.DrawPath(Pen, GetRoundedRectPath(Rct, 5))
        Pen.Dispose()
        ' Compact mode draws only the icon, scaled to 16 x 16 and placed 4 px in, which centres it
        ' in the 24 x 24 box.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolBarPetit = True Then
            If mImageIndex > -1 Then
                Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), 16, 16)
                g.DrawImage(Bmp, mR.X + 4, mR.Y + 4)
                Bmp.Dispose()
            End If
        Else
            Dim SBrush As SolidBrush, stringF As New StringFormat
            If mImageIndex > -1 Then
                ' The caption is aligned to the side away from the icon; the icon is placed 4 px
                ' from the opposite edge and centred on the other axis.
                Select Case mPosText
                    Case TextPosition.Bottom
                        stringF.Alignment = StringAlignment.Center
                        stringF.LineAlignment = StringAlignment.Far
                        Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), mTaille, mTaille)
                        ' For a 48 px wide button and a 32 px icon, the icon starts at X + (48 -
                        ' 32) \ 2 = X + 8.
                        g.DrawImage(Bmp, mR.X + ((mR.Width - mTaille) \ 2), mR.Y + 4)
                        Bmp.Dispose()
                    Case TextPosition.Left
                        stringF.Alignment = StringAlignment.Near
                        stringF.LineAlignment = StringAlignment.Center
                        Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), mTaille, mTaille)
                        ' With the caption on the left, the icon goes on the right: in an 80 px
                        ' wide button with a 32 px icon it starts at X + 80 - 4 - 32 = X + 44.
                        g.DrawImage(Bmp, mR.X + mR.Width - 4 - mTaille, mR.Y + ((mR.Height - mTaille) \ 2))
                        Bmp.Dispose()
                    Case TextPosition.Right
                        stringF.Alignment = StringAlignment.Far
                        stringF.LineAlignment = StringAlignment.Center
                        Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), mTaille, mTaille)
                        g.DrawImage(Bmp, mR.X + 4, mR.Y + ((mR.Height - mTaille) \ 2))
                        Bmp.Dispose()
                    Case TextPosition.Top
                        stringF.Alignment = StringAlignment.Center
                        stringF.LineAlignment = StringAlignment.Near
                        Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), mTaille, mTaille)
                        g.DrawImage(Bmp, mR.X + ((mR.Width - mTaille) \ 2), mR.Y + mR.Height - 4 - mTaille)
                        Bmp.Dispose()
                End Select

            Else
                stringF.Alignment = StringAlignment.Center
                stringF.LineAlignment = StringAlignment.Center
            End If
            ' The caption is laid out over the whole button, and only the StringFormat alignment
            ' keeps it clear of the icon.
            Dim TextRct As New RectangleF(mR.X, mR.Y, mR.Width, mR.Height)
            SBrush = New SolidBrush(mCol)
            g.DrawString(mText, mF, SBrush, TextRct, stringF)
            SBrush.Dispose()
            stringF.Dispose()
        End If
    End Sub
    Sub Draw(ByVal g As Graphics)
        ' An unmeasured button, whose Size is still zero, is skipped.
        If mSize.Width <= 0 Or mSize.Height <= 0 Then Exit Sub
        ' The saved state lets the translation below be undone at the end, so it does not shift
        ' the next button drawn on the same Graphics.
        Dim graphicsState As GraphicsState = g.Save

        g.TranslateTransform(mR.X, mR.Y)
        ' After the translation, the button is drawn from 0,0 using the measured Size rather than
        ' Rectangle's width and height.
        Dim Rct As New Rectangle(0, 0, mSize.Width, mSize.Height)
        Dim RectF As New RectangleF(0, 0, mSize.Width, mSize.Height)

        Dim Pen As Pen, Brush As LinearGradientBrush, TurnPath As GraphicsPath
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim Rct2 As New RectangleF(Rct.X, Rct.Y, Rct.Width, Rct.Height)
        ' Both gradient ends are Color.Transparent, so this fill leaves the toolbar background
        ' showing through the rounded shape.
        Brush = New LinearGradientBrush(Rct2, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)
        TurnPath = GetRoundedRectPath(Rct, 6)
        Dim RegionTemp As Region = New Region(TurnPath)
        g.FillRegion(Brush, RegionTemp)
        RegionTemp.Dispose()
        TurnPath.Dispose()
        Brush.Dispose()
        Dim R As New Rectangle(Rct.X, Rct.Y, Rct.Width - 1, Rct.Height - 1)
        g.DrawPath(New Pen(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, 1.0F), GetRoundedRectPath(R, 5))
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolBarPetit = True Then
            If mImageIndex > -1 Then
                Dim Bmp As New Bitmap(_oImageList.Images(mImageIndex), 16, 16)
                g.DrawImage(Bmp, Rct.X + 4, Rct.Y + 4)
                Bmp.Dispose()
            End If
        Else
            Dim stringF As New StringFormat
            If mImageIndex > -1 Then
                ' The scaled icon is made once, before its place is chosen, and is disposed after
                ' the Select.
                Dim BMP As New Bitmap(_oImageList.Images(mImageIndex), mTaille, mTaille)
                Select Case mPosText
                    Case TextPosition.Bottom
                        stringF.Alignment = StringAlignment.Center
                        stringF.LineAlignment = StringAlignment.Far
                        g.DrawImage(BMP, Rct.X + ((Rct.Width - mTaille) \ 2), Rct.Y + 4)
                    Case TextPosition.Left
                        stringF.Alignment = StringAlignment.Near
                        stringF.LineAlignment = StringAlignment.Center
                        g.DrawImage(BMP, Rct.X + Rct.Width - 4 - mTaille, Rct.Y + ((Rct.Height - mTaille) \ 2))
                    Case TextPosition.Right
                        stringF.Alignment = StringAlignment.Far
                        stringF.LineAlignment = StringAlignment.Center
                        g.DrawImage(BMP, Rct.X + 4, Rct.Y + ((Rct.Height - mTaille) \ 2))
                    Case TextPosition.Top
                        stringF.Alignment = StringAlignment.Center
                        stringF.LineAlignment = StringAlignment.Near
                        g.DrawImage(BMP, Rct.X + ((Rct.Width - mTaille) \ 2), Rct.Y + Rct.Height - 4 - mTaille)
                End Select
                BMP.Dispose()
            Else
                stringF.Alignment = StringAlignment.Center
                stringF.LineAlignment = StringAlignment.Center
            End If
            Dim SBrush As New SolidBrush(mCol)
            g.DrawString(mText, mF, SBrush, RectF, stringF)
            SBrush.Dispose()
            stringF.Dispose()
            stringF = Nothing
        End If

        ' Undoes the translation and smoothing mode set above.
        g.Restore(graphicsState)


    End Sub
    ' To get a color with an opacity
    Private Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Int16) As Color
        ' PctOpacity is a percentage of full alpha, so 80 gives 255 * 80 / 100 = 204.
        Return Color.FromArgb(255 * PctOpacity / 100, Col)
    End Function
    ' To get a round rectangle for masking
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim roundedRect As New Rectangle()
        Dim diameter As Integer
        ' The path runs clockwise from the top-left corner, each arc a quarter circle of diameter
        ' 2 * radius moved into the next corner, and CloseFigure adds the straight edges between
        ' them; for 0,0,48,52 and radius 6, the 12 px arc boxes sit at 0,0, 36,0, 36,40 and 0,40.
        diameter = (2 * radius)
        roundedRect.Location = rect.Location
        roundedRect.Size = New Size(diameter, diameter)
        Dim path As New GraphicsPath()
        path.StartFigure()
        path.AddArc(roundedRect, 180, 90)
        roundedRect.X = rect.Right - diameter
        path.AddArc(roundedRect, 270, 90)
        roundedRect.Y = rect.Bottom - diameter
        path.AddArc(roundedRect, 0, 90)
        roundedRect.X = rect.Left
        path.AddArc(roundedRect, 90, 90)
        path.CloseFigure()
        Return path
    End Function

End Class
