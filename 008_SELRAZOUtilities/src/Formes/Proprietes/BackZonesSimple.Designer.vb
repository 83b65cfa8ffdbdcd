Namespace Formes.Proprietes
    Partial Class BackZonesSimple
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
        Friend WithEvents Label14 As System.Windows.Forms.Label
        Friend WithEvents PApercu As System.Windows.Forms.PictureBox
        ' Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents IsBack As System.Windows.Forms.CheckBox
        Friend WithEvents lbBack As Selrazo.Windows.Forms.MyComboBox
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
        Friend WithEvents IsBord As System.Windows.Forms.CheckBox
        Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackZonesSimple))
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label14 = New System.Windows.Forms.Label()
            Me.PApercu = New System.Windows.Forms.PictureBox()
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsBack = New System.Windows.Forms.CheckBox()
            Me.lbBack = New Selrazo.Windows.Forms.MyComboBox()
            Me.Label20 = New System.Windows.Forms.Label()
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsBord = New System.Windows.Forms.CheckBox()
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.IsBord)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.lbBack)
            Me.PanelControls.Controls.Add(Me.Label20)
            Me.PanelControls.Controls.Add(Me.IsBack)
            Me.PanelControls.Controls.Add(Me.Button3)
            Me.PanelControls.Controls.Add(Me.Label14)
            Me.PanelControls.Controls.Add(Me.PApercu)
            Me.PanelControls.Controls.Add(Me.Fermer)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Location = New System.Drawing.Point(0, 0)
            Me.PanelControls.Size = New System.Drawing.Size(425, 164)
            '
            'Button1
            '
            Me.Button1.Back = Nothing
            Me.Button1.Bord = Nothing
            Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
            Me.Button1.IsBack = False
            Me.Button1.IsBord = False
            Me.Button1.IsTexte = False
            Me.Button1.Location = New System.Drawing.Point(228, 127)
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
            Me.Fermer.IsBack = False
            Me.Fermer.IsBord = False
            Me.Fermer.IsTexte = False
            Me.Fermer.Location = New System.Drawing.Point(323, 127)
            Me.Fermer.Name = "Fermer"
            Me.Fermer.Size = New System.Drawing.Size(96, 32)
            Me.Fermer.TabIndex = 186
            Me.Fermer.Text = "Fermer"
            Me.Fermer.Texte = Nothing
            '
            'Label14
            '
            Me.Label14.BackColor = System.Drawing.Color.Transparent
            Me.Label14.Location = New System.Drawing.Point(203, 8)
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
            Me.PApercu.Location = New System.Drawing.Point(203, 24)
            Me.PApercu.Name = "PApercu"
            Me.PApercu.Size = New System.Drawing.Size(216, 97)
            Me.PApercu.TabIndex = 187
            Me.PApercu.TabStop = False
            '
            'Button3
            '
            Me.Button3.Back = Nothing
            Me.Button3.Bord = Nothing
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.IsBack = False
            Me.Button3.IsBord = True
            Me.Button3.IsTexte = False
            Me.Button3.Location = New System.Drawing.Point(11, 111)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(104, 28)
            Me.Button3.TabIndex = 210
            Me.Button3.Text = "Bord"
            Me.Button3.Texte = Nothing
            '
            'IsBack
            '
            Me.IsBack.BackColor = System.Drawing.Color.Transparent
            Me.IsBack.Location = New System.Drawing.Point(11, 92)
            Me.IsBack.Name = "IsBack"
            Me.IsBack.Size = New System.Drawing.Size(168, 16)
            Me.IsBack.TabIndex = 236
            Me.IsBack.Text = "Afficher le fond"
            Me.IsBack.UseVisualStyleBackColor = False
            '
            'lbBack
            '
            Me.lbBack.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.lbBack.Images = Nothing
            Me.lbBack.ItemHeight = 16
            Me.lbBack.Location = New System.Drawing.Point(11, 24)
            Me.lbBack.Name = "lbBack"
            Me.lbBack.ShowText = True
            Me.lbBack.Size = New System.Drawing.Size(186, 22)
            Me.lbBack.TabIndex = 247
            '
            'Label20
            '
            Me.Label20.BackColor = System.Drawing.Color.Transparent
            Me.Label20.Location = New System.Drawing.Point(12, 8)
            Me.Label20.Name = "Label20"
            Me.Label20.Size = New System.Drawing.Size(129, 16)
            Me.Label20.TabIndex = 246
            Me.Label20.Text = "Arrières plans prédéfinis"
            Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "Add"
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(122, 62)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(75, 28)
            Me.Button2.TabIndex = 248
            Me.Button2.Text = "Plus >>"
            Me.Button2.Texte = Nothing
            '
            'Button4
            '
            Me.Button4.Back = Nothing
            Me.Button4.Bord = Nothing
            Me.Button4.IsBack = True
            Me.Button4.IsBord = False
            Me.Button4.IsTexte = False
            Me.Button4.Location = New System.Drawing.Point(11, 62)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(104, 28)
            Me.Button4.TabIndex = 249
            Me.Button4.Text = "Couleur"
            Me.Button4.Texte = Nothing
            '
            'IsBord
            '
            Me.IsBord.BackColor = System.Drawing.Color.Transparent
            Me.IsBord.Location = New System.Drawing.Point(11, 143)
            Me.IsBord.Name = "IsBord"
            Me.IsBord.Size = New System.Drawing.Size(168, 16)
            Me.IsBord.TabIndex = 250
            Me.IsBord.Text = "Afficher le bord"
            Me.IsBord.UseVisualStyleBackColor = False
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
            Me.Button5.Location = New System.Drawing.Point(122, 111)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(75, 28)
            Me.Button5.TabIndex = 251
            Me.Button5.Text = "Plus >>"
            Me.Button5.Texte = Nothing
            '
            'BackZonesSimple
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(425, 164)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = False
            Me.Name = "BackZonesSimple"
            Me.Text = "Arrière plan"
            Me.PanelControls.ResumeLayout(False)
            CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
