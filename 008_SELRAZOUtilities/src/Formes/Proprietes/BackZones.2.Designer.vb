Namespace Formes.Proprietes
Partial Class BackZones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Hachures As System.Windows.Forms.Label
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents C1Trans As System.Windows.Forms.CheckBox
    Friend WithEvents C2Trans As System.Windows.Forms.CheckBox
    Friend WithEvents Schemas As SELRAZO.Utilities.MyControl.MySchemaCouleursControl
    Friend WithEvents SchCoul As SELRAZO.Windows.Forms.MyComboBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackZones))
        Me.P1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Opac = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LHatch = New System.Windows.Forms.ComboBox()
        Me.IsHatch = New System.Windows.Forms.CheckBox()
        Me.PHatch = New System.Windows.Forms.PictureBox()
        Me.Hachures = New System.Windows.Forms.Label()
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsDegrade = New System.Windows.Forms.CheckBox()
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Degrade = New System.Windows.Forms.ComboBox()
        Me.IsBack = New System.Windows.Forms.CheckBox()
        Me.C1Trans = New System.Windows.Forms.CheckBox()
        Me.C2Trans = New System.Windows.Forms.CheckBox()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.CX = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.LCX = New System.Windows.Forms.Label()
        Me.CY = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.LCY = New System.Windows.Forms.Label()
        Me.NomFic = New SELRAZO.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SchCoul = New SELRAZO.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Schemas = New SELRAZO.Utilities.MyControl.MySchemaCouleursControl()
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PHatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.CY)
        Me.PanelControls.Controls.Add(Me.LCY)
        Me.PanelControls.Controls.Add(Me.CX)
        Me.PanelControls.Controls.Add(Me.LCX)
        Me.PanelControls.Controls.Add(Me.Schemas)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.C2Trans)
        Me.PanelControls.Controls.Add(Me.C1Trans)
        Me.PanelControls.Controls.Add(Me.IsBack)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Degrade)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.IsDegrade)
        Me.PanelControls.Controls.Add(Me.Button2)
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
        Me.PanelControls.Size = New System.Drawing.Size(544, 282)
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.Black
        Me.P1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P1.Location = New System.Drawing.Point(165, 74)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(32, 24)
        Me.P1.TabIndex = 32
        Me.P1.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(13, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 24)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Couleur du remplissage"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(165, 266)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 182
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(13, 266)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 18)
        Me.Label4.TabIndex = 181
        Me.Label4.Text = "Opacité du réseau (%)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(345, 300)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(440, 300)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(320, 8)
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
        Me.PApercu.Location = New System.Drawing.Point(320, 24)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(216, 120)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(45, 194)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 16)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "Style des hachures"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LHatch
        '
        Me.LHatch.Location = New System.Drawing.Point(165, 194)
        Me.LHatch.Name = "LHatch"
        Me.LHatch.Size = New System.Drawing.Size(136, 22)
        Me.LHatch.TabIndex = 204
        '
        'IsHatch
        '
        Me.IsHatch.BackColor = System.Drawing.Color.Transparent
        Me.IsHatch.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsHatch.Location = New System.Drawing.Point(13, 146)
        Me.IsHatch.Name = "IsHatch"
        Me.IsHatch.Size = New System.Drawing.Size(168, 16)
        Me.IsHatch.TabIndex = 203
        Me.IsHatch.Text = "Remplissage hachuré"
        Me.IsHatch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.IsHatch.UseVisualStyleBackColor = False
        '
        'PHatch
        '
        Me.PHatch.BackColor = System.Drawing.Color.Black
        Me.PHatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PHatch.Location = New System.Drawing.Point(165, 106)
        Me.PHatch.Name = "PHatch"
        Me.PHatch.Size = New System.Drawing.Size(32, 24)
        Me.PHatch.TabIndex = 202
        Me.PHatch.TabStop = False
        '
        'Hachures
        '
        Me.Hachures.BackColor = System.Drawing.Color.Transparent
        Me.Hachures.Location = New System.Drawing.Point(21, 106)
        Me.Hachures.Name = "Hachures"
        Me.Hachures.Size = New System.Drawing.Size(120, 24)
        Me.Hachures.TabIndex = 201
        Me.Hachures.Text = "Hachures ou dégradé"
        Me.Hachures.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(227, 292)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 32)
        Me.Button2.TabIndex = 206
        Me.Button2.Text = "Paramétrer les étiquettes"
        Me.Button2.Texte = Nothing
        '
        'IsDegrade
        '
        Me.IsDegrade.BackColor = System.Drawing.Color.Transparent
        Me.IsDegrade.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsDegrade.Location = New System.Drawing.Point(13, 170)
        Me.IsDegrade.Name = "IsDegrade"
        Me.IsDegrade.Size = New System.Drawing.Size(168, 16)
        Me.IsDegrade.TabIndex = 209
        Me.IsDegrade.Text = "Remplissage dégradé"
        Me.IsDegrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.IsDegrade.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(7, 292)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 32)
        Me.Button3.TabIndex = 210
        Me.Button3.Text = "Paramétrer les bordures"
        Me.Button3.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(45, 218)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 212
        Me.Label1.Text = "Type de dégradé"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Degrade
        '
        Me.Degrade.Location = New System.Drawing.Point(165, 218)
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
        Me.IsBack.UseVisualStyleBackColor = False
        '
        'C1Trans
        '
        Me.C1Trans.BackColor = System.Drawing.Color.Transparent
        Me.C1Trans.Location = New System.Drawing.Point(221, 74)
        Me.C1Trans.Name = "C1Trans"
        Me.C1Trans.Size = New System.Drawing.Size(93, 24)
        Me.C1Trans.TabIndex = 237
        Me.C1Trans.Text = "Transparent"
        Me.C1Trans.UseVisualStyleBackColor = False
        '
        'C2Trans
        '
        Me.C2Trans.BackColor = System.Drawing.Color.Transparent
        Me.C2Trans.Location = New System.Drawing.Point(221, 106)
        Me.C2Trans.Name = "C2Trans"
        Me.C2Trans.Size = New System.Drawing.Size(93, 24)
        Me.C2Trans.TabIndex = 238
        Me.C2Trans.Text = "Transparent"
        Me.C2Trans.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(117, 292)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 32)
        Me.Button4.TabIndex = 239
        Me.Button4.Text = "Paramétrer les icônes"
        Me.Button4.Texte = Nothing
        '
        'CX
        '
        Me.CX.Location = New System.Drawing.Point(165, 242)
        Me.CX.Name = "CX"
        Me.CX.Size = New System.Drawing.Size(48, 20)
        Me.CX.TabIndex = 242
        Me.CX.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'LCX
        '
        Me.LCX.BackColor = System.Drawing.Color.Transparent
        Me.LCX.Location = New System.Drawing.Point(133, 242)
        Me.LCX.Name = "LCX"
        Me.LCX.Size = New System.Drawing.Size(24, 16)
        Me.LCX.TabIndex = 241
        Me.LCX.Text = "CX"
        Me.LCX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CY
        '
        Me.CY.Location = New System.Drawing.Point(253, 242)
        Me.CY.Name = "CY"
        Me.CY.Size = New System.Drawing.Size(48, 20)
        Me.CY.TabIndex = 244
        Me.CY.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'LCY
        '
        Me.LCY.BackColor = System.Drawing.Color.Transparent
        Me.LCY.Location = New System.Drawing.Point(221, 242)
        Me.LCY.Name = "LCY"
        Me.LCY.Size = New System.Drawing.Size(24, 16)
        Me.LCY.TabIndex = 243
        Me.LCY.Text = "CY"
        Me.LCY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(123, 40)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(98, 24)
        Me.NomFic.TabIndex = 249
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(147, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 16)
        Me.Label12.TabIndex = 248
        Me.Label12.Text = "Nom"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(11, 40)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(110, 22)
        Me.SchCoul.TabIndex = 247
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(12, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(129, 16)
        Me.Label20.TabIndex = 246
        Me.Label20.Text = "Arrières plans prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Add"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(227, 20)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(87, 24)
        Me.Button5.TabIndex = 245
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'Schemas
        '
        Me.Schemas.AutoScroll = True
        Me.Schemas.IsOpacite = True
        Me.Schemas.Location = New System.Drawing.Point(320, 144)
        Me.Schemas.Name = "Schemas"
        Me.Schemas.Size = New System.Drawing.Size(216, 142)
        Me.Schemas.TabIndex = 240
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(227, 44)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(85, 24)
        Me.Button6.TabIndex = 320
        Me.Button6.Text = "Supprimer"
        Me.Button6.Texte = Nothing
        '
        'BackZones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 332)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "BackZones"
        Me.Text = "Arrière plan"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PHatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
