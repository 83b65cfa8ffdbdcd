Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Etiquettes
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Etiquettes))
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Libelle = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.FD = New System.Windows.Forms.FontDialog
        Me.IsAffiche = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.LPosText = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Opac = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Angle = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.ListVar = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Filtre = New SELRAZO.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Filtre)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.LPosText)
        Me.PanelControls.Controls.Add(Me.IsAffiche)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(578, 222)
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(248, 40)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(112, 24)
        Me.Button6.TabIndex = 60
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 24)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(176, 40)
        Me.Libelle.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Libelle"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(488, 240)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 57
        Me.Button1.Text = "Fermer"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(392, 240)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'IsAffiche
        '
        Me.IsAffiche.BackColor = System.Drawing.Color.Transparent
        Me.IsAffiche.Location = New System.Drawing.Point(248, 16)
        Me.IsAffiche.Name = "IsAffiche"
        Me.IsAffiche.Size = New System.Drawing.Size(120, 16)
        Me.IsAffiche.TabIndex = 66
        Me.IsAffiche.Text = "Afficher l'étiquette"
        Me.IsAffiche.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(408, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 16)
        Me.Label9.TabIndex = 78
        Me.Label9.Text = "Position de l'étiquettes"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LPosText
        '
        Me.LPosText.Location = New System.Drawing.Point(408, 160)
        Me.LPosText.Name = "LPosText"
        Me.LPosText.Size = New System.Drawing.Size(136, 22)
        Me.LPosText.TabIndex = 77
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 192
        Me.Label7.Text = "Aperçu"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(8, 88)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(192, 168)
        Me.PApercu.TabIndex = 191
        Me.PApercu.TabStop = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(296, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 208
        Me.Label8.Text = "Opacité (%)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(248, 72)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 207
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(296, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 215
        Me.Label4.Text = "Angle (en degré)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(248, 96)
        Me.Angle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(48, 20)
        Me.Angle.TabIndex = 214
        Me.Angle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(240, 160)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(152, 22)
        Me.ListVar.TabIndex = 217
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(240, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 32)
        Me.Label5.TabIndex = 216
        Me.Label5.Text = "Liste des variables disponibles dans la table"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Filtre
        '
        Me.Filtre.BackColor = System.Drawing.Color.White
        Me.Filtre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Filtre.Lines = New String(-1) {}
        Me.Filtre.Location = New System.Drawing.Point(240, 200)
        Me.Filtre.Multiline = True
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(288, 24)
        Me.Filtre.TabIndex = 219
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(240, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 16)
        Me.Label6.TabIndex = 218
        Me.Label6.Text = "Filtre"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(544, 200)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 24)
        Me.Button3.TabIndex = 220
        Me.Button3.Text = "..."
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Polygone"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(384, 40)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(160, 24)
        Me.Button4.TabIndex = 221
        Me.Button4.Text = "Bordure et arrière plan ..."
        Me.Button4.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Flux"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(384, 72)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(160, 24)
        Me.Button5.TabIndex = 223
        Me.Button5.Text = "Flèche ..."
        Me.Button5.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Polygone"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(384, 11)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(160, 24)
        Me.Button7.TabIndex = 224
        Me.Button7.Text = "Bordure et arrière plan du texte ..."
        Me.Button7.Texte = Nothing
        '
        'Etiquettes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(578, 272)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Etiquettes"
        Me.Text = "Etiquettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents Button7 As SELRAZO.Windows.Forms.Button
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Libelle As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents IsAffiche As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LPosText As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Opac As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Angle As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents ListVar As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Filtre As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
	Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
#End Region 
End Class
End Namespace
