Namespace Formes.Assistants
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistAItoMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistAItoMSH))
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.FSource = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.RDest = New Selrazo.Windows.Forms.TextBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Genere)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(528, 120)
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(424, 136)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 24)
        Me.Button5.TabIndex = 38
        Me.Button5.Text = "Fermer"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(312, 136)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 37
        Me.Button6.Text = "Lancer"
        '
        'Genere
        '
        Me.Genere.BackColor = System.Drawing.Color.Transparent
        Me.Genere.Checked = True
        Me.Genere.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Genere.Location = New System.Drawing.Point(8, 136)
        Me.Genere.Name = "Genere"
        Me.Genere.Size = New System.Drawing.Size(128, 24)
        Me.Genere.TabIndex = 36
        Me.Genere.Text = "Générer la syntaxe"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.RDest)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.FSource)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 120)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Migrer un fichier Adobe Illustrator format .ai"
        '
        'FSource
        '
        Me.FSource.BackColor = System.Drawing.Color.White
        Me.FSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FSource.Lines = New String(-1) {}
        Me.FSource.Location = New System.Drawing.Point(16, 40)
        Me.FSource.Name = "FSource"
        Me.FSource.Size = New System.Drawing.Size(384, 24)
        Me.FSource.TabIndex = 127
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(408, 40)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 126
        Me.Button4.Text = "Parcourir"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(272, 16)
        Me.Label6.TabIndex = 125
        Me.Label6.Text = "Fichier Adobe Illustrator Fromat .ai à migrer"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FD
        '
        '
        'RDest
        '
        Me.RDest.BackColor = System.Drawing.Color.White
        Me.RDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RDest.Lines = New String(-1) {}
        Me.RDest.Location = New System.Drawing.Point(16, 80)
        Me.RDest.Name = "RDest"
        Me.RDest.Size = New System.Drawing.Size(384, 24)
        Me.RDest.TabIndex = 135
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(408, 80)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 134
        Me.Button2.Text = "Parcourir"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 16)
        Me.Label2.TabIndex = 133
        Me.Label2.Text = "Répertoire de destination des formes Cynorel (.msh, .selrazo, .msx)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AssistAItoMSH
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 170)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "AssistAItoMSH"
        Me.Text = "Assistant d'importation vers des formes Cynorel"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Genere As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents FSource As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents RDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
End Namespace
