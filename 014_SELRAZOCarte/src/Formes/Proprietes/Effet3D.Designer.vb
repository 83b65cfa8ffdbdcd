Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Effet3D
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

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsEffet As System.Windows.Forms.CheckBox
    Friend WithEvents PDegCadre As System.Windows.Forms.PictureBox
    Friend WithEvents Opacite As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Epaisseur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PEffect As System.Windows.Forms.PictureBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Effet3D))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsEffet = New System.Windows.Forms.CheckBox()
        Me.PDegCadre = New System.Windows.Forms.PictureBox()
        Me.Opacite = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Epaisseur = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PEffect = New System.Windows.Forms.PictureBox()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Epaisseur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(288, 128)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 113
        Me.Button4.Text = "Fermer"
        '
        'IsEffet
        '
        Me.IsEffet.BackColor = System.Drawing.Color.Transparent
        Me.IsEffet.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsEffet.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.IsEffet.Location = New System.Drawing.Point(8, 8)
        Me.IsEffet.Name = "IsEffet"
        Me.IsEffet.Size = New System.Drawing.Size(120, 24)
        Me.IsEffet.TabIndex = 121
        Me.IsEffet.Text = "Afficher"
        Me.IsEffet.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PDegCadre
        '
        Me.PDegCadre.BackColor = System.Drawing.Color.White
        Me.PDegCadre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PDegCadre.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PDegCadre.Location = New System.Drawing.Point(176, 8)
        Me.PDegCadre.Name = "PDegCadre"
        Me.PDegCadre.Size = New System.Drawing.Size(192, 112)
        Me.PDegCadre.TabIndex = 120
        Me.PDegCadre.TabStop = False
        '
        'Opacite
        '
        Me.Opacite.Location = New System.Drawing.Point(112, 96)
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Size = New System.Drawing.Size(48, 20)
        Me.Opacite.TabIndex = 119
        Me.Opacite.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(8, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 118
        Me.Label5.Text = "Opacite"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Epaisseur
        '
        Me.Epaisseur.Location = New System.Drawing.Point(112, 72)
        Me.Epaisseur.Name = "Epaisseur"
        Me.Epaisseur.Size = New System.Drawing.Size(48, 20)
        Me.Epaisseur.TabIndex = 117
        Me.Epaisseur.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(200, 128)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 112
        Me.Button3.Text = "Appliquer"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(8, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 116
        Me.Label6.Text = "Epaisseur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(40, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 24)
        Me.Label12.TabIndex = 115
        Me.Label12.Text = "Couleur"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PEffect
        '
        Me.PEffect.BackColor = System.Drawing.Color.White
        Me.PEffect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PEffect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PEffect.Location = New System.Drawing.Point(112, 40)
        Me.PEffect.Name = "PEffect"
        Me.PEffect.Size = New System.Drawing.Size(24, 24)
        Me.PEffect.TabIndex = 114
        Me.PEffect.TabStop = False
        '
        'Effet3D
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(378, 160)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.IsEffet)
        Me.PanelControls.Controls.Add(Me.PDegCadre)
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Epaisseur)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.PEffect)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Effet3D"
        Me.Text = "Effet 3D"
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Epaisseur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
