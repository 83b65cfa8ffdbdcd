Partial Class ChoixVariables
	Inherits Selrazo.Windows.Forms.MyToolBoxStyle
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
	Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
	Friend WithEvents MmtSelect As MyChoixVariable

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	' Ne la modifiez pas à l'aide de l'éditeur de code.
	Friend WithEvents IL1 As System.Windows.Forms.ImageList
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChoixVariables))
		Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
		Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
		Me.MmtSelect = New MyChoixVariable
		Me.PanelControls.SuspendLayout()
		Me.SuspendLayout()
		'
		'PanelControls
		'
		Me.PanelControls.Controls.Add(Me.MmtSelect)
		Me.PanelControls.Controls.Add(Me.Button2)
		Me.PanelControls.Controls.Add(Me.Button1)
		Me.PanelControls.Size = New System.Drawing.Size(457, 263)
		'
		'Button2
		'
		Me.Button2.Back = Nothing
		Me.Button2.Bord = Nothing
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageString = "Valider"
		Me.Button2.IsBack = False
		Me.Button2.IsBord = False
		Me.Button2.IsTexte = False
		Me.Button2.Location = New System.Drawing.Point(373, 286)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(80, 24)
		Me.Button2.TabIndex = 8
		Me.Button2.Text = "Fermer"
		Me.Button2.Texte = Nothing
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
		Me.Button1.Location = New System.Drawing.Point(285, 286)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(80, 24)
		Me.Button1.TabIndex = 7
		Me.Button1.Text = "Appliquer"
		Me.Button1.Texte = Nothing
		'
		'IL1
		'
		Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.IL1.TransparentColor = System.Drawing.Color.Transparent
		Me.IL1.Images.SetKeyName(0, "")
		Me.IL1.Images.SetKeyName(1, "")
		'
		'MmtSelect
		'
		Me.MmtSelect.BackColor = System.Drawing.Color.Transparent
		Me.MmtSelect.Location = New System.Drawing.Point(3, 0)
		Me.MmtSelect.Name = "MmtSelect"
		Me.MmtSelect.Size = New System.Drawing.Size(453, 280)
		Me.MmtSelect.TabIndex = 19
		'
		'ChoixVariables
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(457, 313)
		Me.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.ForeColor = System.Drawing.Color.Black
		Me.IsHeader = True
		Me.Name = "ChoixVariables"
		Me.Text = "Choix des variables"
		Me.PanelControls.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
