Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParamSauvegarde
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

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

    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextPoints As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents TextFichiers As System.Windows.Forms.Label
    Friend WithEvents IsFile As System.Windows.Forms.CheckBox
    Friend WithEvents Fichier As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents IsNoPoints As System.Windows.Forms.RadioButton
    Friend WithEvents IsPoints As System.Windows.Forms.RadioButton

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ParamSauvegarde))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextPoints = New System.Windows.Forms.Label()
        Me.IsNoPoints = New System.Windows.Forms.RadioButton()
        Me.IsPoints = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.IsFile = New System.Windows.Forms.CheckBox()
        Me.TextFichiers = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Fichier = New SELRAZO.Windows.Forms.TextBox()
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(360, 408)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 29
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(256, 408)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 28
        Me.Button3.Text = "Appliquer"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.TextPoints)
        Me.GroupBox1.Controls.Add(Me.IsNoPoints)
        Me.GroupBox1.Controls.Add(Me.IsPoints)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 176)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sauvegarde des contours"
        '
        'TextPoints
        '
        Me.TextPoints.Location = New System.Drawing.Point(8, 88)
        Me.TextPoints.Name = "TextPoints"
        Me.TextPoints.Size = New System.Drawing.Size(400, 80)
        Me.TextPoints.TabIndex = 2
        '
        'IsNoPoints
        '
        Me.IsNoPoints.Checked = True
        Me.IsNoPoints.Location = New System.Drawing.Point(8, 56)
        Me.IsNoPoints.Name = "IsNoPoints"
        Me.IsNoPoints.Size = New System.Drawing.Size(272, 24)
        Me.IsNoPoints.TabIndex = 1
        Me.IsNoPoints.TabStop = True
        Me.IsNoPoints.Text = "Ne pas sauver les points dans le fichier .mic"
        '
        'IsPoints
        '
        Me.IsPoints.Location = New System.Drawing.Point(8, 24)
        Me.IsPoints.Name = "IsPoints"
        Me.IsPoints.Size = New System.Drawing.Size(232, 24)
        Me.IsPoints.TabIndex = 0
        Me.IsPoints.Text = "Sauver les points dans le fichier .mic"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.IsFile)
        Me.GroupBox2.Controls.Add(Me.TextFichiers)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Fichier)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 192)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(416, 208)
        Me.GroupBox2.TabIndex = 273
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fichiers fond de carte et données"
        '
        'IsFile
        '
        Me.IsFile.Location = New System.Drawing.Point(8, 16)
        Me.IsFile.Name = "IsFile"
        Me.IsFile.Size = New System.Drawing.Size(336, 16)
        Me.IsFile.TabIndex = 277
        Me.IsFile.Text = "Sauver les données et le fond de carte sous un autre nom"
        '
        'TextFichiers
        '
        Me.TextFichiers.Location = New System.Drawing.Point(8, 88)
        Me.TextFichiers.Name = "TextFichiers"
        Me.TextFichiers.Size = New System.Drawing.Size(296, 112)
        Me.TextFichiers.TabIndex = 276
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 274
        Me.Label1.Text = "Fichier"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Fichier
        '
        Me.Fichier.BackColor = System.Drawing.Color.White
        Me.Fichier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fichier.Lines = New String(-1) {}
        Me.Fichier.Location = New System.Drawing.Point(8, 56)
        Me.Fichier.Multiline = True
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Size = New System.Drawing.Size(400, 24)
        Me.Fichier.TabIndex = 273
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(304, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 275
        Me.Button1.Text = "Parcourir"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ParamSauvegarde
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 440)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ParamSauvegarde"
        Me.Text = "Paramètres de sauvegarde"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
