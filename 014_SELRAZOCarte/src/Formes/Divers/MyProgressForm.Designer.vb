Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyProgressForm
    Inherits Selrazo.Windows.Forms.MyToolBoxStyleProg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Correspondant au concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents Lab As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PB = New System.Windows.Forms.ProgressBar
        Me.Lab = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(10, 48)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(582, 16)
        Me.PB.TabIndex = 0
        '
        'Lab
        '
        Me.Lab.BackColor = System.Drawing.Color.Transparent
        Me.Lab.Dock = System.Windows.Forms.DockStyle.Top
        Me.Lab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab.Location = New System.Drawing.Point(0, 0)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(608, 40)
        Me.Lab.TabIndex = 1
        Me.Lab.Text = "Label1"
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyProgressForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(608, 72)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Lab)
        Me.PanelControls.Controls.Add(PB)

        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MyProgressForm"
        Me.Text = "Progression"
        Me.ResumeLayout(False)

    End Sub


End Class
End Namespace
