' Shows the map control's line editor in its own window above the application form. On load it
' moves the editor control out of the map's docked panel into this window's Panel1, and on close
' it moves the editor back. While this window is open the docked panel stays hidden, and the
' window's visibility and last bounds are saved to the map configuration.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Data
Imports Selrazo.Data.Formes
Imports Selrazo.Parseur
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config

Namespace Formes.Tools

    Public Class DonneesEditeurLigne

        ''' <summary>
        ''' With CC Nothing, the window is left unowned and not topmost. The Closing and ResizeEnd
        ''' handlers are attached in every case.
        ''' </summary>
        Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
            InitializeComponent()

            Key = ToolWindowEnum.EditeurLigne
            If Not CC Is Nothing Then
                CarteControl = CC
                Me.TopMost = True
                Me.Owner = CType(Appliform, System.Windows.Forms.Form)
            End If
            AddHandler Me.Closing, AddressOf DonneesEditeurLigne_Closing
            AddHandler Me.ResizeEnd, AddressOf DonneesEditeurLigne_ResizeEnd
        End Sub

        Private mPanel As Windows.Forms.MyDockFormPanelNew
        Private mED As MyLigneEditeurCtrl

        Private Sub DonneesEditeurLigne_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Locked while the editor is moved, so resize ends during the move are not saved as
            ' the window's bounds.
            Me.IsLock = True
            Me.CarteControl.mPanelEditeurLigne.Panel1.Controls.Remove(CarteControl.mED)
            CarteControl.Focus()
            Me.CarteControl.mPanelEditeurLigne.Visible = False
            CarteControl.mED.Dock = DockStyle.Fill
            ' Layout is suspended while the fill-docked editor is added, and ResumeLayout(False)
            ' does not force the pending layout.
            SuspendLayout()
            Panel1.Controls.Add(CarteControl.mED)
            ResumeLayout(False)
            Me.IsLock = False
        End Sub

        ''' <summary>
        ''' Gives the line editor back to the map's docked panel, shown again, and records the
        ''' window as closed.
        ''' </summary>
        Private Sub DonneesEditeurLigne_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' The editor keeps the Dock = Fill set on load when it is returned to the docked
            ' panel.
            Panel1.Controls.Remove(CarteControl.mED)
            CarteControl.mPanelEditeurLigne.Panel1.Controls.Add(CarteControl.mED)
            CarteControl.mPanelEditeurLigne.SetVisibility(True)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneVisible = False
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            onVisibilityChanged(False, ToolWindowEnum.EditeurLigne)
            ' Cleared last, after the configuration is saved and listeners are notified.
            DToolsDonneesEditeurLigne = Nothing
        End Sub

        Private Sub DonneesEditeurLigne_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Bounds are saved only when the window is not locked, so a resize during Load is not
            ' saved.
            If IsLock Then Exit Sub
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesEditeurLigneLocation = Bounds
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End Sub

    End Class


End Namespace
