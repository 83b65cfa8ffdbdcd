''' <summary>
''' Mono's RichTextBox reads the paragraph mark that ends every RTF it writes as one more line
''' break, and puts the text that follows an inner paragraph mark of an inserted RTF at the wrong
''' place. The editors therefore put coloured text in place by copying the text, then the font and
''' colour of each run of characters, into the selection; the caret ends after the copied text.
''' </summary>
Friend Module MyRtfMono
    Friend Sub RemplaceSelection(ByVal Cible As RichTextBox, ByVal Source As RichTextBox, ByVal Longueur As Integer)
        Dim Debut As Integer = Cible.SelectionStart
        Cible.SelectedText = Source.Text.Substring(0, Longueur)
        ' Characters of one font and colour are given them in a single run.
        Dim k As Integer = 0
        While k < Longueur
            Source.Select(k, 1)
            Dim Police As Font = Source.SelectionFont, Couleur As Color = Source.SelectionColor
            Dim Fin As Integer = k + 1
            Do While Fin < Longueur
                Source.Select(Fin, 1)
                If Source.SelectionColor <> Couleur OrElse Not Police.Equals(Source.SelectionFont) Then Exit Do
                Fin += 1
            Loop
            Cible.Select(Debut + k, Fin - k)
            Cible.SelectionFont = Police
            Cible.SelectionColor = Couleur
            k = Fin
        End While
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
