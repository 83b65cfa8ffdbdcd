Namespace Formes.Dessin.Flux
Partial Class DessinFluxProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinFluxProprietes))
        Me.ListeType = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LDest = New System.Windows.Forms.Label
        Me.GRDest = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ParentDEST = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LORI = New System.Windows.Forms.Label
        Me.GRORI = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.ParentORI = New System.Windows.Forms.ComboBox
        Me.Ana = New System.Windows.Forms.GroupBox
        Me.Discret_Proportion = New System.Windows.Forms.RadioButton
        Me.TailleProportionnelle = New System.Windows.Forms.RadioButton
        Me.Discretisation = New System.Windows.Forms.RadioButton
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.LabelCouche = New SELRAZO.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Tension = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Ana.SuspendLayout()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Tension)
        Me.PanelControls.Controls.Add(Me.LabelCouche)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Ana)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.ListeType)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Size = New System.Drawing.Size(554, 312)
        '
        'ListeType
        '
        Me.ListeType.Location = New System.Drawing.Point(8, 232)
        Me.ListeType.Name = "ListeType"
        Me.ListeType.Size = New System.Drawing.Size(168, 22)
        Me.ListeType.TabIndex = 178
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 216)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(160, 16)
        Me.Label20.TabIndex = 177
        Me.Label20.Text = "Type de flux"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.Button1.Location = New System.Drawing.Point(344, 264)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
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
        Me.Fermer.Location = New System.Drawing.Point(448, 264)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 32)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(328, 8)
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
        Me.PApercu.Location = New System.Drawing.Point(328, 24)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(216, 232)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Etiquettes"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(8, 264)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 32)
        Me.Button2.TabIndex = 209
        Me.Button2.Text = "Paramétrer les étiquettes"
        Me.Button2.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.LDest)
        Me.GroupBox2.Controls.Add(Me.GRDest)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.ParentDEST)
        Me.GroupBox2.Location = New System.Drawing.Point(176, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(143, 100)
        Me.GroupBox2.TabIndex = 211
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Destination"
        '
        'LDest
        '
        Me.LDest.BackColor = System.Drawing.Color.Transparent
        Me.LDest.Location = New System.Drawing.Point(8, 56)
        Me.LDest.Name = "LDest"
        Me.LDest.Size = New System.Drawing.Size(112, 16)
        Me.LDest.TabIndex = 194
        Me.LDest.Text = "Nom du groupe"
        Me.LDest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRDest
        '
        Me.GRDest.Location = New System.Drawing.Point(8, 72)
        Me.GRDest.Name = "GRDest"
        Me.GRDest.Size = New System.Drawing.Size(128, 22)
        Me.GRDest.TabIndex = 193
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(8, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 16)
        Me.Label15.TabIndex = 192
        Me.Label15.Text = "Type de parent"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentDEST
        '
        Me.ParentDEST.Location = New System.Drawing.Point(8, 32)
        Me.ParentDEST.Name = "ParentDEST"
        Me.ParentDEST.Size = New System.Drawing.Size(128, 22)
        Me.ParentDEST.TabIndex = 191
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.LORI)
        Me.GroupBox1.Controls.Add(Me.GRORI)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.ParentORI)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(151, 100)
        Me.GroupBox1.TabIndex = 210
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Origine"
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(8, 56)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(8, 72)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(128, 22)
        Me.GRORI.TabIndex = 193
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Type de parent"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(8, 32)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(128, 22)
        Me.ParentORI.TabIndex = 191
        '
        'Ana
        '
        Me.Ana.BackColor = System.Drawing.Color.Transparent
        Me.Ana.Controls.Add(Me.Discret_Proportion)
        Me.Ana.Controls.Add(Me.TailleProportionnelle)
        Me.Ana.Controls.Add(Me.Discretisation)
        Me.Ana.Location = New System.Drawing.Point(8, 168)
        Me.Ana.Name = "Ana"
        Me.Ana.Size = New System.Drawing.Size(312, 48)
        Me.Ana.TabIndex = 214
        Me.Ana.TabStop = False
        Me.Ana.Text = "Type d'analyse"
        '
        'Discret_Proportion
        '
        Me.Discret_Proportion.Location = New System.Drawing.Point(200, 8)
        Me.Discret_Proportion.Name = "Discret_Proportion"
        Me.Discret_Proportion.Size = New System.Drawing.Size(96, 32)
        Me.Discret_Proportion.TabIndex = 198
        Me.Discret_Proportion.Text = "Discret et proportionnel"
        '
        'TailleProportionnelle
        '
        Me.TailleProportionnelle.Location = New System.Drawing.Point(96, 8)
        Me.TailleProportionnelle.Name = "TailleProportionnelle"
        Me.TailleProportionnelle.Size = New System.Drawing.Size(96, 32)
        Me.TailleProportionnelle.TabIndex = 197
        Me.TailleProportionnelle.Text = "Taille proportionnelle"
        '
        'Discretisation
        '
        Me.Discretisation.Checked = True
        Me.Discretisation.Location = New System.Drawing.Point(8, 16)
        Me.Discretisation.Name = "Discretisation"
        Me.Discretisation.Size = New System.Drawing.Size(88, 16)
        Me.Discretisation.TabIndex = 196
        Me.Discretisation.TabStop = True
        Me.Discretisation.Text = "Discrétisation"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Flux"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(120, 264)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 32)
        Me.Button3.TabIndex = 215
        Me.Button3.Text = "Paramétrer les flèches"
        Me.Button3.Texte = Nothing
        '
        'LabelCouche
        '
        Me.LabelCouche.BackColor = System.Drawing.Color.White
        Me.LabelCouche.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCouche.Lines = New String(-1) {}
        Me.LabelCouche.Location = New System.Drawing.Point(8, 16)
        Me.LabelCouche.Multiline = True
        Me.LabelCouche.Name = "LabelCouche"
        Me.LabelCouche.Size = New System.Drawing.Size(200, 37)
        Me.LabelCouche.TabIndex = 217
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 16)
        Me.Label4.TabIndex = 216
        Me.Label4.Text = "Libellé du groupe"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(232, 232)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 24)
        Me.Label8.TabIndex = 219
        Me.Label8.Text = "Tension (%)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tension
        '
        Me.Tension.Location = New System.Drawing.Point(184, 232)
        Me.Tension.Name = "Tension"
        Me.Tension.Size = New System.Drawing.Size(48, 20)
        Me.Tension.TabIndex = 218
        Me.Tension.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Loupe"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(232, 264)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 32)
        Me.Button4.TabIndex = 220
        Me.Button4.Text = "Plage de zoom"
        Me.Button4.Texte = Nothing
        '
        'DessinFluxProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(554, 362)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinFluxProprietes"
        Me.Text = "Propriétés du groupe d'objets"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Ana.ResumeLayout(False)
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents ListeType As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Tension As SELRAZO.Windows.Forms.MyNumericUpDown
End Class
End Namespace
