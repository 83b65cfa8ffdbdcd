Namespace Formes.Proprietes
Partial Class DockManagerProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Ancrage As System.Windows.Forms.ComboBox
    Friend WithEvents Grouper As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Aligne As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents SchText As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GraphBox As System.Windows.Forms.GroupBox
    Friend WithEvents GY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GX As Selrazo.Windows.Forms.MyNumericUpDown

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DockManagerProprietes))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.GraphBox = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Aligne = New System.Windows.Forms.ComboBox()
        Me.Grouper = New System.Windows.Forms.CheckBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Ancrage = New System.Windows.Forms.ComboBox()
        Me.GX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SchText = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GraphBox.SuspendLayout()
        CType(Me.GX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GraphBox)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(297, 288)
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
        Me.Button4.Location = New System.Drawing.Point(201, 261)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(93, 24)
        Me.Button4.TabIndex = 27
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
        Me.Button3.Location = New System.Drawing.Point(107, 261)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 26
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'GraphBox
        '
        Me.GraphBox.BackColor = System.Drawing.Color.Transparent
        Me.GraphBox.Controls.Add(Me.Label1)
        Me.GraphBox.Controls.Add(Me.Aligne)
        Me.GraphBox.Controls.Add(Me.Grouper)
        Me.GraphBox.Controls.Add(Me.Button1)
        Me.GraphBox.Controls.Add(Me.Label6)
        Me.GraphBox.Controls.Add(Me.Ancrage)
        Me.GraphBox.Controls.Add(Me.GX)
        Me.GraphBox.Controls.Add(Me.GY)
        Me.GraphBox.Controls.Add(Me.Label12)
        Me.GraphBox.Controls.Add(Me.Label13)
        Me.GraphBox.Location = New System.Drawing.Point(3, 113)
        Me.GraphBox.Name = "GraphBox"
        Me.GraphBox.Size = New System.Drawing.Size(291, 142)
        Me.GraphBox.TabIndex = 74
        Me.GraphBox.TabStop = False
        Me.GraphBox.Text = "Marges et ancrage"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(149, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 16)
        Me.Label1.TabIndex = 92
        Me.Label1.Text = "Alignement"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Aligne
        '
        Me.Aligne.Location = New System.Drawing.Point(149, 35)
        Me.Aligne.Name = "Aligne"
        Me.Aligne.Size = New System.Drawing.Size(137, 22)
        Me.Aligne.TabIndex = 91
        '
        'Grouper
        '
        Me.Grouper.AutoSize = True
        Me.Grouper.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Grouper.Location = New System.Drawing.Point(153, 74)
        Me.Grouper.Name = "Grouper"
        Me.Grouper.Size = New System.Drawing.Size(130, 18)
        Me.Grouper.TabIndex = 90
        Me.Grouper.Text = "Grouper les légendes"
        Me.Grouper.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "Refresh"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Rafraichir"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(9, 65)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(135, 31)
        Me.Button1.TabIndex = 89
        Me.Button1.Text = "Rafraichir"
        Me.Button1.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 16)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "Ancrage"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ancrage
        '
        Me.Ancrage.Location = New System.Drawing.Point(6, 35)
        Me.Ancrage.Name = "Ancrage"
        Me.Ancrage.Size = New System.Drawing.Size(137, 22)
        Me.Ancrage.TabIndex = 87
        '
        'GX
        '
        Me.GX.Location = New System.Drawing.Point(84, 112)
        Me.GX.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.GX.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.GX.Name = "GX"
        Me.GX.Size = New System.Drawing.Size(60, 20)
        Me.GX.TabIndex = 86
        Me.GX.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'GY
        '
        Me.GY.Location = New System.Drawing.Point(214, 112)
        Me.GY.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.GY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.GY.Name = "GY"
        Me.GY.Size = New System.Drawing.Size(60, 20)
        Me.GY.TabIndex = 85
        Me.GY.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(9, 99)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 35)
        Me.Label12.TabIndex = 78
        Me.Label12.Text = "Marge horizontale"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(150, 102)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 30)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "Marge verticale"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.SchText)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(291, 104)
        Me.GroupBox2.TabIndex = 75
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Police et arrière plan"
        '
        'SchText
        '
        Me.SchText.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchText.Images = Nothing
        Me.SchText.ItemHeight = 16
        Me.SchText.Location = New System.Drawing.Point(163, 14)
        Me.SchText.Name = "SchText"
        Me.SchText.ShowText = True
        Me.SchText.Size = New System.Drawing.Size(123, 22)
        Me.SchText.TabIndex = 326
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(137, 63)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(149, 35)
        Me.Button2.TabIndex = 93
        Me.Button2.Text = "Passer les propriétés à toutes les légendes de l'ancre active"
        Me.Button2.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = ""
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "ValiderVert"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(6, 60)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(125, 38)
        Me.Button5.TabIndex = 92
        Me.Button5.Text = "Passer les propriétés à toutes les légendes"
        Me.Button5.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = "Text2"
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(6, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(137, 25)
        Me.Button6.TabIndex = 79
        Me.Button6.Text = "Texte des légendes"
        Me.Button6.Texte = Nothing
        '
        'DockManagerProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(297, 288)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "DockManagerProprietes"
        Me.Text = "Groupe des légendes"
        Me.PanelControls.ResumeLayout(False)
        Me.GraphBox.ResumeLayout(False)
        Me.GraphBox.PerformLayout()
        CType(Me.GX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
