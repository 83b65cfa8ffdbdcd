Namespace Formes.Proprietes
Partial Class Grille
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GrilleH As System.Windows.Forms.GroupBox
    Friend WithEvents LColorH As System.Windows.Forms.Label
    Friend WithEvents LWidthH As System.Windows.Forms.Label
    Friend WithEvents LPasH As System.Windows.Forms.Label
    Friend WithEvents IsAfficheH As System.Windows.Forms.CheckBox
    Friend WithEvents PasH As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents ColorH As System.Windows.Forms.PictureBox
    Friend WithEvents WidthH As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents WidthV As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents ColorV As System.Windows.Forms.PictureBox
    Friend WithEvents PasV As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents IsAfficheV As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Opacite As Selrazo.Windows.Forms.MyNumericUpDown

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Grille))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GrilleH = New System.Windows.Forms.GroupBox
        Me.WidthH = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.ColorH = New System.Windows.Forms.PictureBox
        Me.PasH = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.IsAfficheH = New System.Windows.Forms.CheckBox
        Me.LColorH = New System.Windows.Forms.Label
        Me.LWidthH = New System.Windows.Forms.Label
        Me.LPasH = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.WidthV = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.ColorV = New System.Windows.Forms.PictureBox
        Me.PasV = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.IsAfficheV = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Opacite = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GrilleH.SuspendLayout()
        CType(Me.WidthH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.WidthV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GrilleH)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(426, 136)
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
        Me.Button2.Location = New System.Drawing.Point(328, 144)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 32)
        Me.Button2.TabIndex = 132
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
        Me.Button1.Location = New System.Drawing.Point(232, 144)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 32)
        Me.Button1.TabIndex = 131
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GrilleH
        '
        Me.GrilleH.BackColor = System.Drawing.Color.Transparent
        Me.GrilleH.Controls.Add(Me.WidthH)
        Me.GrilleH.Controls.Add(Me.ColorH)
        Me.GrilleH.Controls.Add(Me.PasH)
        Me.GrilleH.Controls.Add(Me.IsAfficheH)
        Me.GrilleH.Controls.Add(Me.LColorH)
        Me.GrilleH.Controls.Add(Me.LWidthH)
        Me.GrilleH.Controls.Add(Me.LPasH)
        Me.GrilleH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrilleH.Location = New System.Drawing.Point(8, 8)
        Me.GrilleH.Name = "GrilleH"
        Me.GrilleH.Size = New System.Drawing.Size(200, 128)
        Me.GrilleH.TabIndex = 195
        Me.GrilleH.TabStop = False
        Me.GrilleH.Text = "Grille horizontale"
        '
        'WidthH
        '
        Me.WidthH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WidthH.Location = New System.Drawing.Point(120, 64)
        Me.WidthH.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthH.Name = "WidthH"
        Me.WidthH.Size = New System.Drawing.Size(48, 20)
        Me.WidthH.TabIndex = 238
        Me.WidthH.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'ColorH
        '
        Me.ColorH.BackColor = System.Drawing.Color.Black
        Me.ColorH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorH.Location = New System.Drawing.Point(120, 40)
        Me.ColorH.Name = "ColorH"
        Me.ColorH.Size = New System.Drawing.Size(48, 16)
        Me.ColorH.TabIndex = 237
        Me.ColorH.TabStop = False
        '
        'PasH
        '
        Me.PasH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasH.Location = New System.Drawing.Point(120, 16)
        Me.PasH.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.PasH.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.PasH.Name = "PasH"
        Me.PasH.Size = New System.Drawing.Size(48, 20)
        Me.PasH.TabIndex = 236
        Me.PasH.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'IsAfficheH
        '
        Me.IsAfficheH.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAfficheH.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsAfficheH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsAfficheH.Location = New System.Drawing.Point(32, 88)
        Me.IsAfficheH.Name = "IsAfficheH"
        Me.IsAfficheH.Size = New System.Drawing.Size(72, 24)
        Me.IsAfficheH.TabIndex = 235
        Me.IsAfficheH.Text = "Afficher"
        Me.IsAfficheH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LColorH
        '
        Me.LColorH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LColorH.Location = New System.Drawing.Point(8, 40)
        Me.LColorH.Name = "LColorH"
        Me.LColorH.Size = New System.Drawing.Size(80, 16)
        Me.LColorH.TabIndex = 234
        Me.LColorH.Text = "Couleur"
        Me.LColorH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LWidthH
        '
        Me.LWidthH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LWidthH.Location = New System.Drawing.Point(8, 64)
        Me.LWidthH.Name = "LWidthH"
        Me.LWidthH.Size = New System.Drawing.Size(80, 16)
        Me.LWidthH.TabIndex = 231
        Me.LWidthH.Text = "Epaisseur"
        Me.LWidthH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LPasH
        '
        Me.LPasH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LPasH.Location = New System.Drawing.Point(8, 16)
        Me.LPasH.Name = "LPasH"
        Me.LPasH.Size = New System.Drawing.Size(80, 16)
        Me.LPasH.TabIndex = 193
        Me.LPasH.Text = "Pas de la grille"
        Me.LPasH.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.WidthV)
        Me.GroupBox1.Controls.Add(Me.ColorV)
        Me.GroupBox1.Controls.Add(Me.PasV)
        Me.GroupBox1.Controls.Add(Me.IsAfficheV)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(216, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 128)
        Me.GroupBox1.TabIndex = 196
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Grille verticale"
        '
        'WidthV
        '
        Me.WidthV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WidthV.Location = New System.Drawing.Point(120, 64)
        Me.WidthV.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthV.Name = "WidthV"
        Me.WidthV.Size = New System.Drawing.Size(48, 20)
        Me.WidthV.TabIndex = 238
        Me.WidthV.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'ColorV
        '
        Me.ColorV.BackColor = System.Drawing.Color.Black
        Me.ColorV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorV.Location = New System.Drawing.Point(120, 40)
        Me.ColorV.Name = "ColorV"
        Me.ColorV.Size = New System.Drawing.Size(48, 16)
        Me.ColorV.TabIndex = 237
        Me.ColorV.TabStop = False
        '
        'PasV
        '
        Me.PasV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasV.Location = New System.Drawing.Point(120, 16)
        Me.PasV.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.PasV.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.PasV.Name = "PasV"
        Me.PasV.Size = New System.Drawing.Size(48, 20)
        Me.PasV.TabIndex = 236
        Me.PasV.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'IsAfficheV
        '
        Me.IsAfficheV.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAfficheV.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsAfficheV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsAfficheV.Location = New System.Drawing.Point(32, 88)
        Me.IsAfficheV.Name = "IsAfficheV"
        Me.IsAfficheV.Size = New System.Drawing.Size(72, 24)
        Me.IsAfficheV.TabIndex = 235
        Me.IsAfficheV.Text = "Afficher"
        Me.IsAfficheV.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 234
        Me.Label1.Text = "Couleur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 231
        Me.Label2.Text = "Epaisseur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 193
        Me.Label3.Text = "Pas de la grille"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Opacite
        '
        Me.Opacite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Opacite.Location = New System.Drawing.Point(104, 152)
        Me.Opacite.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Size = New System.Drawing.Size(48, 20)
        Me.Opacite.TabIndex = 240
        Me.Opacite.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 239
        Me.Label4.Text = "Opacité"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Grille
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 186)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Grille"
        Me.Text = "Paramètrage de la grille"
        Me.PanelControls.ResumeLayout(False)
        Me.GrilleH.ResumeLayout(False)
        CType(Me.WidthH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.WidthV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
