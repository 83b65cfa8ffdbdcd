''' <summary>
''' Shows a floating list of windows, one mPas-high row per entry with an optional icon and the
''' window's title, and raises Click with the window whose row is pressed. Adding or removing an
''' entry, or setting Text, Font or Image, reruns SetDimensions to resize the panel and repaint.
''' Mouse handlers on P turn the pointer's y into a row index: moving highlights that row, pressing
''' raises Click, and leaving clears the highlight and hides the panel. The native window is created
''' as a non-activating topmost tool window under Config.Déclarations.MotherIntPtr.
''' </summary>
Public Class MyListFormToolTip
    Inherits System.Windows.Forms.Panel
    Public Event Click(ByVal F As Form)
    ''' <summary>
    ''' Entries in display order. AddItem and RemoveItem take IMyForm, yet drawing, GetText and
    ''' P_MouseDown treat each entry as Form, so every entry must be both. Assigning ListForm does
    ''' not rerun SetDimensions.
    ''' </summary>
    Private mListForm As New ArrayList
    ''' <summary>
    ''' Highlighted row, or -1 for none.
    ''' </summary>
    Private mSelectedIndex As Integer = -1
    Private mPas As Integer = 22
    Private mText As String

    Private mBackColor1 As Color = Color.White
    Private mBackColor2 As Color = Color.LightSalmon
    Private mFont As New Font("Arial", 8, FontStyle.Regular)
    Private mTextColor As Color = Color.Black
    Private mImage As Image
    Private mBorderColor As Color = Color.Black

    Public Property ListForm() As ArrayList
        Get
            Return mListForm
        End Get
        Set(ByVal Value As ArrayList)
            mListForm = Value
        End Set
    End Property

    Public Overloads Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            ' SetDimensions overwrites mText with the joined window titles, so the assigned value
            ' does not last.
            SetDimensions()
        End Set
    End Property

    Public Overloads Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
            SetDimensions()
        End Set
    End Property

    Public Property BackColor1() As Color
        Get
            Return mBackColor1
        End Get
        Set(ByVal Value As Color)
            mBackColor1 = Value
        End Set
    End Property
    Public Property BackColor2() As Color
        Get
            Return mBackColor2
        End Get
        Set(ByVal Value As Color)
            mBackColor2 = Value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal Value As Color)
            mBorderColor = Value
        End Set
    End Property
    Public Property TextColor() As Color
        Get
            Return mTextColor
        End Get
        Set(ByVal Value As Color)
            mTextColor = Value
        End Set
    End Property
    Public Overloads Property Image() As Image
        Get
            Return mImage
        End Get
        Set(ByVal Value As Image)
            mImage = Value
            SetDimensions()
        End Set
    End Property

    ''' <summary>
    ''' Measuring text needs a Graphics, so a throwaway bitmap supplies one. The width leaves a 40
    ''' px margin, since the text always starts at x 24. The height is one mPas row per window, so 3
    ''' windows give 66 and an empty list gives 0.
    ''' </summary>
    Public Sub SetDimensions()
        Dim mBmp As New Bitmap(200, 200)
        Dim g As Graphics = Graphics.FromImage(mBmp)

        ' One title per line, so the measured width is that of the widest title.
        mText = GetText()
        Dim mTextSize As SizeF = g.MeasureString(mText, mFont)
        If mImage Is Nothing Then
            Width = CInt(mTextSize.Width + 40)
        Else
            Width = CInt(mTextSize.Width + 40)
        End If

        Height = mPas * mListForm.Count

        g.Dispose()
        mBmp.Dispose()
        ' Passing True also invalidates child controls, so they repaint at the new size.
        Invalidate(True)
    End Sub
    Public Sub AddItem(ByVal F As IMyForm)
        mListForm.Add(F)
        SetDimensions()
    End Sub

    Public Sub RemoveItem(ByVal F As IMyForm)
        Dim I As Integer, F2 As IMyForm
        ' Matches by reference and removes only the first match. The loop must exit after RemoveAt
        ' because its bound was fixed at the old count, and a further pass would read past the
        ' end.
        For I = 0 To mListForm.Count - 1
            F2 = ListForm.Item(I)
            If F2 Is F Then

                mListForm.RemoveAt(I)
                ' Later entries shift down one row, so a kept index could point at the wrong row
                ' or past the end.
                mSelectedIndex = -1
                If mListForm.Count <= 0 Then
                    SetDimensions()
                    Exit For
                End If
                SetDimensions()
                Exit For
            End If
        Next I

    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim g As Graphics = e.Graphics
        ' Items come first so the highlighted row paints over its normal version, and the border
        ' lines come last, over both.
        DrawItems(g)
        If mSelectedIndex > -1 Then
            DrawSelected(g)
        End If
        Dim mPen As New Pen(mBorderColor, 2)

        Dim mPen2 As New Pen(SystemColors.ActiveBorder, 1)
        Dim mPen3 As New Pen(SystemColors.InactiveCaption, 2)
        g.DrawLine(mPen, 0, 1, Width, 1)
        g.DrawLine(mPen2, 0, 2, Width, 2)
        g.DrawLine(mPen3, 2, 3, 2, Height)
        mPen.Dispose()
        mPen2.Dispose()
        mPen3.Dispose()
    End Sub

    Private Sub DrawItems(ByVal g As Graphics)
        Dim I As Integer
        For I = 0 To mListForm.Count - 1
            DrawItem(g, I)
        Next
    End Sub

    Private Sub DrawItem(ByVal g As Graphics, ByVal Index As Integer)
        ' With mPas 22, Index 2 covers y 44 to 65 across the full width. The icon sits 2 pixels
        ' below the row top at x 4, and the title box starts at x 24, centered vertically.
        Dim mRect As New RectangleF(0, mPas * Index, Width, mPas)

        Dim mBrush2 As New SolidBrush(mBackColor1)
        g.FillRectangle(mBrush2, mRect)
        mBrush2.Dispose()
        If mImage IsNot Nothing Then g.DrawImage(mImage, 4, mPas * Index + 2)

        Dim mText As String = CType(mListForm.Item(Index), Form).Text
        Dim mTextR As New RectangleF(24, mPas * Index, Width - 24, mPas)
        Dim mBrush As New SolidBrush(mTextColor)
        Dim mSF As New StringFormat
        mSF.LineAlignment = StringAlignment.Center
        mSF.Alignment = StringAlignment.Near

        g.DrawString(mText, mFont, mBrush, mTextR, mSF)
        mSF.Dispose()
        mBrush.Dispose()
    End Sub

    Private Sub DrawSelected(ByVal g As Graphics)
        ' Item throws unless mSelectedIndex is below the entry count, which is why removal resets
        ' it.
        Dim mText As String = CType(mListForm.Item(mSelectedIndex), Form).Text
        Dim mTextR As New RectangleF(0, mSelectedIndex * mPas, Width, mPas)
        Dim mBrush3 As New SolidBrush(mBackColor2)
        g.FillRectangle(mBrush3, mTextR)
        mBrush3.Dispose()
        If mImage IsNot Nothing Then g.DrawImage(mImage, 6, mSelectedIndex * mPas + 2)

        Dim mRect As New RectangleF(24, mPas * mSelectedIndex, Width - 24, mPas)
        Dim mBrush As New SolidBrush(mTextColor)
        Dim mSF As New StringFormat
        mSF.LineAlignment = StringAlignment.Center
        mSF.Alignment = StringAlignment.Near

        g.DrawString(mText, mFont, mBrush, mRect, mSF)
        mSF.Dispose()
        mBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Each title is followed by vbNewLine, and only the final character is then cut. An empty list
    ''' gives an empty string.
    ''' </summary>
    Private Function GetText() As String
        Dim mText As String = ""
        Dim I As Integer
        For I = 0 To mListForm.Count - 1
            mText += CType(mListForm.Item(I), Form).Text + vbNewLine
        Next

        If mText.Length > 0 Then
            mText = mText.Substring(0, mText.Length - 1)
        End If

        Return mText
    End Function

    Private Function GetForm(ByVal y As Integer) As IMyForm
        Dim I As Integer = GetIndex(y)
        Return mListForm.Item(I)
    End Function

    ''' <summary>
    ''' Maps a y offset to a row of mPas pixels. With 22, y from 0 to 21 gives 0 and y from 22 to 43
    ''' gives 1. The result is always at least 0, and a always ends on a multiple of mPas, so the
    ''' division is exact.
    ''' </summary>
    Private Function GetIndex(ByVal y As Integer) As Integer
        Dim a As Integer = mPas
        While y >= a
            a += mPas
        End While
        ' For y 50, a grows 22, 44, 66 and stops, giving 66 / 22 - 1 = 2.
        Return a / mPas - 1
    End Function

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        Dim F As Form = GetForm(e.Y)
        RaiseEvent Click(F)
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        ' The index is not bounded by the entry count, so rows stay valid only while y is below
        ' Height, which SetDimensions keeps at mPas times the count.
        mSelectedIndex = GetIndex(e.Y)
        P.Invalidate()

    End Sub

    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles P.MouseLeave
        mSelectedIndex = -1
        ' Leaving hides the whole panel, not just the highlight.
        Me.Visible = False
        P.Invalidate()
    End Sub
#Region "falthen the window"

    Private Const WM_NCHITTEST As Integer = &H84
    ''' <summary>
    ''' In Visual Basic this hex literal is the Integer -1.
    ''' </summary>
    Private Const HTTRANSPARENT As Integer = &HFFFFFFFF
    Private Const WS_EX_TOOLWINDOW As Integer = &H80

    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = 8
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim Cp As System.Windows.Forms.CreateParams = MyBase.CreateParams

            ' The window takes no activation on click, gets no taskbar button as a tool window,
            ' and stays above non-topmost windows.
            Cp.ExStyle = Cp.ExStyle Or WS_EX_NOACTIVATE Or WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            Cp.Parent = Config.Déclarations.MotherIntPtr
            Return Cp
        End Get
    End Property


    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' HTTRANSPARENT tells Windows to pass mouse input at this window's own surface to the
        ' window beneath. Every other message goes to the base handler.
        If m.Msg = WM_NCHITTEST Then
            m.Result = New IntPtr(HTTRANSPARENT)
        Else

            MyBase.WndProc(m)
        End If
    End Sub

#End Region
    Public Sub affichageFlottant()
        ' ShowWindow and SetParent need the native handle, so it must exist first.
        If Me.Handle.Equals(IntPtr.Zero) Then Me.CreateControl()
        Const SW_SHOWNORMAL As Integer = 1
        ShowWindow(Me.Handle, SW_SHOWNORMAL)
        ' Sets the same parent that CreateParams uses again, after showing.
        SetParent(Me.Handle, Config.Déclarations.MotherIntPtr)

    End Sub
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Int32) As Int32
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Int32

    Private Sub UserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps P matching the panel, so its y coordinates line up with the mPas rows.
        P.SetBounds(0, 0, Width, Height)
    End Sub
End Class
