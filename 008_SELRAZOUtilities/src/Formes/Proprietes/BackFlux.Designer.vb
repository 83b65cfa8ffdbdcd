Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackFlux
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BackFlux))
        Me.P1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Opac = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label11 = New System.Windows.Forms.Label
        Me.LHatch = New System.Windows.Forms.ComboBox
        Me.IsHatch = New System.Windows.Forms.CheckBox
        Me.PHatch = New System.Windows.Forms.PictureBox
        Me.Hachures = New System.Windows.Forms.Label
        Me.IsDegrade = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Degrade = New System.Windows.Forms.ComboBox
        Me.IsBack = New System.Windows.Forms.CheckBox
        Me.C1Trans = New System.Windows.Forms.CheckBox
        Me.C2Trans = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Ep2 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.Esp2 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Esp1 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.EpMax = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.EpMin = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Schemas = New SELRAZO.Utilities.MyControl.MySchemaCouleursControl
        Me.PanelControls.SuspendLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EpMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Schemas)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.EpMin)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.EpMax)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Ep2)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Esp2)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Esp1)
        Me.PanelControls.Controls.Add(Me.C2Trans)
        Me.PanelControls.Controls.Add(Me.C1Trans)
        Me.PanelControls.Controls.Add(Me.IsBack)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Degrade)
        Me.PanelControls.Controls.Add(Me.IsDegrade)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.LHatch)
        Me.PanelControls.Controls.Add(Me.IsHatch)
        Me.PanelControls.Controls.Add(Me.PHatch)
        Me.PanelControls.Controls.Add(Me.Hachures)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.P1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(618, 382)
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.Black
        Me.P1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P1.Location = New System.Drawing.Point(200, 32)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(32, 24)
        Me.P1.TabIndex = 32
        Me.P1.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(24, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 24)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Couleur du remplissage"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(200, 216)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 182
        Me.Opac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(24, 216)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 16)
        Me.Label4.TabIndex = 181
        Me.Label4.Text = "Opacité du flux (%)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(408, 392)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(520, 392)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(384, 8)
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
        Me.PApercu.Location = New System.Drawing.Point(384, 24)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(216, 256)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(80, 152)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 16)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "Style des hachures"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LHatch
        '
        Me.LHatch.Location = New System.Drawing.Point(200, 152)
        Me.LHatch.Name = "LHatch"
        Me.LHatch.Size = New System.Drawing.Size(136, 22)
        Me.LHatch.TabIndex = 204
        '
        'IsHatch
        '
        Me.IsHatch.BackColor = System.Drawing.Color.Transparent
        Me.IsHatch.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsHatch.Location = New System.Drawing.Point(48, 104)
        Me.IsHatch.Name = "IsHatch"
        Me.IsHatch.Size = New System.Drawing.Size(168, 16)
        Me.IsHatch.TabIndex = 203
        Me.IsHatch.Text = "Remplissage hachuré"
        Me.IsHatch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PHatch
        '
        Me.PHatch.BackColor = System.Drawing.Color.Black
        Me.PHatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PHatch.Location = New System.Drawing.Point(200, 64)
        Me.PHatch.Name = "PHatch"
        Me.PHatch.Size = New System.Drawing.Size(32, 24)
        Me.PHatch.TabIndex = 202
        Me.PHatch.TabStop = False
        '
        'Hachures
        '
        Me.Hachures.BackColor = System.Drawing.Color.Transparent
        Me.Hachures.Location = New System.Drawing.Point(56, 64)
        Me.Hachures.Name = "Hachures"
        Me.Hachures.Size = New System.Drawing.Size(120, 24)
        Me.Hachures.TabIndex = 201
        Me.Hachures.Text = "Hachures ou dégradé"
        Me.Hachures.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsDegrade
        '
        Me.IsDegrade.BackColor = System.Drawing.Color.Transparent
        Me.IsDegrade.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsDegrade.Location = New System.Drawing.Point(48, 128)
        Me.IsDegrade.Name = "IsDegrade"
        Me.IsDegrade.Size = New System.Drawing.Size(168, 16)
        Me.IsDegrade.TabIndex = 209
        Me.IsDegrade.Text = "Remplissage dégradé"
        Me.IsDegrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(80, 184)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 212
        Me.Label1.Text = "Type de dégradé"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Degrade
        '
        Me.Degrade.Location = New System.Drawing.Point(200, 184)
        Me.Degrade.Name = "Degrade"
        Me.Degrade.Size = New System.Drawing.Size(136, 22)
        Me.Degrade.TabIndex = 211
        '
        'IsBack
        '
        Me.IsBack.BackColor = System.Drawing.Color.Transparent
        Me.IsBack.Location = New System.Drawing.Point(16, 8)
        Me.IsBack.Name = "IsBack"
        Me.IsBack.Size = New System.Drawing.Size(168, 16)
        Me.IsBack.TabIndex = 236
        Me.IsBack.Text = "Afficher le dessin"
        '
        'C1Trans
        '
        Me.C1Trans.BackColor = System.Drawing.Color.Transparent
        Me.C1Trans.Location = New System.Drawing.Point(256, 40)
        Me.C1Trans.Name = "C1Trans"
        Me.C1Trans.Size = New System.Drawing.Size(104, 16)
        Me.C1Trans.TabIndex = 237
        Me.C1Trans.Text = "Transparent"
        '
        'C2Trans
        '
        Me.C2Trans.BackColor = System.Drawing.Color.Transparent
        Me.C2Trans.Location = New System.Drawing.Point(256, 72)
        Me.C2Trans.Name = "C2Trans"
        Me.C2Trans.Size = New System.Drawing.Size(104, 16)
        Me.C2Trans.TabIndex = 238
        Me.C2Trans.Text = "Transparent"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(24, 384)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(168, 16)
        Me.Label8.TabIndex = 244
        Me.Label8.Text = "Retrait de la flèche"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ep2
        '
        Me.Ep2.Location = New System.Drawing.Point(200, 384)
        Me.Ep2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Ep2.Name = "Ep2"
        Me.Ep2.Size = New System.Drawing.Size(56, 20)
        Me.Ep2.TabIndex = 243
        Me.Ep2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Ep2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(24, 360)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 16)
        Me.Label9.TabIndex = 242
        Me.Label9.Text = "Hauteur de la flèche"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Esp2
        '
        Me.Esp2.Location = New System.Drawing.Point(200, 360)
        Me.Esp2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Esp2.Name = "Esp2"
        Me.Esp2.Size = New System.Drawing.Size(56, 20)
        Me.Esp2.TabIndex = 241
        Me.Esp2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Esp2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(24, 336)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 240
        Me.Label3.Text = "Largeur de la flèche"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Esp1
        '
        Me.Esp1.Location = New System.Drawing.Point(200, 336)
        Me.Esp1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Esp1.Name = "Esp1"
        Me.Esp1.Size = New System.Drawing.Size(56, 20)
        Me.Esp1.TabIndex = 239
        Me.Esp1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Esp1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(24, 272)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 246
        Me.Label5.Text = "Epaisseur maximum du trait"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EpMax
        '
        Me.EpMax.Location = New System.Drawing.Point(200, 272)
        Me.EpMax.Name = "EpMax"
        Me.EpMax.Size = New System.Drawing.Size(40, 20)
        Me.EpMax.TabIndex = 245
        Me.EpMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.EpMax.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(24, 296)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(168, 16)
        Me.Label6.TabIndex = 248
        Me.Label6.Text = "Epaisseur minimum du trait"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EpMin
        '
        Me.EpMin.Location = New System.Drawing.Point(200, 296)
        Me.EpMin.Name = "EpMin"
        Me.EpMin.Size = New System.Drawing.Size(40, 20)
        Me.EpMin.TabIndex = 247
        Me.EpMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.EpMin.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Schemas
        '
        Me.Schemas.AutoScroll = True
        Me.Schemas.Location = New System.Drawing.Point(384, 280)
        Me.Schemas.Name = "Schemas"
        Me.Schemas.Size = New System.Drawing.Size(216, 104)
        Me.Schemas.TabIndex = 249
        '
        'BackFlux
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 432)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "BackFlux"
        Me.Text = "Propriétés du groupe de flux"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EpMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Fermer As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents P1 As System.Windows.Forms.PictureBox
    Friend WithEvents Opac As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LHatch As System.Windows.Forms.ComboBox
    Friend WithEvents IsHatch As System.Windows.Forms.CheckBox
    Friend WithEvents PHatch As System.Windows.Forms.PictureBox
    Friend WithEvents Hachures As System.Windows.Forms.Label
    Friend WithEvents IsDegrade As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Degrade As System.Windows.Forms.ComboBox
    Friend WithEvents IsBack As System.Windows.Forms.CheckBox
    Friend WithEvents C1Trans As System.Windows.Forms.CheckBox
    Friend WithEvents C2Trans As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents EpMax As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents EpMin As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Ep2 As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Esp2 As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Esp1 As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Schemas As SELRAZO.Utilities.MyControl.MySchemaCouleursControl
End Class
End Namespace
