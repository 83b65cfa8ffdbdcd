' Borrows the projections control owned by the CartesControl. The control fills Panel1 while this
' form is open and is taken back out when the form closes.
Namespace Formes.Variables
Public Class ProjectionsPanel
    Inherits System.Windows.Forms.Form

    Private mCC As CartesControl

    Sub New(ByVal CC As CartesControl)
        MyBase.New()
        Me.InitializeComponent()
        mCC = CC
    End Sub

    Private Sub CalquesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.mProjectionsControl.Dock = DockStyle.Fill
        Me.SuspendLayout()
        Panel1.Controls.Add(mCC.mProjectionsControl)
        Me.ResumeLayout(False)
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Removing it here keeps the shared control from staying parented to this closed form.
        Panel1.Controls.Remove(mCC.mProjectionsControl)
    End Sub

End Class
End Namespace
