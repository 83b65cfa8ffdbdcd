' Dialog that edits the legend settings of a MyGraphDiagrammeLegend it holds by reference. On
' Load, Initialisation copies the graph's values into the controls while Lock is set; after that,
' each edit of a text box or check box writes the values straight back to the graph through
' ReInitProprietes. Because these writes happen live, Cancel closes the form without undoing them,
' and OK writes once more before closing.
Imports SELRAZO.Carte.Legendes

Namespace Formes.Proprietes
Public Class LegendesDiagrammes
    Public mGraph As MyGraphDiagrammeLegend
    Private Lock As Boolean = True
    Public Sub New(ByVal Gr As MyGraphDiagrammeLegend)
        MyBase.new()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        mGraph = Gr
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub DefLegende_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialisation()
    End Sub
    Public Sub Initialisation()
        ' Set before the controls are filled, because each assignment below raises a change event
        ' that would otherwise write half-loaded values back into mGraph.
        Lock = True
        mFormat.Text = mGraph.mFormat
        ListeVal.Text = mGraph.ListeValeurs
        IsImbrique.Checked = mGraph.IsImbrique
        ' IsEmpile gets the opposite of IsImbrique, and ReInitProprietes does not read IsEmpile
        ' back.
        IsEmpile.Checked = Not (mGraph.IsImbrique)
        IsMasquer.Checked = mGraph.IsMasquer
        Lock = False
    End Sub
    Private Sub ReInitProprietes()
        ' Returns while Initialisation is loading the controls, and before Load, since Lock starts
        ' True.
        If Lock = True Then Exit Sub
        Cursor = Cursors.WaitCursor
        mGraph.ListeValeurs = ListeVal.Text
        mGraph.mFormat = mFormat.Text
        mGraph.IsImbrique = IsImbrique.Checked
        mGraph.IsMasquer = IsMasquer.Checked
        Cursor = Cursors.Default
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ReInitProprietes()
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ListeVal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeVal.TextChanged, mFormat.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub IsImbrique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsImbrique.CheckedChanged, IsEmpile.CheckedChanged, IsMasquer.CheckedChanged
        ReInitProprietes()
    End Sub
End Class
End Namespace
