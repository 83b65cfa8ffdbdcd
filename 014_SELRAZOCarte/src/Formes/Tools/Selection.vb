' A floating tool window for map selections: its buttons switch the map control into a selection
' mode or act on the current selection, and two color pickers restyle the borders and fills of the
' selected layer. The constructor builds the buttons, then stores the map control. Every button
' click is routed through HoverGradient_Click, using the button's Tag string. The color handlers
' change either the selected items or the whole layer, then redraw in three steps. Moving or
' closing the window writes its state to the configuration and saves it at once.
#Region "Imports"

Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Symbole
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Design
Imports Selrazo.Carte.Formes.Actives
#End Region

Namespace Formes.Tools
Public Class Selection
    Inherits ToolWindowFactory

    ''' <summary>
    ''' The map control is stored only after LoadBoutons has run. For this reason the color handlers
    ''' test CarteControl for Nothing before using it.
    ''' </summary>
    Public Sub New(ByVal AppliForm As Object, ByVal CC As CartesControl)
        InitializeComponent()
        MyToolStripColors1.DisplayStyle = ToolStripItemDisplayStyle.Image
        MyToolStripColors1.Initialize()
        LoadBoutons()

        CarteControl = CC
        Key = ToolWindowEnum.Selection
        TopMost = True
        Owner = AppliForm

    End Sub
#Region "Implementation"


    Public Overloads Overrides Sub HoverGradient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Id stays empty for a sender of any other type, so no case matches and the click only
        ' repaints.
        Dim Id As String = ""
        If TypeOf (sender) Is HoverGradientButton Then
            Id = CType(sender, HoverGradientButton).Tag
        ElseIf TypeOf (sender) Is MyToolStripButton Then
            Id = CType(sender, MyToolStripButton).Tag
        End If

        Dim CF As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        ' With no selected layer the click does nothing at all, not even a repaint.
        If CF Is Nothing Then Exit Sub
        Select Case Id
            Case "C_RECT_SEL"
                CarteControl.PassageModeSelectionRectangle()
            Case "C_CERCLE_SEL"
                CarteControl.PassageModeSelectionCercle()
            Case "C_LASSO_SEL"
                CarteControl.PassageModeSelectionLasso()
            Case "C_SUPPRIMER_SEL"
                CarteControl.ClearSelected(True)
            Case "C_CENTROID_SEL"
                CarteControl.PassageModeCentroid()
            Case "C_INTERSECTION_SEL"
                CarteControl.PassageModeIntersection()
            Case "C_INCLUS_SEL"
                CarteControl.PassageModeInclusion()

            Case "C_BACK_SEL"

            Case "C_BORD_SEL"

            Case "C_PUCE_SEL"
                CarteControl.Puces()
            Case "C_INVERSER_SEL"
                CarteControl.InverserSelection()
            Case "C_STATS_SEL"
                ' Stats, data view and export run only when the layer has selected IDs. Otherwise
                ' the click just repaints.
                If CF.SelectedIDs.Count > 0 Then CarteControl.VisualiserStatsSelection()
            Case "C_DONNEES_SEL"
                If CF.SelectedIDs.Count > 0 Then CF.VisualiserDonneesSelection()
            Case "C_EXPORT_SEL"
                If CF.SelectedIDs.Count > 0 Then CF.SauverMSHSelection()
            Case "C_ETIQUETTES_SEL"
                ' With a selection, labels are set on the selected items only. Without one, they
                ' are set on the whole layer.
                If CF.SelectedIDs.Count > 0 Then
                    CF.SetEtiquettesSelection(True)
                Else

                    CF.SetEtiquettes(True)
                End If
            Case "C_RECHERCHE_SEL"
                CarteControl.RechercheDonnees()
        End Select
        ' The repaint happens once a layer exists, whichever Id came in.
        CarteControl.Picture.Invalidate()
    End Sub


    Public Sub LoadBoutons()
        ' While IsLock is set, onMoveEnd saves nothing, so laying out the window does not
        ' overwrite the stored location.
        IsLock = True
        ToolStrip2.SuspendLayout()
        ToolStrip1.SuspendLayout()

        ToolStrip1.ShowItemToolTips = True
        ToolStrip2.ShowItemToolTips = True

        ' AutoSize is off so that the fixed 32-pixel height and the widths set below are kept.
        ToolStrip1.AutoSize = False
        ToolStrip2.AutoSize = False

        ToolStrip1.Height = 32
        ToolStrip2.Height = 32


        ' Each Tag given here must match a Case string in HoverGradient_Click. A button whose Tag
        ' matches no Case only triggers a repaint.
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_RECHERCHE_SEL")

        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_EXPORT_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_DONNEES_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_ETIQUETTES_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_STATS_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip2, "C_PUCE_SEL")

        ToolStrip2.ResumeLayout(False)
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_RECT_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_CERCLE_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_LASSO_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_SUPPRIMER_SEL")

        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_CENTROID_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_INTERSECTION_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_INCLUS_SEL")
        Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(ToolStrip1, "C_INVERSER_SEL")

        ToolStrip1.ResumeLayout(False)
        ToolStrip1.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
        ToolStrip2.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
        ToolStrip1.Width = 256
        ToolStrip2.Width = 190


        ToolStrip1.Dock = DockStyle.None
        ToolStrip2.Dock = DockStyle.None
        ' The width is ToolStrip2's 190 plus the color strip's width plus a 10-pixel margin, so a
        ' 60-pixel color strip gives 260. The height of 64 holds two 32-pixel strips.
        Me.ClientSize = New Size(ToolStrip2.Width + MyToolStripColors1.Width + 10, 64)
        Me.ResumeLayout(False)
        ' Events are wired only after the buttons exist, and before IsLock is released.
        LoadEvents()
        IsLock = False
    End Sub

    Private Sub MyToolStripColors1_BordChanged(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles MyToolStripColors1.BordChanged
        If CarteControl Is Nothing Then Exit Sub
        Dim CF As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        If CF Is Nothing Then Exit Sub
        ' The border takes the color and opacity of the edited color's interior part. IsBord then
        ' switches the border on.
        CF.Bord.Color1 = e.Color.Interieur.Col1
        CF.Bord.Opacite = e.Color.Interieur.Opacite
        CF.Bord.IsBord = True
        ' If items are selected, only they are restyled. Otherwise every item in the layer is.
        If CF.SelectedIDs.Count > 0 Then
            CF.ChangeProprietesItemsBordures(CF.SelectedIDs)
        Else
            CF.ChangeProprietesItemsBordures()
        End If
        ' The layer's base image is redrawn first, then the final map bitmap, and the picture box
        ' is invalidated last so the screen shows the result.
        CF.RedrawIABase()
        CarteControl.Carte.RedrawBMPFinal()
        CarteControl.Picture.Invalidate()
    End Sub

    Private Sub MyToolStripColors1_FondChanged(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles MyToolStripColors1.FondChanged
        If CarteControl Is Nothing Then Exit Sub
        Dim CF As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        If CF Is Nothing Then Exit Sub
        ' The layer receives a clone rather than the picker's own interior object.
        CF.Back.Interieur = e.Color.Interieur.Clone
        If CF.SelectedIDs.Count > 0 Then
            CF.ChangeProprietesItemsInterieur(CF.SelectedIDs)
        Else
            CF.ChangeProprietesItemsInterieur()
        End If
        CF.RedrawIABase()
        CarteControl.Carte.RedrawBMPFinal()
        CarteControl.Picture.Invalidate()
    End Sub

    Public Overrides Sub onMoveEnd()
        If IsLock Then Return
        ' The location is saved to the configuration file after every move.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionLocation = Me.Location

        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
    End Sub

    Private Sub Selection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The window is recorded as hidden, listeners are told of the change, and focus goes back
        ' to the map control.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionVisible = False
        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        onVisibilityChanged(False, ToolWindowEnum.Selection)
        CarteControl.Focus()
    End Sub
#End Region

End Class
End Namespace
