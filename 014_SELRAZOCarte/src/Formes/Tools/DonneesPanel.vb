' Shows the map's data view in a floating window of its own. On load the view is taken out of the
' map's docked panel, which is then hidden; on closing the view is put back and the panel is shown
' again. Each choice in the two group lists is written to the docked panel's matching list and
' then read back from it. BindNomGroupes fills the name list from the map, and the view is
' reloaded only when its file differs from the selected layer's table.
Imports Selrazo.Carte.Fonctions
Imports fctclass
Imports Selrazo.Carte.Couches

Namespace Formes.Tools
Partial Public Class DonneesPanel
    Inherits ToolWindowFactory

    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Key = ToolWindowEnum.DonneesPanel

        If CC IsNot Nothing Then
            CarteControl = CC
            Me.Text = CarteControl.mDC.Fichier
            Me.TopMost = True
            Me.Owner = Appliform
        End If

        AddHandler Me.Closing, AddressOf DonneesPanel_Closing
        AddHandler Me.ResizeEnd, AddressOf DonneesPanel_ResizeEnd
    End Sub

    Private Sub DonneesPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' IsLock stops DonneesPanel_ResizeEnd from saving the bounds while the window is being set
        ' up; that handler is the only one here that checks it.
        IsLock = True

        CarteControl.mPanelDC.Panel1.Controls.Remove(CarteControl.mDC)
        CarteControl.Focus()
        CarteControl.mPanelDC.Visible = False
        CarteControl.mDC.Dock = DockStyle.Fill

        Me.SuspendLayout()
        ' Panel1 is removed and added again after the data view, so it follows the view in the
        ' Controls order that WinForms uses to lay out docked controls.
        Me.Controls.Remove(Panel1)
        Me.Controls.Add(CarteControl.mDC)
        Me.Controls.Add(Panel1)
        Me.ResumeLayout(False)

        ListeGroupe.Items.Clear()
        Dim Nom As String
        For Each Nom In System.Enum.GetNames(GetType(TypeDeParent))
            ListeGroupe.Items.Add(Nom)
        Next

        ' BindNomGroupes parses the docked panel's list, not this one. The name is copied after
        ' binding, so it replaces the first item that BindNomGroupes selects.
        ListeGroupe.Text = CarteControl.mPanelDC.ListeGroupe.Text
        BindNomGroupes()
        NomGroupe.Text = CarteControl.mPanelDC.NomGroupe.Text
        IsLock = False
    End Sub

    Private Sub ListeGroupe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGroupe.SelectedIndexChanged
        ' The docked panel's list is set and then read back, so this list shows whatever value the
        ' docked panel kept.
        CarteControl.mPanelDC.ListeGroupe.Text = ListeGroupe.Text
        ListeGroupe.Text = CarteControl.mPanelDC.ListeGroupe.Text
        Me.BindNomGroupes()

        ' ToUpper makes this test ignore case, as the parse in BindNomGroupes does. The map type
        ' has no named groups, so the name list is hidden.
        If CarteControl.mPanelDC.ListeGroupe.Text.ToUpper = "CARTE" Then
            NomGroupe.Visible = False
            Dim cof As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
            If cof Is Nothing Then Exit Sub
            If cof.TableSELRAZO Is Nothing Then Exit Sub
            ' The grid is loaded here when the docked panel's event did not load it (its handlers are set only
            ' while the map window is active).
            If CarteControl.mDC.Fichier <> cof.TableSELRAZO.Fichier Then CarteControl.mPanelDC_GroupeChanged(ListeGroupe.Text, False)
            Me.Text = cof.TableSELRAZO.Fichier

        Else
            NomGroupe.Visible = True
        End If
    End Sub

    Private Sub NomGroupe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NomGroupe.SelectedIndexChanged
        CarteControl.mPanelDC.NomGroupe.Text = NomGroupe.Text
        NomGroupe.Text = CarteControl.mPanelDC.NomGroupe.Text
        Dim cof As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        If cof Is Nothing Then Exit Sub
        If cof.TableSELRAZO Is Nothing Then Exit Sub
        ' The view is reloaded only when its file differs from the selected layer's table. The
        ' window title then follows that table's file.
        If CarteControl.mDC.Fichier <> cof.TableSELRAZO.Fichier Then CarteControl.mPanelDC_NomGroupeChanged(NomGroupe.Text, False)
        Me.Text = cof.TableSELRAZO.Fichier
    End Sub

    ''' <summary>
    ''' Gives the data view back to the map's docked panel, shown again, and records the window
    ''' as closed.
    ''' </summary>
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Me.Controls.Remove(CarteControl.mDC)
        CarteControl.mPanelDC.Panel1.Controls.Add(CarteControl.mDC)
        CarteControl.mPanelDC.SetVisibility(True)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelVisible = False
        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        onVisibilityChanged(False, ToolWindowEnum.DonneesPanel)
        DToolsDonneesPanel = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the window's size for the next opening; SetLocation keeps its place.
    ''' </summary>
    Private Sub DonneesPanel_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLock Then Exit Sub
        ' Bounds holds both the position and the size, so a window at (100,50) sized 400x300 is
        ' saved as that one rectangle.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelLocation = Bounds
        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
    End Sub

    Public Sub BindNomGroupes()
        If CarteControl.mCarte Is Nothing Then Exit Sub

        Dim TypeDeParent As TypeDeParent
        ' Parse ignores case, so "point" gives TypeDeParent.Point. Text that is not a name of the
        ' enum, including an empty string, makes Parse throw.
        TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), CarteControl.mPanelDC.ListeGroupe.Text, True)

        NomGroupe.Items.Clear()
        Select Case TypeDeParent
            ' This type has no named groups, so the name list stays empty and the Text below is
            ' left unchanged.
            Case Fonctions.TypeDeParent.Carte

            Case Fonctions.TypeDeParent.Point
                ' Only each entry's key is added, and these keys are the names offered for
                ' choosing a group.
                For Each objk As DictionaryEntry In CarteControl.mCarte.Points
                    NomGroupe.Items.Add(objk.Key)
                Next

            Case Fonctions.TypeDeParent.Flux
                For Each objk As DictionaryEntry In CarteControl.mCarte.Flux
                    NomGroupe.Items.Add(objk.Key)
                Next

            Case Fonctions.TypeDeParent.Polygone
                For Each objk As DictionaryEntry In CarteControl.mCarte.Polygones
                    NomGroupe.Items.Add(objk.Key)
                Next

            Case Fonctions.TypeDeParent.Cercle
                For Each objk As DictionaryEntry In CarteControl.mCarte.Cercles
                    NomGroupe.Items.Add(objk.Key)
                Next

            Case Fonctions.TypeDeParent.Reseau
                For Each objk As DictionaryEntry In CarteControl.mCarte.Reseaux
                    NomGroupe.Items.Add(objk.Key)
                Next

        End Select
        ' The first group of the type is shown (the docked panel's list may not be filled yet).
        If NomGroupe.Items.Count > 0 Then NomGroupe.Text = NomGroupe.Items.Item(0)

        Me.Focus()
    End Sub


End Class
End Namespace
