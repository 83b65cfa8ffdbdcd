' Borrows an existing line-editor control from a docked panel and shows it in this topmost window:
' Load moves the editor in and hides the panel, and Closing puts it back and shows the panel
' again.
Imports Selrazo.Windows.Forms

Namespace Formes
Public Class MyEditLigne
    Private mPanel As MyDockFormPanelNew
    Private mED As MyLigneEditeurCtrl
    Sub New(ByVal Appliform As Object, ByVal P As MyDockFormPanelNew, ByVal ED As MyLigneEditeurCtrl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mPanel = p
        med = ed
        TopMost = True
        Owner = Appliform


    End Sub

#Region "programmes"

    Private Sub MyEditLigne_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mPanel.Panel1.Controls.Remove(mED)
        mPanel.Visible = False
        mED.Dock = DockStyle.Fill
        Panel1.Controls.Add(mED)
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Panel1.Controls.Remove(mED)
        ' Removing the editor from this form first and re-adding it to the panel it came from
        ' keeps the same editor instance out of this form when it goes away.
        mPanel.Panel1.Controls.Add(mED)
        mPanel.Visible = True
    End Sub

#End Region

End Class
End Namespace
