Partial Class ValeurVariable
	Inherits Windows.Forms.MyToolBoxStyle

	Friend WithEvents btnStructure As Windows.Forms.Button

	'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents Fermer As Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents L As System.Windows.Forms.Label
	Friend WithEvents T As System.Windows.Forms.Label
	Friend WithEvents Button1 As Windows.Forms.Button
	Friend WithEvents Vars As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label As System.Windows.Forms.Label
	Friend WithEvents F As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Valeur As Windows.Forms.TextBox

	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValeurVariable))
		Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.L = New System.Windows.Forms.Label
		Me.T = New System.Windows.Forms.Label
		Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Vars = New System.Windows.Forms.ComboBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label = New System.Windows.Forms.Label
		Me.F = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Valeur = New Selrazo.Windows.Forms.TextBox
		Me.btnStructure = New Selrazo.Windows.Forms.Button(Me.components)
		Me.PanelControls.SuspendLayout()
		Me.SuspendLayout()
		'
		'PanelControls
		'
		Me.PanelControls.Controls.Add(Me.btnStructure)
		Me.PanelControls.Controls.Add(Me.Valeur)
		Me.PanelControls.Controls.Add(Me.Label7)
		Me.PanelControls.Controls.Add(Me.F)
		Me.PanelControls.Controls.Add(Me.Label)
		Me.PanelControls.Controls.Add(Me.Vars)
		Me.PanelControls.Controls.Add(Me.Label6)
		Me.PanelControls.Controls.Add(Me.Button1)
		Me.PanelControls.Controls.Add(Me.T)
		Me.PanelControls.Controls.Add(Me.L)
		Me.PanelControls.Controls.Add(Me.Label5)
		Me.PanelControls.Controls.Add(Me.Label4)
		Me.PanelControls.Controls.Add(Me.Label3)
		Me.PanelControls.Controls.Add(Me.Label2)
		Me.PanelControls.Controls.Add(Me.Fermer)
		Me.PanelControls.Size = New System.Drawing.Size(696, 370)
		'
		'Fermer
		'
		Me.Fermer.Back = Nothing
		Me.Fermer.Bord = Nothing
		Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
		Me.Fermer.ImageString = "Valider"
		Me.Fermer.IsBack = False
		Me.Fermer.IsBord = False
		Me.Fermer.IsTexte = False
		Me.Fermer.Location = New System.Drawing.Point(389, 269)
		Me.Fermer.Name = "Fermer"
		Me.Fermer.Size = New System.Drawing.Size(96, 34)
		Me.Fermer.TabIndex = 41
		Me.Fermer.Text = "Fermer"
		Me.Fermer.Texte = Nothing
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(348, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(96, 24)
		Me.Label2.TabIndex = 43
		Me.Label2.Text = "Label :"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(348, 48)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(96, 16)
		Me.Label3.TabIndex = 44
		Me.Label3.Text = "Format :"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(348, 80)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(96, 16)
		Me.Label4.TabIndex = 45
		Me.Label4.Text = "Longueur :"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(348, 104)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(96, 16)
		Me.Label5.TabIndex = 46
		Me.Label5.Text = "Type :"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'L
		'
		Me.L.BackColor = System.Drawing.Color.Transparent
		Me.L.Location = New System.Drawing.Point(460, 80)
		Me.L.Name = "L"
		Me.L.Size = New System.Drawing.Size(224, 16)
		Me.L.TabIndex = 50
		'
		'T
		'
		Me.T.BackColor = System.Drawing.Color.Transparent
		Me.T.Location = New System.Drawing.Point(460, 104)
		Me.T.Name = "T"
		Me.T.Size = New System.Drawing.Size(224, 16)
		Me.T.TabIndex = 51
		'
		'Button1
		'
		Me.Button1.Back = Nothing
		Me.Button1.Bord = Nothing
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageString = "ValiderVert"
		Me.Button1.IsBack = False
		Me.Button1.IsBord = False
		Me.Button1.IsTexte = False
		Me.Button1.Location = New System.Drawing.Point(269, 269)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(112, 34)
		Me.Button1.TabIndex = 52
		Me.Button1.Text = "Appliquer"
		Me.Button1.Texte = Nothing
		'
		'Vars
		'
		Me.Vars.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Vars.Location = New System.Drawing.Point(12, 32)
		Me.Vars.Name = "Vars"
		Me.Vars.Size = New System.Drawing.Size(184, 21)
		Me.Vars.TabIndex = 149
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.Transparent
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(12, 16)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(184, 16)
		Me.Label6.TabIndex = 148
		Me.Label6.Text = "Sélectionner une variable"
		'
		'Label
		'
		Me.Label.BackColor = System.Drawing.Color.Transparent
		Me.Label.Location = New System.Drawing.Point(460, 24)
		Me.Label.Name = "Label"
		Me.Label.Size = New System.Drawing.Size(224, 16)
		Me.Label.TabIndex = 150
		'
		'F
		'
		Me.F.BackColor = System.Drawing.Color.Transparent
		Me.F.Location = New System.Drawing.Point(460, 48)
		Me.F.Name = "F"
		Me.F.Size = New System.Drawing.Size(224, 16)
		Me.F.TabIndex = 151
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.Transparent
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.Location = New System.Drawing.Point(128, 240)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(96, 16)
		Me.Label7.TabIndex = 152
		Me.Label7.Text = "Valeur :"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Valeur
		'
		Me.Valeur.AllowDrop = True
		Me.Valeur.BackColor = System.Drawing.Color.White
		Me.Valeur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Valeur.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Valeur.Lines = New String(-1) {}
		Me.Valeur.Location = New System.Drawing.Point(232, 240)
		Me.Valeur.Name = "Valeur"
		Me.Valeur.Size = New System.Drawing.Size(253, 23)
		Me.Valeur.TabIndex = 153
		'
		'btnStructure
		'
		Me.btnStructure.Back = Nothing
		Me.btnStructure.Bord = Nothing
		Me.btnStructure.Image = CType(resources.GetObject("btnStructure.Image"), System.Drawing.Image)
		Me.btnStructure.ImageString = "TableAttributs"
		Me.btnStructure.IsBack = False
		Me.btnStructure.IsBord = False
		Me.btnStructure.IsTexte = False
		Me.btnStructure.Location = New System.Drawing.Point(131, 269)
		Me.btnStructure.Name = "btnStructure"
		Me.btnStructure.Size = New System.Drawing.Size(112, 34)
		Me.btnStructure.TabIndex = 154
		Me.btnStructure.Text = "Structure de la table"
		Me.btnStructure.Texte = Nothing
		'
		'ValeurVariable
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(696, 420)
		Me.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.ForeColor = System.Drawing.Color.Black
		Me.Name = "ValeurVariable"
		Me.Text = "Affectation d'une valeur à une variable"
		Me.PanelControls.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
