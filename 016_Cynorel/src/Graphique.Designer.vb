<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Graphique
    Inherits Selrazo.Windows.Forms.MyForme

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Graphique))
        Me.VS = New System.Windows.Forms.VScrollBar()
        Me.GR = New Selrazo.Graph.GraphControl()
        Me.SuspendLayout()
        '
        'VS
        '
        Me.VS.Dock = System.Windows.Forms.DockStyle.Right
        Me.VS.LargeChange = 1
        Me.VS.Location = New System.Drawing.Point(720, 0)
        Me.VS.Maximum = 0
        Me.VS.Name = "VS"
        Me.VS.Size = New System.Drawing.Size(16, 392)
        Me.VS.TabIndex = 0
        '
        'GR
        '
        Me.GR.AllowDrop = True
        Me.GR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GR.Location = New System.Drawing.Point(0, 0)
        Me.GR.Name = "GR"
        Me.GR.Size = New System.Drawing.Size(720, 392)
        Me.GR.TabIndex = 1
        '
        'Graphique
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(736, 392)
        Me.Controls.Add(Me.GR)
        Me.Controls.Add(Me.VS)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Graphique"
        Me.Text = "Graphique"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VS As System.Windows.Forms.VScrollBar
    Friend WithEvents GR As Selrazo.Graph.GraphControl
End Class
