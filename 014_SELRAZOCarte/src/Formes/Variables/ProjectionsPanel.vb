' Two windows that each borrow the projections control owned by a CartesControl and show it
' filling their Panel1. ProjectionsPanel adds it on load and removes it on closing.
' ProjectionsPanelDialog also takes that control, the zoom control and the splitter out of their
' current parent and hides that parent while the dialog is open. On closing it puts all three
' back, so the shared control is never left inside a closed window.
Namespace Formes.Variables
Public Class ProjectionsPanel
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal CC As CartesControl)
        MyBase.New()
        InitializeComponent()
        mCC = CC
    End Sub

    Dim mCC As CartesControl

    ''' <summary>
    ''' The control belongs to the CartesControl, so this form only hosts it while open.
    ''' </summary>
    Private Sub CalquesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.mProjectionsControl.Dock = DockStyle.Fill
        Me.SuspendLayout()
        Panel1.Controls.Add(mCC.mProjectionsControl)
        Me.ResumeLayout(False)
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Panel1.Controls.Remove(mCC.mProjectionsControl)
    End Sub

End Class

Public Class ProjectionsPanelDialog
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()
        InitializeComponent()
        mCC = CC
        Me.TopMost = True
        Me.Owner = CType(Appliform, Form)
    End Sub

    Dim mCC As CartesControl
    Dim ParentControl As Control

    Private Sub ProjectionsPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.mProjectionsControl.Dock = DockStyle.Fill
        ' The original parent is remembered so Closing can restore the layout; if the control had
        ' no parent, nothing is removed or restored.
        ParentControl = mCC.mProjectionsControl.Parent
        If ParentControl IsNot Nothing Then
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

    ''' <summary>
    ''' Restores the controls in the order zoom, splitter, projections, with the projections control
    ''' docked to Top again instead of Fill.
    ''' </summary>
    Private Sub ProjectionsPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Panel1.Controls.Remove(mCC.mProjectionsControl)
        If ParentControl IsNot Nothing Then
            mCC.mProjectionsControl.Dock = DockStyle.Top
            ParentControl.Controls.Add(mCC.mZoomControl)
            ParentControl.Controls.Add(mCC.SplitterCalque)
            ParentControl.Controls.Add(mCC.mProjectionsControl)
            ParentControl.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The dialog is fully opaque while active and half-transparent otherwise; errors from setting
    ''' the opacity on deactivation are ignored.
    ''' </summary>
    Private Sub ADistance_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Opacity = 1
    End Sub

    Private Sub ADistance_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Try
            Me.Opacity = 0.5
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
