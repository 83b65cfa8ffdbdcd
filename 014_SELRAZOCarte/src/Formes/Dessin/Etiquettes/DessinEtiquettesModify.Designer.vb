Namespace Formes.Dessin.Etiquettes
Partial Class DessinEtiquettesModify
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

	Friend WithEvents P As System.Windows.Forms.PictureBox
	Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
	Friend WithEvents CL As System.Windows.Forms.ComboBox
	Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
	Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents IsPosition As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinEtiquettesModify))
		Me.P = New System.Windows.Forms.PictureBox
		Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.CL = New System.Windows.Forms.ComboBox
		Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.IsPosition = New System.Windows.Forms.CheckBox
		Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
		Me.Label20 = New System.Windows.Forms.Label
		Me.LabelCouche = New Selrazo.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.PanelControls.SuspendLayout()
		CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'PanelControls
		'
		Me.PanelControls.Controls.Add(Me.Button2)
		Me.PanelControls.Controls.Add(Me.Button1)
		Me.PanelControls.Controls.Add(Me.LabelCouche)
		Me.PanelControls.Controls.Add(Me.Label3)
		Me.PanelControls.Controls.Add(Me.SchCoul)
		Me.PanelControls.Controls.Add(Me.Label20)
		Me.PanelControls.Controls.Add(Me.IsPosition)
		Me.PanelControls.Controls.Add(Me.Label2)
		Me.PanelControls.Controls.Add(Me.Label1)
		Me.PanelControls.Controls.Add(Me.P)
		Me.PanelControls.Controls.Add(Me.Button5)
		Me.PanelControls.Controls.Add(Me.CL)
		Me.PanelControls.Controls.Add(Me.Button4)
		Me.PanelControls.Controls.Add(Me.Button3)
		Me.PanelControls.Location = New System.Drawing.Point(0, 0)
		Me.PanelControls.Size = New System.Drawing.Size(483, 271)
		'
		'P
		'
		Me.P.BackColor = System.Drawing.Color.White
		Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.P.Location = New System.Drawing.Point(278, 24)
		Me.P.Name = "P"
		Me.P.Size = New System.Drawing.Size(200, 205)
		Me.P.TabIndex = 67
		Me.P.TabStop = False
		'
		'Button5
		'
		Me.Button5.Back = Nothing
		Me.Button5.Bord = Nothing
		Me.Button5.IconFile = ""
		Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
		Me.Button5.ImageString = "Texte"
		Me.Button5.IsBack = False
		Me.Button5.IsBord = False
		Me.Button5.IsTexte = False
		Me.Button5.Location = New System.Drawing.Point(8, 52)
		Me.Button5.Name = "Button5"
		Me.Button5.Size = New System.Drawing.Size(144, 32)
		Me.Button5.TabIndex = 66
		Me.Button5.Text = "Modifier les propriétés"
		Me.Button5.Texte = Nothing
		'
		'CL
		'
		Me.CL.Location = New System.Drawing.Point(8, 24)
		Me.CL.Name = "CL"
		Me.CL.Size = New System.Drawing.Size(176, 22)
		Me.CL.TabIndex = 65
		'
		'Button4
		'
		Me.Button4.Back = Nothing
		Me.Button4.Bord = Nothing
		Me.Button4.IconFile = ""
		Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
		Me.Button4.ImageString = "Valider"
		Me.Button4.IsBack = False
		Me.Button4.IsBord = False
		Me.Button4.IsTexte = False
		Me.Button4.Location = New System.Drawing.Point(406, 235)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(72, 32)
		Me.Button4.TabIndex = 64
		Me.Button4.Text = "Fermer"
		Me.Button4.Texte = Nothing
		'
		'Button3
		'
		Me.Button3.Back = Nothing
		Me.Button3.Bord = Nothing
		Me.Button3.IconFile = ""
		Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
		Me.Button3.ImageString = "ValiderVert"
		Me.Button3.IsBack = False
		Me.Button3.IsBord = False
		Me.Button3.IsTexte = False
		Me.Button3.Location = New System.Drawing.Point(310, 235)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(88, 32)
		Me.Button3.TabIndex = 63
		Me.Button3.Text = "Appliquer"
		Me.Button3.Texte = Nothing
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(144, 16)
		Me.Label1.TabIndex = 69
		Me.Label1.Text = "Liste des etiquettes"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Location = New System.Drawing.Point(275, 5)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(168, 16)
		Me.Label2.TabIndex = 70
		Me.Label2.Text = "Aperçu"
		'
		'IsPosition
		'
		Me.IsPosition.BackColor = System.Drawing.Color.Transparent
		Me.IsPosition.Location = New System.Drawing.Point(3, 251)
		Me.IsPosition.Name = "IsPosition"
		Me.IsPosition.Size = New System.Drawing.Size(168, 16)
		Me.IsPosition.TabIndex = 283
		Me.IsPosition.Text = "Réinitialiser les positions"
		Me.IsPosition.UseVisualStyleBackColor = False
		'
		'SchCoul
		'
		Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.SchCoul.Images = Nothing
		Me.SchCoul.ItemHeight = 16
		Me.SchCoul.Location = New System.Drawing.Point(3, 205)
		Me.SchCoul.Name = "SchCoul"
		Me.SchCoul.ShowText = True
		Me.SchCoul.Size = New System.Drawing.Size(266, 22)
		Me.SchCoul.TabIndex = 315
		'
		'Label20
		'
		Me.Label20.BackColor = System.Drawing.Color.Transparent
		Me.Label20.Location = New System.Drawing.Point(5, 188)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(139, 16)
		Me.Label20.TabIndex = 314
		Me.Label20.Text = "Apparences prédéfinies"
		Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'LabelCouche
		'
		Me.LabelCouche.BackColor = System.Drawing.Color.White
		Me.LabelCouche.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LabelCouche.Lines = New String(-1) {}
		Me.LabelCouche.Location = New System.Drawing.Point(5, 106)
		Me.LabelCouche.Multiline = True
		Me.LabelCouche.Name = "LabelCouche"
		Me.LabelCouche.Size = New System.Drawing.Size(264, 80)
		Me.LabelCouche.TabIndex = 317
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Location = New System.Drawing.Point(5, 90)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(184, 16)
		Me.Label3.TabIndex = 316
		Me.Label3.Text = "Libellé de la couche d'étiquettes"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'Button1
		'
		Me.Button1.Back = Nothing
		Me.Button1.Bord = Nothing
		Me.Button1.IconFile = ""
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageString = "Add"
		Me.Button1.IsBack = False
		Me.Button1.IsBord = False
		Me.Button1.IsTexte = False
		Me.Button1.Location = New System.Drawing.Point(190, 8)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(79, 38)
		Me.Button1.TabIndex = 318
		Me.Button1.Text = "Ajouter"
		Me.Button1.Texte = Nothing
		'
		'Button2
		'
		Me.Button2.Back = Nothing
		Me.Button2.Bord = Nothing
		Me.Button2.IconFile = ""
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageString = "Supprimer"
		Me.Button2.IsBack = False
		Me.Button2.IsBord = False
		Me.Button2.IsTexte = False
		Me.Button2.Location = New System.Drawing.Point(158, 52)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(111, 32)
		Me.Button2.TabIndex = 319
		Me.Button2.Text = "Supprimer"
		Me.Button2.Texte = Nothing
		'
		'DessinEtiquettesModify
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(483, 271)
		Me.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.ForeColor = System.Drawing.Color.Black
		Me.IsHeader = False
		Me.Name = "DessinEtiquettesModify"
		Me.Text = "Etiquettes"
		Me.PanelControls.ResumeLayout(False)
		CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents LabelCouche As Selrazo.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
End Class
End Namespace
