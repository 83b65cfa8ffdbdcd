Namespace Formes.Proprietes
Partial Class Puces
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents P1 As Selrazo.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LPuce As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Largeur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Hauteur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    Friend WithEvents IsSymbole As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Puces))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsSymbole = New System.Windows.Forms.CheckBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.Hauteur = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Largeur = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.LPuce = New System.Windows.Forms.ComboBox
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.P1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.LPuce)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.IsSymbole)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(531, 216)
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
        Me.Button1.Location = New System.Drawing.Point(326, 187)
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
        Me.Fermer.Location = New System.Drawing.Point(430, 187)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Supprimer"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(441, 36)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(85, 24)
        Me.Button4.TabIndex = 319
        Me.Button4.Text = "Supprimer"
        Me.Button4.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(349, 28)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(86, 24)
        Me.NomFic.TabIndex = 318
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(349, 11)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 16)
        Me.Label16.TabIndex = 317
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(243, 28)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(100, 22)
        Me.SchCoul.TabIndex = 316
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(240, 11)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(103, 16)
        Me.Label20.TabIndex = 315
        Me.Label20.Text = "Puces prédéfinies"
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
        Me.Button5.Location = New System.Drawing.Point(441, 12)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(85, 24)
        Me.Button5.TabIndex = 314
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'IsSymbole
        '
        Me.IsSymbole.Location = New System.Drawing.Point(25, 157)
        Me.IsSymbole.Name = "IsSymbole"
        Me.IsSymbole.Size = New System.Drawing.Size(99, 16)
        Me.IsSymbole.TabIndex = 215
        Me.IsSymbole.Text = "Symbole (.mis)"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = "FolderOpen"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(127, 148)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 33)
        Me.Button3.TabIndex = 214
        Me.Button3.Text = "Ouvrir un symbole"
        Me.Button3.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Objects"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(6, 53)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(95, 28)
        Me.Button2.TabIndex = 213
        Me.Button2.Text = "Plus >>"
        Me.Button2.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(7, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 16)
        Me.Label6.TabIndex = 212
        Me.Label6.Text = "Hauteur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Hauteur
        '
        Me.Hauteur.Location = New System.Drawing.Point(65, 41)
        Me.Hauteur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Hauteur.Name = "Hauteur"
        Me.Hauteur.Size = New System.Drawing.Size(37, 20)
        Me.Hauteur.TabIndex = 211
        Me.Hauteur.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 16)
        Me.Label3.TabIndex = 210
        Me.Label3.Text = "Largeur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Largeur
        '
        Me.Largeur.Location = New System.Drawing.Point(65, 17)
        Me.Largeur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Largeur.Name = "Largeur"
        Me.Largeur.Size = New System.Drawing.Size(37, 20)
        Me.Largeur.TabIndex = 209
        Me.Largeur.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 208
        Me.Label2.Text = "Type de puce"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LPuce
        '
        Me.LPuce.Location = New System.Drawing.Point(12, 28)
        Me.LPuce.Name = "LPuce"
        Me.LPuce.Size = New System.Drawing.Size(215, 22)
        Me.LPuce.TabIndex = 207
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(243, 66)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(283, 115)
        Me.PApercu.TabIndex = 189
        Me.PApercu.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Largeur)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Hauteur)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 56)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(112, 69)
        Me.GroupBox3.TabIndex = 327
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Epaisseur"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.P1)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Location = New System.Drawing.Point(130, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(107, 86)
        Me.GroupBox2.TabIndex = 328
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Propriétés"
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
        Me.P1.Location = New System.Drawing.Point(6, 19)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(95, 28)
        Me.P1.TabIndex = 246
        Me.P1.Text = "Couleur"
        Me.P1.Texte = Nothing
        '
        'Puces
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(531, 216)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "Puces"
        Me.Text = "Propriétés des puces"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
