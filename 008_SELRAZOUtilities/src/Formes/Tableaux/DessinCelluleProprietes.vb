' A dialog that edits a clone of the given cell, so no handler here writes to the Cell argument
' itself. The constructor fills the text box and margin spinners from the clone, then hooks their
' change events to Valeurs_Changed, which writes the text and both margins back into the clone and
' repaints the preview. The Texte... and Fond... buttons open the clone's own text-style and fill
' dialogs. Each repaint measures the clone and draws it centred in the preview box.
Imports Selrazo.Utilities.Tableaux

Namespace Formes.Tableaux

    ''' <summary>
    ''' Properties of one cell of a map table: its text, text style, fill and margins, on a copy
    ''' (mCell) that the cell takes back on OK (MyCellule.SetProprietes). The preview shows the cell
    ''' as the table draws it.
    ''' </summary>
    Public Class DessinCelluleProprietes
        Inherits Form

        ''' <summary>
        ''' Every handler and the preview work on this clone, and it is public, so it can still be
        ''' read after the dialog closes.
        ''' </summary>
        Public mCell As MyCellule
        Private ReadOnly Texte As New TextBox With {.Location = New Point(12, 12), .Width = 260}
        Private ReadOnly MargeX As New NumericUpDown With {.Location = New Point(96, 44), .Width = 50, .Maximum = 100}
        Private ReadOnly MargeY As New NumericUpDown With {.Location = New Point(222, 44), .Width = 50, .Maximum = 100}
        Private ReadOnly Apercu As New PictureBox With {.Location = New Point(12, 108), .Size = New Size(260, 60), .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle}
        ''' <summary>
        ''' While this is True, Valeurs_Changed returns at once; it becomes False only as the last
        ''' step of the constructor.
        ''' </summary>
        Private Lock As Boolean = True

        Public Sub New(ByVal Cell As MyCellule)
            mCell = CType(Cell.Clone, MyCellule)
            Text = "Cellule"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(284, 212)
            Texte.Text = mCell.Text
            ' NumericUpDown rejects values outside its 0 to 100 range, so the margin is clamped
            ' for display: a width of 150 shows as 100. The clone keeps 150 until a change in any
            ' field makes Valeurs_Changed rewrite both margins from the spinners.
            MargeX.Value = Math.Min(100, Math.Max(0, mCell.mMargeCellule.Width))
            MargeY.Value = Math.Min(100, Math.Max(0, mCell.mMargeCellule.Height))
            Controls.AddRange({Texte, MargeX, MargeY, Apercu,
                               New Label With {.Text = "Marge X", .Location = New Point(12, 46), .AutoSize = True},
                               New Label With {.Text = "Marge Y", .Location = New Point(160, 46), .AutoSize = True}})
            Dim BTexte As New Button With {.Text = "Texte...", .Location = New Point(12, 76), .Width = 126}
            Dim BFond As New Button With {.Text = "Fond...", .Location = New Point(146, 76), .Width = 126}
            Dim OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(116, 178)}
            Dim Annuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 178)}
            Controls.AddRange({BTexte, BFond, OK, Annuler})
            AcceptButton = OK
            CancelButton = Annuler
            AddHandler BTexte.Click, Sub()
                                         ' The text dialog edits MacroTexte, so the current text
                                         ' is copied in first. On success the new text goes into
                                         ' the text box, whose TextChanged event stores it back in
                                         ' the clone through Valeurs_Changed.
                                         mCell.mTexteCellule.MacroTexte = mCell.Text
                                         If mCell.mTexteCellule.SetProprietes() Then Texte.Text = mCell.mTexteCellule.MacroTexte
                                         Apercu.Invalidate()
                                     End Sub
            AddHandler BFond.Click, Sub()
                                        If mCell.mBackCellule.SetBackgroundSimple() Then Apercu.Invalidate()
                                    End Sub
            AddHandler Texte.TextChanged, AddressOf Valeurs_Changed
            AddHandler MargeX.ValueChanged, AddressOf Valeurs_Changed
            AddHandler MargeY.ValueChanged, AddressOf Valeurs_Changed
            AddHandler Apercu.Paint, AddressOf Apercu_Paint
            Lock = False
        End Sub

        Private Sub Valeurs_Changed(ByVal sender As Object, ByVal e As EventArgs)
            If Lock Then Exit Sub
            mCell.Text = Texte.Text
            mCell.mMargeCellule = New Size(CInt(MargeX.Value), CInt(MargeY.Value))
            Apercu.Invalidate()
        End Sub

        ''' <summary>
        ''' The cell drawn at its measured size in the middle of the preview.
        ''' </summary>
        Private Sub Apercu_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            If mCell.mCol Is Nothing Then Exit Sub
            mCell.CalculeSize(e.Graphics)
            ' Integer division centres the cell: a 100 by 20 cell in the 260 by 60 box gets its
            ' corner at (80, 20). A cell larger than the box gets a negative offset.
            mCell.Rect = New Rectangle((Apercu.Width - mCell.Width) \ 2, (Apercu.Height - mCell.Height) \ 2, mCell.Width, mCell.Height)
            mCell.Draw(e.Graphics)
        End Sub

    End Class

End Namespace
