' Draws a floating, non-activating tip box that describes one item: a procedure with an optional
' option and argument, a macro subroutine, or a table function. Each item setter clears the fields
' of the other items. The Proc, Fonction, MacroSub and Font setters then call SetDimensions, which
' measures the same text that OnPaint later draws and sizes the control to fit it. GetProcTexte,
' GetMacroSubText and GetFoncText build that text as lines separated by carriage returns. OnPaint
' splits the text again and draws a gradient background, a border and each line in its own font
' and colour. AffichageFlottant shows the tip over the control behind MotherIntPtr, and hit tests
' answer HTTRANSPARENT.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Imaging

''' <summary>
''' Un PictureBox pouvant avec un Handle indépendant des Parents
''' </summary>
''' <remarks></remarks>
Public Class MyDescProcToolTip
    Inherits PictureBox

#Region "Membres"
    ''' <summary>
    ''' Item being described. After any setter at most one of mProc, mSub and mFonc is non-null, and
    ''' mOption and mArg appear only in the procedure text.
    ''' </summary>
    Private mProc As MyProc
    Private mOption As MyOption
    Private mArg As MyArg
    Private mSub As Configuration.MySubRoutine
    Private mFonc As MyTabFonc
    ''' <summary>
    ''' BackColor1 shows at the top and bottom of the vertical gradient and BackColor2 in its
    ''' middle. Both start as the system tooltip colour, so the background is flat until one of them
    ''' is changed.
    ''' </summary>
    Private mBackColor1 As Color = SystemColors.Info
    Private mBackColor2 As Color = SystemColors.Info
    ''' <summary>
    ''' Base font. The bold, italic and regular variants used for measuring and painting are derived
    ''' from it each time.
    ''' </summary>
    Private mFont As Font = New Font("Times New Roman", 9, FontStyle.Regular)
    Private mTextColor As Color = Drawing.Color.Black
    Private mBorderColor As Color = Drawing.Color.Black

    ''' <summary>
    ''' The hit-test message and the reply that lets mouse input go to the window beneath within the
    ''' same thread.
    ''' </summary>
    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTTRANSPARENT As Integer = (-1)
    ''' <summary>
    ''' Extended styles added in CreateParams: no taskbar button, no activation when shown or
    ''' clicked, and placement above non-topmost windows.
    ''' </summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8
    Private Const WS_EX_LAYOUTRTL As Integer = &H400000      'independant des Parents
    Private Const WS_EX_NOINHERITLAYOUT As Integer = &H100000 'independant des Parents

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild _
                                           As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, _
                                          ByVal nCmdShow As Integer) As Integer
#End Region


    '----------------------------------------------
#Region "New"
    '----------------------------------------------
    Sub New()
        Me.InitializeComponent()
    End Sub
#End Region


    '----------------------------------------------
#Region "Dispose"
    '----------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
    Private components As System.ComponentModel.IContainer

#Region "InitializeComponent"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
    End Sub
#End Region

    '----------------------------------------------
#Region "Properties"
    '----------------------------------------------

    Public Property Proc() As MyProc
        Get
            Return mProc
        End Get
        Set(ByVal Value As MyProc)
            ' mOption and mArg are kept here. ProcOption and ProcArg both clear mProc, and ProcArg
            ' also clears mOption, so a full description needs ProcArg, then ProcOption, then
            ' Proc, in that order.
            mSub = Nothing
            mFonc = Nothing
            mProc = Value
            SetDimensions()
        End Set
    End Property

    ''' <summary>
    ''' Sets the option listed under the procedure. This setter clears mProc and does not resize, so
    ''' the option is shown only once Proc is assigned again.
    ''' </summary>
    Public Property ProcOption() As MyOption
        Get
            Return mOption
        End Get
        Set(ByVal Value As MyOption)
            mSub = Nothing
            mFonc = Nothing
            mProc = Nothing
            mOption = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the argument listed under the procedure. It clears both mProc and mOption, so it must
    ''' be set before ProcOption and Proc.
    ''' </summary>
    Public Property ProcArg() As MyArg
        Get
            Return mArg
        End Get
        Set(ByVal Value As MyArg)
            mSub = Nothing
            mFonc = Nothing
            mOption = Nothing
            mProc = Nothing
            mArg = Value
        End Set
    End Property

    Public Property Fonction() As MyTabFonc
        Get
            Return mFonc
        End Get
        Set(ByVal Value As MyTabFonc)
            mSub = Nothing
            mProc = Nothing
            mArg = Nothing
            mOption = Nothing
            ' A function replaces every other item and the tip is resized to the function's text.
            mFonc = Value
            SetDimensions()
        End Set
    End Property


    Public Property MacroSub() As Configuration.MySubRoutine
        Get
            Return mSub
        End Get
        Set(ByVal Value As Configuration.MySubRoutine)
            mProc = Nothing
            mFonc = Nothing
            mArg = Nothing
            mOption = Nothing
            ' A subroutine replaces every other item, including any option or argument.
            mSub = Value
            SetDimensions()
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the control's own Font. Measuring and painting use mFont only, and assigning
    ''' a new font resizes the tip at once.
    ''' </summary>
    Public Overloads Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
            SetDimensions()
        End Set
    End Property

#End Region

    '----------------------------------------------
#Region "Properties"

    ''' <summary>
    ''' None of the colour setters invalidates the control, so a new colour appears at the next
    ''' repaint.
    ''' </summary>
    Public Property BackColor1() As System.Drawing.Color
        Get
            Return mBackColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mBackColor1 = Value
        End Set
    End Property

    Public Property BackColor2() As System.Drawing.Color
        Get
            Return mBackColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mBackColor2 = Value
        End Set
    End Property

    Public Property BorderColor() As System.Drawing.Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mBorderColor = Value
        End Set
    End Property

    Public Property TextColor() As System.Drawing.Color
        Get
            Return mTextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mTextColor = Value
        End Set
    End Property

#End Region
    '----------------------------------------------
#Region "SetDimensions"
    '----------------------------------------------
    Private Sub SetDimensions()
        Dim Taille As SizeF

        ' Only a procedure, subroutine or function is measured. With none of them, or with only an
        ' option or argument, the size stays as it is.
        If mProc Is Nothing And mSub Is Nothing And mFonc Is Nothing Then
            Exit Sub
        End If

        ' The bitmap only provides a Graphics for MeasureString and is never drawn.
        Dim Bmp As Bitmap = New Bitmap(200, 200)
        Dim g As Graphics = Graphics.FromImage(Bmp)
        ' Every line is measured in bold, whatever style OnPaint later uses for it.
        Dim fBold As New Font(mFont, FontStyle.Bold)

        If mProc Is Nothing = False Then

            Dim s As String = GetProcTexte()
            Dim l() As String = s.Split(Chr(13))
            Dim h As Integer = 0
            Dim w As Integer = 0

            ' Width is the widest line and height is the sum of the line heights. Assigning the
            ' Single results to Integer rounds them, so three lines of height 14.2 give 14, 28 and
            ' then 42.
            For i As Integer = 0 To l.Length - 1
                Taille = g.MeasureString(l(i), fBold)
                If w < Taille.Width Then w = Taille.Width
                h += Taille.Height
            Next
            Taille = New SizeF(w, h)

        ElseIf mSub Is Nothing = False Then

            Dim s As String = GetMacroSubText()
            ' MeasureString handles the embedded line breaks itself, so subroutine and function
            ' text is measured as one block.
            Taille = g.MeasureString(s, fBold)

        ElseIf Not mFonc Is Nothing Then

            Dim s As String = GetFoncText()
            Taille = g.MeasureString(s, fBold)

        End If
        fBold.Dispose()

        ' Adds five pixels of padding in each direction. For example, text measured at 143.6 by 42
        ' gives a control of 149 by 47.
        Me.Width = Taille.Width + 5 * 1
        Me.Height = Taille.Height + 5 * 1
        g.Dispose()
        Bmp.Dispose()
        Invalidate()       'force le Dessin
    End Sub

#End Region

    '----------------------------------------------
#Region "Definition des paramètres du control"
    '----------------------------------------------
    'Rendre indépendant des Parents si besoin.
    '----------------------------------------------
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' The tip never takes activation, so showing it leaves focus where it was.
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE Or WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            cp.Parent = MotherIntPtr
            ' With no parent window the tip is a pop-up (WS_POPUP in place of WS_CHILD) placed in screen
            ' coordinates; with one, a child of that window.
            If cp.Parent = IntPtr.Zero Then cp.Style = cp.Style And Not &H40000000 Or &H80000000
            Return cp
        End Get
    End Property

    '----------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '----------------------------------------------
        If m.Msg = WM_NCHITTEST Then
            ' Every hit test answers HTTRANSPARENT, so mouse input goes to the window beneath
            ' within the same thread. All other messages go to the base handler.
            m.Result = New IntPtr(HTTRANSPARENT)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    '----------------------------------------------
    Public Sub AffichageFlottant()
        '----------------------------------------------
        If Me.Handle.Equals(IntPtr.Zero) Then
            Me.CreateControl()
        End If
        Show()
        ' Control.FromHandle returns the managed control that wraps MotherIntPtr, or Nothing when
        ' none does, which leaves the tip without a parent. BringToFront then raises the tip above
        ' its siblings.
        Parent = Control.FromHandle(MotherIntPtr) : BringToFront()
    End Sub

#End Region


    '----------------------------------------------
#Region "OnPaint"
    '----------------------------------------------
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)

        ' Same guard as in SetDimensions: only the base PictureBox drawing happens when no
        ' procedure, subroutine or function is set.
        If mProc Is Nothing And mSub Is Nothing And mFonc Is Nothing Then
            Exit Sub
        End If

        Dim Painter As Graphics = pe.Graphics
        Dim rf As RectangleF

        ' The rectangle is one pixel short in each dimension, so the right and bottom edges of the
        ' border fall inside the client area.
        rf = New RectangleF(0, 0, Me.Width - 1, Me.Height - 1)

        Dim br As LinearGradientBrush
        br = New LinearGradientBrush(rf, mBackColor1, mBackColor2, LinearGradientMode.Vertical)
        ' A focus of 0.5 puts the second colour at mid-height, fading back to the first colour at
        ' the top and bottom.
        br.SetSigmaBellShape(0.5, 1)
        Painter.FillRectangle(br, rf)
        br.Dispose()

        'Dessine le Border
        Dim Bpen As New System.Drawing.Pen(mBorderColor)
        Painter.DrawRectangle(Bpen, Rectangle.Round(rf))
        Bpen.Dispose()

        Dim Mystringformat As New StringFormat()
        Mystringformat.LineAlignment = StringAlignment.Near
        Mystringformat.Alignment = StringAlignment.Near

        ' The text is rebuilt from the current item rather than reused from SetDimensions, so it
        ' matches whatever item is set at paint time.
        Dim txt() As String = Nothing
        If Not mProc Is Nothing Then
            txt = GetProcTexte().Split(Chr(13))
        ElseIf Not mSub Is Nothing Then
            txt = GetMacroSubText().Split(Chr(13))
        ElseIf Not mFonc Is Nothing Then
            txt = GetFoncText().Split(Chr(13))
        End If

        Dim aBrush As SolidBrush
        Dim rf2 As RectangleF
        Dim Size As SizeF

        ' For a subroutine or function, the first line is drawn as a bold title and the remaining
        ' lines as regular text beneath it.
        If mProc Is Nothing Then

            Dim MsgTitle As String
            Dim MsgText As String
            Dim RFTitle As SizeF

            'Ecriture du titre
            aBrush = New SolidBrush(mTextColor)
            MsgTitle = txt(0)
            MsgText = ""
            If txt.Length > 1 Then
                For i As Integer = 1 To txt.Length - 1
                    ' GetFoncText ends lines with CR LF, so splitting on CR leaves a LF at the
                    ' start of each later line. The LF is stripped here and each line is re-ended
                    ' with CR LF for DrawString.
                    MsgText += txt(i).Replace(Chr(10), "").Replace(Chr(13), "") & Chr(13) & Chr(10)
                Next
            End If
            RFTitle = Painter.MeasureString(MsgTitle, New Font(mFont, FontStyle.Bold))
            rf2 = New RectangleF(rf.X, rf.Y, rf.Width, RFTitle.Height)
            Painter.DrawString(MsgTitle, New Font(mFont, FontStyle.Bold), aBrush, rf2, Mystringformat)

            ' Visual Basic treats Nothing as an empty string in this comparison, so the body is
            ' drawn only when lines follow the title.
            If MsgText <> Nothing Then
                'Ecriture du Texte
                rf2 = New RectangleF(rf.X, rf.Y + RFTitle.Height, rf.Width, rf.Height - RFTitle.Height)
                Painter.DrawString(MsgText, mFont, aBrush, rf2, Mystringformat)
            End If

            aBrush.Dispose()

        Else

            Dim Font As Font

            ' For procedure text, each line's style comes from the prefix GetProcTexte wrote:
            ' "Procédure " is black bold, "Option " blue bold, "Argument " red bold, and
            ' description lines grey italic.
            aBrush = New SolidBrush(Drawing.Color.Gray)
            Dim mFontHeigth As Integer = 0
            For i As Integer = 0 To txt.Length - 1
                ' The brush created before the loop, or by the previous line, is disposed before a
                ' new one replaces it. The last brush is disposed after the loop.
                aBrush.Dispose()
                If txt(i).StartsWith("Procédure ") = True Then
                    aBrush = New SolidBrush(Drawing.Color.Black)
                    Font = New Font(mFont, FontStyle.Bold)

                ElseIf txt(i).StartsWith("Option ") = True Then
                    aBrush = New SolidBrush(Drawing.Color.Blue)
                    Font = New Font(mFont, FontStyle.Bold)

                ElseIf txt(i).StartsWith("Argument ") = True Then
                    aBrush = New SolidBrush(Drawing.Color.Red)
                    Font = New Font(mFont, FontStyle.Bold)

                Else
                    aBrush = New SolidBrush(Drawing.Color.Gray)
                    Font = New Font(mFont, FontStyle.Italic)
                End If

                Size = Painter.MeasureString(txt(i), Font)
                rf2 = New RectangleF(rf.X, rf.Y + mFontHeigth, rf.Width, Size.Height)
                Painter.DrawString(txt(i), Font, aBrush, rf2, Mystringformat)
                Font.Dispose()

                ' The measured heights accumulate so that each line sits directly below the
                ' previous one. Because the total is an Integer, each sum is rounded.
                mFontHeigth += Size.Height
            Next
            aBrush.Dispose()

        End If

        Mystringformat.Dispose()
        Return
    End Sub

#End Region

    '----------------------------------------------
#Region "GetProcTexte"
    '----------------------------------------------
    Private Function GetProcTexte() As String
        ' Lines are separated by CR alone, and LF is removed from every description, so splitting
        ' on CR gives one entry per line. For example, procedure "Copie" with description "Copie
        ' un fichier" gives "Procédure Copie" and "Copie un fichier".
        Dim Mystring As String = ""

        If Not mProc Is Nothing Then
            Mystring = "Procédure " & mProc.NomProc & Chr(13)
            Mystring += mProc.Description.Replace(Chr(10), "")
        End If

        If Not mOption Is Nothing Then
            Mystring += Chr(13) & "Option " & mOption.NomAvecCasse & Chr(13)
            Mystring += mOption.Description.Replace(Chr(10), "")
        End If

        If Not mArg Is Nothing Then
            ' The argument header shows its TypeValue in parentheses after the name.
            Mystring += Chr(13) & "Argument " & mArg.NomAvecCasse & ", Type (" & mArg.TypeValue & ")" & Chr(13)
            Mystring += mArg.Description.Replace(Chr(10), "")
        End If

        Return Mystring
    End Function

    Private Function GetMacroSubText() As String
        Dim Mystring As String = mSub.ToString
        Return Mystring
    End Function

    Private Function GetFoncText() As String
        ' Name and parameters form the first line, which OnPaint draws as the bold title. The
        ' definition and parameter comments each follow on their own line only when present, and
        ' an empty definition counts as absent.
        Dim Mystring As String = mFonc.NomDeLaFonction & "(" & mFonc.ParametresDeLaFonction & ")"
        If mFonc.DefinitionDeLaFonction <> Nothing Then
            Mystring += Chr(13) & Chr(10) & mFonc.DefinitionDeLaFonction
        End If
        If mFonc.HasParamsComments = True Then
            Mystring += Chr(13) & Chr(10) & mFonc.CommentairesDesParametres
        End If
        Return Mystring
    End Function
#End Region

#Region "Evenements"

    ''' <summary>
    ''' Shadows the base MouseDown event. OnMouseDown raises this event with the tip as sender and
    ''' does not call the base method, so handlers attached through the base Control type are not
    ''' run.
    ''' </summary>
    Public Shadows Event MouseDown(ByVal Sender As Object, ByVal e As MouseEventArgs)

    '----------------------------------------------
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        '----------------------------------------------
        RaiseEvent MouseDown(Me, e)
    End Sub

#End Region

End Class
