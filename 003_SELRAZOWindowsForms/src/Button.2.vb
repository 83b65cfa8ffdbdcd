' Draws a button entirely by itself. The constructors turn on user painting and start a 100 ms
' timer; the timer ticks and the mouse handlers only invalidate, and OnPaint then rebuilds the
' whole face from the current state. Mouse enter, leave, down and up set two flags that choose the
' gradient direction and the border geometry. The decoration comes from the first of these that
' applies: the Back, Bord or Texte object whose matching Is flag is set, then a symbol named by
' ImageString, then Image. The caption is centred in whatever space remains, and ImageString is
' the saved setting that Symbole exposes to the designer.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config.Symboles


Public Class Button
    Inherits System.Windows.Forms.Button

#Region "Déclarations"


    ''' <summary>
    ''' Each flag lets OnPaint use the matching Back, Bord or Texte object; OnPaint checks them in
    ''' that order and draws only the first whose flag is set and whose object is present.
    ''' </summary>
    Private mIsBack As Boolean = False
    Private mIsBord As Boolean = False
    Private mIsTexte As Boolean = False

    Private mBack As Config.IBackground
    Private mBord As SELRAZO.Config.IBord
    Private mTexte As SELRAZO.Config.ITexte

    ''' <summary>
    ''' Pressed state, set only by the left mouse button, and hover state; OnPaint reads both to
    ''' pick the gradient direction and the border offsets.
    ''' </summary>
    Private mIsDown As Boolean = False
    Private mIsOnMe As Boolean = False

    Private mImageString As String = ""

    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread; each tick repaints the control.
    ''' </summary>
    Private WithEvents oTimer As New Timer

    ''' <summary>
    ''' Set by the ImageString setter when the name opens as a symbol; OnPaint then draws that
    ''' symbol in place of Image.
    ''' </summary>
    Friend IsMis As Boolean = False

#End Region


#Region "Methodes"


#Region "Creation"
    ''' <summary>
    ''' Delegates to the parameterless constructor, which already sets the paint styles, and
    ''' registers the button with the container so the container disposes it.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' Required for Windows.Forms Class Composition Designer support
        Me.New()
        MyBase.SetStyle( _
         ControlStyles.AllPaintingInWmPaint Or _
         ControlStyles.ResizeRedraw Or _
         ControlStyles.UserPaint, True)

        Container.Add(Me)
    End Sub
Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.SetStyle( _
        ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.ResizeRedraw Or _
        ControlStyles.UserPaint, True)

        InitializeComponent()

        ' Starts the repaint timer at 100 ms, which gives about ten repaints a second for the life
        ' of the control.
        oTimer.Enabled = True
        oTimer.Interval = 100


        'Add any initialization after the InitializeComponent() call
    End Sub
    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing the timer stops its Tick repaints before the base control is torn down.
        If disposing Then
            oTimer.Dispose()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

#Region "Symboles"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue("")> _
    Public Property ImageString() As String
        Get
            ImageString = mImageString
        End Get
        Set(ByVal Value As String)
            mImageString = Value
            ' An empty name only stores the value; IsMis and Image keep whatever they had before.
            If mImageString <> "" Then
                ' Here the symbol is only opened to check it; the opened object is dropped, and
                ' OnPaint opens it again on each paint.
                If MySymbole.IsAssemblySymbol(mImageString) Then
                    Dim oS As MySymbole = MySymbole.Open(mImageString, True)
                    If Not oS Is Nothing Then
                        IsMis = True
                    Else
                        IsMis = False
                    End If
                    Me.Invalidate()
                Else
                    IsMis = False
                    ' Loads the embedded bitmap "SELRAZO.Windows.Forms.<name>.bmp", for example
                    ' "Save" gives "SELRAZO.Windows.Forms.Save.bmp". Any failure, such as a
                    ' missing resource, is swallowed and Image keeps its previous value.
                    Try
                        Dim oAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                        Me.Image = New Bitmap(oAssembly.GetManifestResourceStream("SELRAZO.Windows.Forms." & mImageString & ".bmp"))
                        Me.Invalidate()
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from serialization because it only wraps ImageString, which is the value that gets
    ''' saved; the getter builds a new MySymboleChoice from the name on every read.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.TypeConverter(GetType(SELRAZO.Windows.Forms.TypeConverters.MySymboleConverter))> _
    <System.ComponentModel.Editor(GetType(SELRAZO.Windows.Forms.TypeConverters.MySymboleUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Symbole() As SELRAZO.Windows.Forms.TypeConverters.MySymboleChoice
        Get
            Dim oMySymbole As New SELRAZO.Windows.Forms.TypeConverters.MySymboleChoice(mImageString)
            Return oMySymbole
        End Get
        Set(ByVal Value As SELRAZO.Windows.Forms.TypeConverters.MySymboleChoice)
            ' Nothing clears the name; both paths go through the ImageString setter, like any
            ' other value.
            If Value IsNot Nothing Then
                ImageString = Value.Nom
            Else
                ImageString = ""
            End If
        End Set
    End Property

#End Region

#Region "Parametres"
    Public Property IsBack() As Boolean
        Get
            Return mIsBack
        End Get
        Set(ByVal Value As Boolean)
            mIsBack = Value
        End Set
    End Property
    Public Property IsBord() As Boolean
        Get
            Return mIsBord
        End Get
        Set(ByVal Value As Boolean)
            mIsBord = Value
        End Set
    End Property
    Public Property IsTexte() As Boolean
        Get
            Return mIsTexte
        End Get
        Set(ByVal Value As Boolean)
            mIsTexte = Value
        End Set
    End Property

#End Region

#Region "Back"
    Public Property Back() As Config.IBackground
        Get
            If Not mBack Is Nothing Then
                Return mBack
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Config.IBackground)
            mBack = Value
        End Set
    End Property
    Public Property Bord() As SELRAZO.Config.IBord
        Get
            If Not mBord Is Nothing Then
                Return mBord
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As SELRAZO.Config.IBord)
            mBord = Value
        End Set
    End Property
    Public Property Texte() As SELRAZO.Config.ITexte
        Get
            If Not mTexte Is Nothing Then
                Return mTexte
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As SELRAZO.Config.ITexte)
            mTexte = Value
        End Set
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' The hover flag switches the OnPaint branch, and Invalidate repaints at once instead of
    ''' waiting for the next timer tick.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal EventArgs As EventArgs)
        mIsOnMe = True
        MyBase.OnMouseEnter(EventArgs)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal EventArgs As EventArgs)
        mIsOnMe = False
        MyBase.OnMouseLeave(EventArgs)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Only the left button changes the pressed state; every button reaches the base class.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        If mevent.Button = MouseButtons.Left Then
            mIsDown = False
            MyBase.OnMouseUp(mevent)
            Invalidate()
        Else
            MyBase.OnMouseUp(mevent)
        End If
    End Sub

    ''' <summary>
    ''' Only the left button sets the pressed flag; together with the hover flag, this moves the
    ''' orange border by one pixel.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        If mevent.Button = MouseButtons.Left Then
            mIsDown = True
            MyBase.OnMouseDown(mevent)
            Invalidate()
        Else
            MyBase.OnMouseDown(mevent)
        End If
    End Sub

    ''' <summary>
    ''' Steps run in this order: clear, background, border, icon or text, caption. All geometry
    ''' comes from the client area.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' Layout uses the whole client area; the Graphics clip still limits output to the invalid part.
        pevent = New System.Windows.Forms.PaintEventArgs(pevent.Graphics, Me.ClientRectangle)

        Dim oBounds As Rectangle
        Dim oBrush As LinearGradientBrush
        Dim oRectF As RectangleF

        ' The caption area defaults to the whole client area. Each icon branch narrows it to start
        ' 24 pixels in: a 4-pixel margin, the 16-pixel icon and a 4-pixel gap.
        Dim oTextRectF As New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

        'Color to bottom
        pevent.Graphics.Clear(SystemColors.Control)

        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        '1ere etape dessin background

        Dim C1 As Color = Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        Dim C2 As Color = Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2

        ' When hovered, the gradient runs from C2 to C1, the reverse of the idle branch, and an
        ' orange outline is drawn inside a 1-pixel C2 outline.
        If mIsOnMe = True Then

            'Draw background
            oRectF = New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

            oBrush = New LinearGradientBrush(oRectF, C2, C1, LinearGradientMode.ForwardDiagonal)
            FillRectPath(pevent.Graphics, oBrush, pevent.ClipRectangle, 5)
            oBrush.Dispose()

            'draw border

            If mIsDown = True Then
                ' Pressing moves the orange border down and right by one pixel: for a 100x30
                ' client area the rectangle is (1,1,99,29) instead of (0,0,98,28).
                oBounds = New Rectangle(pevent.ClipRectangle.X + 1, _
                      pevent.ClipRectangle.Y + 1, _
                      pevent.ClipRectangle.Width - 1, _
                      pevent.ClipRectangle.Height - 1)
            Else
                oBounds = New Rectangle(pevent.ClipRectangle.X, _
                      pevent.ClipRectangle.Y, _
                      pevent.ClipRectangle.Width - 2, _
                      pevent.ClipRectangle.Height - 2)
            End If

            DrawRectPath(pevent.Graphics, OpacityColor(Color.Orange, 80), 2.0F, oBounds, 5)

            ' The outer 1-pixel C2 outline uses (0,0,W-1,H-1), for example (0,0,99,29), so its
            ' right and bottom lines fall on the last pixel column and row.
            oBounds = New Rectangle(pevent.ClipRectangle.X, _
                      pevent.ClipRectangle.Y, _
                      pevent.ClipRectangle.Width - 1, _
                      pevent.ClipRectangle.Height - 1)

            DrawRectPath(pevent.Graphics, C2, 1.0F, oBounds, 5)

        Else

            'Draw background
            oRectF = New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)
            oBrush = New LinearGradientBrush(oRectF, C1, C2, LinearGradientMode.ForwardDiagonal)
            FillRectPath(pevent.Graphics, oBrush, pevent.ClipRectangle, 5)
            oBrush.Dispose()


            'draw border
            oBounds = New Rectangle(pevent.ClipRectangle.X - 2, _
                                    pevent.ClipRectangle.Y - 2, _
                                    pevent.ClipRectangle.Width + 1, _
                                    pevent.ClipRectangle.Height + 1)
            Dim C4 As Color

            ' C4 is C2 darkened by 10 in each channel and clamped at 0; for example, (5,120,200)
            ' becomes (0,110,190).
            C4 = Color.FromArgb(255, Math.Max(0, C2.R - 10), Math.Max(0, C2.G - 10), Math.Max(0, C2.B - 10))
            DrawRectPath(pevent.Graphics, C4, 2.0F, oBounds, 5)
        End If


        'Draw text

        If mIsBack And mBack IsNot Nothing Then

            ' A 16-pixel square at x 4, centred vertically. For a height of 30 its top is
            ' (30-16)/2 = 7; CInt rounds half to even, so a height of 31 gives 7.5, which becomes
            ' 8.
            Dim [oR] As New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
            Dim oPath As New GraphicsPath
            oPath.AddRectangle([oR])

            mBack.Draw(pevent.Graphics, oPath, True)

            oPath.Dispose()

            oTextRectF = New RectangleF(pevent.ClipRectangle.X + 24, _
                                     pevent.ClipRectangle.Y, _
                                     pevent.ClipRectangle.Width - 24, _
                                     pevent.ClipRectangle.Height)
        ElseIf mIsBord And mBord IsNot Nothing Then
            Dim [oR] As New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
            Dim oPath As New GraphicsPath
            oPath.AddRectangle([oR])

            mBord.Draw(pevent.Graphics, oPath, True)

            oPath.Dispose()

            oTextRectF = New RectangleF(pevent.ClipRectangle.X + 24, _
                                     pevent.ClipRectangle.Y, _
                                     pevent.ClipRectangle.Width - 24, _
                                     pevent.ClipRectangle.Height)
        ElseIf mIsTexte And mTexte IsNot Nothing Then
            ' Texte draws the control's Text itself, centred on the client area; because IsTexte
            ' is set, the caption step further down is skipped.
            mTexte.MacroTexte = Me.Text
            mTexte.Draw(pevent.Graphics, CInt(pevent.ClipRectangle.Width / 2), CInt(pevent.ClipRectangle.Height / 2))
            oTextRectF = New RectangleF(pevent.ClipRectangle.X + 24, _
                        pevent.ClipRectangle.Y, _
                        pevent.ClipRectangle.Width - 24, _
                        pevent.ClipRectangle.Height)
        ElseIf IsMis Then
            ' The symbol is reopened on every paint; if it fails to open, nothing is drawn and the
            ' caption keeps the full width.
            Dim oSymbole As MySymbole = MySymbole.Open(mImageString, True)
            If Not oSymbole Is Nothing Then
                Dim R As New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
                oSymbole.Draw(pevent.Graphics, R)
                oTextRectF = New RectangleF(pevent.ClipRectangle.X + 24, _
                        pevent.ClipRectangle.Y, _
                        pevent.ClipRectangle.Width - 24, _
                        pevent.ClipRectangle.Height)
            End If

        ElseIf Not Me.Image Is Nothing Then
            ' Image is scaled into a temporary 16x16 bitmap, which is disposed right after it is
            ' drawn.
            Using oIcon As New Bitmap(MyBase.Image, 16, 16)
                pevent.Graphics.DrawImage(oIcon, 4, CInt((pevent.ClipRectangle.Height - 16) / 2))
            End Using
            oTextRectF = New RectangleF(pevent.ClipRectangle.X + 24, _
                        pevent.ClipRectangle.Y, _
                        pevent.ClipRectangle.Width - 24, _
                        pevent.ClipRectangle.Height)
        End If

        ' The caption is skipped whenever IsTexte is True, even when Texte is Nothing and nothing
        ' else drew the text.
        If Not mIsTexte Then
            Dim oStringF As New StringFormat
            oStringF.Alignment = StringAlignment.Center
            oStringF.LineAlignment = StringAlignment.Center

            Using oTextBrush As New SolidBrush(Me.ForeColor)
                pevent.Graphics.DrawString(Me.Text, Me.Font, oTextBrush, oTextRectF, oStringF)
            End Using
            oStringF.Dispose()
        End If

    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Alpha is the given percentage of 255, so 80 gives CInt(204.0) = 204; the RGB values come
    ''' from Col.
    ''' </summary>
    Private Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        Return Color.FromArgb(CInt(255 * PctOpacity / 100), Col)
    End Function

    ''' <summary>
    ''' Returns a path holding just the rectangle; callers own the path and dispose it.
    ''' </summary>
    Private Function GetRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath
        path.AddRectangle(rect)
        Return path
    End Function

    ''' <summary>
    ''' Fills through a Region built from the path, and disposes both after the fill.
    ''' </summary>
    Private Sub FillRectPath(ByVal g As Graphics, ByVal oFill As Brush, ByVal rect As Rectangle, ByVal radius As Integer)
        Using oPath As GraphicsPath = GetRectPath(rect, radius)
            Using oRegion As New Region(oPath)
                g.FillRegion(oFill, oRegion)
            End Using
        End Using
    End Sub

    Private Sub DrawRectPath(ByVal g As Graphics, ByVal col As Color, ByVal penWidth As Single, ByVal rect As Rectangle, ByVal radius As Integer)
        Using oPen As New Pen(col, penWidth)
            Using oPath As GraphicsPath = GetRectPath(rect, radius)
                g.DrawPath(oPen, oPath)
            End Using
        End Using
    End Sub
#End Region

#Region "Sub"

    ''' <summary>
    ''' On every resize, sets the window region to the full rectangle (0,0,Width,Height), so drawing
    ''' and hit-testing stay within those bounds.
    ''' </summary>
    Private Sub Button_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim path As GraphicsPath = GetRectPath(New Rectangle(0, 0, Width, Height), 10)

        Region = New Region(path)
        path.Dispose()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Repaints on every tick, so values that are read only in OnPaint, such as the Config colours
    ''' and the symbol, show up without any input event.
    ''' </summary>
    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        Invalidate()
    End Sub
End Class
