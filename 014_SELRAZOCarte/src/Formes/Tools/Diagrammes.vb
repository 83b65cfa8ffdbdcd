' Tool window that offers analysis and diagram commands for the map. The constructor builds two
' rows of hover buttons, each added with a string key. A click reaches HoverGradient_Click, which
' selects on the button's Tag and either calls a map control command or changes the selected layer
' factory. Closing records in the configuration that the window is hidden, saves it and notifies
' ToolWindowFactory. Moving the window saves its new location unless IsLock is set.
Imports System.Windows.Forms.Control
Imports Selrazo.Carte.Base.Divers
Imports System.ComponentModel

Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Couches.Diagrammes.MyGraphs
Imports Selrazo.Carte.Base
Imports System.Windows.Forms
Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Configuration
Namespace Formes.Tools
Public Class Diagrammes
    Inherits ToolWindowFactory

    Sub New(AppliForm As Object, CC As CartesControl)
        ' cet appel est requis par le concepteur.
        InitializeComponent()
        ' LoadBoutons does not use CarteControl, so the buttons can be built before CarteControl
        ' is assigned below.
        LoadBoutons()
        Me.CarteControl = CC

        Key = ToolWindowEnum.Diagramme
        TopMost = True
        Owner = AppliForm
    End Sub

    Public Sub LoadBoutons()
        ' IsLock is held during the build so that onMoveEnd, which exits while it is set, does not
        ' save a location caused by the layout.
        IsLock = True
        Dim BandeAnalyses As New HoverButtonBand
        Dim BandeDiagrammes As New HoverButtonBand
        SuspendLayout()
        BandeAnalyses.SuspendLayout()
        BandeDiagrammes.SuspendLayout()

        BandeAnalyses.AutoArrange = True
        BandeAnalyses.AutoArrangMargin = 0
        BandeAnalyses.AutoArrangeDirection = HoverButtonBand.HowReorder.Horizontal
        BandeAnalyses.BackColor = Color.Transparent
        BandeAnalyses.BackColor1 = SystemColors.Control
        BandeAnalyses.BackColor2 = Color.White
        ' These keys reappear as the Case labels of HoverGradient_Click. A key changed in only one
        ' place leaves its button with no action.
        BandeAnalyses.AddBoutonBand("C_DISCRETISATION_DIAG")
        BandeAnalyses.AddBoutonBand("C_VARIABLE_DIAG")
        BandeAnalyses.AddBoutonBand("C_SCHEMA_DIAG")
        BandeAnalyses.AddBoutonBand("C_LEGENDE_DIAG")
        BandeAnalyses.AddBoutonBand("C_SUPPRANA_DIAG")
        BandeAnalyses.Location = New Point(0, 0)
        BandeAnalyses.Size = New Size(169, 26)
        BandeAnalyses.TabIndex = 0

        BandeDiagrammes.AutoArrange = True
        BandeDiagrammes.AutoArrangMargin = 0
        BandeDiagrammes.AutoArrangeDirection = HoverButtonBand.HowReorder.Horizontal
        BandeDiagrammes.BackColor = Color.Transparent
        BandeDiagrammes.BackColor1 = SystemColors.Control
        BandeDiagrammes.BackColor2 = Color.White
        BandeDiagrammes.AddBoutonBand("C_HISTO_DIAG")
        BandeDiagrammes.AddBoutonBand("C_DISQUE_DIAG")
        BandeDiagrammes.AddBoutonBand("C_SECTEUR_DIAG")
        BandeDiagrammes.AddBoutonBand("C_AFFRONTES_DIAG")
        BandeDiagrammes.AddBoutonBand("C_ETIQUETTES_TAILLE_DIAG")
        BandeDiagrammes.AddBoutonBand("C_ETIQUETTES_COULEUR_DIAG")
        ' The first band covers y 0 to 25 (height 26), so y 27 puts the second row just below it
        ' with a one-pixel gap.
        BandeDiagrammes.Location = New Point(0, 27)
        BandeDiagrammes.Size = New Size(169, 26)
        BandeDiagrammes.TabIndex = 0

        BandeAnalyses.ResumeLayout(False)
        BandeDiagrammes.ResumeLayout(False)
        Controls.Add(BandeAnalyses)
        Controls.Add(BandeDiagrammes)
        ResumeLayout(False)
        LoadEvents()
        IsLock = False
    End Sub

    Private Sub Diagrammes_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' The hidden state is saved at once so that it persists. The listeners of
        ' onVisibilityChanged are then told, using this window's key.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesVisible = False
        MyConfig.Save()
        ToolWindowFactory.onVisibilityChanged(False, ToolWindowEnum.Diagramme)
        CarteControl.Focus()
    End Sub

    Public Overrides Sub HoverGradient_Click(sender As System.Object, e As System.EventArgs)
        Dim b As HoverGradientButton = DirectCast(sender, HoverGradientButton)
        Dim Coucheactive As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        ' With no selected layer every button does nothing, including the four that only call
        ' CarteControl methods.
        If Coucheactive Is Nothing Then Exit Sub
        ' A Tag that matches no Case is ignored.
        Select Case b.Tag.ToString

            Case "C_DISCRETISATION_DIAG"

                CarteControl.CreeClasseQuartiles()

            Case "C_VARIABLE_DIAG"

                CarteControl.ChangerDeVariableDAnalyse()

            Case "C_SCHEMA_DIAG"
                CarteControl.SetSchema()

            Case "C_LEGENDE_DIAG"
                CarteControl.Legendes()

            Case "C_SUPPRANA_DIAG"
                Coucheactive.ClearDiagrammes(False)
                Coucheactive.ClearValeurs(True)

            ' All six diagram buttons share SetDiagrammes and differ only in the TypeDiagramme
            ' they pass.
            Case "C_HISTO_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.Batons)

            Case "C_DISQUE_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.Disques)

            Case "C_SECTEUR_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.Secteurs)

            Case "C_AFFRONTES_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.SecteursAffrontes)

            Case "C_ETIQUETTES_TAILLE_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.TailleEtiquettes)

            Case "C_ETIQUETTES_COULEUR_DIAG"
                Coucheactive.SetDiagrammes(TypeDiagramme.CouleurEtiquettes)


        End Select
    End Sub
    Public Overrides Sub onMoveEnd()
        ' Saving is skipped while LoadBoutons holds IsLock. Otherwise every finished move saves
        ' the configuration again.
        If IsLock Then Exit Sub
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesLocation = Location
        MyConfig.Save()
    End Sub
End Class
End Namespace
