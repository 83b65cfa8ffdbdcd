' Stand-in for the colour picker dialog of the third-party Cyotek colour-picker library (not served
' by any package registry), used by the style dialogs of 008 (fills, borders, bullets, texts,
' arrows, colour toolstrip). Only the members the program calls: Color (alpha included) and
' ShowDialog. The dialog shows the colour, its alpha, red, green and blue values, and the system
' colour dialog for picking the hue.
Namespace Cyotek.Windows.Forms

    Public Class ColorPickerDialog
        Inherits Form

        Private ReadOnly mApercu As New Panel With {.Location = New Point(12, 12), .Size = New Size(80, 80), .BorderStyle = BorderStyle.FixedSingle}
        Private ReadOnly mValeurs(3) As NumericUpDown
        Private mLock As Boolean

        Public Sub New()
            Text = "Couleur"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(260, 150)
            Controls.Add(mApercu)
            Dim noms() As String = {"A", "R", "G", "B"}
            For i As Integer = 0 To 3
                Controls.Add(New Label With {.Text = noms(i), .Location = New Point(104, 14 + i * 24), .AutoSize = True})
                mValeurs(i) = New NumericUpDown With {.Maximum = 255, .Value = 255, .Location = New Point(124, 12 + i * 24), .Width = 60}
                AddHandler mValeurs(i).ValueChanged, AddressOf Valeur_Changed
                Controls.Add(mValeurs(i))
            Next
            Dim plus As New Button With {.Text = "...", .Location = New Point(192, 36), .Width = 56}
            AddHandler plus.Click, AddressOf Plus_Click
            Controls.Add(plus)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(92, 116)}
            Dim annuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel, .Location = New Point(174, 116)}
            Controls.Add(ok)
            Controls.Add(annuler)
            AcceptButton = ok
            CancelButton = annuler
            Color = Drawing.Color.Black
        End Sub

        Public Property Color As Color
            Get
                Return Drawing.Color.FromArgb(CInt(mValeurs(0).Value), CInt(mValeurs(1).Value), CInt(mValeurs(2).Value), CInt(mValeurs(3).Value))
            End Get
            Set(value As Color)
                mLock = True
                mValeurs(0).Value = value.A
                mValeurs(1).Value = value.R
                mValeurs(2).Value = value.G
                mValeurs(3).Value = value.B
                mLock = False
                mApercu.BackColor = Drawing.Color.FromArgb(255, value)
            End Set
        End Property

        Private Sub Valeur_Changed(sender As Object, e As EventArgs)
            If Not mLock Then mApercu.BackColor = Drawing.Color.FromArgb(255, Color)
        End Sub

        Private Sub Plus_Click(sender As Object, e As EventArgs)
            Using cd As New ColorDialog With {.Color = Color, .FullOpen = True}
                If cd.ShowDialog(Me) = DialogResult.OK Then Color = Drawing.Color.FromArgb(Color.A, cd.Color)
            End Using
        End Sub

    End Class

End Namespace
