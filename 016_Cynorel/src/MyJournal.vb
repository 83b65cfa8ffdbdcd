Imports Selrazo.Windows.Forms

''' <summary>
''' Journal d'exécution en fenêtre flottante : le journal du volet y est déplacé tant qu'elle est
''' ouverte, puis rendu au volet à la fermeture.
''' </summary>
Public Class MyJournal
    Inherits MyToolBoxStyle

    Private mPanel As MyDockFormPanelNew
    Private mRT As Control

    Public Sub New(ByVal Appliform As Object, ByVal P As MyDockFormPanelNew, ByVal RT As Control)
        mPanel = P
        mRT = RT
        Me.Text = P.Text
        Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
        Me.ClientSize = New Size(600, 250)
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub MyJournal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mPanel.Panel1.Controls.Remove(mRT)
        mPanel.Visible = False
        mRT.Dock = DockStyle.Fill
        PanelControls.Controls.Add(mRT)
    End Sub

    Private Sub MyJournal_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        PanelControls.Controls.Remove(mRT)
        mPanel.Panel1.Controls.Add(mRT)
        mPanel.Visible = True
    End Sub

End Class
