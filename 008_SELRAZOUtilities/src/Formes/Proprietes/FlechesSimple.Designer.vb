Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlechesSimple
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlechesSimple))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.IsFleche = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.EpMax = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.lbBack = New Selrazo.Windows.Forms.MyComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.P1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.lbFleche = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListeTypes = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Tension = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Esp1 = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Esp2 = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Ep2 = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.Tension)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.ListeTypes)
        Me.PanelControls.Controls.Add(Me.EpMax)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.lbFleche)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(540, 244)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(324, 217)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(436, 217)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(316, 6)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(216, 205)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'IsFleche
        '
        Me.IsFleche.BackColor = System.Drawing.Color.Transparent
        Me.IsFleche.Location = New System.Drawing.Point(8, 16)
        Me.IsFleche.Name = "IsFleche"
        Me.IsFleche.Size = New System.Drawing.Size(168, 16)
        Me.IsFleche.TabIndex = 236
        Me.IsFleche.Text = "Afficher le dessin"
        Me.IsFleche.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(195, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 16)
        Me.Label5.TabIndex = 246
        Me.Label5.Text = "Epaisseur"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EpMax
        '
        Me.EpMax.Location = New System.Drawing.Point(259, 168)
        Me.EpMax.Name = "EpMax"
        Me.EpMax.Size = New System.Drawing.Size(50, 20)
        Me.EpMax.TabIndex = 245
        Me.EpMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.EpMax.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.lbBack)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.P1)
        Me.GroupBox2.Controls.Add(Me.IsFleche)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 54)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(307, 79)
        Me.GroupBox2.TabIndex = 325
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Couleur et opacité"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Add"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(205, 47)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 28)
        Me.Button2.TabIndex = 251
        Me.Button2.Text = "Plus >>"
        Me.Button2.Texte = Nothing
        '
        'lbBack
        '
        Me.lbBack.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbBack.Images = Nothing
        Me.lbBack.ItemHeight = 16
        Me.lbBack.Location = New System.Drawing.Point(8, 49)
        Me.lbBack.Name = "lbBack"
        Me.lbBack.ShowText = True
        Me.lbBack.Size = New System.Drawing.Size(186, 22)
        Me.lbBack.TabIndex = 250
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(9, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 16)
        Me.Label1.TabIndex = 249
        Me.Label1.Text = "Arrières plans prédéfinis"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'P1
        '
        Me.P1.Back = Nothing
        Me.P1.Bord = Nothing
        Me.P1.IconFile = ""
        Me.P1.ImageString = ""
        Me.P1.IsBack = True
        Me.P1.IsBord = False
        Me.P1.IsTexte = False
        Me.P1.Location = New System.Drawing.Point(205, 13)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(96, 28)
        Me.P1.TabIndex = 246
        Me.P1.Text = "Couleur"
        Me.P1.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = ""
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(224, 29)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(85, 24)
        Me.Button6.TabIndex = 333
        Me.Button6.Text = "Supprimer"
        Me.Button6.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(120, 25)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(98, 24)
        Me.NomFic.TabIndex = 332
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(144, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 16)
        Me.Label12.TabIndex = 331
        Me.Label12.Text = "Nom"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lbFleche
        '
        Me.lbFleche.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbFleche.Images = CType(resources.GetObject("lbFleche.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.lbFleche.ItemHeight = 16
        Me.lbFleche.Location = New System.Drawing.Point(8, 25)
        Me.lbFleche.Name = "lbFleche"
        Me.lbFleche.ShowText = True
        Me.lbFleche.Size = New System.Drawing.Size(110, 22)
        Me.lbFleche.TabIndex = 330
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(9, 9)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(129, 16)
        Me.Label20.TabIndex = 329
        Me.Label20.Text = "Flèches prédéfinies"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = ""
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Add"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(224, 5)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(85, 24)
        Me.Button5.TabIndex = 328
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'ListeTypes
        '
        Me.ListeTypes.FormattingEnabled = True
        Me.ListeTypes.Location = New System.Drawing.Point(8, 159)
        Me.ListeTypes.Name = "ListeTypes"
        Me.ListeTypes.Size = New System.Drawing.Size(160, 22)
        Me.ListeTypes.TabIndex = 334
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 16)
        Me.Label2.TabIndex = 335
        Me.Label2.Text = "Type de tracé"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tension
        '
        Me.Tension.Location = New System.Drawing.Point(258, 141)
        Me.Tension.Name = "Tension"
        Me.Tension.Size = New System.Drawing.Size(50, 20)
        Me.Tension.TabIndex = 336
        Me.Tension.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Tension.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(194, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 16)
        Me.Label3.TabIndex = 337
        Me.Label3.Text = "Tension"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Esp1)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Esp2)
        Me.GroupBox4.Controls.Add(Me.Ep2)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 194)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(304, 42)
        Me.GroupBox4.TabIndex = 338
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Flèche"
        '
        'Esp1
        '
        Me.Esp1.Location = New System.Drawing.Point(57, 16)
        Me.Esp1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Esp1.Name = "Esp1"
        Me.Esp1.Size = New System.Drawing.Size(42, 20)
        Me.Esp1.TabIndex = 239
        Me.Esp1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Esp1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(9, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 16)
        Me.Label4.TabIndex = 240
        Me.Label4.Text = "Largeur"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(106, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 16)
        Me.Label9.TabIndex = 242
        Me.Label9.Text = "Hauteur"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Esp2
        '
        Me.Esp2.Location = New System.Drawing.Point(154, 16)
        Me.Esp2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Esp2.Name = "Esp2"
        Me.Esp2.Size = New System.Drawing.Size(42, 20)
        Me.Esp2.TabIndex = 241
        Me.Esp2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Esp2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Ep2
        '
        Me.Ep2.Location = New System.Drawing.Point(248, 16)
        Me.Ep2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Ep2.Name = "Ep2"
        Me.Ep2.Size = New System.Drawing.Size(48, 20)
        Me.Ep2.TabIndex = 243
        Me.Ep2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Ep2.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(202, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 16)
        Me.Label8.TabIndex = 244
        Me.Label8.Text = "Retrait"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FlechesSimple
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(540, 244)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "FlechesSimple"
        Me.Text = "Propriétés des flèches"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents P1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbFleche As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents lbBack As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListeTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Tension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Esp1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Esp2 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Ep2 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents IsFleche As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents EpMax As Selrazo.Windows.Forms.MyNumericUpDown

End Class
End Namespace
