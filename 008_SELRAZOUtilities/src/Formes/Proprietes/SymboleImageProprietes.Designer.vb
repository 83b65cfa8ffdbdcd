Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SymboleImageProprietes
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

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents IsConserve As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Path As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents LGR As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents TGR As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents WGR As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents HGR As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TransIcone As Selrazo.Windows.Forms.Button
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents IsTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TailleY As System.Windows.Forms.Label
    Friend WithEvents TailleX As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SymboleImageProprietes))
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.IsConserve = New System.Windows.Forms.CheckBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Path = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LGR = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.TGR = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.WGR = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.HGR = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TransIcone = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PTrans = New System.Windows.Forms.PictureBox()
        Me.IsTransparent = New System.Windows.Forms.CheckBox()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TailleY = New System.Windows.Forms.Label()
        Me.TailleX = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.LGR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TGR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WGR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.PanelControls.Controls.Add(Me.HGR)
        Me.PanelControls.Controls.Add(Me.WGR)
        Me.PanelControls.Controls.Add(Me.TGR)
        Me.PanelControls.Controls.Add(Me.LGR)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.IsConserve)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Path)
        Me.PanelControls.Size = New System.Drawing.Size(573, 307)
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(48, 144)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 24)
        Me.Label11.TabIndex = 129
        Me.Label11.Text = "Largeur de l'image"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(48, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 24)
        Me.Label12.TabIndex = 127
        Me.Label12.Text = "Position X de l'image"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(48, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 24)
        Me.Label13.TabIndex = 125
        Me.Label13.Text = "Position Y de l'image"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(48, 168)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(128, 24)
        Me.Label14.TabIndex = 123
        Me.Label14.Text = "Hauteur de l'image"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsConserve
        '
        Me.IsConserve.BackColor = System.Drawing.Color.Transparent
        Me.IsConserve.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsConserve.Location = New System.Drawing.Point(72, 64)
        Me.IsConserve.Name = "IsConserve"
        Me.IsConserve.Size = New System.Drawing.Size(160, 32)
        Me.IsConserve.TabIndex = 122
        Me.IsConserve.Text = "Conserver les proportions"
        Me.IsConserve.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsConserve.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(482, 6)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 121
        Me.Button6.Text = "Parcourir"
        Me.Button6.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "Chemin complet"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Path
        '
        Me.Path.BackColor = System.Drawing.Color.White
        Me.Path.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Path.Lines = New String(-1) {}
        Me.Path.Location = New System.Drawing.Point(8, 32)
        Me.Path.Multiline = True
        Me.Path.Name = "Path"
        Me.Path.Size = New System.Drawing.Size(562, 24)
        Me.Path.TabIndex = 119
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
        Me.Button4.Location = New System.Drawing.Point(184, 312)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 133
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
        Me.Button3.Location = New System.Drawing.Point(88, 312)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 132
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'LGR
        '
        Me.LGR.Location = New System.Drawing.Point(192, 96)
        Me.LGR.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.LGR.Minimum = New Decimal(New Integer() {3000, 0, 0, -2147483648})
        Me.LGR.Name = "LGR"
        Me.LGR.Size = New System.Drawing.Size(56, 20)
        Me.LGR.TabIndex = 134
        Me.LGR.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'TGR
        '
        Me.TGR.Location = New System.Drawing.Point(192, 120)
        Me.TGR.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.TGR.Minimum = New Decimal(New Integer() {3000, 0, 0, -2147483648})
        Me.TGR.Name = "TGR"
        Me.TGR.Size = New System.Drawing.Size(56, 20)
        Me.TGR.TabIndex = 135
        Me.TGR.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'WGR
        '
        Me.WGR.Location = New System.Drawing.Point(192, 144)
        Me.WGR.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.WGR.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.WGR.Name = "WGR"
        Me.WGR.Size = New System.Drawing.Size(56, 20)
        Me.WGR.TabIndex = 136
        Me.WGR.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'HGR
        '
        Me.HGR.Location = New System.Drawing.Point(192, 168)
        Me.HGR.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.HGR.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.HGR.Name = "HGR"
        Me.HGR.Size = New System.Drawing.Size(56, 20)
        Me.HGR.TabIndex = 137
        Me.HGR.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.Opac)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.TransIcone)
        Me.GroupBox5.Controls.Add(Me.PTrans)
        Me.GroupBox5.Controls.Add(Me.IsTransparent)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 200)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(144, 104)
        Me.GroupBox5.TabIndex = 226
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Transparence"
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(80, 80)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(56, 20)
        Me.Opac.TabIndex = 229
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 228
        Me.Label1.Text = "Opacité"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TransIcone
        '
        Me.TransIcone.Back = Nothing
        Me.TransIcone.Bord = Nothing
        Me.TransIcone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransIcone.IsBack = False
        Me.TransIcone.IsBord = False
        Me.TransIcone.IsTexte = False
        Me.TransIcone.Location = New System.Drawing.Point(16, 40)
        Me.TransIcone.Name = "TransIcone"
        Me.TransIcone.Size = New System.Drawing.Size(68, 32)
        Me.TransIcone.TabIndex = 227
        Me.TransIcone.Text = "Choisir sur l'image"
        Me.TransIcone.Texte = Nothing
        '
        'PTrans
        '
        Me.PTrans.BackColor = System.Drawing.Color.Black
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PTrans.Location = New System.Drawing.Point(104, 48)
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Size = New System.Drawing.Size(24, 24)
        Me.PTrans.TabIndex = 226
        Me.PTrans.TabStop = False
        '
        'IsTransparent
        '
        Me.IsTransparent.BackColor = System.Drawing.Color.Transparent
        Me.IsTransparent.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsTransparent.Location = New System.Drawing.Point(24, 16)
        Me.IsTransparent.Name = "IsTransparent"
        Me.IsTransparent.Size = New System.Drawing.Size(104, 16)
        Me.IsTransparent.TabIndex = 224
        Me.IsTransparent.Text = "Transparence"
        Me.IsTransparent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsTransparent.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.TailleY)
        Me.GroupBox3.Controls.Add(Me.TailleX)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Location = New System.Drawing.Point(160, 200)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(104, 104)
        Me.GroupBox3.TabIndex = 270
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Taille de l'image"
        '
        'TailleY
        '
        Me.TailleY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TailleY.Location = New System.Drawing.Point(40, 40)
        Me.TailleY.Name = "TailleY"
        Me.TailleY.Size = New System.Drawing.Size(56, 16)
        Me.TailleY.TabIndex = 10
        Me.TailleY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TailleX
        '
        Me.TailleX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TailleX.Location = New System.Drawing.Point(40, 16)
        Me.TailleX.Name = "TailleX"
        Me.TailleX.Size = New System.Drawing.Size(56, 16)
        Me.TailleX.TabIndex = 9
        Me.TailleX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 24)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Y"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 24)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "X"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.Location = New System.Drawing.Point(274, 64)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(296, 239)
        Me.P.TabIndex = 271
        Me.P.TabStop = False
        '
        'SymboleImageProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(573, 357)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "SymboleImageProprietes"
        Me.Text = "Propriétés de l'image"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.LGR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TGR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WGR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
