''' <summary>
''' Signature tip for the editor: ItemAdd writes the function name, its parameters with the active
''' one bold, the return type and an italic description into RT, then sizes the form to the text.
''' Typed keys go back to the editor's RichTextBox and close the tip. The base font is created on
''' load or first ItemAdd and disposed with the form.
''' </summary>
Public Class Liste_FoncParm

    Private mText As RichTextBox
    Private mEditeur As ClasseEDITEUR
    Private mFont As Font

    Private mWhereAreWe As String
    Private mIsTabFonc As Boolean
    Private mIsMatFonc As Boolean
    Private mIsClasseFonc As Boolean

    Public WriteOnly Property Editeur() As ClasseEDITEUR
        Set(ByVal value As ClasseEDITEUR)
            mEditeur = value
            mText = mEditeur.RTF
        End Set
    End Property

    Public WriteOnly Property WhereAreWe() As String
        Set(ByVal value As String)
            mWhereAreWe = value
        End Set
    End Property

    Public WriteOnly Property IsTabFonc() As Boolean
        Set(ByVal value As Boolean)
            mIsTabFonc = value
        End Set
    End Property

    Public WriteOnly Property IsMatFonc() As Boolean
        Set(ByVal value As Boolean)
            mIsMatFonc = value
        End Set
    End Property

    Public WriteOnly Property IsClasseFonc() As Boolean
        Set(ByVal value As Boolean)
            mIsClasseFonc = value
        End Set
    End Property

    Private Sub Liste_FoncParm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The same check runs in ItemAdd, so the font exists whichever of the two runs first.
        If mFont Is Nothing Then mFont = New Font("Times New Roman", 10, FontStyle.Regular)
        RT.Cursor = Nothing
    End Sub

    Private Sub Liste_FoncParm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If mFont IsNot Nothing Then
            mFont.Dispose()
            mFont = Nothing
        End If
    End Sub

    Private Sub RT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RT.KeyPress
        mText.Focus()
        ' Backspace removes the character before the caret; other characters are inserted with
        ' Lock raised. Both close the tip, then call IsListe.
        If e.KeyChar = Chr(Keys.Back) Then
            mText.SelectionStart = mText.SelectionStart - 1
            mText.SelectionLength = 1
            mText.SelectedText = ""
            Me.Dispose()
            mEditeur.IsListe()
        Else
            mEditeur.Lock = True
            mText.SelectedText = e.KeyChar
            mEditeur.Lock = False
            Me.Dispose()
            mEditeur.IsListe()
        End If
    End Sub

    Private Sub RT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RT.KeyUp
        Select Case e.KeyCode
            Case Keys.Left
                mText.SelectionStart = mText.SelectionStart - 1
                Me.Dispose()
            Case Keys.Right
                If mText.SelectionStart < mText.Text.Length Then
                    mText.SelectionStart = mText.SelectionStart + 1
                End If
                Me.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' ActiveParm is 1-based: Fonc "F", Parm {"a", "b"}, TypFonc "T" and ActiveParm 2 give "F(a, b)
    ''' as T" with b bold and the description on the next line; 0 bolds nothing.
    ''' </summary>
    Public Sub ItemAdd(ByVal Fonc As String, ByVal Parm() As String, ByVal TypFonc As String, ByVal ActiveParm As Integer, ByVal DefFonc As String)
        Dim UNO As Short, SelStart As Short
        If mFont Is Nothing Then mFont = New Font("Times New Roman", 10, FontStyle.Regular)
        RT.Text = Nothing
        RT.SelectionStart = 0
        RT.SelectedText = Fonc & "("
        RT.SelectionFont = mFont
        For UNO = 0 To UBound(Parm)
            ' Each parameter is appended, reselected to set its font, and the caret returned to
            ' the end before the separator.
            RT.SelectionStart = RT.Text.Length
            SelStart = RT.Text.Length()
            RT.SelectedText = Parm(UNO)
            RT.Select(SelStart, Parm(UNO).Length)
            If ActiveParm - 1 = UNO Then
                RT.SelectionFont = New Font(mFont, FontStyle.Bold)
            Else
                RT.SelectionFont = mFont
            End If
            RT.SelectionStart = RT.Text.Length
            If UNO < UBound(Parm) Then
                RT.SelectedText = ", "
            End If
        Next
        SelStart = RT.Text.Length()
        RT.SelectionStart = RT.Text.Length
        RT.SelectedText = ") as "
        ' Five characters is exactly the length of ") as ".
        RT.Select(SelStart, 5)
        RT.SelectionFont = mFont
        RT.SelectionStart = RT.Text.Length
        RT.SelectedText = TypFonc
        RT.SelectionFont = mFont
        RT.SelectionStart = RT.Text.Length
        ' Setting the font at the empty caret before inserting makes the description italic.
        RT.SelectionFont = New Font(mFont, FontStyle.Italic)
        RT.SelectedText = vbCrLf & DefFonc

        ' Width is 6 pixels per character of the longest line, so 40 characters give 240; height
        ' stays 40.
        Me.Width = MesureLength() * 6
        Me.Height = 40
        RT.Focus()
        RT.WordWrap = False
    End Sub

    ''' <summary>
    ''' Counts characters per line, not rendered pixel width.
    ''' </summary>
    Private Function MesureLength() As Single
        Dim UNO As Short, Longueur As Single
        For UNO = 0 To RT.Lines.Length - 1
            If Longueur < RT.Lines(UNO).Length Then
                Longueur = RT.Lines(UNO).Length
            End If
        Next
        Return Longueur
    End Function

End Class
