Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackZones
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbBack As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents P1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents IsBord As System.Windows.Forms.CheckBox
    Friend WithEvents PHatch As Selrazo.Windows.Forms.Button

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackZones))
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.LHatch = New System.Windows.Forms.ComboBox
        Me.IsHatch = New System.Windows.Forms.CheckBox
        Me.IsDegrade = New System.Windows.Forms.CheckBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Degrade = New System.Windows.Forms.ComboBox
        Me.IsBack = New System.Windows.Forms.CheckBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.LCX = New System.Windows.Forms.Label
        Me.CY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.LCY = New System.Windows.Forms.Label
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.lbBack = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsBord = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PHatch = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.P1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.lbBack)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(544, 297)
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(116, 33)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 182
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(110, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 20)
        Me.Label4.TabIndex = 181
        Me.Label4.Text = "Opacité (%)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(345, 259)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 32)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = ""
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(440, 259)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 32)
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
        Me.PApercu.Size = New System.Drawing.Size(216, 229)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(128, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 16)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "Style des hachures"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LHatch
        '
        Me.LHatch.Location = New System.Drawing.Point(131, 31)
        Me.LHatch.Name = "LHatch"
        Me.LHatch.Size = New System.Drawing.Size(165, 22)
        Me.LHatch.TabIndex = 204
        '
        'IsHatch
        '
        Me.IsHatch.BackColor = System.Drawing.Color.Transparent
        Me.IsHatch.Location = New System.Drawing.Point(11, 85)
        Me.IsHatch.Name = "IsHatch"
        Me.IsHatch.Size = New System.Drawing.Size(79, 18)
        Me.IsHatch.TabIndex = 203
        Me.IsHatch.Text = "Hachuré"
        Me.IsHatch.UseVisualStyleBackColor = False
        '
        'IsDegrade
        '
        Me.IsDegrade.BackColor = System.Drawing.Color.Transparent
        Me.IsDegrade.Location = New System.Drawing.Point(11, 106)
        Me.IsDegrade.Name = "IsDegrade"
        Me.IsDegrade.Size = New System.Drawing.Size(79, 18)
        Me.IsDegrade.TabIndex = 209
        Me.IsDegrade.Text = "Dégradé"
        Me.IsDegrade.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(7, 259)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 32)
        Me.Button3.TabIndex = 210
        Me.Button3.Text = "Paramétrer les bordures"
        Me.Button3.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(128, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 212
        Me.Label1.Text = "Type de dégradé"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Degrade
        '
        Me.Degrade.Location = New System.Drawing.Point(131, 75)
        Me.Degrade.Name = "Degrade"
        Me.Degrade.Size = New System.Drawing.Size(165, 22)
        Me.Degrade.TabIndex = 211
        '
        'IsBack
        '
        Me.IsBack.BackColor = System.Drawing.Color.Transparent
        Me.IsBack.Location = New System.Drawing.Point(199, 16)
        Me.IsBack.Name = "IsBack"
        Me.IsBack.Size = New System.Drawing.Size(108, 16)
        Me.IsBack.TabIndex = 236
        Me.IsBack.Text = "Afficher le fond"
        Me.IsBack.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(117, 259)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 32)
        Me.Button4.TabIndex = 239
        Me.Button4.Text = "Paramétrer les icônes"
        Me.Button4.Texte = Nothing
        '
        'CX
        '
        Me.CX.Location = New System.Drawing.Point(160, 102)
        Me.CX.Name = "CX"
        Me.CX.Size = New System.Drawing.Size(48, 20)
        Me.CX.TabIndex = 242
        Me.CX.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'LCX
        '
        Me.LCX.BackColor = System.Drawing.Color.Transparent
        Me.LCX.Location = New System.Drawing.Point(128, 102)
        Me.LCX.Name = "LCX"
        Me.LCX.Size = New System.Drawing.Size(24, 16)
        Me.LCX.TabIndex = 241
        Me.LCX.Text = "CX"
        Me.LCX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CY
        '
        Me.CY.Location = New System.Drawing.Point(248, 102)
        Me.CY.Name = "CY"
        Me.CY.Size = New System.Drawing.Size(48, 20)
        Me.CY.TabIndex = 244
        Me.CY.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'LCY
        '
        Me.LCY.BackColor = System.Drawing.Color.Transparent
        Me.LCY.Location = New System.Drawing.Point(216, 102)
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
        'lbBack
        '
        Me.lbBack.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbBack.Images = CType(resources.GetObject("lbBack.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.lbBack.ItemHeight = 16
        Me.lbBack.Location = New System.Drawing.Point(11, 40)
        Me.lbBack.Name = "lbBack"
        Me.lbBack.ShowText = True
        Me.lbBack.Size = New System.Drawing.Size(110, 22)
        Me.lbBack.TabIndex = 247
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
        'IsBord
        '
        Me.IsBord.BackColor = System.Drawing.Color.Transparent
        Me.IsBord.Location = New System.Drawing.Point(199, 38)
        Me.IsBord.Name = "IsBord"
        Me.IsBord.Size = New System.Drawing.Size(105, 16)
        Me.IsBord.TabIndex = 321
        Me.IsBord.Text = "Afficher le bord"
        Me.IsBord.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PHatch)
        Me.GroupBox1.Controls.Add(Me.IsHatch)
        Me.GroupBox1.Controls.Add(Me.IsDegrade)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.LHatch)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CY)
        Me.GroupBox1.Controls.Add(Me.LCY)
        Me.GroupBox1.Controls.Add(Me.Degrade)
        Me.GroupBox1.Controls.Add(Me.CX)
        Me.GroupBox1.Controls.Add(Me.LCX)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(305, 132)
        Me.GroupBox1.TabIndex = 322
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dégradé et hachures"
        '
        'PHatch
        '
        Me.PHatch.Back = Nothing
        Me.PHatch.Bord = Nothing
        Me.PHatch.ImageString = ""
        Me.PHatch.IsBack = True
        Me.PHatch.IsBord = False
        Me.PHatch.IsTexte = False
        Me.PHatch.Location = New System.Drawing.Point(11, 34)
        Me.PHatch.Name = "PHatch"
        Me.PHatch.Size = New System.Drawing.Size(91, 28)
        Me.PHatch.TabIndex = 247
        Me.PHatch.Text = "Couleur"
        Me.PHatch.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.P1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.IsBord)
        Me.GroupBox2.Controls.Add(Me.Opac)
        Me.GroupBox2.Controls.Add(Me.IsBack)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(307, 59)
        Me.GroupBox2.TabIndex = 323
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Couleur et opacité"
        '
        'P1
        '
        Me.P1.Back = Nothing
        Me.P1.Bord = Nothing
        Me.P1.ImageString = ""
        Me.P1.IsBack = True
        Me.P1.IsBord = False
        Me.P1.IsTexte = False
        Me.P1.Location = New System.Drawing.Point(6, 20)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(96, 28)
        Me.P1.TabIndex = 246
        Me.P1.Text = "Couleur"
        Me.P1.Texte = Nothing
        '
        'BackZones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 297)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "BackZones"
        Me.Text = "Arrière plan"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LHatch As System.Windows.Forms.ComboBox
    Friend WithEvents IsHatch As System.Windows.Forms.CheckBox
    Friend WithEvents IsDegrade As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Degrade As System.Windows.Forms.ComboBox
    Friend WithEvents IsBack As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents CX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents LCX As System.Windows.Forms.Label
    Friend WithEvents CY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents LCY As System.Windows.Forms.Label


End Class
End Namespace
