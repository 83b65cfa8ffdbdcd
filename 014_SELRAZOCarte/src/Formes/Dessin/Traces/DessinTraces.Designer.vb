Namespace Formes.Dessin.Traces
Partial Class DessinTraces
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinTraces))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListeGR = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.AddGR = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsLegend = New System.Windows.Forms.CheckBox()
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsFond = New System.Windows.Forms.CheckBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HBBand1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.IsFond)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.IsLegend)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.AddGR)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.ListeGR)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Size = New System.Drawing.Size(905, 507)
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
        Me.Fermer.Location = New System.Drawing.Point(738, 523)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(164, 29)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'ListeGR
        '
        Me.ListeGR.Location = New System.Drawing.Point(8, 24)
        Me.ListeGR.Name = "ListeGR"
        Me.ListeGR.Size = New System.Drawing.Size(168, 22)
        Me.ListeGR.TabIndex = 176
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(160, 16)
        Me.Label20.TabIndex = 175
        Me.Label20.Text = "Liste des traces GPS"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddGR
        '
        Me.AddGR.BackColor = System.Drawing.Color.White
        Me.AddGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddGR.Lines = New String(-1) {}
        Me.AddGR.Location = New System.Drawing.Point(8, 64)
        Me.AddGR.Name = "AddGR"
        Me.AddGR.Size = New System.Drawing.Size(168, 22)
        Me.AddGR.TabIndex = 180
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "Nom de la trace"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.Button6.Location = New System.Drawing.Point(91, 92)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(85, 40)
        Me.Button6.TabIndex = 191
        Me.Button6.Text = "Supprimer une trace"
        Me.Button6.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Reseau"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(8, 208)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(87, 35)
        Me.Button8.TabIndex = 193
        Me.Button8.Text = "Propriétés"
        Me.Button8.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Legende"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(8, 446)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(87, 35)
        Me.Button9.TabIndex = 194
        Me.Button9.Text = "Légende"
        Me.Button9.Texte = Nothing
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.ImageString = "DossierRenommer"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(8, 138)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(168, 30)
        Me.Button10.TabIndex = 205
        Me.Button10.Text = "Renommer une trace"
        Me.Button10.Texte = Nothing
        '
        'IsLegend
        '
        Me.IsLegend.BackColor = System.Drawing.Color.Transparent
        Me.IsLegend.Checked = True
        Me.IsLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsLegend.Location = New System.Drawing.Point(8, 487)
        Me.IsLegend.Name = "IsLegend"
        Me.IsLegend.Size = New System.Drawing.Size(120, 16)
        Me.IsLegend.TabIndex = 207
        Me.IsLegend.Text = "Afficher la légende"
        Me.IsLegend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsLegend.UseVisualStyleBackColor = False
        '
        'Button14
        '
        Me.Button14.Back = Nothing
        Me.Button14.Bord = Nothing
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.ImageString = "FondCarteAdd"
        Me.Button14.IsBack = False
        Me.Button14.IsBord = False
        Me.Button14.IsTexte = False
        Me.Button14.Location = New System.Drawing.Point(8, 92)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(77, 40)
        Me.Button14.TabIndex = 220
        Me.Button14.Text = "Ouvrir une trace"
        Me.Button14.Texte = Nothing
        '
        'P
        '
        Me.P.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.P.Location = New System.Drawing.Point(182, 3)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(720, 516)
        Me.P.TabIndex = 221
        Me.P.TabStop = False
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Barres3D"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(101, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 33)
        Me.Button2.TabIndex = 283
        Me.Button2.Text = "Profil"
        Me.Button2.Texte = Nothing
        '
        'HBBand1
        '
        Me.HBBand1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangMargin = 2
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Location = New System.Drawing.Point(769, 469)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(133, 26)
        Me.HBBand1.TabIndex = 284
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = True
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = True
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.Image = CType(resources.GetObject("HoverGradientButton2.Image"), System.Drawing.Image)
        Me.HoverGradientButton2.ImageIndex = 15
        Me.HoverGradientButton2.ImageString = "Reseau"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(2, 1)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 26
        Me.HoverGradientButton2.Tag = "C_BORD"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Couleur du tracé"
        '
        'HoverGradientButton4
        '
        Me.HoverGradientButton4.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton4.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton4.BorderHover = True
        Me.HoverGradientButton4.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton4.BorderNormal = True
        Me.HoverGradientButton4.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton4.Image = CType(resources.GetObject("HoverGradientButton4.Image"), System.Drawing.Image)
        Me.HoverGradientButton4.ImageIndex = 79
        Me.HoverGradientButton4.ImageString = "FlecheNormale"
        Me.HoverGradientButton4.Location = New System.Drawing.Point(28, 1)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton4.TabIndex = 21
        Me.HoverGradientButton4.Tag = "C_NORMAL"
        Me.HoverGradientButton4.ToolTipActive = True
        Me.HoverGradientButton4.ToolTipText = "Mode normal"
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = True
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = True
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.Image = CType(resources.GetObject("HoverGradientButton6.Image"), System.Drawing.Image)
        Me.HoverGradientButton6.ImageIndex = 15
        Me.HoverGradientButton6.ImageString = "Main"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(54, 1)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 24
        Me.HoverGradientButton6.Tag = "C_MAIN"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HoverGradientButton6.ToolTipText = "Déplacer"
        '
        'HoverGradientButton5
        '
        Me.HoverGradientButton5.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton5.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton5.BorderHover = True
        Me.HoverGradientButton5.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton5.BorderNormal = True
        Me.HoverGradientButton5.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton5.Image = CType(resources.GetObject("HoverGradientButton5.Image"), System.Drawing.Image)
        Me.HoverGradientButton5.ImageIndex = 15
        Me.HoverGradientButton5.ImageString = "LoupePlus"
        Me.HoverGradientButton5.Location = New System.Drawing.Point(80, 1)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton5.TabIndex = 23
        Me.HoverGradientButton5.Tag = "C_ZOOMPLUS"
        Me.HoverGradientButton5.ToolTipActive = True
        Me.HoverGradientButton5.ToolTipText = "Zoomer"
        '
        'HoverGradientButton3
        '
        Me.HoverGradientButton3.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton3.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton3.BorderHover = True
        Me.HoverGradientButton3.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton3.BorderNormal = True
        Me.HoverGradientButton3.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton3.Image = CType(resources.GetObject("HoverGradientButton3.Image"), System.Drawing.Image)
        Me.HoverGradientButton3.ImageIndex = 15
        Me.HoverGradientButton3.ImageString = "LoupeMoins"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(106, 1)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 22
        Me.HoverGradientButton3.Tag = "C_ZOOMMOINS"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HoverGradientButton3.ToolTipText = "Dézoomer"
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Bitmap"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 387)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(168, 35)
        Me.Button1.TabIndex = 285
        Me.Button1.Text = "Fond cartographique"
        Me.Button1.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "ReseauAdd"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 172)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 30)
        Me.Button3.TabIndex = 286
        Me.Button3.Text = "Créer une trace"
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Crayon"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(8, 249)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(168, 35)
        Me.Button4.TabIndex = 287
        Me.Button4.Text = "Editer"
        Me.Button4.Texte = Nothing
        '
        'IsFond
        '
        Me.IsFond.AutoSize = True
        Me.IsFond.Checked = True
        Me.IsFond.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsFond.Location = New System.Drawing.Point(8, 422)
        Me.IsFond.Name = "IsFond"
        Me.IsFond.Size = New System.Drawing.Size(66, 18)
        Me.IsFond.TabIndex = 304
        Me.IsFond.Text = "Afficher"
        Me.IsFond.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Disquette"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(8, 290)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 35)
        Me.Button5.TabIndex = 305
        Me.Button5.Text = "Enregistrer les traces"
        Me.Button5.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Disquette"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(8, 331)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(168, 35)
        Me.Button7.TabIndex = 306
        Me.Button7.Text = "Enregistrer la trace active"
        Me.Button7.Texte = Nothing
        '
        'DessinTraces
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(905, 557)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinTraces"
        Me.Text = "Gestion des traces"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HBBand1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label20 As Label
    Friend WithEvents ListeGR As ComboBox
    Friend WithEvents AddGR As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsLegend As CheckBox
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents P As PictureBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsFond As CheckBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
End Class
End Namespace
