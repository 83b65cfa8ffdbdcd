''' <summary>
''' Completion popup laid over the editor's RichTextBox. The caller fills it with ColumnAdd and
''' ItemAdd, sets Editeur and a mode flag, and may preselect with SelectItem. A double-click or Tab
''' replaces the word around the caret according to the mode. Typed characters and Left/Right go
''' back to the editor, and each handled key disposes the popup.
''' </summary>
Public Class Liste_Editeur

    Private mText As RichTextBox
    Private mEditeur As ClasseEDITEUR

    Friend WhereAreWe As String
    ''' <summary>
    ''' Mode flags are tested in this order by both insertion handlers, and the first true one
    ''' decides the replacement. When none is true, double-click and Tab insert nothing and the
    ''' popup stays open.
    ''' </summary>
    Friend IsProcedure As Boolean
    Friend IsProcedureOption As Boolean
    Friend IsOptionArgument As Boolean
    Friend IsMacroFonc As Boolean

    ''' <summary>
    ''' Also caches the editor's RichTextBox, which every handler edits, so it must be set before
    ''' the popup gets input.
    ''' </summary>
    Public WriteOnly Property Editeur() As ClasseEDITEUR
        Set(ByVal value As ClasseEDITEUR)
            mEditeur = value
            mText = mEditeur.RTF
        End Set
    End Property

    Private Sub Liste_Editeur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LV.Top = 0
        LV.Left = 0
        LV.Height = 250
        LV.SmallImageList = ImageList
    End Sub

    Private Sub Liste_Editeur_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Keeps the form as wide as the list, which ItemAdd sets to 250 or 600 pixels.
        Me.Width = LV.Width
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        Dim LastWorld As String
        Dim SuiteWord As String
        If IsProcedure Then
            LastWorld = mEditeur.LastWordSel()
            SuiteWord = mEditeur.SuiteWordSel()
            ' Mid is 1-based, so this reads the five characters before the caret: with "proc "
            ' typed and the caret at 5 it reads positions 1 to 5, matching "PROC ", and the name
            ' is inserted at the caret without replacing anything.
            If mText.SelectionStart >= 5 AndAlso UCase(Mid(mText.Text, mText.SelectionStart - 4, 5)) = "PROC " Then
                mText.SelectionLength = 0
                mText.SelectedText = GetSelectedItemText()
            Else
                ' Otherwise the word part before the caret and the rest after it are replaced
                ' together: if LastWordSel gives "ab" and SuiteWordSel "cd", the selection starts
                ' two back and spans four characters.
                mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
                mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
                mText.SelectedText = GetSelectedItemText()
            End If
            Me.Dispose()

        ElseIf IsProcedureOption Then
            LastWorld = mEditeur.LastWordSel()
            SuiteWord = mEditeur.SuiteWordSel()
            mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
            mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
            ' Option names and arguments get a trailing space after insertion.
            mText.SelectedText = GetSelectedItemText() & " "
            Me.Dispose()
        ElseIf IsOptionArgument Then
            LastWorld = mEditeur.LastWordSel()
            SuiteWord = mEditeur.SuiteWordSel()
            mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
            mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
            mText.SelectedText = GetSelectedItemText() & " "
            Me.Dispose()
        ElseIf IsMacroFonc Then
            LastWorld = mEditeur.LastWordMacro()
            SuiteWord = mEditeur.SuiteWordSel()
            ' Macro functions replace only the word before the caret, as found by LastWordMacro,
            ' and get "()" appended.
            mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
            mText.SelectionLength = Len(LastWorld)
            mText.SelectedText = GetSelectedItemText() & "()"
            Me.Dispose()
        End If
    End Sub

    Private Sub LV_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LV.KeyPress
        mText.BringToFront()
        Dim Ou As String = WhereAreWe
        ' Backspace deletes the character before the caret in the editor rather than acting on the
        ' list.
        If e.KeyChar = Chr(Keys.Back) Then
            mText.SelectionStart = mText.SelectionStart - 1
            mText.SelectionLength = 1
            mText.SelectedText = ""
            Me.Dispose()
        Else
            ' Lock is raised only while the typed character goes into the text, and IsListe is
            ' called after this popup is disposed.
            mEditeur.Lock = True
            mText.SelectedText = e.KeyChar
            mEditeur.Lock = False
            Me.Dispose()
            mEditeur.IsListe()
        End If
    End Sub

    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LV.KeyUp
        mText.BringToFront()
        Dim Ou As String = WhereAreWe
        ' Tab inserts the selected entry exactly as a double-click does.
        If e.KeyCode = Keys.Tab Then
            Dim LastWorld As String
            Dim SuiteWord As String
            If IsProcedure Then
                LastWorld = mEditeur.LastWordSel()
                SuiteWord = mEditeur.SuiteWordSel()
                If mText.SelectionStart >= 5 AndAlso UCase(Mid(mText.Text, mText.SelectionStart - 4, 5)) = "PROC " Then
                    mText.SelectionLength = 0
                    mText.SelectedText = GetSelectedItemText()
                Else
                    mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
                    mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
                    mText.SelectedText = GetSelectedItemText()
                End If
                Me.Dispose()
            ElseIf IsProcedureOption Then
                LastWorld = mEditeur.LastWordSel()
                SuiteWord = mEditeur.SuiteWordSel()
                mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
                mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
                mText.SelectedText = GetSelectedItemText() & " "
                Me.Dispose()
            ElseIf IsOptionArgument Then
                LastWorld = mEditeur.LastWordSel()
                SuiteWord = mEditeur.SuiteWordSel()
                mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
                mText.SelectionLength = Len(LastWorld) + Len(SuiteWord)
                mText.SelectedText = GetSelectedItemText() & " "
                Me.Dispose()
            ElseIf IsMacroFonc Then
                LastWorld = mEditeur.LastWordMacro()
                SuiteWord = mEditeur.SuiteWordSel()
                mText.SelectionStart = mText.SelectionStart - Len(LastWorld)
                mText.SelectionLength = Len(LastWorld)
                mText.SelectedText = GetSelectedItemText() & "()"
                Me.Dispose()
            End If
        ElseIf e.KeyCode = Keys.Left Then
            ' Left and Right move the editor caret one step and close the popup; Right does not
            ' move past the end of the text.
            mText.SelectionStart = mText.SelectionStart - 1
            Me.Dispose()
        ElseIf e.KeyCode = Keys.Right Then
            If mText.SelectionStart < Len(mText.Text) Then
                mText.SelectionStart = mText.SelectionStart + 1
            End If
            Me.Dispose()
        End If
    End Sub

    Public Sub Clear()
        LV.Clear()
    End Sub

    Public Sub ColumnAdd(ByVal Nom As String, ByVal Width As Integer)
        LV.Columns.Add(Nom, Width, HorizontalAlignment.Left)
    End Sub

    ''' <summary>
    ''' Every item gets the last image of ImageList. A SubItem widens the list to 600 pixels,
    ''' otherwise 250. Height grows to 50 per item only while it is at most 170: from 150, a fourth
    ''' item sets 200 and later items leave it.
    ''' </summary>
    Public Sub ItemAdd(ByVal Nom As String, Optional ByVal SubItem As String = Nothing)
        Dim Temp As Object = LV.Items.Add(Nom)
        LV.Items(LV.Items.Count - 1).ImageIndex = ImageList.Images.Count - 1
        If Not IsNothing(SubItem) Then
            LV.Items(LV.Items.Count - 1).SubItems(0).Text = SubItem
            LV.Width = 600
        Else
            LV.Width = 250
        End If
        If LV.Height < (LV.Items.Count * 50) And LV.Height <= 170 Then
            LV.Height = LV.Items.Count * 50
            Me.Height = LV.Items.Count * 50
        End If
    End Sub

    ''' <summary>
    ''' Index is 1-based; an index outside the list is swallowed by the empty Catch.
    ''' </summary>
    Public Sub SelectItem(ByVal Index As Integer)
        Try
            LV.Items(Index - 1).Selected = True
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetSelectedItemText() As String
        Dim Retour As String
        ' Uses the selected item, or the focused item when none is selected.
        If LV.SelectedItems.Count > 0 Then Retour = LV.SelectedItems(0).Text Else Retour = LV.FocusedItem.Text
        Return Retour
    End Function

End Class
