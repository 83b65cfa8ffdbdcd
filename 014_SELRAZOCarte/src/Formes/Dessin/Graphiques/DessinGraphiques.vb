' Edits a map's chart collection through one current chart, mGraphique. ReInitListe refills the ID
' list and selects that chart, AfficheGraphique copies its values into the boxes, and Appliquer
' copies them back. Lock is set while the code itself fills the controls, so that ListeID's change
' handler ignores those changes. IsApplique records any add, removal or apply, and Fermer turns it
' into OK or Cancel for the caller.
Imports Selrazo.Carte.Couches.Graphiques

Namespace Formes.Dessin.Graphiques
''' <summary>
''' The charts (.mmg files) placed on the map: pick one, add or remove one, and set its file,
''' centre, size and transparent colour. Appliquer writes the values to the chart; the caller
''' redraws the map. Opened on one chart, the window shows only that one and closes with OK
''' after Appliquer.
''' </summary>
Public Class DessinGraphiques
    Private mGraphiques As MyGraphiques
    Private mGraphique As MyGraphique
    ''' <summary>
    ''' True when the window was opened on one chart; Load then disables the list, Ajouter and
    ''' Supprimer.
    ''' </summary>
    Private IsUnique As Boolean
    ''' <summary>
    ''' Starts True so no handler acts on the controls before the first ReInitListe has filled them.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Set by any add, removal or apply; Fermer returns OK when it is set and Cancel otherwise.
    ''' </summary>
    Private IsApplique As Boolean = False

    Public Sub New(ByVal Gs As MyGraphiques)
        InitializeComponent()
        mGraphiques = Gs
    End Sub

    Public Sub New(ByVal Gs As MyGraphiques, ByVal G As MyGraphique)
        Me.New(Gs)
        mGraphique = G
        ' A chart of Nothing behaves like the first constructor: the whole list is shown, with the
        ' first chart current.
        IsUnique = G IsNot Nothing
    End Sub

    Private Sub DessinGraphiques_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Ajouter.Enabled = Not IsUnique
        Supprimer.Enabled = Not IsUnique
        ListeID.Enabled = Not IsUnique
        ReInitListe()
    End Sub

    ''' <summary>
    ''' Refills the list with the IDs of the charts and selects the current chart (the first one
    ''' when none is current).
    ''' </summary>
    Private Sub ReInitListe()
        ' Lock keeps the ListeID handler from reloading mGraphique while Items and SelectedItem
        ' are set here.
        Lock = True
        ListeID.Items.Clear()
        For i As Integer = 0 To mGraphiques.Count - 1
            ListeID.Items.Add(mGraphiques(i).ID)
        Next
        ' After a removal mGraphique is Nothing, so the first remaining chart becomes current.
        ' With no charts it stays Nothing, and AfficheGraphique disables the boxes.
        If mGraphique Is Nothing AndAlso mGraphiques.Count > 0 Then mGraphique = mGraphiques(0)
        If mGraphique IsNot Nothing Then ListeID.SelectedItem = mGraphique.ID
        Lock = False
        AfficheGraphique()
    End Sub

    ''' <summary>
    ''' Fills the boxes from the current chart, or disables them when there is none. Each number
    ''' goes through Borne, because a NumericUpDown throws when its Value is set outside its range.
    ''' </summary>
    Private Sub AfficheGraphique()
        Lock = True
        Dim Actif As Boolean = mGraphique IsNot Nothing
        Path.Enabled = Actif : Parcourir.Enabled = Actif : X.Enabled = Actif : Y.Enabled = Actif
        L.Enabled = Actif : H.Enabled = Actif : IsTransparent.Enabled = Actif : PTrans.Enabled = Actif
        Appliquer.Enabled = Actif
        If Actif Then
            Path.Text = mGraphique.Fichier
            X.Value = Borne(X, mGraphique.Position.X)
            Y.Value = Borne(Y, mGraphique.Position.Y)
            L.Value = Borne(L, mGraphique.Size.Width)
            H.Value = Borne(H, mGraphique.Size.Height)
            IsTransparent.Checked = mGraphique.IsCouleurTransparent
            ' An empty transparent colour shows as white, so a later Appliquer stores white.
            PTrans.BackColor = If(mGraphique.CouleurTransparent.IsEmpty, Color.White, mGraphique.CouleurTransparent)
        Else
            Path.Text = ""
        End If
        Info.Text = ""
        Lock = False
    End Sub

    ''' <summary>
    ''' Clamps V into the box's range: with Minimum 0 and Maximum 1000, V = 1500 gives 1000 and V =
    ''' -5 gives 0.
    ''' </summary>
    Private Shared Function Borne(ByVal N As NumericUpDown, ByVal V As Integer) As Decimal
        Return Math.Max(N.Minimum, Math.Min(N.Maximum, CDec(V)))
    End Function

    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If Lock OrElse ListeID.SelectedItem Is Nothing Then Exit Sub
        ' The chart is looked up by the ID shown, which ReInitListe took from the collection.
        mGraphique = mGraphiques(CStr(ListeID.SelectedItem))
        AfficheGraphique()
    End Sub

    ''' <summary>
    ''' A new chart, 300 by 200 in the middle of the map, whose file is asked for at once.
    ''' </summary>
    Private Sub Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ajouter.Click
        ' The chart is created only once a file is chosen; cancelling the file dialog adds
        ' nothing.
        Dim Fichier As String = ChoisirFichier()
        If Fichier = "" Then Exit Sub
        Dim G As New MyGraphique
        G.ID = mGraphiques.GetFreeID("Graphique ")
        G.Size = New Size(300, 200)
        If mGraphiques.oC IsNot Nothing Then
            ' The position is half of oC's mWidth and mHeight: 800 by 600 gives (400, 300).
            ' Integer division drops the half pixel of odd sizes.
            G.Position = New Point(mGraphiques.oC.mWidth \ 2, mGraphiques.oC.mHeight \ 2)
        Else
            G.Position = New Point(200, 150)
        End If
        G.Fichier = Fichier
        ' The chart joins the collection at once and becomes current, so it counts as a change
        ' even if Appliquer is never pressed.
        mGraphiques.Add(G)
        mGraphique = G
        IsApplique = True
        ReInitListe()
    End Sub

    Private Sub Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Supprimer.Click
        If mGraphique Is Nothing Then Exit Sub
        ' Removal is by ID. Clearing mGraphique makes ReInitListe move to the first remaining
        ' chart.
        mGraphiques.Remove(mGraphique.ID)
        mGraphique = Nothing
        IsApplique = True
        ReInitListe()
    End Sub

    Private Function ChoisirFichier() As String
        Dim F As New Selrazo.Windows.Forms.Librairies.OpenFile
        F.Filter = "Graphiques (*.mmg)|*.mmg"
        ' Returns an empty string when the dialog is cancelled or the chosen file does not exist.
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso IO.File.Exists(F.FileName) Then Return F.FileName
        Return ""
    End Function

    Private Sub Parcourir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parcourir.Click
        Dim Fichier As String = ChoisirFichier()
        ' Only the box changes here; the chart takes the new file on Appliquer.
        If Fichier <> "" Then Path.Text = Fichier
    End Sub

    Private Sub PTrans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PTrans.Click
        Dim C As New System.Windows.Forms.ColorDialog
        C.Color = PTrans.BackColor
        If C.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            PTrans.BackColor = C.Color
            ' Choosing a colour also turns transparency on.
            IsTransparent.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the values to the chart. A file that does not exist is refused.
    ''' </summary>
    Private Sub Appliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If mGraphique Is Nothing Then Exit Sub
        ' An empty path is accepted and clears the chart's file. Only a non-empty path to a
        ' missing file is refused, with the reason shown in Info.
        If Path.Text <> "" AndAlso Not IO.File.Exists(Path.Text) Then
            Info.Text = "Le fichier " & Path.Text & " n'existe pas."
            Exit Sub
        End If
        mGraphique.Fichier = Path.Text
        mGraphique.Position = New Point(CInt(X.Value), CInt(Y.Value))
        mGraphique.Size = New Size(CInt(L.Value), CInt(H.Value))
        mGraphique.IsCouleurTransparent = IsTransparent.Checked
        mGraphique.CouleurTransparent = PTrans.BackColor
        IsApplique = True
        If IsUnique Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' OK tells the caller that the collection or a chart changed and the map needs redrawing.
        Me.DialogResult = If(IsApplique, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
        Me.Close()
    End Sub
End Class
End Namespace
