''' <summary>
''' Mono's RichTextBox reads the paragraph mark that ends every RTF it writes as one more line
''' break, and puts the text that follows an inner paragraph mark of an inserted RTF at the wrong
''' place. The editors therefore put coloured text in place by copying the text, then each
''' character's font and colour, into the selection; the caret ends after the copied text.
''' </summary>
Friend Module MyRtfMono
    Friend Sub RemplaceSelection(ByVal Cible As RichTextBox, ByVal Source As RichTextBox, ByVal Longueur As Integer)
        Dim Debut As Integer = Cible.SelectionStart
        Cible.SelectedText = Source.Text.Substring(0, Longueur)
        For k As Integer = 0 To Longueur - 1
            Source.Select(k, 1)
            Cible.Select(Debut + k, 1)
            Cible.SelectionFont = Source.SelectionFont
            Cible.SelectionColor = Source.SelectionColor
        Next
        Cible.Select(Debut + Longueur, 0)
    End Sub

    ''' <summary>
    ''' Replaces the selection with an RTF snapshot, without the line break read from its last
    ''' paragraph mark.
    ''' </summary>
    Friend Sub RemplaceSelectionRtf(ByVal Cible As RichTextBox, ByVal Rtf As String)
        Dim Source As New RichTextBox
        Source.Rtf = Rtf
        RemplaceSelection(Cible, Source, If(Source.Text.EndsWith(vbLf), Source.Text.Length - 1, Source.Text.Length))
        Source.Dispose()
    End Sub
End Module
