Partial Class MyToolBoxStyle
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents BarreTitre As MyPanel
    Public WithEvents PanelControls As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BarreTitre = New Selrazo.Windows.Forms.MyPanel
        Me.PanelControls = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'BarreTitre
        '
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarreTitre.Location = New System.Drawing.Point(0, 0)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(370, 50)
        Me.BarreTitre.TabIndex = 0
        '
        'PanelControls
        '
        Me.PanelControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControls.Location = New System.Drawing.Point(0, 50)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(370, 230)
        Me.PanelControls.TabIndex = 1
        '
        'MyToolBoxStyle
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(370, 280)
        Me.Controls.Add(Me.PanelControls)
        Me.Controls.Add(Me.BarreTitre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyToolBoxStyle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MyToolBoxStyle"
        Me.ResumeLayout(False)

    End Sub

End Class
