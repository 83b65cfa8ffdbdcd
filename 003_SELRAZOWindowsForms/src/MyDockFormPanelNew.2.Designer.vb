Partial Class MyDockFormPanelNew
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter = New System.Windows.Forms.Panel()
        Me.BarreTitre = New SELRAZO.Windows.Forms.MyPanel()
        Me.PanelIcon = New SELRAZO.Windows.Forms.MyPanel()
        Me.Panel3 = New SELRAZO.Windows.Forms.MyPanel()
        Me.Panel1.SuspendLayout()
        Me.Splitter.SuspendLayout()
        Me.BarreTitre.SuspendLayout()
        Me.PanelIcon.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(204, 544)
        Me.Panel1.TabIndex = 6
        '
        'Splitter
        '
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter.Location = New System.Drawing.Point(204, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(2, 564)
        Me.Splitter.TabIndex = 1
        '
        'BarreTitre
        '
        Me.BarreTitre.Controls.Add(Me.Panel3)
        Me.BarreTitre.Controls.Add(Me.PanelIcon)
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarreTitre.Location = New System.Drawing.Point(0, 0)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(204, 20)
        Me.BarreTitre.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(20, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(184, 20)
        Me.Panel3.TabIndex = 4
        '
        'PanelIcon
        '
        Me.PanelIcon.BackColor = System.Drawing.Color.Transparent
        Me.PanelIcon.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelIcon.Location = New System.Drawing.Point(0, 0)
        Me.PanelIcon.Name = "PanelIcon"
        Me.PanelIcon.Size = New System.Drawing.Size(20, 20)
        Me.PanelIcon.TabIndex = 5
        '
        'MyDockFormPanelNew
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BarreTitre)
        Me.Controls.Add(Me.Splitter)
        Me.Name = "MyDockFormPanelNew"
        Me.Size = New System.Drawing.Size(206, 544)
        Me.BarreTitre.ResumeLayout(False)
        Me.PanelIcon.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Splitter.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
