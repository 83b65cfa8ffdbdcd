' Keeps one shared instance of each floating map palette, plus one floating bar per toolbar-XML
' band, and shows, hides, re-targets or closes them for the active map. Each Afficher method
' creates its palette on first use or reshows a hidden one, then hands it to SetLocation.
' SetLocation restores the saved position, writes the position and a visible flag back to the
' configuration, saves it and raises VisibilityChanged. LoadTools replays the configured flags at
' start-up, while ActivateTools and DeActivateTools move the existing palettes between maps
' without recreating them. Every palette is itself an instance of this form type, which supplies
' the shared button wiring, fading, active-caption handling and the FormClosed path into
' CloseToolWindow.
Imports Selrazo.Carte.Formes.Tools.MyForms
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Utilities
Imports Selrazo.Carte.Couches
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Utilities.Symboles
Imports System.Runtime.InteropServices
Imports Selrazo.Carte.Formes.Tools

Namespace Formes.Tools

Public Class ToolWindowFactory
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared single instances, one per palette kind. Nothing means the palette was never created
    ''' or was dropped by CloseEvent or CloseToolWindow, and each Afficher method tests exactly this
    ''' to choose between creating and reshowing.
    ''' </summary>
    Public Shared DToolsSelection As Selection
    Public Shared DToolsDiagrammes As Diagrammes
    Public Shared DToolsZoom As Zoom
    Public Shared DToolsDistance As Distance
    Public Shared DToolsStats As Stats
    Public Shared DToolsCalques As Calques
    Public Shared DToolsDonnees As Donnees
    Public Shared DToolsDonneesPanel As DonneesPanel
    Public Shared DToolsRechercheDonnees As RechercherDonnees
    Public Shared DToolsDonneesEditeurLigne As DonneesEditeurLigne
    ''' <summary>
    ''' Floating bars keyed by band Text. Two bands with the same Text share one bar, and the later
    ''' one reloads its buttons into it.
    ''' </summary>
    Public Shared DToolsXML As New Dictionary(Of String, BarreXML)
    ''' <summary>
    ''' Remembered visibility per bar key, read by ActivateTools to decide which bars to reshow for
    ''' a map. Entries are added, updated and removed together with the matching DToolsXML entries.
    ''' </summary>
    Public Shared IsVisibleDToolsXML As New Dictionary(Of String, Boolean)
    Private Shared IsToolsLoaded As Boolean = False

    ''' <summary>
    ''' The window is passed as the enum member name. The event carries False when a palette is
    ''' closed or dropped and True once SetLocation has placed it.
    ''' </summary>
    Public Shared Event VisibilityChanged(ByVal IsVisible As Boolean, ByVal Fenetre As String)
    Protected Shared Sub onVisibilityChanged(ByVal IsVisible As Boolean, ByVal Fenetre As ToolWindowEnum)
        RaiseEvent VisibilityChanged(IsVisible, Fenetre.ToString)
    End Sub

    ''' <summary>
    ''' Clamps the rectangle at Location with size S inside F's bounds, one axis at a time. Example:
    ''' F spans 100..900 horizontally and S.Width is 200. X=800 gives 1000 &gt; 900, so x becomes
    ''' 700; X=50 gives x=100. The right edge is tested first and the left edge only in the ElseIf.
    ''' So when S is wider than F, the result is aligned to F's right side and its left part lies
    ''' outside F.
    ''' </summary>
    Private Shared Function GetEnsureLocationInForm(ByVal Location As Point, ByVal S As Size, ByVal F As Form) As Point
        Dim x As Integer = Location.X
        Dim y As Integer = Location.Y

        If Location.X + S.Width > F.Right Then
            x = F.Right - S.Width
        ElseIf Location.X < F.Left Then
            x = F.Left
        End If

        If Location.Y + S.Height > F.Bottom Then
            y = F.Bottom - S.Height
        ElseIf Location.Y < F.Top Then
            y = F.Top
        End If

        Return New Point(x, y)
    End Function

    ''' <summary>
    ''' True only when the whole rectangle fits inside the working area of a single screen. A window
    ''' straddling two monitors, or partly under the taskbar, returns False and is clamped by the
    ''' callers.
    ''' </summary>
    Public Shared Function IsOnScreen(ByVal Location As Point, ByVal S As Size) As Boolean
        Dim screens() As Screen = Screen.AllScreens
        For Each scrn As Screen In screens
            Dim formRectangle As New Rectangle(Location, S)
            If scrn.WorkingArea.Contains(formRectangle) Then
                Return True
            End If
        Next
        Return False
    End Function

#Region "INITIALISATION/ACTIVATION DES TOOLS"

    ''' <summary>
    ''' Réinitialiser le positionnement des Tools pour les afficher
    ''' </summary>
    Public Shared Sub LoadTools(ByVal CC As CartesControl)
        ' Each palette whose configured flag is set is created or reshown here. Stats and Donnees
        ' are not, because they need a table. Each Afficher call ends in SetLocation, which saves
        ' the configuration, so loading writes it once per shown palette.
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionVisible Then AfficherToolsSelection(CC)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesVisible Then AfficherToolsDiagrammes(CC)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomVisible Then AfficherToolsZoom(CC)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDistanceVisible Then AfficherToolsDistance(CC)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesVisible Then AfficherToolsCalques(CC)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelVisible Then AfficherToolsDonneesPanel(CC)
        ' The search palette is opened for the currently selected layer factory, non-modal and
        ' showing data. When no layer is selected or it has no table, it is silently skipped.
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesVisible Then AfficherToolsRechercheDonnees(CC, CC.GetCoucheFactorySelected, False, True)
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneVisible Then AfficherToolsDonneesEditeurLigne(CC)
        ' Every band is passed on. The AfficherToolsXML overload filters out non-XML and hidden
        ' bands itself.
        For Each Band As MySymboleButtonBand In CC.mSymbolesButtonBandXml
            AfficherToolsXML(CC, Band)
        Next
        IsToolsLoaded = True
    End Sub

    ''' <summary>
    ''' Activer les ToolWindow pour la carte active
    ''' </summary>
    Public Shared Sub ActivateTools(ByVal CC As Base.Divers.ICarteControl)
        ' Palettes that were never created stay Nothing; this only re-targets and re-shows
        ' existing ones. Visibility comes from the config flags, not from the current state.
        ' Zoom, Distance and Calques work on any ICarteControl; the other palettes (and the data
        ' panel below) need a CartesControl: for any other control they are hidden and keep their map.
        Dim EstCarte As Boolean = TypeOf CC Is CartesControl
        If DToolsSelection IsNot Nothing Then
            DToolsSelection.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionVisible AndAlso EstCarte
            If EstCarte Then DToolsSelection.CarteControl = CC
        End If
        If DToolsDiagrammes IsNot Nothing Then
            DToolsDiagrammes.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesVisible AndAlso EstCarte
            If EstCarte Then DToolsDiagrammes.CarteControl = CC
        End If
        If DToolsZoom IsNot Nothing Then
            DToolsZoom.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomVisible
            DToolsZoom.ICarteControl = CC
        End If
        If DToolsDistance IsNot Nothing Then
            DToolsDistance.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDistanceVisible
            DToolsDistance.ICarteControl = CC
        End If
        If DToolsStats IsNot Nothing Then
            DToolsStats.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsVisible AndAlso EstCarte
            If EstCarte Then DToolsStats.CarteControl = CC
        End If
        If DToolsCalques IsNot Nothing Then
            DToolsCalques.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesVisible
            DToolsCalques.ICarteControl = CC
        End If
        If DToolsDonnees IsNot Nothing Then
            DToolsDonnees.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesVisible AndAlso EstCarte
            If EstCarte Then DToolsDonnees.CarteControl = CC
        End If
        If DToolsDonneesPanel IsNot Nothing Then
            If TypeOf CC Is CartesControl Then
                DToolsDonneesPanel.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelVisible
                DToolsDonneesPanel.CarteControl = CC
            Else
                DToolsDonneesPanel.Visible = False
            End If
        End If
        If DToolsRechercheDonnees IsNot Nothing Then
            DToolsRechercheDonnees.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesVisible AndAlso EstCarte
            If EstCarte Then DToolsRechercheDonnees.CarteControl = CC
        End If
        If DToolsDonneesEditeurLigne IsNot Nothing Then
            DToolsDonneesEditeurLigne.Visible = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneVisible AndAlso EstCarte
            If EstCarte Then DToolsDonneesEditeurLigne.CarteControl = CC
        End If

        ' Bar visibility comes from IsVisibleDToolsXML rather than from the config flags, so a bar
        ' closed for one map stays hidden when another map becomes active.
        For Each band In DToolsXML
            If band.Value IsNot Nothing Then
                ' Any exception for one bar, such as a key missing from IsVisibleDToolsXML, is
                ' ignored so the remaining bars are still processed.
                Try
                    band.Value.Visible = IsVisibleDToolsXML(band.Key) AndAlso EstCarte
                    If EstCarte Then band.Value.CarteControl = CC
                Catch ex As Exception

                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Masquer les ToolWindow d'une carte
    ''' </summary>
    Public Shared Sub DeActivateTools()
        ' Only hides the palettes: references and their map stay in place, so ActivateTools can
        ' show them again without recreating them. Disposed palettes are skipped for most kinds.
        ' The configuration flags are left untouched.
        If DToolsSelection IsNot Nothing Then DToolsSelection.Visible = False
        If DToolsDiagrammes IsNot Nothing Then DToolsDiagrammes.Visible = False
        If DToolsZoom IsNot Nothing AndAlso Not DToolsZoom.IsDisposed Then DToolsZoom.Visible = False
        If DToolsDistance IsNot Nothing AndAlso Not DToolsDistance.IsDisposed Then DToolsDistance.Visible = False
        If DToolsStats IsNot Nothing AndAlso Not DToolsStats.IsDisposed Then DToolsStats.Visible = False
        If DToolsCalques IsNot Nothing AndAlso Not DToolsCalques.IsDisposed Then DToolsCalques.Visible = False
        If DToolsDonnees IsNot Nothing AndAlso Not DToolsDonnees.IsDisposed Then DToolsDonnees.Visible = False
        If DToolsDonneesPanel IsNot Nothing AndAlso Not DToolsDonneesPanel.IsDisposed Then DToolsDonneesPanel.Visible = False
        If DToolsRechercheDonnees IsNot Nothing AndAlso Not DToolsRechercheDonnees.IsDisposed Then DToolsRechercheDonnees.Visible = False
        If DToolsDonneesEditeurLigne IsNot Nothing AndAlso Not DToolsDonneesEditeurLigne.IsDisposed Then DToolsDonneesEditeurLigne.Visible = False

        For Each band In DToolsXML
            If band.Value IsNot Nothing AndAlso Not band.Value.IsDisposed Then band.Value.Visible = False
        Next

    End Sub

    ''' <summary>
    ''' Ferme la toolWindow 
    ''' </summary>
    Public Shared Sub CloseEvent(ByVal Key As ToolWindowEnum)
        ' Closes the palette and forgets it. Close raises the form's FormClosed handler, which
        ' calls the two-argument CloseToolWindow with the form's Key and Text, so
        ' VisibilityChanged(False) is raised from there. Setting the field to Nothing afterwards
        ' makes the next Afficher call build a fresh palette.
        Select Case Key
            Case ToolWindowEnum.Selection
                If DToolsSelection IsNot Nothing Then DToolsSelection.Close()
                DToolsSelection = Nothing
            Case ToolWindowEnum.Diagramme
                If DToolsDiagrammes IsNot Nothing Then DToolsDiagrammes.Close()
                DToolsDiagrammes = Nothing
            Case ToolWindowEnum.Zoom
                If DToolsZoom IsNot Nothing Then DToolsZoom.Close()
                DToolsZoom = Nothing
            Case ToolWindowEnum.Distance
                If DToolsDistance IsNot Nothing Then DToolsDistance.Close()
                DToolsDistance = Nothing
            Case ToolWindowEnum.Stats
                If DToolsStats IsNot Nothing Then DToolsStats.Close()
                DToolsStats = Nothing
            Case ToolWindowEnum.Calques
                If DToolsCalques IsNot Nothing Then DToolsCalques.Close()
                DToolsCalques = Nothing
            Case ToolWindowEnum.DonneesPanel
                If DToolsDonneesPanel IsNot Nothing Then DToolsDonneesPanel.Close()
                DToolsDonneesPanel = Nothing
            Case ToolWindowEnum.RechercheDonnees
                If DToolsRechercheDonnees IsNot Nothing Then DToolsRechercheDonnees.Close()
                DToolsRechercheDonnees = Nothing
            Case ToolWindowEnum.EditeurLigne
                If DToolsDonneesEditeurLigne IsNot Nothing Then DToolsDonneesEditeurLigne.Close()
                DToolsDonneesEditeurLigne = Nothing
            Case ToolWindowEnum.XML
                ' The keys are copied first because closing a bar runs its FormClosed handler,
                ' which may remove that bar's entry. Enumerating DToolsXML directly while it
                ' changes would throw.
                Dim DKC As New List(Of String)(DToolsXML.Keys)
                For Each Title In DKC
                    If Not DToolsXML(Title).IsDisposed Then DToolsXML(Title).Close()
                Next
                DToolsXML.Clear()
                IsVisibleDToolsXML.Clear()
        End Select
    End Sub

    ''' <summary>
    ''' Cache et detruit l'objet toolwindow 
    ''' </summary>
    Public Shared Sub CloseToolWindow(ByVal Key As ToolWindowEnum)
        ' Raises the event before dropping the reference and does not close the form, except for
        ' XML where every bar is closed. The config flags are not changed. Keys without a case
        ' here, such as Donnees, only raise the event.
        onVisibilityChanged(False, Key)
        Select Case Key
            Case ToolWindowEnum.Selection
                DToolsSelection = Nothing
            Case ToolWindowEnum.Diagramme
                DToolsDiagrammes = Nothing
            Case ToolWindowEnum.Zoom
                DToolsZoom = Nothing
            Case ToolWindowEnum.Distance
                DToolsDistance = Nothing
            Case ToolWindowEnum.Stats
                DToolsStats = Nothing
            Case ToolWindowEnum.Calques
                DToolsCalques = Nothing
            Case ToolWindowEnum.DonneesPanel
                DToolsDonneesPanel = Nothing
            Case ToolWindowEnum.RechercheDonnees
                DToolsRechercheDonnees = Nothing
            Case ToolWindowEnum.EditeurLigne
                DToolsDonneesEditeurLigne = Nothing
            Case ToolWindowEnum.XML
                Dim DKC As New List(Of String)(DToolsXML.Keys)
                For Each Title In DKC
                    If Not DToolsXML(Title).IsDisposed Then DToolsXML(Title).Close()
                Next
                DToolsXML.Clear()
                IsVisibleDToolsXML.Clear()
        End Select
    End Sub

    ''' <summary>
    ''' Cache et detruit l'objet toolwindow 
    ''' </summary>
    Public Shared Sub CloseToolWindow(ByVal Key As ToolWindowEnum, ByVal Text As String)
        ' VB string equality treats Nothing and an empty string alike, so a palette with no Text
        ' neither raises the event nor drops its reference.
        If Text = Nothing Then Exit Sub
        onVisibilityChanged(False, Key)
        Select Case Key
            Case ToolWindowEnum.Selection
                DToolsSelection = Nothing
            Case ToolWindowEnum.Diagramme
                DToolsDiagrammes = Nothing
            Case ToolWindowEnum.Zoom
                DToolsZoom = Nothing
            Case ToolWindowEnum.Distance
                DToolsDistance = Nothing
            Case ToolWindowEnum.Stats
                DToolsStats = Nothing
            Case ToolWindowEnum.Calques
                DToolsCalques = Nothing
            Case ToolWindowEnum.DonneesPanel
                DToolsDonneesPanel = Nothing
            Case ToolWindowEnum.RechercheDonnees
                DToolsRechercheDonnees = Nothing
            Case ToolWindowEnum.EditeurLigne
                DToolsDonneesEditeurLigne = Nothing
            Case ToolWindowEnum.XML
                ' The check prevents reentry. The entry is removed before Toolwindow.Close(), so
                ' the FormClosed call that Close triggers finds no key and stops after raising the
                ' event again.
                If DToolsXML.ContainsKey(Text) AndAlso Not DToolsXML(Text).IsDisposed Then
                    Dim Toolwindow As BarreXML = DToolsXML(Text)
                    ' The bar's band is marked hidden and takes the bar's current position before
                    ' the band set is saved. The stored toolbar state therefore records the bar as
                    ' closed at the place where it was left.
                    Toolwindow.ButtonBand.Visible = False
                    Toolwindow.ButtonBand.Location = Toolwindow.Location
                    Toolwindow.ButtonBand.ParentArray.SaveBarresXML()
                    DToolsXML.Remove(Text)
                    IsVisibleDToolsXML.Remove(Text)
                    Toolwindow.Close()
                End If
        End Select
    End Sub
#End Region

#Region "GESTION DES EVENT DES TOOLS"

    ''' <summary>
    ''' Places palette f from its saved position, persists that position and a visible flag, saves
    ''' the configuration, marks f positioned and announces it as visible. Keys without a case here,
    ''' such as XML, keep f's current location and save nothing specific.
    ''' </summary>
    Public Shared Sub SetLocation(ByVal Key As ToolWindowEnum, ByVal f As ToolWindowFactory)
        Dim l As Point = f.Location
        Dim s As Size = f.Size
        Select Case Key
            Case ToolWindowEnum.Calques
                ' A saved size is known only for Calques, Donnees, DonneesPanel and EditeurLigne.
                ' It is used only for the on-screen test and is never applied to f. The other
                ' kinds test with f's current size.
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesLocation.Location
                s = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesLocation.Size
            Case ToolWindowEnum.Diagramme
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesLocation
            Case ToolWindowEnum.Distance
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDistanceLocation
            Case ToolWindowEnum.Donnees
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation.Location
                s = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation.Size
            Case ToolWindowEnum.DonneesPanel
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelLocation.Location
                s = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelLocation.Size
            Case ToolWindowEnum.EditeurLigne
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneLocation.Location
                s = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneLocation.Size
            Case ToolWindowEnum.RechercheDonnees
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation
            Case ToolWindowEnum.Selection
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionLocation
            Case ToolWindowEnum.Stats
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsLocation
            Case ToolWindowEnum.Zoom
                l = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomLocation
        End Select

        ' Example: Zoom saved at (-500,100) with size 200x150 fits no screen. It is clamped into
        ' the application form, whose left edge is 0, giving (0,100), and that clamped point is
        ' what gets saved below.
        If Not IsOnScreen(l, s) Then
            f.Location = GetEnsureLocationInForm(l, s, f.CarteControl.AppliForm)
        Else
            f.Location = l
        End If

        ' Writing the Visible flag here is what makes LoadTools reopen this palette at the next
        ' start.
        Select Case Key
            Case ToolWindowEnum.Calques
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesLocation.Location = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolCalquesVisible = True
            Case ToolWindowEnum.Diagramme
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDiagrammesVisible = True
            Case ToolWindowEnum.Distance
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDistanceLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDistanceVisible = True
            Case ToolWindowEnum.Donnees
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation.Location = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesVisible = True
            Case ToolWindowEnum.DonneesPanel
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelLocation.Location = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesPanelVisible = True
            Case ToolWindowEnum.EditeurLigne
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneLocation.Location = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneVisible = True
            Case ToolWindowEnum.RechercheDonnees
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesVisible = True
            Case ToolWindowEnum.Selection
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolSelectionVisible = True
            Case ToolWindowEnum.Stats
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsVisible = True
            Case ToolWindowEnum.Zoom
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomLocation = f.Location
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomVisible = True
        End Select
        ' The whole configuration is written to storage on every placement, including each palette
        ' shown by LoadTools.
        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        ' Set only after placement, so WndProc does not report moves that happen while the palette
        ' is still being positioned.
        f.IsPositionned = True

        onVisibilityChanged(True, Key)
    End Sub
    ''' <summary>
    ''' Active la ToolWindow des calques
    ''' </summary>
    Public Shared Sub AfficherToolsCalques(ByVal CC As Base.Divers.ICarteControl)
        ' Same pattern in every Afficher method. A missing palette is built for CC and shown. A
        ' hidden one is reshown and retargeted to CC. A palette that is already visible keeps its
        ' current map. In all cases SetLocation then moves it back to its saved position.
        If DToolsCalques Is Nothing Then
            DToolsCalques = New Calques(CC.AppliForm, CC)
            DToolsCalques.Show()
        Else
            If Not DToolsCalques.Visible Then
                DToolsCalques.Visible = True
                DToolsCalques.ICarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.Calques, DToolsCalques)
    End Sub
    ''' <summary>
    ''' Active la ToolWindow du panneau de données
    ''' </summary>
    Public Shared Sub AfficherToolsDonneesPanel(ByVal CC As Base.Divers.ICarteControl)
        If DToolsDonneesPanel Is Nothing Then
            DToolsDonneesPanel = New DonneesPanel(CC.AppliForm, CC)
            DToolsDonneesPanel.Show()
        Else
            If Not DToolsDonneesPanel.Visible Then
                DToolsDonneesPanel.Visible = True
                DToolsDonneesPanel.ICarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.DonneesPanel, DToolsDonneesPanel)
    End Sub
    ''' <summary>
    ''' Active la ToolWindow d'édition de ligne
    ''' </summary>
    Public Shared Sub AfficherToolsDonneesEditeurLigne(ByVal CC As Base.Divers.ICarteControl)
        If DToolsDonneesEditeurLigne Is Nothing Then
            DToolsDonneesEditeurLigne = New DonneesEditeurLigne(CC.AppliForm, CC)
            DToolsDonneesEditeurLigne.Show()
        Else
            If Not DToolsDonneesEditeurLigne.Visible Then
                DToolsDonneesEditeurLigne.Visible = True
                DToolsDonneesEditeurLigne.ICarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.EditeurLigne, DToolsDonneesEditeurLigne)
    End Sub
    ''' <summary>
    ''' Active la ToolWindow de zoom
    ''' </summary>
    Public Shared Sub AfficherToolsZoom(ByVal CC As Base.Divers.ICarteControl)
        If DToolsZoom Is Nothing Then
            DToolsZoom = New Zoom(CC.AppliForm, CC)
            ' Init is run on creation and again each time a hidden Zoom palette is reshown, but
            ' not when it is already visible.
            DToolsZoom.Init(Nothing, Nothing)
            DToolsZoom.Show()
        Else
            If Not DToolsZoom.Visible Then
                DToolsZoom.Init(Nothing, Nothing)
                DToolsZoom.Visible = True
                DToolsZoom.ICarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.Zoom, DToolsZoom)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow de distance
    ''' </summary>
    Public Shared Sub AfficherToolsDistance(ByVal CC As Base.Divers.ICarteControl)
        If DToolsDistance Is Nothing Then
            DToolsDistance = New Distance(CC.AppliForm, CC)
            DToolsDistance.Show()
        Else
            If Not DToolsDistance.Visible Then
                DToolsDistance.Visible = True
                DToolsDistance.ICarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.Distance, DToolsDistance)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow des diagrammes
    ''' </summary>
    Public Shared Sub AfficherToolsDiagrammes(ByVal CC As CartesControl)
        If DToolsDiagrammes Is Nothing Then
            ' Diagrammes and Selection are built with CC.Parent as their first argument, where the
            ' other palettes receive CC.AppliForm.
            DToolsDiagrammes = New Diagrammes(CC.Parent, CC)
            DToolsDiagrammes.Show()
        Else
            If Not DToolsDiagrammes.Visible Then
                DToolsDiagrammes.Visible = True
                DToolsDiagrammes.CarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.Diagramme, DToolsDiagrammes)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow de statistiques
    ''' </summary>
    Public Shared Sub AfficherToolsStats(ByVal CC As CartesControl, ByVal Ta As MyTable)
        If DToolsStats Is Nothing Then
            DToolsStats = New Stats(CC.AppliForm, Ta, CC)
            DToolsStats.Show()
        Else
            If Not DToolsStats.Visible Then
                DToolsStats.CarteControl = CC
                DToolsStats.Visible = True
            End If
        End If
        SetLocation(ToolWindowEnum.Stats, DToolsStats)
        ' The table is pushed after placement on every call, so an already visible Stats palette
        ' is switched to Ta as well.
        DToolsStats.SetTable(Ta)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow de table
    ''' </summary>
    Public Shared Sub AfficherToolsDonnees(ByVal CC As CartesControl, ByVal Ta As MyTable, ByVal IA As MyCoucheFactory)
        If DToolsDonnees Is Nothing Then
            DToolsDonnees = New Donnees(Ta, IA.TableSELRAZO, CC, IA.IDIndex, IA.TypeParent)
            ' The four handlers are attached only when the form is created. They stay bound to the
            ' CartesControl passed at that time, even after CarteControl is later reassigned.
            AddHandler DToolsDonnees.Compile, AddressOf CC.onCompile
            AddHandler DToolsDonnees.CopieFicSansDecomp, AddressOf CC.onCopieFicSansDecomp
            AddHandler DToolsDonnees.ExporterTable, AddressOf CC.onExporterTable
            AddHandler DToolsDonnees.ProprietesTable, AddressOf CC.onProprietesTable
            DToolsDonnees.Show()
            ' Saved location and size are applied after Show. SetLocation then re-checks the
            ' location against the screens.
            DToolsDonnees.Location = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation.Location
            DToolsDonnees.Size = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation.Size
        Else
            If Not DToolsDonnees.Visible Then
                DToolsDonnees.CarteControl = CC
                DToolsDonnees.Visible = True
            End If
        End If
        SetLocation(ToolWindowEnum.Donnees, DToolsDonnees)
        DToolsDonnees.SetTable(Ta)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow de recherche de données
    ''' </summary>
    Public Shared Sub AfficherToolsRechercheDonnees(ByVal CC As CartesControl, ByVal IA As MyCoucheFactory, ByVal Modal As Boolean, ByVal ShowData As Boolean)
        ' Without a selected layer factory, or one with no table, nothing is shown and no event is
        ' raised.
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub
        If DToolsRechercheDonnees Is Nothing Then
            DToolsRechercheDonnees = New RechercherDonnees(CC, Modal, ShowData)

            ' Modal only matters when the palette is created. ShowDialog blocks until the dialog
            ' closes, then the reference is cleared and the method returns before SetLocation. A
            ' modal search therefore never saves its position or flag and never raises
            ' VisibilityChanged(True).
            If Modal Then
                DToolsRechercheDonnees.Location = GetEnsureLocationInForm(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation, DToolsRechercheDonnees.Size, CC.AppliForm)
                DToolsRechercheDonnees.ShowDialog()
                DToolsRechercheDonnees = Nothing
                Exit Sub
            Else
                DToolsRechercheDonnees.Show()
                DToolsRechercheDonnees.Location = GetEnsureLocationInForm(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation, DToolsRechercheDonnees.Size, CC.AppliForm)
            End If
        Else
            If Not DToolsRechercheDonnees.Visible Then
                DToolsRechercheDonnees.CarteControl = CC
                DToolsRechercheDonnees.Visible = True
                DToolsRechercheDonnees.Location = GetEnsureLocationInForm(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolRechercheDonneesLocation, DToolsRechercheDonnees.Size, CC.AppliForm)
            End If
        End If
        ' A second clamp is applied when the current rectangle is not wholly on one screen.
        ' SetLocation below then recomputes the position from the saved point on its own.
        If Not IsOnScreen(DToolsRechercheDonnees.Location, DToolsRechercheDonnees.Size) Then
            DToolsRechercheDonnees.Location = GetEnsureLocationInForm(DToolsRechercheDonnees.Location, DToolsRechercheDonnees.Size, CC.AppliForm)
        End If
        ' SetCouche runs last, once the palette is visible and placed.
        SetLocation(ToolWindowEnum.RechercheDonnees, DToolsRechercheDonnees)
        DToolsRechercheDonnees.SetCouche()
    End Sub

    ''' <summary>
    ''' Active la ToolWindow de selection
    ''' </summary>
    Public Shared Sub AfficherToolsSelection(ByVal CC As CartesControl)
        If DToolsSelection Is Nothing Then
            DToolsSelection = New Selection(CC.Parent, CC)
            DToolsSelection.Show()
        Else
            If Not DToolsSelection.Visible Then
                DToolsSelection.Visible = True
                DToolsSelection.CarteControl = CC
            End If
        End If
        SetLocation(ToolWindowEnum.Selection, DToolsSelection)
    End Sub

    ''' <summary>
    ''' Active la ToolWindow d'une barre XML
    ''' </summary>
    Public Shared Sub AfficherToolsXML(ByVal CC As CartesControl, ByVal Band As MySymboleButtonBand)
        ' Only the bands read from the toolbar XML become floating bars. Other band types are
        ' ignored.
        If Band.mType = MySymboleButtonBand.TypeBarres.XML Then

            If Band.Visible Then
                ' A new bar starts at its band's saved Location, clamped into the application
                ' form. It is registered in both dictionaries. Bars never go through SetLocation,
                ' so no VisibilityChanged is raised for them.
                If Not DToolsXML.ContainsKey(Band.Text) Then
                    Dim BarreXML As BarreXML = New BarreXML(CC.Parent, CC, Band)
                    BarreXML.Show()
                    BarreXML.Location = GetEnsureLocationInForm(Band.Location, BarreXML.Size, CC.AppliForm)
                    DToolsXML.Add(Band.Text, BarreXML)
                    IsVisibleDToolsXML.Add(Band.Text, Band.Visible)
                Else
                    ' A bar that was closed without leaving the dictionary is replaced by a fresh
                    ' one under the same key.
                    If DToolsXML(Band.Text).IsDisposed Then
                        Dim BarreXML As New BarreXML(CC.Parent, CC, Band)
                        BarreXML.Show()
                        DToolsXML(Band.Text) = BarreXML
                    End If

                    If Not DToolsXML(Band.Text).Visible Then
                        DToolsXML(Band.Text).Visible = True
                        DToolsXML(Band.Text).CarteControl = CC
                    End If
                    ' Buttons are reloaded and the position reset from the band each time an
                    ' existing bar is shown again.
                    DToolsXML(Band.Text).LoadBoutons(Band)
                    DToolsXML(Band.Text).Location = GetEnsureLocationInForm(Band.Location, DToolsXML(Band.Text).Size, CC.AppliForm)
                End If
                ' Band.Visible is always True inside this branch, so the bar ends visible and its
                ' remembered flag set.
                DToolsXML(Band.Text).Visible = Band.Visible
                IsVisibleDToolsXML(Band.Text) = Band.Visible
            End If
        End If

    End Sub

    ''' <summary>
    ''' Active les ToolWindow des barres XML
    ''' </summary>
    Public Shared Sub AfficherToolsXML(ByVal CC As CartesControl)
        ' Brings the floating bars in line with the bands' Visible flags. Hidden bands go through
        ' CloseToolWindow, which raises VisibilityChanged(False) and saves the band set even when
        ' no bar existed for them.
        For Each Band As MySymboleButtonBand In CC.mSymbolesButtonBandXml
            If Band.mType = MySymboleButtonBand.TypeBarres.XML Then

                If Band.Visible Then
                    AfficherToolsXML(CC, Band)
                Else
                    CloseToolWindow(ToolWindowEnum.XML, Band.Text)
                End If

            End If
        Next


    End Sub

#End Region

    ''' <summary>
    ''' One field backs both ICarteControl and CarteControl. The CarteControl getter hands the same
    ''' reference out as a CartesControl.
    ''' </summary>
    Private mCC As Base.Divers.ICarteControl
    Private mKey As ToolWindowEnum
    ''' <summary>
    ''' When True, WndProc keeps the caption drawn as active while focus is elsewhere.
    ''' </summary>
    Private mForceActiveBar As Boolean = True
    Private mIsLock As Boolean = True
    ''' <summary>
    ''' Stays False until SetLocation has placed the palette. WndProc checks it before calling
    ''' onMoveEnd.
    ''' </summary>
    Private mIsPositionned As Boolean = False

    Public Property IsLock As Boolean
        Get
            Return mIsLock
        End Get
        Set(ByVal value As Boolean)
            mIsLock = value
        End Set
    End Property
    Public Property IsPositionned As Boolean
        Get
            Return mIsPositionned
        End Get
        Set(ByVal value As Boolean)
            mIsPositionned = value
        End Set
    End Property

    Public Property ForceActiveBar As Boolean
        Get
            Return mForceActiveBar
        End Get
        Set(ByVal value As Boolean)
            mForceActiveBar = value
        End Set
    End Property
    Public Property ICarteControl As Base.Divers.ICarteControl
        Get
            Return mCC
        End Get
        Set(ByVal value As Base.Divers.ICarteControl)
            mCC = value
        End Set
    End Property
    Public Property CarteControl As CartesControl
        Get
            Return mCC
        End Get
        Set(ByVal value As CartesControl)
            mCC = value
        End Set
    End Property
    Public Property Key As ToolWindowEnum
        Get
            Return mKey
        End Get
        Set(ByVal value As ToolWindowEnum)
            mKey = value
        End Set
    End Property

    ''' <summary>
    ''' Win32 message identifiers. WndProc reacts to WM_NCACTIVATE and WM_EXITSIZEMOVE.
    ''' </summary>
    Public Const WM_ACTIVATE As Integer = &H6
    Public Const WM_ACTIVATEAPP As Integer = &H1C
    Public Const WM_NCACTIVATE As Integer = &H86
    Public Const WM_EXITSIZEMOVE As Integer = &H232

    ''' <summary>
    ''' Used by WndProc to resend WM_NCACTIVATE synchronously to this window.
    ''' </summary>
    Private Declare Auto Function SendMessageW Lib "user32.dll" Alias "SendMessageW" (ByVal hWnd As IntPtr, ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Auto Function PostMessageW Lib "user32.dll" Alias "PostMessageW" (ByVal handle As IntPtr, ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean

    Public Sub Selection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' The palette becomes fully opaque while it has focus and fades to 70% when it loses it.
    ''' Errors from setting Opacity on deactivation are ignored.
    ''' </summary>
    Private Sub Selection_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        Opacity = 1
    End Sub

    Private Sub Selection_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Deactivate
        Try
            Opacity = 0.7
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children are scanned. For buttons on a HoverButtonBand and MyToolStripButton
    ''' items inside a FlowLayoutPanel's ToolStrips, it wires Click to HoverGradient_Click. It also
    ''' fills the tooltip text and image from LANGTOOLTIPS, looked up by the number stored in the
    ''' button's Tag. Calling it twice attaches the handler twice, so each click then runs
    ''' HoverGradient_Click twice.
    ''' </summary>
    Public Sub LoadEvents()

        For Each Control As Control In Me.Controls
            If TypeOf Control Is HoverButtonBand Then
                For Each SubControl As Control In Control.Controls
                    If TypeOf SubControl Is HoverGradientButton Then
                        AddHandler SubControl.Click, AddressOf HoverGradient_Click
                        Dim HG As HoverGradientButton = SubControl
                        Dim item As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(HG.Tag)
                        If item IsNot Nothing Then
                            HG.ToolTipText = item.ToString
                            HG.ImageString = item.ImageString
                        End If
                    End If
                Next
            ElseIf TypeOf Control Is FlowLayoutPanel Then
                ' Every child of such a panel must be a ToolStrip, since the loop variable casts
                ' each one.
                For Each Tool As System.Windows.Forms.ToolStrip In DirectCast(Control, FlowLayoutPanel).Controls
                    For Each Item As ToolStripItem In Tool.Items
                        If TypeOf Item Is MyToolStripButton Then
                            AddHandler Item.Click, AddressOf HoverGradient_Click
                            Dim item2 As MyToolStripButton = Item
                            Dim item3 As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(item2.Tag)
                            If item3 IsNot Nothing Then
                                item2.ToolTipText = item3.ToString
                                item2.ImageString = item3.ImageString
                            End If
                        End If
                    Next
                    Tool.Refresh()
                    Control.Invalidate(True)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Detaches only the HoverButtonBand buttons. ToolStrip items wired by LoadEvents keep their
    ''' handler. Tooltips are reapplied the same way as in LoadEvents.
    ''' </summary>
    Public Sub RemoveEvents()

        For Each Control As Control In Me.Controls
            If TypeOf Control Is HoverButtonBand Then
                For Each SubControl As Control In Control.Controls
                    If TypeOf SubControl Is HoverGradientButton Then
                        RemoveHandler SubControl.Click, AddressOf HoverGradient_Click
                        Dim HG As HoverGradientButton = SubControl
                        Dim item As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(HG.Tag)
                        If item IsNot Nothing Then
                            HG.ToolTipText = item.ToString
                            HG.ImageString = item.ImageString
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Base does nothing. Derived palettes override it to act on the buttons wired by LoadEvents.
    ''' </summary>
    Public Overridable Sub HoverGradient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Public Overridable Sub HoverGradient_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Every close of a palette, whether by the user or through CloseEvent, ends here. Its Key and
    ''' Text pick the reference to drop and, for XML bars, the dictionary entry to remove.
    ''' </summary>
    Private Sub Selection_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        CloseToolWindow(mKey, Text)
    End Sub

    ''' <summary>
    ''' Default processing runs first. When the caption is being drawn inactive (wParam 0) and
    ''' ForceActiveBar is set, a second WM_NCACTIVATE with wParam 1 redraws it as active. That
    ''' resent message comes back here with wParam 1 and fails the test, so there is no loop.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_NCACTIVATE Then
            If ForceActiveBar AndAlso m.WParam = IntPtr.Zero Then
                SendMessageW(Me.Handle, WM_NCACTIVATE, New IntPtr(1), IntPtr.Zero)
            End If
        ElseIf m.Msg = WM_EXITSIZEMOVE Then
            ' After the user finishes dragging or resizing, only these kinds call onMoveEnd, and
            ' only once SetLocation has positioned them. Calques, Donnees, DonneesPanel,
            ' EditeurLigne and XML bars never do.
            Select Case Key
                Case ToolWindowEnum.Selection, ToolWindowEnum.Diagramme, ToolWindowEnum.Zoom, ToolWindowEnum.Distance, ToolWindowEnum.Stats, ToolWindowEnum.RechercheDonnees
                    If IsPositionned Then onMoveEnd()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Hook with no base behavior, called from WndProc when a listed palette finishes a move or
    ''' resize.
    ''' </summary>
    Public Overridable Sub onMoveEnd()

    End Sub

End Class
End Namespace
