' Shows the layer control of the ICarteControl given to the constructor inside Panel1 while this
' form is open. On load the control is docked, made visible and partly reinitialised before it is
' added to the panel. On closing it is removed from Panel1, which detaches that shared control
' from this form.
Imports Selrazo.Carte.Base.Divers

Namespace Formes.Variables
Public Class CalquesPanel

    Private mCC As ICarteControl

    Public Sub New(ByVal CC As ICarteControl)
        MyBase.New()
        InitializeComponent()
        mCC = CC
    End Sub

    Private Sub CalquesPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.CalquesControl.Dock = DockStyle.Fill
        Me.SuspendLayout()
        mCC.CalquesControl.Invalidate()
        Panel1.Visible = True
        mCC.CalquesControl.Visible = True
        mCC.CalquesControl.ReInitialisationPartielle()
        Panel1.Controls.Add(mCC.CalquesControl)
        Me.ResumeLayout(False)
    End Sub


    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Panel1.Controls.Remove(mCC.CalquesControl)
    End Sub
End Class
End Namespace
