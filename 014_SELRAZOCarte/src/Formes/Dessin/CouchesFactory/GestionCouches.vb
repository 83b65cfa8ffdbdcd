' Lists the entries of a MyListeCouches keyed by layer name and acts on the selected key.
' ReInitListe rebuilds every row from the collection after each change. ActiveBoutons enables the
' row buttons only while a key is selected. Changes are made directly on the collection passed in;
' RedessineCarte then rebuilds the final bitmap of its parent maps and repaints their control.
' Fermer closes with OK whatever was changed.
Imports Selrazo.Carte.Couches

Namespace Formes.Dessin.CouchesFactory
''' <summary>
''' The vector layers of the map (polygons, points, networks, circles, flows) in one list: each
''' row gives the layer's name, kind, label and number of items. A layer's properties window
''' (Propriétés, or a double click) and its removal redraw the map; Légende sets the legend of
''' the layer list.
''' </summary>
Public Class GestionCouches
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Held as given: removals and property changes are made on it, and its Parent is what
    ''' RedessineCarte redraws.
    ''' </summary>
    Private mCouches As MyListeCouches
    Private WithEvents Liste As New System.Windows.Forms.ListView
    Private WithEvents Proprietes As New System.Windows.Forms.Button
    Private WithEvents Supprimer As New System.Windows.Forms.Button
    Private WithEvents Legende As New System.Windows.Forms.Button
    Private WithEvents Fermer As New System.Windows.Forms.Button

    Public Sub New(ByVal Couches As MyListeCouches)
        MyBase.New()
        mCouches = Couches
        Me.Text = "Couches de la carte"
        Me.ClientSize = New System.Drawing.Size(520, 300)
        Me.MinimumSize = New System.Drawing.Size(400, 220)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Liste.View = System.Windows.Forms.View.Details
        Liste.FullRowSelect = True
        Liste.HideSelection = False
        Liste.MultiSelect = False
        Liste.Location = New System.Drawing.Point(8, 8)
        Liste.Size = New System.Drawing.Size(400, 284)
        Liste.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Liste.Columns.Add("Couche", 120)
        Liste.Columns.Add("Type", 70)
        Liste.Columns.Add("Libellé", 140)
        Liste.Columns.Add("Objets", 60, System.Windows.Forms.HorizontalAlignment.Right)
        Me.Controls.Add(Liste)
        ' Buttons stack 30 pixels apart from y 8 (8, 38, 68, 98) in the right-hand column. They
        ' are anchored top-right so they follow the window edge on resize.
        Dim Y As Integer = 8
        For Each B As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Proprietes, Supprimer, Legende, Fermer}
            B.Location = New System.Drawing.Point(416, Y)
            B.Size = New System.Drawing.Size(96, 24)
            B.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.Controls.Add(B)
            Y += 30
        Next
        Proprietes.Text = "Propriétés..."
        Supprimer.Text = "Supprimer"
        Legende.Text = "Légende..."
        Fermer.Text = "Fermer"
        ' Fermer's DialogResult closes the window with OK, and as CancelButton it also answers
        ' Escape.
        Fermer.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CancelButton = Fermer
    End Sub

    Private Sub GestionCouches_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitListe("")
    End Sub

    ''' <summary>
    ''' Every row is rebuilt, so the labels and counts shown follow the collection after any change.
    ''' Each row's Tag keeps its key for CoucheSelectionnee. When Selection matches no key, or is
    ''' empty, the first row is selected. With no layers, nothing is selected and Propriétés and
    ''' Supprimer stay disabled.
    ''' </summary>
    Private Sub ReInitListe(ByVal Selection As String)
        Liste.BeginUpdate()
        Liste.Items.Clear()
        For Each Kv As KeyValuePair(Of String, MyCoucheFactory) In mCouches
            Dim It As New System.Windows.Forms.ListViewItem(Kv.Key)
            It.SubItems.Add(Kv.Value.TypeParent.ToString)
            It.SubItems.Add(Kv.Value.LabelCouche)
            It.SubItems.Add(Kv.Value.Count.ToString)
            It.Tag = Kv.Key
            Liste.Items.Add(It)
            If Kv.Key = Selection Then It.Selected = True
        Next
        If Liste.SelectedItems.Count = 0 AndAlso Liste.Items.Count > 0 Then Liste.Items(0).Selected = True
        Liste.EndUpdate()
        ActiveBoutons()
    End Sub

    ''' <summary>
    ''' Returns the key of the selected row, or an empty string when none is selected; callers treat
    ''' the empty string as no layer.
    ''' </summary>
    Private Function CoucheSelectionnee() As String
        If Liste.SelectedItems.Count = 0 Then Return ""
        Return CStr(Liste.SelectedItems(0).Tag)
    End Function

    Private Sub ActiveBoutons()
        Dim Sel As Boolean = CoucheSelectionnee() <> ""
        Proprietes.Enabled = Sel
        Supprimer.Enabled = Sel
    End Sub

    Private Sub Liste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        ActiveBoutons()
    End Sub

    ''' <summary>
    ''' A double click takes the same path as the Propriétés button, with the same checks.
    ''' </summary>
    Private Sub Liste_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.DoubleClick
        Proprietes_Click(sender, e)
    End Sub

    Private Sub Proprietes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Proprietes.Click
        Dim Cle As String = CoucheSelectionnee()
        ' The key is checked again against the collection before it is used as an index.
        If Cle = "" OrElse Not mCouches.CleExiste(Cle) Then Exit Sub
        Dim CF As MyCoucheFactory = mCouches(Cle)
        ' The layer and the map are redrawn only when the properties window reports a change. The
        ' list is refreshed either way and keeps the same layer selected.
        If CF.SetProprietes() Then
            CF.ReDrawIA()
            RedessineCarte()
        End If
        ReInitListe(Cle)
    End Sub

    Private Sub Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Supprimer.Click
        Dim Cle As String = CoucheSelectionnee()
        If Cle = "" OrElse Not mCouches.CleExiste(Cle) Then Exit Sub
        If System.Windows.Forms.MessageBox.Show("Supprimer la couche " & Cle & " ?", Me.Text, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
        ' The layer is removed before the redraw so it no longer appears; the list then falls back
        ' to its first remaining row.
        mCouches.Remove(Cle)
        RedessineCarte()
        ReInitListe("")
    End Sub

    Private Sub Legende_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Legende.Click
        If mCouches.SetLegende() Then RedessineCarte()
    End Sub

    Private Sub RedessineCarte()
        ' With no parent maps nothing is redrawn. The final bitmap is rebuilt before Invalidate,
        ' so the repaint shows the new image.
        Dim Cs As Base.MyCartes = mCouches.Parent
        If Cs Is Nothing Then Exit Sub
        Cs.RedrawBMPFinal()
        If Cs.CarteControl IsNot Nothing Then Cs.CarteControl.P.Invalidate()
    End Sub
End Class
End Namespace
