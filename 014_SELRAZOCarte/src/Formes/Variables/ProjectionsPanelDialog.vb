' Shows the CartesControl's projections control in a top-most tool window owned by the application
' form. Load records the control's current parent, strips the projections, zoom and splitter
' controls from it and hides it. Closing puts them back and shows the parent again, so Closing
' depends on Load having stored ParentControl.
Namespace Formes.Variables
Public Class ProjectionsPanelDialog
    Inherits SELRAZO.Windows.Forms.MyToolBoxstyle

    Private mCC As CartesControl
    Private ParentControl As Control

    Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()
        Me.InitializeComponent()
        mCC = CC
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub ProjectionsPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.mProjectionsControl.Dock = DockStyle.Fill
        ' If the control has no parent, nothing is hidden on load or restored on closing.
        ParentControl = mCC.mProjectionsControl.Parent
        If Not ParentControl Is Nothing Then
            ParentControl.Controls.Remove(mCC.mProjectionsControl)
            ParentControl.Controls.Remove(mCC.mZoomControl)
            ParentControl.Controls.Remove(mCC.SplitterCalque)
            ParentControl.Visible = False
            ParentControl.Visible = False
        End If
        Me.SuspendLayout()
        Panel1.Controls.Add(mCC.mProjectionsControl)
        Me.ResumeLayout(False)
    End Sub

    Private Sub ProjectionsPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Panel1.Controls.Remove(mCC.mProjectionsControl)
        If Not ParentControl Is Nothing Then
            ' Dock is switched back from Fill to Top before the control returns to its parent.
            mCC.mProjectionsControl.Dock = DockStyle.Top
            ParentControl.Controls.Add(mCC.mZoomControl)
            ParentControl.Controls.Add(mCC.SplitterCalque)
            ParentControl.Controls.Add(mCC.mProjectionsControl)
            ParentControl.Visible = True
        End If
    End Sub

End Class
End Namespace
