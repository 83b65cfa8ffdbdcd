Namespace Formes.Proprietes
    Partial Class MyCercleProprietes

        Friend WithEvents SchCoul As Windows.Forms.MyComboBox
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Rayon As System.Windows.Forms.TextBox
        Friend WithEvents Button9 As Windows.Forms.Button
        Friend WithEvents NomFic As Windows.Forms.TextBox
        Friend WithEvents Label16 As System.Windows.Forms.Label
        Friend WithEvents SchRadar As Windows.Forms.MyComboBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Button11 As Windows.Forms.Button
        Friend WithEvents IsValeur As System.Windows.Forms.CheckBox
        Friend WithEvents IsSchema As System.Windows.Forms.CheckBox
        Friend WithEvents Button8 As Windows.Forms.Button
        Friend WithEvents Button2 As Windows.Forms.Button

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Me.components Is Nothing) Then
                    Me.components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents P As System.Windows.Forms.PictureBox
        Friend WithEvents Button6 As Windows.Forms.Button
        Friend WithEvents Button4 As Windows.Forms.Button
        Friend WithEvents Button3 As Windows.Forms.Button
        Friend WithEvents FD As System.Windows.Forms.FontDialog
        Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyCercleProprietes))
            Me.P = New System.Windows.Forms.PictureBox()
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.FD = New System.Windows.Forms.FontDialog()
            Me.CDCol = New System.Windows.Forms.ColorDialog()
            Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
            Me.Label20 = New System.Windows.Forms.Label()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Rayon = New System.Windows.Forms.TextBox()
            Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.NomFic = New Selrazo.Windows.Forms.TextBox()
            Me.Label16 = New System.Windows.Forms.Label()
            Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsValeur = New System.Windows.Forms.CheckBox()
            Me.IsSchema = New System.Windows.Forms.CheckBox()
            Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.Button8)
            Me.PanelControls.Controls.Add(Me.IsSchema)
            Me.PanelControls.Controls.Add(Me.IsValeur)
            Me.PanelControls.Controls.Add(Me.NomFic)
            Me.PanelControls.Controls.Add(Me.Label16)
            Me.PanelControls.Controls.Add(Me.SchRadar)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.Button11)
            Me.PanelControls.Controls.Add(Me.Button9)
            Me.PanelControls.Controls.Add(Me.Rayon)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Controls.Add(Me.SchCoul)
            Me.PanelControls.Controls.Add(Me.Label20)
            Me.PanelControls.Controls.Add(Me.P)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.Button3)
            Me.PanelControls.Size = New System.Drawing.Size(597, 260)
            '
            'P
            '
            Me.P.BackColor = System.Drawing.Color.White
            Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.P.Location = New System.Drawing.Point(177, 49)
            Me.P.Name = "P"
            Me.P.Size = New System.Drawing.Size(414, 219)
            Me.P.TabIndex = 285
            Me.P.TabStop = False
            '
            'Button6
            '
            Me.Button6.Back = Nothing
            Me.Button6.Bord = Nothing
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "Etiquettes"
            Me.Button6.IsBack = False
            Me.Button6.IsBord = False
            Me.Button6.IsTexte = False
            Me.Button6.Location = New System.Drawing.Point(5, 191)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(166, 46)
            Me.Button6.TabIndex = 282
            Me.Button6.Text = "Apparence"
            Me.Button6.Texte = Nothing
            '
            'Button4
            '
            Me.Button4.Back = Nothing
            Me.Button4.Bord = Nothing
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.ImageString = "Valider"
            Me.Button4.IsBack = False
            Me.Button4.IsBord = False
            Me.Button4.IsTexte = False
            Me.Button4.Location = New System.Drawing.Point(495, 274)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(96, 32)
            Me.Button4.TabIndex = 280
            Me.Button4.Text = "Fermer"
            Me.Button4.Texte = Nothing
            '
            'Button3
            '
            Me.Button3.Back = Nothing
            Me.Button3.Bord = Nothing
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.ImageString = "ValiderVert"
            Me.Button3.IsBack = False
            Me.Button3.IsBord = False
            Me.Button3.IsTexte = False
            Me.Button3.Location = New System.Drawing.Point(383, 274)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(88, 32)
            Me.Button3.TabIndex = 279
            Me.Button3.Text = "Appliquer"
            Me.Button3.Texte = Nothing
            '
            'SchCoul
            '
            Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.SchCoul.ItemHeight = 16
            Me.SchCoul.Location = New System.Drawing.Point(4, 284)
            Me.SchCoul.Name = "SchCoul"
            Me.SchCoul.Size = New System.Drawing.Size(168, 22)
            Me.SchCoul.TabIndex = 327
            '
            'Label20
            '
            Me.Label20.BackColor = System.Drawing.Color.Transparent
            Me.Label20.Location = New System.Drawing.Point(4, 268)
            Me.Label20.Name = "Label20"
            Me.Label20.Size = New System.Drawing.Size(168, 16)
            Me.Label20.TabIndex = 326
            Me.Label20.Text = "Schémas de couleurs prédéfinis"
            Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.Transparent
            Me.Label1.Location = New System.Drawing.Point(59, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(106, 16)
            Me.Label1.TabIndex = 333
            Me.Label1.Text = "Rayon"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Rayon
            '
            Me.Rayon.Location = New System.Drawing.Point(5, 6)
            Me.Rayon.Name = "Rayon"
            Me.Rayon.Size = New System.Drawing.Size(52, 20)
            Me.Rayon.TabIndex = 336
            '
            'Button9
            '
            Me.Button9.Back = Nothing
            Me.Button9.Bord = Nothing
            Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
            Me.Button9.ImageString = "Etiquettes"
            Me.Button9.IsBack = False
            Me.Button9.IsBord = False
            Me.Button9.IsTexte = False
            Me.Button9.Location = New System.Drawing.Point(177, 274)
            Me.Button9.Name = "Button9"
            Me.Button9.Size = New System.Drawing.Size(168, 32)
            Me.Button9.TabIndex = 341
            Me.Button9.Text = "Légende"
            Me.Button9.Texte = Nothing
            '
            'NomFic
            '
            Me.NomFic.BackColor = System.Drawing.Color.White
            Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
            Me.NomFic.Lines = New String(-1) {}
            Me.NomFic.Location = New System.Drawing.Point(383, 21)
            Me.NomFic.Name = "NomFic"
            Me.NomFic.Size = New System.Drawing.Size(135, 22)
            Me.NomFic.TabIndex = 358
            '
            'Label16
            '
            Me.Label16.BackColor = System.Drawing.Color.Transparent
            Me.Label16.Location = New System.Drawing.Point(380, 4)
            Me.Label16.Name = "Label16"
            Me.Label16.Size = New System.Drawing.Size(98, 16)
            Me.Label16.TabIndex = 357
            Me.Label16.Text = "Nom"
            Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'SchRadar
            '
            Me.SchRadar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.SchRadar.ItemHeight = 16
            Me.SchRadar.Location = New System.Drawing.Point(177, 21)
            Me.SchRadar.Name = "SchRadar"
            Me.SchRadar.Size = New System.Drawing.Size(203, 22)
            Me.SchRadar.TabIndex = 356
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Transparent
            Me.Label2.Location = New System.Drawing.Point(174, 4)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(150, 16)
            Me.Label2.TabIndex = 355
            Me.Label2.Text = "Cercles prédéfinis"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button11
            '
            Me.Button11.Back = Nothing
            Me.Button11.Bord = Nothing
            Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
            Me.Button11.ImageString = "Creer"
            Me.Button11.IsBack = False
            Me.Button11.IsBord = False
            Me.Button11.IsTexte = False
            Me.Button11.Location = New System.Drawing.Point(530, 21)
            Me.Button11.Name = "Button11"
            Me.Button11.Size = New System.Drawing.Size(61, 24)
            Me.Button11.TabIndex = 354
            Me.Button11.Text = "Créer"
            Me.Button11.Texte = Nothing
            '
            'IsValeur
            '
            Me.IsValeur.AutoSize = True
            Me.IsValeur.Location = New System.Drawing.Point(4, 167)
            Me.IsValeur.Name = "IsValeur"
            Me.IsValeur.Size = New System.Drawing.Size(134, 18)
            Me.IsValeur.TabIndex = 359
            Me.IsValeur.Text = "Affichage des valeurs"
            Me.IsValeur.UseVisualStyleBackColor = True
            '
            'IsSchema
            '
            Me.IsSchema.AutoSize = True
            Me.IsSchema.Location = New System.Drawing.Point(4, 250)
            Me.IsSchema.Name = "IsSchema"
            Me.IsSchema.Size = New System.Drawing.Size(127, 18)
            Me.IsSchema.TabIndex = 360
            Me.IsSchema.Text = "Utilisation du schéma"
            Me.IsSchema.UseVisualStyleBackColor = True
            '
            'Button8
            '
            Me.Button8.Back = Nothing
            Me.Button8.Bord = Nothing
            Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
            Me.Button8.ImageString = "VariableAnalyse"
            Me.Button8.IsBack = False
            Me.Button8.IsBord = False
            Me.Button8.IsTexte = False
            Me.Button8.Location = New System.Drawing.Point(3, 119)
            Me.Button8.Name = "Button8"
            Me.Button8.Size = New System.Drawing.Size(168, 34)
            Me.Button8.TabIndex = 361
            Me.Button8.Text = "Arrière plan"
            Me.Button8.Texte = Nothing
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "DatabaseConnect"
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(5, 32)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(166, 23)
            Me.Button2.TabIndex = 371
            Me.Button2.Text = "Données"
            Me.Button2.Texte = Nothing
            '
            'MyCercleProprietes
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(597, 310)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "MyCercleProprietes"
            Me.Text = "Proprietes des cercles"
            Me.PanelControls.ResumeLayout(False)
            Me.PanelControls.PerformLayout()
            CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class 'MyCercleProprietes
End Namespace 'Selrazo.Graph.Formes.Proprietes
