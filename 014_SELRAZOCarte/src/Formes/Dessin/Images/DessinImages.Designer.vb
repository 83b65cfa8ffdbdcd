Namespace Formes.Dessin.Images
	Partial Class DessinImages

		'Form remplace la méthode Dispose pour nettoyer la liste des composants.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer

		Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
		Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
		Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
		Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
		Friend WithEvents SelID As System.Windows.Forms.Label
		Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
		Friend WithEvents Label7 As System.Windows.Forms.Label
		Friend WithEvents Label8 As System.Windows.Forms.Label
		Friend WithEvents LIm As System.Windows.Forms.ComboBox
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
		Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
		Friend WithEvents Label1 As System.Windows.Forms.Label
		Friend WithEvents PApercu As System.Windows.Forms.PictureBox

		'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
		'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
		'Ne la modifiez pas à l'aide de l'éditeur de code.
		<System.Diagnostics.DebuggerStepThrough()>
		Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinImages))
			Me.CDCol = New System.Windows.Forms.ColorDialog()
			Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
			Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
			Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
			Me.SelID = New System.Windows.Forms.Label()
			Me.AddID = New Selrazo.Windows.Forms.TextBox()
			Me.Label7 = New System.Windows.Forms.Label()
			Me.Label8 = New System.Windows.Forms.Label()
			Me.LIm = New System.Windows.Forms.ComboBox()
			Me.Label2 = New System.Windows.Forms.Label()
			Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
			Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
			Me.Label1 = New System.Windows.Forms.Label()
			Me.PApercu = New System.Windows.Forms.PictureBox()
			Me.SuspendLayout()
			'
			'Button4
			'
			Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
			Me.Button4.ImageString = "Valider"
			Me.Button4.Location = New System.Drawing.Point(232, 352)
			Me.Button4.Name = "Button4"
			Me.Button4.Size = New System.Drawing.Size(80, 24)
			Me.Button4.TabIndex = 83
			Me.Button4.Text = "Fermer"
			'
			'Button3
			'
			Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
			Me.Button3.ImageString = "ValiderVert"
			Me.Button3.Location = New System.Drawing.Point(144, 352)
			Me.Button3.Name = "Button3"
			Me.Button3.Size = New System.Drawing.Size(80, 24)
			Me.Button3.TabIndex = 82
			Me.Button3.Text = "Appliquer"
			'
			'Button9
			'
			Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
			Me.Button9.ImageString = "Bitmap"
			Me.Button9.Location = New System.Drawing.Point(168, 80)
			Me.Button9.Name = "Button9"
			Me.Button9.Size = New System.Drawing.Size(144, 40)
			Me.Button9.TabIndex = 206
			Me.Button9.Text = "Changer les propriétés de l'image"
			'
			'SelID
			'
			Me.SelID.BackColor = System.Drawing.Color.Transparent
			Me.SelID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			Me.SelID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.SelID.Location = New System.Drawing.Point(16, 128)
			Me.SelID.Name = "SelID"
			Me.SelID.Size = New System.Drawing.Size(296, 24)
			Me.SelID.TabIndex = 205
			Me.SelID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
			'
			'AddID
			'
			Me.AddID.BackColor = System.Drawing.Color.White
			Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
			Me.AddID.Lines = New String(-1) {}
			Me.AddID.Location = New System.Drawing.Point(16, 72)
			Me.AddID.Name = "AddID"
			Me.AddID.Size = New System.Drawing.Size(144, 25)
			Me.AddID.TabIndex = 204
			'
			'Label7
			'
			Me.Label7.BackColor = System.Drawing.Color.Transparent
			Me.Label7.Location = New System.Drawing.Point(16, 56)
			Me.Label7.Name = "Label7"
			Me.Label7.Size = New System.Drawing.Size(152, 16)
			Me.Label7.TabIndex = 203
			Me.Label7.Text = "Identifiant de l'image à ajouter"
			Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
			'
			'Label8
			'
			Me.Label8.BackColor = System.Drawing.Color.Transparent
			Me.Label8.Location = New System.Drawing.Point(8, 8)
			Me.Label8.Name = "Label8"
			Me.Label8.Size = New System.Drawing.Size(96, 24)
			Me.Label8.TabIndex = 202
			Me.Label8.Text = "Liste des images"
			Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
			'
			'LIm
			'
			Me.LIm.Location = New System.Drawing.Point(16, 32)
			Me.LIm.Name = "LIm"
			Me.LIm.Size = New System.Drawing.Size(136, 22)
			Me.LIm.TabIndex = 201
			'
			'Label2
			'
			Me.Label2.BackColor = System.Drawing.Color.Transparent
			Me.Label2.Location = New System.Drawing.Point(16, 112)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(112, 16)
			Me.Label2.TabIndex = 207
			Me.Label2.Text = "Image sélectionné"
			Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
			'
			'Button10
			'
			Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
			Me.Button10.ImageString = "Supprimer"
			Me.Button10.Location = New System.Drawing.Point(192, 16)
			Me.Button10.Name = "Button10"
			Me.Button10.Size = New System.Drawing.Size(120, 24)
			Me.Button10.TabIndex = 209
			Me.Button10.Text = "Supprimer"
			'
			'Button11
			'
			Me.Button11.Location = New System.Drawing.Point(192, 48)
			Me.Button11.Name = "Button11"
			Me.Button11.Size = New System.Drawing.Size(120, 24)
			Me.Button11.TabIndex = 208
			Me.Button11.Text = "Ajouter"
			'
			'Label1
			'
			Me.Label1.BackColor = System.Drawing.Color.Transparent
			Me.Label1.Location = New System.Drawing.Point(16, 160)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(96, 16)
			Me.Label1.TabIndex = 211
			Me.Label1.Text = "Aperçu"
			Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'PApercu
			'
			Me.PApercu.BackColor = System.Drawing.Color.White
			Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			Me.PApercu.Location = New System.Drawing.Point(16, 176)
			Me.PApercu.Name = "PApercu"
			Me.PApercu.Size = New System.Drawing.Size(296, 168)
			Me.PApercu.TabIndex = 210
			Me.PApercu.TabStop = False
			'
			'DessinImages
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
			Me.ClientSize = New System.Drawing.Size(322, 384)
			Me.ControlBox = False
			Me.PanelControls.Controls.Add(Me.Label1)
			Me.PanelControls.Controls.Add(Me.PApercu)
			Me.PanelControls.Controls.Add(Me.Button10)
			Me.PanelControls.Controls.Add(Me.Button11)
			Me.PanelControls.Controls.Add(Me.Label2)
			Me.PanelControls.Controls.Add(Me.Button9)
			Me.PanelControls.Controls.Add(Me.SelID)
			Me.PanelControls.Controls.Add(Me.AddID)
			Me.PanelControls.Controls.Add(Me.Label7)
			Me.PanelControls.Controls.Add(Me.Label8)
			Me.PanelControls.Controls.Add(Me.LIm)
			Me.PanelControls.Controls.Add(Me.Button4)
			Me.PanelControls.Controls.Add(Me.Button3)
			Me.Font = New System.Drawing.Font("Arial", 8!)
			Me.ForeColor = System.Drawing.Color.Black
			Me.Name = "DessinImages"
			Me.Text = "Dessin des images de fond"
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
