Namespace Formes.Dessin.Rasters
''' <summary>
''' Raster groups of a map (map control or GPS window). A group is a folder of georeferenced images
''' (.mir, .tif, .tab, .map, world files) opened with its subfolders. Groups are added from a folder,
''' removed, given zoom limits (DessinGroupeRastersProprietes), and each raster's own properties
''' open in DessinRastersProprietes.
''' </summary>
Public Class DessinRasters
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mAppliForm As Object
    Private mCC As Base.Divers.ICarteControl

    Public Sub New(ByVal Appliform As Object, ByVal CC As Base.Divers.ICarteControl)
        MyBase.New()
        InitializeComponent()
        mAppliForm = Appliform
        mCC = CC
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private ReadOnly Property Rasters() As Couches.Rasters.MyGroupesRasters
        Get
            Return mCC.Carte.Rasters
        End Get
    End Property

    Private Sub DessinRasters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitListeGroupes()
    End Sub

    Private Sub ReInitListeGroupes()
        LGroupes.Items.Clear()
        LRasters.Items.Clear()
        For Each G As DictionaryEntry In Rasters
            LGroupes.Items.Add(CStr(G.Key))
        Next
        If LGroupes.Items.Count > 0 Then LGroupes.SelectedIndex = 0
    End Sub

    Private Function GroupeSelectionne() As Couches.Rasters.MyRasters
        If LGroupes.SelectedItem Is Nothing Then Return Nothing
        Return Rasters(CStr(LGroupes.SelectedItem))
    End Function

    Private Sub LGroupes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LGroupes.SelectedIndexChanged
        LRasters.Items.Clear()
        Dim Rs As Couches.Rasters.MyRasters = GroupeSelectionne()
        If Rs Is Nothing Then Exit Sub
        For i As Integer = 0 To Rs.Count - 1
            LRasters.Items.Add(Rs(i).ID)
        Next
    End Sub

    Private Sub Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ajouter.Click
        Dim F As New FolderBrowserDialog
        If F.ShowDialog() <> DialogResult.OK Then Exit Sub
        Rasters.Open(F.SelectedPath, mCC.Carte, True, "")
        ReInitListeGroupes()
        Redraw()
    End Sub

    Private Sub Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Supprimer.Click
        If LGroupes.SelectedItem Is Nothing Then Exit Sub
        Rasters.Remove(CStr(LGroupes.SelectedItem))
        ReInitListeGroupes()
        Redraw()
    End Sub

    ''' <summary>
    ''' The group's zoom limits are shown and entered as percentages of the zoom factor.
    ''' </summary>
    Private Sub ProprietesGroupe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProprietesGroupe.Click
        Dim Rs As Couches.Rasters.MyRasters = GroupeSelectionne()
        If Rs Is Nothing Then Exit Sub
        Dim F As New DessinGroupeRastersProprietes(Rs.GetBounds, Rs)
        If F.ShowDialog() = DialogResult.OK Then
            Rs.ZoomLimiteInf = F.Inf.Value / 100
            Rs.ZoomLimiteSup = F.Sup.Value / 100
            Redraw()
        End If
    End Sub

    Private Sub ProprietesRaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProprietesRaster.Click, LRasters.DoubleClick
        Dim Rs As Couches.Rasters.MyRasters = GroupeSelectionne()
        If Rs Is Nothing OrElse LRasters.SelectedItem Is Nothing Then Exit Sub
        Dim F As New DessinRastersProprietes(Me, mAppliForm, TryCast(mCC, CartesControl), Rs(CStr(LRasters.SelectedItem)))
        F.Show()
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws the raster layer again, then the map, after a change.
    ''' </summary>
    Public Sub Redraw()
        mCC.Carte.RedrawRasters()
        mCC.Carte.RedrawBMPFinal()
        mCC.Carte.Invalidate()
    End Sub
End Class
End Namespace
