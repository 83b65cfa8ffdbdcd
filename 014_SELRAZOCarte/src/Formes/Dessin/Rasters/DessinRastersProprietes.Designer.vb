Namespace Formes.Dessin.Rasters
Partial Class DessinRastersProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TransIcone As Selrazo.Windows.Forms.Button
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents IsTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents DalleY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents DalleX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinRastersProprietes))
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TransIcone = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PTrans = New System.Windows.Forms.PictureBox
        Me.IsTransparent = New System.Windows.Forms.CheckBox
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DalleY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.DalleX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox5.SuspendLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DalleY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DalleX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.Button2)
        Me.GroupBox5.Controls.Add(Me.TransIcone)
        Me.GroupBox5.Controls.Add(Me.PTrans)
        Me.GroupBox5.Controls.Add(Me.IsTransparent)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(128, 120)
        Me.GroupBox5.TabIndex = 225
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Transparence"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.Location = New System.Drawing.Point(24, 88)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 257
        Me.Button2.Text = "Appliquer"
        '
        'TransIcone
        '
        Me.TransIcone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransIcone.Image = CType(resources.GetObject("TransIcone.Image"), System.Drawing.Image)
        Me.TransIcone.ImageString = "Bitmap"
        Me.TransIcone.Location = New System.Drawing.Point(8, 40)
        Me.TransIcone.Name = "TransIcone"
        Me.TransIcone.Size = New System.Drawing.Size(72, 40)
        Me.TransIcone.TabIndex = 227
        Me.TransIcone.Text = "Choisir sur l'image"
        '
        'PTrans
        '
        Me.PTrans.BackColor = System.Drawing.Color.Black
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PTrans.Location = New System.Drawing.Point(88, 48)
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Size = New System.Drawing.Size(24, 24)
        Me.PTrans.TabIndex = 226
        Me.PTrans.TabStop = False
        '
        'IsTransparent
        '
        Me.IsTransparent.BackColor = System.Drawing.Color.Transparent
        Me.IsTransparent.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsTransparent.Location = New System.Drawing.Point(8, 16)
        Me.IsTransparent.Name = "IsTransparent"
        Me.IsTransparent.Size = New System.Drawing.Size(104, 16)
        Me.IsTransparent.TabIndex = 224
        Me.IsTransparent.Text = "Transparence"
        Me.IsTransparent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(184, 216)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 226
        Me.Fermer.Text = "Fermer"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(144, 40)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(128, 56)
        Me.Button8.TabIndex = 255
        Me.Button8.Text = "Changer le référencement du raster"
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(216, 16)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(56, 20)
        Me.Opac.TabIndex = 258
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(152, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 257
        Me.Label1.Text = "Opacité"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Button1)
        Me.GroupBox4.Controls.Add(Me.DalleY)
        Me.GroupBox4.Controls.Add(Me.DalleX)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(272, 71)
        Me.GroupBox4.TabIndex = 271
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Création de dalles"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(144, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 228
        Me.Label6.Text = "Arrière plan"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(136, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 16)
        Me.Button1.TabIndex = 48
        Me.Button1.Text = "Créer des dalles"
        '
        'DalleY
        '
        Me.DalleY.Location = New System.Drawing.Point(56, 40)
        Me.DalleY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DalleY.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.DalleY.Name = "DalleY"
        Me.DalleY.Size = New System.Drawing.Size(64, 20)
        Me.DalleY.TabIndex = 10
        Me.DalleY.Value = New Decimal(New Integer() {400, 0, 0, 0})
        '
        'DalleX
        '
        Me.DalleX.Location = New System.Drawing.Point(56, 16)
        Me.DalleX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DalleX.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.DalleX.Name = "DalleX"
        Me.DalleX.Size = New System.Drawing.Size(64, 20)
        Me.DalleX.TabIndex = 9
        Me.DalleX.Value = New Decimal(New Integer() {400, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(16, 24)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Y"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 24)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "X"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(216, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.TabIndex = 227
        Me.PictureBox1.TabStop = False
        '
        'DessinRastersProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(282, 242)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinRastersProprietes"
        Me.Text = "Propriétés du raster"
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.DalleY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DalleX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
