' A window that borrows a PropertyGrid from a dock panel. On load, the grid leaves the panel's
' Panel1, the panel is hidden, and the grid fills this form's Panel1. Closing reverses each step,
' giving the grid back and showing the panel again.
Imports Selrazo.Windows.Forms
Public Class MyProperties

    Dim mPanel As MyDockFormPanelNew
    Public WithEvents mPG As PropertyGrid
    Dim mTailleLabelOrigine As Single
    Dim mCTL As GraphControl

    Public Sub New(ByVal Appliform As Object, ByVal P As MyDockFormPanelNew, ByVal PG As PropertyGrid)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        mPanel = P
        mPG = PG
        Me.TopMost = True
        ' Appliform is typed Object, so the assignment converts at run time and fails unless it is
        ' a Form.
        Me.Owner = Appliform
    End Sub

    Private Sub MyProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A control has only one parent, so the grid is removed from the panel before this form
        ' adds it.
        mPanel.Panel1.Controls.Remove(mPG)
        mPanel.Visible = False
        mPG.Dock = DockStyle.Fill
        Me.SuspendLayout()
        Panel1.Controls.Add(mPG)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The grid must go back before the form closes, or it would be lost along with this form's
    ''' controls.
    ''' </summary>
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Panel1.Controls.Remove(mPG)
        mPanel.Panel1.Controls.Add(mPG)
        mPanel.Visible = True
    End Sub

End Class
