Namespace Formes.Tableaux
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValeursFonction
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ValeursFonction))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MyStatDesc1 = New Selrazo.Utilities.Formes.Tableaux.MyStatDesc
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(472, 448)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 18
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(376, 448)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 17
        Me.Button3.Text = "Appliquer"
        '
        'MyStatDesc1
        '
        Me.MyStatDesc1.BackColor = System.Drawing.Color.Transparent
        Me.MyStatDesc1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MyStatDesc1.Fichier = Nothing
        Me.MyStatDesc1.Location = New System.Drawing.Point(0, 0)
        Me.MyStatDesc1.Name = "MyStatDesc1"
        Me.MyStatDesc1.Size = New System.Drawing.Size(546, 440)
        Me.MyStatDesc1.TabIndex = 19
        '
        'ValeursFonction
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 482)
        Me.PanelControls.Controls.Add(Me.MyStatDesc1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ValeursFonction"
        Me.Text = "Statistiques descriptives"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents MyStatDesc1 As MyStatDesc
End Class
End Namespace
