' Draws a flat owner-painted button whose face depends on hover and left-button press state, with
' an optional 16x16 image at its left and centred text. The mouse overrides set two private flags
' and invalidate, and OnPaint reads those flags to pick fill and border colours. Several sources
' assign the same Image property, so the last one set wins: a symbol named by ImageString, an
' embedded BMP resource of the executing assembly, or a 16x16 preview rendered by the Back, Bord
' or Texte style object once its matching Is flag is True. Both constructors set the same paint
' styles.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Selrazo.Config.Déclarations

Partial Public Class Button

#Region "Methodes std"
    ''' <summary>
    ''' Designer constructor: chains to the parameterless one, which already sets the styles and
    ''' calls InitializeComponent, then registers the control with the container so the container's
    ''' disposal also disposes it.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        Me.SetStyle(ControlStyles.ResizeRedraw Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.UserPaint, True)

        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        ' UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint, and ResizeRedraw
        ' repaints the whole face on resize so the centred image and text follow the new size.
        Me.SetStyle(ControlStyles.ResizeRedraw Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.UserPaint, True)

        InitializeComponent()
    End Sub
#End Region

#Region "Class Button.ButtonType : Enumerations des styles de boutons"
    ''' <summary>
    ''' Check marks a button whose Selected value matters; a Normal button does not repaint when
    ''' Selected changes.
    ''' </summary>
    Public Enum ButtonType
        Normal = 0
        Check = 1
    End Enum
#End Region

#Region "Declaration et assesseur properties de la class"
    '- Style du bouton a inpecter si il change de style
    Private mButtonStyle As ButtonType = ButtonType.Normal
    <System.ComponentModel.DefaultValue(GetType(Button.ButtonType), "Normal")> _
    Public Property ButtonStyle() As ButtonType
        Get
            Return mButtonStyle
        End Get
        Set(ByVal Value As ButtonType)
            mButtonStyle = Value
            ' Repaint so the new style shows at once.
            Invalidate()
        End Set
    End Property

    '- Valeur mSelected de l'etat selectionne du bouton si type check
    Private mSelected As Boolean = False
    <System.ComponentModel.DefaultValue(GetType(Boolean), "False")> _
    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal Value As Boolean)
            mSelected = Value
            ' The value is stored in every case, but a Normal button skips the repaint.
            If mButtonStyle = ButtonType.Normal Then Return
            Invalidate()
        End Set
    End Property

    '- Chemin de l'image a inserer dans le bouton
    Private mImageString As String = ""
    '- Valeur boolean indiquant si l'image du bouton est un icone System ou creer dans l'application
    Friend IsMis As Boolean = False
    ''' <summary>
    ''' Setting resolves the name in order: first as a symbol, which is rendered into a new 16x16
    ''' bitmap, then as an embedded BMP resource. An empty name, a symbol that does not open, or an
    ''' unknown resource leaves Image unchanged and only resets IsMis, which is True only after a
    ''' symbol has been drawn.
    ''' </summary>
    Public Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal Value As String)
            mImageString = Value
            If mImageString <> "" Then
                If Selrazo.Config.Symboles.MySymbole.IsAssemblySymbol(mImageString) Then
                    Dim sym As Selrazo.Config.Symboles.MySymbole = Selrazo.Config.Symboles.MySymbole.Open(mImageString, True)
                    If Not sym Is Nothing Then
                        IsMis = True
                        Dim bmp As New Bitmap(16, 16)
                        Dim gr As Graphics = Graphics.FromImage(bmp)
                        sym.Draw(gr, New RectangleF(0, 0, 15, 15))
                        ' The graphics is released before the bitmap becomes the Image, so drawing
                        ' into it is finished by then.
                        gr.Dispose()
                        Image = bmp
                    Else
                        IsMis = False
                    End If
                Else
                    IsMis = False
                    If IsAssemblyBMP(mImageString) Then
                        Try
                            Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                            ' The load uses the resource name that matches the existence check,
                            ' compared against the assembly name without regard to case. If the
                            ' load fails, the empty Catch keeps the previous Image.
                            For Each resName As String In ass.GetManifestResourceNames()
                                If resName.ToUpper = ass.GetName.Name.ToUpper & "." & Value.ToUpper & ".BMP" Then
                                    Image = New Bitmap(ass.GetManifestResourceStream(resName))
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Else
                IsMis = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns True when the executing assembly embeds a resource whose name, upper-cased, equals
    ''' the assembly name plus "." plus Nom plus ".BMP". For an assembly App and Nom "Save", both
    ''' "App.Save.bmp" and "APP.SAVE.BMP" match; "App.Icons.Save.bmp" matches only if Nom is
    ''' "Icons.Save".
    ''' </summary>
    Public Shared Function IsAssemblyBMP(ByVal Nom As String) As Boolean
        Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim s() As String = ass.GetManifestResourceNames()

        Dim str As String

        For Each str In s
            If str.ToUpper = ass.GetName.Name.ToUpper & "." & Nom.ToUpper & ".BMP" Then Return True
        Next

        Return False
    End Function

    '- Texte effectif du bouton
    <System.ComponentModel.Browsable(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Invalidate()
        End Set
    End Property

    '- Action pour inpecter le fond du bouton si il change de style
    Private mBack As Selrazo.Config.IBackground
    ''' <summary>
    ''' Setting the style object rebuilds the 16x16 preview image, but only while IsBack is True.
    ''' </summary>
    Public Property Back() As Selrazo.Config.IBackground
        Get
            Return mBack
        End Get
        Set(ByVal Value As Selrazo.Config.IBackground)
            mBack = Value
            SetBackground()
        End Set
    End Property
    Private mIsBack As Boolean = False
    ''' <summary>
    ''' Turning the flag on renders the preview from Back; turning it off leaves the current Image
    ''' in place.
    ''' </summary>
    Public Property IsBack() As Boolean
        Get
            Return mIsBack
        End Get
        Set(ByVal Value As Boolean)
            mIsBack = Value
            SetBackground()
        End Set
    End Property

    Private mBord As Selrazo.Config.IBord
    ''' <summary>
    ''' Like Back: the border preview is rebuilt only while IsBord is True.
    ''' </summary>
    Public Property Bord() As Selrazo.Config.IBord
        Get
            Return mBord
        End Get
        Set(ByVal Value As Selrazo.Config.IBord)
            mBord = Value
            SetBord()
        End Set
    End Property
    Private mIsBord As Boolean = False
    ''' <summary>
    ''' Turning the flag on renders the border preview; turning it off keeps the current Image.
    ''' </summary>
    Public Property IsBord() As Boolean
        Get
            Return mIsBord
        End Get
        Set(ByVal Value As Boolean)
            mIsBord = Value
            SetBord()
        End Set
    End Property

    '- Action pour inpecter le texte du bouton si il change de style
    Private mTexte As Selrazo.Config.ITexte
    ''' <summary>
    ''' Like Back: the text preview is rebuilt only while IsTexte is True.
    ''' </summary>
    Public Property Texte() As Selrazo.Config.ITexte
        Get
            Return mTexte
        End Get
        Set(ByVal Value As Selrazo.Config.ITexte)
            mTexte = Value
            SetTexte()
        End Set
    End Property
    Private mIsTexte As Boolean = False
    Public Property IsTexte() As Boolean
        Get
            Return mIsTexte
        End Get
        Set(ByVal Value As Boolean)
            mIsTexte = Value
            SetTexte()
        End Set
    End Property
    ''' <summary>
    ''' Renders a 16x16 preview of the background style by letting mBack draw into a rectangle path
    ''' over a new bitmap, then makes that bitmap the button image. A False flag or a missing style
    ''' object returns before anything is allocated, so Image keeps its previous value.
    ''' </summary>
    Private Sub SetBackground()
        If mIsBack = False Then Return
        If mBack Is Nothing Then Return

        Dim rect As New Rectangle(0, 0, 16, 16)
        Dim path As New GraphicsPath
        path.AddRectangle(rect)

        Dim bmp As New Bitmap(16, 16)
        Dim gr As Graphics = Graphics.FromImage(bmp)

        mBack.Draw(gr, path, True)

        ' The graphics and path are released, while the bitmap lives on as the new Image.
        gr.Dispose()
        path.Dispose()

        Image = bmp


    End Sub
    ''' <summary>
    ''' Same steps as SetBackground, with the border style drawing on the rectangle path.
    ''' </summary>
    Private Sub SetBord()
        If mIsBord = False Then Return
        If mBord Is Nothing Then Return

        Dim rect As New Rectangle(0, 0, 16, 16)
        Dim path As New GraphicsPath
        path.AddRectangle(rect)

        Dim bmp As New Bitmap(16, 16)
        Dim gr As Graphics = Graphics.FromImage(bmp)

        mBord.Draw(gr, path, True)

        gr.Dispose()
        path.Dispose()

        Image = bmp


    End Sub
    ''' <summary>
    ''' Builds the text preview by drawing through the text style at point (8, 8) of a new 16x16
    ''' bitmap; a False flag or missing style returns with Image unchanged.
    ''' </summary>
    Private Sub SetTexte()
        If mIsTexte = False Then Return
        If mTexte Is Nothing Then Return

        Dim rect As New RectangleF(0, 0, 16, 16)
        Dim path As New GraphicsPath
        path.AddRectangle(rect)

        Dim bmp As New Bitmap(16, 16)
        Dim gr As Graphics = Graphics.FromImage(bmp)

        ' MacroTexte is set to "T" on the stored style object before drawing and is not restored
        ' afterwards.
        mTexte.MacroTexte = "T"
        mTexte.Draw(gr, 8, 8)

        gr.Dispose()
        path.Dispose()

        Image = bmp


    End Sub
#End Region

#Region "Modif behavior"

    '- Retour sur OnMouseEnter event, inpecte le fond car le bouton n'est plus actif
    Private mIsOnMe As Boolean = False
    ''' <summary>
    ''' Entering and leaving toggle the hover flag and raise the base events. The repaint
    ''' picks it up.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        mIsOnMe = True
        MyBase.OnMouseEnter(eventargs)
        Invalidate()
    End Sub
    '- Retour sur OnMouseLeave event, inpecte le fond car le bouton actif
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        mIsOnMe = False
        MyBase.OnMouseLeave(eventargs)
        Invalidate()
    End Sub
    ''' <summary>
    ''' True between a left-button press and its release; OnPaint reads it only while the pointer is
    ''' over the button.
    ''' </summary>
    Private mIsDown As Boolean = False
    '- Retour sur OnMouseUp event, inpecte le fond car le bouton actif
    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        ' Any other mouse button returns at once, so neither the flag nor the base handler sees
        ' it.
        If mevent.Button <> Windows.Forms.MouseButtons.Left Then Return

        mIsDown = False
        MyBase.OnMouseUp(mevent)
        Invalidate()

    End Sub
    '- Retour sur OnMouseDown event, inpecte le fond car le bouton actif
    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        If mevent.Button <> Windows.Forms.MouseButtons.Left Then Return

        mIsDown = True
        MyBase.OnMouseDown(mevent)
        Invalidate()

    End Sub


    '- Retour sur OnPaint event, inpecte le fond car le bouton actif
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' The text area defaults to the whole client rectangle and narrows further down when an
        ' image is drawn.
        Dim recT As New RectangleF(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

        pevent.Graphics.Clear(SystemColors.Control)
        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim cbleu1 As Color = CONFIG.GENERAL.ToolWindowsC1
        Dim cbleu2 As Color = CONFIG.GENERAL.ToolWindowsC2

        ' Hover picks the face: hovered and pressed uses GradientActiveCaption, hovered only uses
        ' GradientInactiveCaption, both with a steel-blue outline; away from the pointer the face
        ' is ButtonFace with an InactiveCaption outline. A press dragged off the button therefore
        ' paints as not hovered.
        If mIsOnMe = True Then
            Dim rect2 As New RectangleF(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

            If mIsDown = True Then
                Using b As New SolidBrush(SystemColors.GradientActiveCaption)
                    pevent.Graphics.FillRectangle(b, Me.ClientRectangle)
                End Using
            Else
                Using b As New SolidBrush(SystemColors.GradientInactiveCaption)
                    pevent.Graphics.FillRectangle(b, Me.ClientRectangle)
                End Using
            End If
            ' Width and height shrink by 2 because DrawRectangle covers width+1 by height+1
            ' pixels; a 100x24 client gives a 98x22 rectangle whose right edge is pixel 98, one
            ' short of the last column.
            Dim rectB As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)
            Using p As New Pen(Color.SteelBlue, 1.0F)
                pevent.Graphics.DrawRectangle(p, rectB)
            End Using

        Else
            Dim rect2 As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

            Using b As New SolidBrush(SystemColors.ButtonFace)
                pevent.Graphics.FillRectangle(b, Me.ClientRectangle)
            End Using
            Dim rectB As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)
            Using p As New Pen(SystemColors.InactiveCaption)
                pevent.Graphics.DrawRectangle(p, rectB)
            End Using

        End If

        If Image IsNot Nothing Then
            ' The image is scaled to 16x16 and drawn at x = 4, centred vertically in the client
            ' rectangle. For a height of 24 it lands at y = 4. The text area then starts 24 pixels
            ' in, which leaves 4 pixels after the image.
            Using bmpImg As New Bitmap(Image, 16, 16)
                ' CInt rounds a half to even, so a height of 25 gives (25 - 16) / 2 = 4.5, which
                ' lands at y = 4.
                pevent.Graphics.DrawImage(bmpImg, 4, CInt((Me.ClientRectangle.Height - 16) / 2))
            End Using
            recT = New RectangleF(Me.ClientRectangle.X + 24, Me.ClientRectangle.Y, Me.ClientRectangle.Width - 24, Me.ClientRectangle.Height)
        End If

        ' Centring both ways keeps the caption in the middle of whichever rectangle was chosen
        ' above.
        Dim sf As StringFormat = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' Without an image the text is centred in the full client rectangle.
        Using br As New SolidBrush(ForeColor)
            pevent.Graphics.DrawString(Text, Font, br, recT, sf)
        End Using

        sf.Dispose()

    End Sub
    ''' <summary>
    ''' Returns a new path containing just the rectangle; the caller owns the path and must dispose
    ''' it.
    ''' </summary>
    Private Function GetRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim path As New GraphicsPath()

        path.AddRectangle(rect)
        Return path
    End Function

#End Region

End Class
