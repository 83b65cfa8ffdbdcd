' Settings dialog for a diagram legend. On load it copies the legend's values into its controls.
' After that, each control change is written straight back into the same legend object and the
' preview panel is repainted, so edits take effect live rather than only on OK. The Lock flag
' stops the controls from writing back half-loaded values while Initialisation fills them. IsLock
' stops the style pickers from reapplying a preset while they are refilled after an edit. Cancel
' only sets the dialog result and leaves changes already applied in place.
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Dessin
Namespace Formes.Proprietes
Public Class LegendesDiagrammes
    Public mGraph As MyGraphDiagrammeLegend
    ''' <summary>
    ''' Starts True so control events raised before or during Initialisation do nothing; only the
    ''' end of Initialisation clears it.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(Gr As MyGraphDiagrammeLegend)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mGraph = Gr
    End Sub

    Private Sub DefLegende_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Initialisation()
    End Sub
    Sub Initialisation()
        Lock = True
        mFormat.Text = mGraph.Format
        ListeVal.Text = mGraph.ListeValeurs
        IsImbrique.Checked = mGraph.IsImbrique
        ' Only IsImbrique is stored, so the stacked option is shown as its opposite.
        IsEmpile.Checked = Not mGraph.IsImbrique
        IsMasquer.Checked = mGraph.IsMasquer
        MargeX.Value = mGraph.Marge.Width
        MargeY.Value = mGraph.Marge.Height
        InitListe()
        Lock = False
    End Sub
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        Cursor = Cursors.WaitCursor
        mGraph.ListeValeurs = ListeVal.Text
        mGraph.Format = mFormat.Text
        mGraph.IsImbrique = IsImbrique.Checked
        mGraph.IsMasquer = IsMasquer.Checked
        Dim mX, mY As Integer
        mX = mGraph.Marge.Width
        mY = mGraph.Marge.Height
        Integer.TryParse(MargeX.Value, mX)
        Integer.TryParse(MargeY.Value, mY)
        mGraph.Marge = New Size(mX, mY)
        ' Invalidate raises PApercu_Paint, which redraws the legend with the values just written.
        PApercu.Invalidate()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ReInitProprietes()
        ' The controls are applied once more before OK is returned.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ListeVal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeVal.TextChanged, mFormat.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub IsImbrique_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsImbrique.CheckedChanged, IsEmpile.CheckedChanged, IsMasquer.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub MargeX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MargeX.ValueChanged, MargeY.ValueChanged
        ReInitProprietes()
    End Sub

    Dim IsLock As Boolean = False
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' The lists are refilled and the preview redrawn only when the background editor returns
        ' True. IsLock stops the refill's selection change from copying the list's preset back
        ' over the style just edited.
        If (mGraph IsNot Nothing AndAlso mGraph.Back.SetBackgroundSimple) Then
            IsLock = True
            InitListe()
            PApercu.Invalidate()
            IsLock = False
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        ' Same pattern as the background button, here for the text style editor.
        If (mGraph IsNot Nothing AndAlso mGraph.T.SetProprietes(False, False)) Then
            IsLock = True
            InitListe()
            PApercu.Invalidate()
            IsLock = False
        End If
    End Sub
    ''' <summary>
    ''' Fills both pickers with the catalogue names and images, selecting the legend's current
    ''' background and text style names. Nothing happens when there is no legend.
    ''' </summary>
    Sub InitListe()
        If (mGraph IsNot Nothing) Then
            Dim l = MyBackgrounds.Instance.ToStrings
            Dim il = MyBackgrounds.Instance.Images
            Dim itm = mGraph.Back.Nom
            SchCoul.Initialize(l, il, itm)
            l = MyTextes.Instance.ToStrings
            il = MyTextes.Instance.Images
            itm = mGraph.T.Nom
            SchText.Initialize(l, il, itm)
        End If
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If (mGraph IsNot Nothing And Not IsLock) Then
            ' The picked name selects a catalogue preset whose properties are copied into the
            ' legend's own background.
            Dim b = MyBackgrounds.Instance(SchCoul.Text)
            mGraph.Back.GetProprietesFromBackground(b)
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub SchText_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SchText.SelectedIndexChanged
        If (mGraph IsNot Nothing And Not IsLock) Then
            Dim b = MyTextes.Instance(SchText.Text)
            mGraph.T.GetProprietesFrom(b, False)
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub PApercu_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If Not (mGraph Is Nothing) Then
            ' The centre is moved to the middle of the panel only for this draw, for example (100,
            ' 50) for a 200 by 100 panel, and then restored so the legend's real position is
            ' unchanged.
            Dim P = mGraph.CenterGraph
            mGraph.CenterGraph = New PointF(PApercu.Width / 2, PApercu.Height / 2)
            mGraph.Draw(e.Graphics)
            mGraph.CenterGraph = P
        End If
    End Sub

End Class
End Namespace
