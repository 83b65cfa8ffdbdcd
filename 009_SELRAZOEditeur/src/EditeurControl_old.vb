' A user control that puts a RichTextBox RT, a line-number panel Num and an object window TObj
' around a ClasseEDITEUR engine, which does the colouring, undo, clipboard work and line
' numbering. The engine is created in the Load handler, so every method that goes through
' mClasseEditeur must run after Load. Programs come in through OuvrePGM or AjoutePGMText and go
' out through SaveFile, with the folder and file name kept in mPath and mFile. Printing resets a
' character cursor and lets PDoc_PrintPage draw page after page from it. Drag and drop either
' moves text inside RT or opens a dropped .MAT path, and the engine's events are raised again as
' this control's events.
Imports System.Drawing.Printing 'Pour l'impression du texte
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions 'Regex
Imports System.Security.Permissions

#Region "My AutoCompletion Control "
Public Class EditeurControl_old
''' <summary>
''' Stays Nothing until the Load handler runs, so any call through it before Load throws a
''' NullReferenceException.
''' </summary>
Public WithEvents mClasseEditeur As ClasseEDITEUR
    Dim mFont As Font
    Dim mPath, mFile As String
    ''' <summary>
    ''' TObjVisible remembers whether TObj was shown when CacheFenetres hid it, and IsAlreadyHide
    ''' keeps a second hide from overwriting that memory.
    ''' </summary>
    Dim TObj As New ListeObj(Me), TObjVisible As Boolean, IsAlreadyHide As Boolean = False
    ''' <summary>
    ''' Source selection of an internal drag, captured in DragEnter and used in DragDrop to delete
    ''' the text before reinserting it.
    ''' </summary>
    Dim TempStart, TempLength As Integer
    ''' <summary>
    ''' Print cursor that PDoc_PrintPage reads and advances from one page to the next, so it must be
    ''' reset before each print run.
    ''' </summary>
    Dim _iCurrPage, _iCurrLine, _iCurrChar As Integer
    Dim _sTextToPrint As String

    Public Event submit()
    Public Event PathFileChanged(ByVal Path As String, ByVal File As String)
    Public Event MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event GotFocusText(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MyTextChanged()

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur de composants.
        InitializeComponent()

    End Sub

    Public Shared Sub VisualiserPGM(ByVal Code As String)
        Dim ViewCode As New Editeur.Formes.ViewCode(Code)
        ViewCode.ShowDialog()
    End Sub

    ''' <summary>
    ''' Hands RT, Num and the image list IL to the engine, which then works directly on these
    ''' controls.
    ''' </summary>
    Private Sub EditeurControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mClasseEditeur = New ClasseEDITEUR
        mClasseEditeur.RTF = RT
        mClasseEditeur.Num = Num
        mClasseEditeur.mToolLV.SmallImageList = IL
    End Sub

    Sub Undo()
        mClasseEditeur.Undo()
    End Sub

    Sub Redo()
        mClasseEditeur.Redo()
    End Sub

    Sub Copy()
        mClasseEditeur.Copy()
    End Sub

    Sub Paste()
        mClasseEditeur.Paste()
    End Sub

    Sub Cut()
        mClasseEditeur.Cut()
    End Sub

    Sub ActiverDesactiverColorisation()
        mClasseEditeur.IsActive = Not mClasseEditeur.IsActive
    End Sub

    Function ListeDesOptions(ByVal Procedure As String) As String
        Return ClasseEDITEUR.ListeDesOptions(Procedure)
    End Function

    Function ListeFoncTab() As String
        Return ClasseEDITEUR.ListeFoncTab
    End Function

    Function ListeFoncMat() As String
        Return ClasseEDITEUR.ListeFoncMat
    End Function

    Function ListeDesProc() As String
        Return ClasseEDITEUR.ListeDesProc
    End Function

    ''' <summary>
    ''' With no selection the start and end are equal.
    ''' </summary>
    Sub RecolorierSelection()
        mClasseEditeur.ColorieText(RT.SelectionStart, RT.SelectionStart + RT.SelectionLength)
    End Sub

    ''' <summary>
    ''' After this, Path() and File() return empty strings until a file is opened or saved under a
    ''' name.
    ''' </summary>
    Sub EffacerTout()
        RT.Text = ""
        mFile = ""
        mPath = ""
    End Sub

    Function Text1() As RichTextBox
        Return RT
    End Function

    ''' <summary>
    ''' Tries RTF first and falls back to plain text. Only when the text has been loaded are the
    ''' path recorded, the engine reinitialised and the parent brought to the front.
    ''' </summary>
    Sub OuvrePGM(ByVal Path As String)
        Try
            ' LoadFile reads RTF; on failure the file is read as plain text, and a missing file
            ' leaves the editor's path unchanged. Mono's LoadFile takes any text for RTF, so a
            ' file that is not RTF fails here as it does under Windows.
            If Not System.IO.File.ReadAllText(Path).StartsWith("{\rtf") Then Throw New ArgumentException(Path)
            RT.LoadFile(Path)
        Catch THE As Exception
            ' A missing file also ends up here, because ReadAllText throws, and it then leaves
            ' without touching mPath or mFile.
            If System.IO.File.Exists(Path) Then
                Dim fic As New StreamReader(Path)
                Dim Code As String = fic.ReadToEnd()
                fic.Close()
                ' Replacing the selection of all text swaps in the whole file (Mono's SelectAll selects
                ' nothing while the caret stands on the empty line after a closing line break).
                RT.Select(0, RT.TextLength)
                RT.SelectedText = Code
            Else
                Exit Sub
            End If
        End Try
        PathEtFile(Path)
        Try
            mClasseEditeur.InitRT() 'Car pas d'event textchanged
        Catch ex As Exception
            ' An engine failure is only shown as a warning, so the loaded text and the new path
            ' stay in place.
            Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
        Parent.BringToFront()
    End Sub

    ''' <summary>
    ''' The file is the last part of the path, the folder what precedes it. Example: C:\a\b.mat
    ''' gives C:\a and b.mat.
    ''' </summary>
    Private Sub PathEtFile(ByVal Chemin As String)
        mFile = System.IO.Path.GetFileName(Chemin)
        mPath = System.IO.Path.GetDirectoryName(Chemin)
    End Sub

    Function Path() As String
        Return mPath
    End Function

    Function File() As String
        Return mFile
    End Function

    ''' <summary>
    ''' Writes RT.Text, not RTF, so colours and fonts are not saved, and reopening the file takes
    ''' the plain-text branch of OuvrePGM.
    ''' </summary>
    Sub SaveFile(ByVal Path As String)
        System.IO.File.WriteAllText(Path, RT.Text)
        PathEtFile(Path)
    End Sub

    ''' <summary>
    ''' Writes back to the folder and file last set by OuvrePGM or SaveFile(Path).
    ''' </summary>
    Sub SaveFile()
        System.IO.File.WriteAllText(System.IO.Path.Combine(mPath, mFile), RT.Text)
    End Sub

    Sub AjoutePGMText(ByVal StrCode As String)
        ' An empty string is ignored, and any other text goes at the end, after which the engine
        ' is reinitialised for it.
        If StrCode <> "" Then
            RT.AppendText(StrCode)
            mClasseEditeur.InitRT()
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole text when nothing is selected, so callers always get something to work on.
    ''' </summary>
    Function SelectedText() As String
        If RT.SelectedText <> "" Then
            Return RT.SelectedText
        Else
            Return RT.Text
        End If
    End Function

    Sub ReColorieTout()
        mClasseEditeur.ColorieText(3, 0)
    End Sub

    ''' <summary>
    ''' Each repaint of the number panel first sets the font of RT's current selection, to the
    ''' engine font if it has one and otherwise to the control font.
    ''' </summary>
    Private Sub Num_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Num.Paint
        If mClasseEditeur.Font Is Nothing Then
            RT.SelectionFont = Me.Font
        Else
            RT.SelectionFont = mClasseEditeur.Font
        End If
        mClasseEditeur.DrawNumber(e.Graphics)
    End Sub

    Private Sub RT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RT.KeyUp
        If e.KeyData = Keys.F12 Then
            TObj.Visible = Not TObj.Visible
        End If
    End Sub

    ''' <summary>
    ''' While text is selected nothing is repainted, and only a plain caret move refreshes the
    ''' numbers and keeps TObj on top.
    ''' </summary>
    Private Sub RT_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RT.SelectionChanged
        If RT.SelectionLength > 0 Then Exit Sub
        Num.Invalidate()
        If TObj.Visible Then TObj.BringToFront()
    End Sub

    Private Sub EditeurControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        TObj.Dispose()
    End Sub

    Sub ShowObjets()
        TObj.Visible = Not TObj.Visible
    End Sub

    ''' <summary>
    ''' The counters are reset because PDoc_PrintPage always carries on from _iCurrChar.
    ''' </summary>
    Sub ApercuImprimerPGM()
        _iCurrChar = 0
        _iCurrLine = 0
        _iCurrPage = 0
        _sTextToPrint = RT.Text
        PPrev.ShowDialog()
    End Sub

    Sub ImprimerPGM()
        _iCurrChar = 0
        _iCurrLine = 0
        _iCurrPage = 0
        _sTextToPrint = RT.Text
        PDoc.Print()
    End Sub

    Sub ConfigImprimerPGM()
        PSetup.ShowDialog()
    End Sub

    ''' <summary>
    ''' Measures how many characters of the rest of the text fit in the margin box with word
    ''' trimming, then draws each one with its own font, colour and RT position. Positions are
    ''' shifted by P0, the first character's position, so the page starts at the top-left margin.
    ''' Example: P0 at (0, 1400) and a character at (30, 1414) print at margin plus (30, 14).
    ''' </summary>
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim stringfmt As New StringFormat
        Dim fHeight As Single = RT.Font.GetHeight(e.Graphics)
        _sTextToPrint = RT.Text.Substring(_iCurrChar)
        Dim l As New RectangleF
        l.X = e.MarginBounds.X
        l.Y = e.MarginBounds.Y
        l.Width = e.MarginBounds.Width
        l.Height = e.MarginBounds.Height
        ' Any partial line is dropped, and the height is then cut to whole
        ' lines so MeasureString never counts a partly clipped line. Example: 900 / 14 gives 64
        ' lines and a height of 896.
        Dim LignesParPage As Integer = CInt(Math.Floor(l.Height / fHeight))
        l.Height = LignesParPage * fHeight
        Dim CharactersOnPage, LinesOnPage As Integer
        Dim strfmt As New StringFormat
        strfmt.Trimming = StringTrimming.Word
        e.Graphics.MeasureString(_sTextToPrint, RT.Font, l.Size, strfmt, CharactersOnPage, LinesOnPage)
        Dim P0 As Point = mClasseEditeur.GetPointChar(_iCurrChar)
        ' A character whose font, colour or position cannot be read is skipped, and the page still
        ' prints.
        For i As Integer = 0 To CharactersOnPage - 1
            Try
                Dim K As Integer = (_iCurrChar + i)
                Dim F As Font = mClasseEditeur.GetFontChar(K)
                Using C As New SolidBrush(mClasseEditeur.GetColorChar(K))
                    Dim P As Point = mClasseEditeur.GetPointChar(K)
                    e.Graphics.DrawString(RT.Text.Substring(K, 1), F, C, (P.X + e.MarginBounds.X - P0.X), (P.Y + e.MarginBounds.Y - P0.Y))
                End Using
            Catch ex As Exception
            End Try
        Next
        ' Example: in 2000 characters with 1500 fitting per page, page one moves _iCurrChar to
        ' 1500. Page two then fits the remaining 500 and takes the else branch, which resets the
        ' cursor so the next run starts from the beginning.
        If CharactersOnPage < _sTextToPrint.Length Then 'si on est pas à la fin du texte alors il faut une page de plus !
            e.HasMorePages = True
            _iCurrPage += 1
            _iCurrLine += LinesOnPage
            _iCurrChar += CharactersOnPage
            _sTextToPrint = RT.Text.Substring(_iCurrChar)
        Else
            _iCurrPage = 0
            _iCurrLine = 0
            _iCurrChar = 0
            _sTextToPrint = RT.Text
        End If
    End Sub

    Private Sub RT_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragEnter
        ' An internal drag, one started by the engine, becomes a Move and records the source
        ' selection, while text from outside is only offered as a Copy.
        If Not mClasseEditeur.DragInterne Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            If e.Data.GetDataPresent(DataFormats.Text) Then
                TempStart = mClasseEditeur.mText.SelectionStart
                TempLength = mClasseEditeur.mText.SelectionLength
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    Private Sub RT_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragOver
        If sender Is RT Then
            If Not e.Data.GetDataPresent(DataFormats.Text) Then
            End If
        End If
    End Sub

    Private Sub RT_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragDrop
        Dim T As String = e.Data.GetData("System.String", True).ToString
        ' A drop from outside is read as a file path and opened only when it ends in .MAT, in any
        ' letter case.
        If Not mClasseEditeur.DragInterne Then
            If T.ToUpper.EndsWith(".MAT") Then
                OuvrePGM(T)
            End If
        Else
            If sender Is RT Then
                If e.Data.GetDataPresent(DataFormats.Text) Then
                    Dim DataR As String = If(e.Data.GetDataPresent(DataFormats.Rtf), e.Data.GetData(DataFormats.Rtf).ToString, Nothing)
                    Dim DataT As String = e.Data.GetData(DataFormats.Text).ToString
                    If DataT.EndsWith(ControlChars.CrLf) Then DataT = DataT.Remove(DataT.Length - 2, 2)
                    Dim Actual As Integer = RT.SelectionStart
                    ' Dropping after the source means deleting the source first pulls the target
                    ' back by TempLength. Example: source at 10, length 5, dropped at 30, so the
                    ' text goes in at 25. Dropping before the source keeps the target, and
                    ' dropping inside it does nothing.
                    If Actual > TempStart + TempLength Then
                        RT.SelectionStart = TempStart
                        RT.SelectionLength = TempLength
                        ' Without RTF in the drag data, the RTF of the source selection is read
                        ' before that selection is deleted.
                        If DataR Is Nothing Then DataR = RT.SelectedRtf
                        RT.SelectedText = ""
                        Actual -= TempLength
                        RT.SelectionStart = Actual
                        RT.SelectionLength = 0
                        RemplaceSelectionRtf(RT, DataR)
                    ElseIf Actual < TempStart Then
                        RT.SelectionStart = TempStart
                        RT.SelectionLength = TempLength
                        If DataR Is Nothing Then DataR = RT.SelectedRtf
                        RT.SelectedText = ""
                        RT.SelectionStart = Actual
                        RT.SelectionLength = 0
                        RemplaceSelectionRtf(RT, DataR)
                    End If
                    RT.Refresh()
                End If
            End If
        End If
    End Sub

    Private Sub mClasseEditeur_DoDragDrop() Handles mClasseEditeur.DoDragDrop
        ' The string only gives the drag the Text format that DragEnter and DragDrop check for,
        ' and the moved content itself comes from the RTF or the remembered source selection.
        DoDragDrop("  ", DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' This handler and the next three raise the engine's and RT's events again under this
    ''' control's event names, without changing them.
    ''' </summary>
    Private Sub mClasseEditeur_Submit() Handles mClasseEditeur.Submit
        RaiseEvent submit()
    End Sub

    Private Sub mClasseEditeur_MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mClasseEditeur.MyMouseUp
        RaiseEvent MyMouseUp(sender, e)
    End Sub

    Private Sub RT_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RT.GotFocus
        RaiseEvent GotFocusText(sender, e)
    End Sub

    Private Sub mClasseEditeur_TextChanged() Handles mClasseEditeur.TextChanged
        RaiseEvent MyTextChanged()
    End Sub

    ''' <summary>
    ''' Calling it again before AfficheFenetres does nothing, so the visibility saved by the first
    ''' call is kept.
    ''' </summary>
    Sub CacheFenetres()
        If IsAlreadyHide Then Exit Sub 'Déjà appelé une fois !
        TObjVisible = TObj.Visible
        TObj.Visible = False
        IsAlreadyHide = True
        mClasseEditeur.CacheAide()
    End Sub

    ''' <summary>
    ''' Restores TObj to the visibility saved by CacheFenetres, which is False if CacheFenetres was
    ''' never called.
    ''' </summary>
    Sub AfficheFenetres()
        TObj.Visible = TObjVisible
        IsAlreadyHide = False
        mClasseEditeur.AfficheAide()
    End Sub

End Class
#End Region
