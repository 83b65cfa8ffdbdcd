' Dialog for the class limits, colour scheme, values and percentages of a discretisation, laid out
' as four labelled rows above OK and Annuler. The two combo boxes are filled with the presets of
' the shared limits and colour scheme lists, then take the caller's current names. The four fields
' are public and this form keeps no copy, so the caller reads them back after OK.
Namespace Formes.Discretisation
    ''' <summary>
    ''' Classes of the Discretisation tool: the set of class limits (TI, a preset of 008's Bornes
    ''' list), the colour scheme (SchCoul, a preset of the SchemaCouleurs list), and the values and
    ''' percentages kept with them; the caller reads the four on OK.
    ''' </summary>
    Public Class NbClasses
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        Public WithEvents TI As New System.Windows.Forms.ComboBox
        Public WithEvents SchCoul As New System.Windows.Forms.ComboBox
        Public WithEvents Valeurs As New System.Windows.Forms.TextBox
        Public WithEvents Pct As New System.Windows.Forms.TextBox
        Private WithEvents BoutonOK As New System.Windows.Forms.Button
        Private WithEvents BoutonAnnuler As New System.Windows.Forms.Button

        Public Sub New(ByVal Bornes As String, ByVal V As String, ByVal P As String, ByVal Schema As String)
            MyBase.New()
            Me.Text = "Discrétisation"
            Me.ClientSize = New Size(328, 160)
            ' Both lists are loaded before the texts are set, so a name matching a preset shows as
            ' that entry. A name missing from the list still appears as typed text, since the
            ' combo boxes keep their default editable style.
            TI.Items.AddRange(Selrazo.Utilities.Dessin.MyBornes.Instance.GetListe(False).ToArray)
            SchCoul.Items.AddRange(Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.GetListe(False).ToArray)
            TI.Text = Bornes
            SchCoul.Text = Schema
            Valeurs.Text = V
            Pct.Text = P
            Dim Y As Integer = 8
            ' Each row puts its label at x 8 and its control at x 112, starting at y 8 and moving
            ' down 28 pixels a row. The four rows sit at 8, 36, 64 and 92, clear of the buttons at
            ' 128.
            For Each Ligne As KeyValuePair(Of String, Control) In {New KeyValuePair(Of String, Control)("Bornes", TI), New KeyValuePair(Of String, Control)("Couleurs", SchCoul),
                                                                  New KeyValuePair(Of String, Control)("Valeurs", Valeurs), New KeyValuePair(Of String, Control)("Pourcentages", Pct)}
                Dim L As New Label
                L.Text = Ligne.Key
                L.SetBounds(8, Y + 2, 96, 16)
                Ligne.Value.SetBounds(112, Y, 208, 21)
                PanelControls.Controls.AddRange(New Control() {L, Ligne.Value})
                Y += 28
            Next
            BoutonOK.Text = "OK"
            BoutonOK.SetBounds(144, 128, 84, 24)
            BoutonAnnuler.Text = "Annuler"
            BoutonAnnuler.SetBounds(236, 128, 84, 24)
            PanelControls.Controls.AddRange(New Control() {BoutonOK, BoutonAnnuler})
        End Sub

        Private Sub BoutonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonOK.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub BoutonAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
    End Class
End Namespace
