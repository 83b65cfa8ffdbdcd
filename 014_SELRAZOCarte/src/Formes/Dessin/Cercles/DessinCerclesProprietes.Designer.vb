Namespace Formes.Dessin.Cercles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinCerclesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinCerclesProprietes))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LabelCouche = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Opacite = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.LabelCouche)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(426, 198)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(208, 216)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(320, 216)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(200, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 16)
        Me.Label14.TabIndex = 188
        Me.Label14.Text = "Aperçu"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(200, 24)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(216, 184)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = "Fill2"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 80)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(176, 82)
        Me.Button3.TabIndex = 207
        Me.Button3.Text = "Paramétrer l'arrière plan et les bordures"
        Me.Button3.Texte = Nothing
        '
        'LabelCouche
        '
        Me.LabelCouche.BackColor = System.Drawing.Color.White
        Me.LabelCouche.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCouche.Lines = New String(-1) {}
        Me.LabelCouche.Location = New System.Drawing.Point(8, 24)
        Me.LabelCouche.Multiline = True
        Me.LabelCouche.Name = "LabelCouche"
        Me.LabelCouche.Size = New System.Drawing.Size(179, 29)
        Me.LabelCouche.TabIndex = 209
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 208
        Me.Label3.Text = "Libellé du groupe"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Loupe"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(8, 168)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(176, 32)
        Me.Button4.TabIndex = 210
        Me.Button4.Text = "Plage de zoom"
        Me.Button4.Texte = Nothing
        '
        'Opacite
        '
        Me.Opacite.Location = New System.Drawing.Point(122, 56)
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Size = New System.Drawing.Size(65, 20)
        Me.Opacite.TabIndex = 220
        Me.Opacite.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 16)
        Me.Label1.TabIndex = 219
        Me.Label1.Text = "Opacité (0 à 100 %)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DessinCerclesProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 248)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinCerclesProprietes"
        Me.Text = "Propriétés du groupe d'objets"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents LabelCouche As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Opacite As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
