' A database-script editor user control that wraps the RichTextBox RT and the line-number panel
' Num, and hands editing, colouring and character lookups to a ClasseDatabaseEDITEUR created on
' Load. OuvrePGMSQL and SaveFile(Path) record the folder and file name that the parameterless
' SaveFile later writes to. Printing resets a character cursor, and PDoc_PrintPage then draws the
' text one character at a time, using each character's font, colour and position from the editor
' class, and moves the cursor on from page to page. DragEnter records the source selection of an
' internal drag so that DragDrop can move it. Events from the editor class are raised again as
' this control's own events.
Imports Selrazo.Config

Public Class DatabaseEditeurControl

    ''' <summary>
    ''' Nothing until the Load handler runs, so calling any wrapper such as Undo or Copy before Load
    ''' throws a NullReferenceException.
    ''' </summary>
    Public WithEvents mClasseEditeur As ClasseDatabaseEDITEUR
    Private mFont As Font
    Private mPath As String
    Private mFile As String
    ''' <summary>
    ''' Owned by this control: F12 and ShowObjets toggle it, and it is disposed together with the
    ''' control.
    ''' </summary>
    Private TObj As New ListeDatabaseObj(Me)
    ''' <summary>
    ''' Holds TObj's visibility as it was when CacheFenetres hid it, so AfficheFenetres can restore
    ''' it.
    ''' </summary>
    Private TObjVisible As Boolean
    ''' <summary>
    ''' Stops a second CacheFenetres call from overwriting the saved visibility with the False it
    ''' set itself.
    ''' </summary>
    Private IsAlreadyHide As Boolean = False
    ''' <summary>
    ''' TempStart and TempLength hold the source selection recorded in RT_DragEnter for an internal
    ''' drag, and RT_DragDrop reads them.
    ''' </summary>
    Private TempStart As Integer
    Private TempLength As Integer
    Public Event submit()
    Public Event PathFileChanged(ByVal Path As String, ByVal File As String)
    Public Event MyMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event GotFocusText(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event MyTextChanged()

    Private Sub EditeurControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The editor class works directly on RT and Num, so it must be wired here before any
        ' public method uses it.
        mClasseEditeur = New ClasseDatabaseEDITEUR
        mClasseEditeur.RTF = Me.RT
        mClasseEditeur.Num = Me.Num
        mClasseEditeur.mToolLV.SmallImageList = IL
    End Sub
    Public Sub Undo()
        mClasseEditeur.Undo()
    End Sub
    Public Sub Redo()
        mClasseEditeur.Redo()
    End Sub
    Public Sub Copy()
        mClasseEditeur.Copy()
    End Sub
    Public Sub Paste()
        mClasseEditeur.Paste()
    End Sub
    Public Sub Cut()
        mClasseEditeur.Cut()
    End Sub
    Public Function ListeDesOptions(ByVal Procedure As String) As String
        ListeDesOptions = mClasseEditeur.ListeDesOptions(Procedure)
    End Function

    Public Function ListeFoncTab() As String
        ListeFoncTab = mClasseEditeur.ListeFoncTab

    End Function
    Public Function ListeFoncMat() As String
        ListeFoncMat = mClasseEditeur.ListeFoncMat

    End Function
    Public Function ListeDesProc() As String
        ListeDesProc = mClasseEditeur.ListeDesProc


    End Function

    Public Sub RecolorierSelection()

        ' The second argument is the end position, not the length: a selection at 10 of length 5
        ' passes 10 and 15. CShort throws OverflowException past 32767.
        mClasseEditeur.ColorieText(CShort(RT.SelectionStart), CShort(RT.SelectionStart + RT.SelectionLength))
    End Sub

    Public Sub EffacerTout()
        ' With mPath and mFile cleared, the parameterless SaveFile has no target until one is set
        ' again.
        RT.Text() = ""
        mFile = ""
        mPath = ""
    End Sub
    Public Function Text1() As RichTextBox
        Text1 = RT


    End Function
    Public Sub OuvrePGMSQL(ByVal Path As String)
        Try
            ' LoadFile without a stream type expects RTF and throws on plain text (Mono's does not,
            ' hence the test). The file is then read as text and replaces the whole content.
            If Not System.IO.File.ReadAllText(Path).StartsWith("{\rtf") Then Throw New ArgumentException(Path)
            RT.LoadFile(Path)
        Catch ex As Exception
            ' Fallback for non-RTF files: the raw text replaces the whole content through
            ' SelectAll and SelectedText.
            Dim file As New System.IO.StreamReader(Path)
            Dim mText As String = file.ReadToEnd
            file.Close()
            RT.SelectAll()
            RT.SelectedText = mText
        End Try

        ' Runs after either branch, so the recorded name follows the file just loaded.
        PathEtFile(Path)


        Try
            ' InitRT failures are shown as a warning rather than raised, so the loaded text stays
            ' in place.
            mClasseEditeur.InitRT()
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)

        End Try

        Me.Parent.BringToFront()
    End Sub
    Private Sub PathEtFile(ByVal Chemin As String)
        ' For example, "C:\scripts\a.sql" gives the path "C:\scripts" and the file "a.sql".
        mFile = System.IO.Path.GetFileName(Chemin)
        mPath = System.IO.Path.GetDirectoryName(Chemin)
    End Sub
    Public Function Path() As String
        Path = mPath
    End Function
    Public Function File() As String
        File = mFile
    End Function

    Public Sub SaveFile(ByVal Path As String)
        ' Plain-text save, so fonts and colours are not written. The name is then recorded for
        ' later SaveFile calls.
        RT.SaveFile(Path, RichTextBoxStreamType.PlainText)
        PathEtFile(Path)
    End Sub
    Public Sub SaveFile()


        ' This needs a path set earlier by OuvrePGMSQL or SaveFile(Path).
        RT.SaveFile(System.IO.Path.Combine(mPath, mFile), RichTextBoxStreamType.PlainText)

    End Sub
    Public Sub AjoutePGMText(ByVal StrCode As String)


        ' An empty string is skipped, which avoids a needless InitRT.
        If StrCode <> "" Then
            RT.AppendText(StrCode)
            mClasseEditeur.InitRT()

        End If
    End Sub
    Public Function SelectedText() As String

        ' With nothing selected, the whole text is returned.
        If RT.SelectedText <> "" Then
            SelectedText = RT.SelectedText


        Else
            SelectedText = RT.Text

        End If
    End Function
    Public Sub ReColorieTout()
        mClasseEditeur.ColorieText(3, 0)

    End Sub

    Private Sub Num_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Num.Paint

        ' Runs on every repaint of Num and sets RT's selection font from the editor class.
        Me.RT.SelectionFont = mClasseEditeur.Font
        mClasseEditeur.DrawNumber(e.Graphics)

    End Sub
    Private Sub RT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RT.KeyUp
        If e.KeyData = Keys.F12 Then
            TObj.Visible = Not TObj.Visible

        End If
    End Sub
    Private Sub RT_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RT.SelectionChanged
        ' While a range is selected, nothing is repainted. Only caret moves refresh the numbers
        ' and raise TObj if it is shown.
        If RT.SelectionLength > 0 Then
            Exit Sub
        Else
            Num.Invalidate()
            If TObj.Visible Then TObj.BringToFront()
        End If
    End Sub
    Private Sub EditeurControl_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        TObj.Dispose()
    End Sub
    Public Sub ShowObjets()
        TObj.Visible = Not TObj.Visible

    End Sub

#Region "Impression"

    ''' <summary>
    ''' Print state shared across PrintPage calls: _iCurrChar is the index of the first character of
    ''' the next page.
    ''' </summary>
    Private _iCurrPage As Integer, _iCurrLine As Integer, _iCurrChar As Integer
    Private _sTextToPrint As String

    Public Sub ApercuImprimerPGM()
        ' Reset so that each preview starts at the first character.
        _iCurrChar = 0
        _iCurrLine = 0
        _iCurrPage = 0
        _sTextToPrint = RT.Text

        PPrev.ShowDialog()


    End Sub
    Public Sub ImprimerPGM()
        ' Reset so that each print job starts at the first character.
        _iCurrChar = 0
        _iCurrLine = 0
        _iCurrPage = 0
        _sTextToPrint = RT.Text

        PDoc.Print()


    End Sub
    Public Sub ConfigImprimerPGM()
        PSetup.ShowDialog()

    End Sub

    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim format As New StringFormat

        Dim lineFillCount As Integer
        Dim linesFilled As Integer
        ' This height sets how many lines fit on a page.
        Dim lineHeight As Single = RT.Font.GetHeight(e.Graphics)

        '   Chop off remaining printed text 
        _sTextToPrint = RT.Text.Substring(_iCurrChar)

        '   Create bounding rectangle 
        Dim marges As New RectangleF
        marges.X = e.MarginBounds.X
        marges.Y = e.MarginBounds.Y
        marges.Width = e.MarginBounds.Width
        marges.Height = e.MarginBounds.Height

        '   Adjust lenght 
        Dim iTotalDisplay As Integer = CInt(marges.Height / lineHeight)
        marges.Height = iTotalDisplay * lineHeight

        '   Create generic formatting rule 
        Dim ff As New StringFormat
        ff.Trimming = StringTrimming.Word

        '   Get the number of chars that can be printed 
        e.Graphics.MeasureString(_sTextToPrint, RT.Font, marges.Size, ff, _
                          lineFillCount, linesFilled)

        ' Position of the page's first character, subtracted from each character's position so
        ' that this character lands at the margin corner.
        Dim mPoint As Point = mClasseEditeur.GetPointChar(_iCurrChar)

        For i As Integer = 0 To lineFillCount - 1
            ' Each character is drawn inside its own Try, so a failing character is skipped and
            ' the rest of the page still prints.
            Try
                '   Get character position 
                Dim iCurrCharPosition As Integer = _iCurrChar + i

                '   Define font 
                Dim mFont As Font = mClasseEditeur.GetFontChar(iCurrCharPosition)
                Using mBrush As Brush = New SolidBrush(mClasseEditeur.GetColorChar(iCurrCharPosition))

                    '   Draw character 
                    Dim mPos As Point = mClasseEditeur.GetPointChar(iCurrCharPosition)
                    ' A character at (40, 900) on a page starting at (0, 870) with margins at
                    ' (100, 100) is drawn at (140, 130).
                    e.Graphics.DrawString(RT.Text.Substring(iCurrCharPosition, 1), mFont, mBrush, mPos.X + e.MarginBounds.X - mPoint.X, mPos.Y + e.MarginBounds.Y - mPoint.Y)
                End Using

            Catch ex As Exception

            End Try

        Next
        '   Check to see if more pages are to be printed. 
        If lineFillCount < _sTextToPrint.Length Then

            e.HasMorePages = True
            _iCurrPage += 1
            _iCurrLine += linesFilled
            _iCurrChar += lineFillCount
            _sTextToPrint = RT.Text.Substring(_iCurrChar)
        Else
            _iCurrPage = 0
            _iCurrLine = 0
            _iCurrChar = 0
            _sTextToPrint = Me.RT.Text
        End If
    End Sub

#End Region

    Private Sub RT_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragEnter

        ' An external drag is offered as a copy when it carries text. An internal drag is a move,
        ' and the source selection is recorded here.
        If Not mClasseEditeur.DragInterne Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.Text) Then
            TempStart = mClasseEditeur.mText.SelectionStart
            TempLength = mClasseEditeur.mText.SelectionLength
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub RT_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragOver

        If sender Is RT Then

            Dim NewDrop As Boolean = e.Data.GetDataPresent(DataFormats.Text)
        End If
    End Sub


    Private Sub RT_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragDrop

        ' For an external drop, a string ending in ".MAT" in any letter case is opened as a file
        ' path. Other strings are ignored.
        Dim mString As String = e.Data.GetData("System.String", True).ToString


        If Not mClasseEditeur.DragInterne Then

            If mString.ToUpper.EndsWith(".MAT") Then
                Me.OuvrePGMSQL(mString)
            End If

        ElseIf sender Is RT Then


            If e.Data.GetDataPresent(DataFormats.Text) Then

                ' The RTF form is inserted so the moved text keeps its fonts and colours. Data without it (a
                ' plain string) takes the RTF of the selection just before the selection is deleted.
                Dim MyrRtfText As String = If(e.Data.GetDataPresent(DataFormats.Rtf), e.Data.GetData(DataFormats.Rtf).ToString, Nothing)
                Dim MyText As String = e.Data.GetData(DataFormats.Text).ToString
                ' A trailing CRLF is dropped from the text.
                If MyText.EndsWith(vbCrLf) Then MyText = MyText.Remove(MyText.Length - 2, 2)

                '' We must check that the selection start isn't
                '' between the start of the selection and the end 
                '' of the selection because the text will only be 
                '' moved if it's dropped completely outside of the 
                '' original selection.
                Dim TempPosition As Integer = RT.SelectionStart

                ' Dropping after the source shifts the target left by the deleted length: with
                ' start 10, length 5 and a drop at 30, characters 10 to 14 are removed and the
                ' text is inserted at 25. A drop from 10 to 15 matches neither branch, so nothing
                ' moves.
                If TempPosition > TempStart + TempLength Then
                    RT.SelectionStart = TempStart
                    RT.SelectionLength = TempLength
                    If MyrRtfText Is Nothing Then MyrRtfText = RT.SelectedRtf
                    RT.SelectedText = ""
                    TempPosition = TempPosition - TempLength
                    RT.SelectionStart = TempPosition
                    RT.SelectionLength = 0
                    RemplaceSelectionRtf(RT, MyrRtfText)
                ElseIf TempPosition < TempStart Then
                    RT.SelectionStart = TempStart
                    RT.SelectionLength = TempLength
                    If MyrRtfText Is Nothing Then MyrRtfText = RT.SelectedRtf
                    RT.SelectedText = ""
                    RT.SelectionStart = TempPosition
                    RT.SelectionLength = 0
                    RemplaceSelectionRtf(RT, MyrRtfText)
                End If
                RT.Refresh()

            End If
        End If
    End Sub


#Region "Handles mClasseEditeur"
    Private Sub mClasseEditeur_DoDragDrop() Handles mClasseEditeur.DoDragDrop
        ' Starts a move drag of a two-space string. That data has no RTF, so RT_DragDrop takes the
        ' moved content from the selection recorded at DragEnter.
        Me.DoDragDrop("  ", DragDropEffects.Move)
    End Sub
    Private Sub mClasseEditeur_Submit() Handles mClasseEditeur.Submit
        ' The editor class's events are raised again so that the host handles only this control.
        RaiseEvent submit()
    End Sub
    Private Sub mClasseEditeur_MyMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mClasseEditeur.MyMouseUp
        RaiseEvent MyMouseUp(sender, e)
    End Sub

    Private Sub RT_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RT.GotFocus
        RaiseEvent GotFocusText(sender, e)
    End Sub

    Private Sub mClasseEditeur_TextChanged() Handles mClasseEditeur.TextChanged
        RaiseEvent MyTextChanged()
    End Sub
#End Region

    Public Sub CacheFenetres()
        ' A repeated hide returns here, which keeps the visibility saved by the first hide.
        If IsAlreadyHide Then Exit Sub
        TObjVisible = TObj.Visible

        TObj.Visible = False
        IsAlreadyHide = True

        mClasseEditeur.CacheAide()

    End Sub
    Public Sub AfficheFenetres()
        ' Without a prior CacheFenetres, TObjVisible is still False, so this call hides TObj.
        TObj.Visible = TObjVisible
        IsAlreadyHide = False

        mClasseEditeur.AfficheAide()

    End Sub
End Class
