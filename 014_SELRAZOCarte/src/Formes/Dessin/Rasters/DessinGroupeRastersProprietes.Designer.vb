Namespace Formes.Dessin.Rasters
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class DessinGroupeRastersProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents H As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents W As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Rapport As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Inf As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Sup As Selrazo.Windows.Forms.MyNumericUpDown
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinGroupeRastersProprietes))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Rapport = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.H = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.W = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Sup = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Inf = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Sup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Rapport)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.H)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.W)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Y)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.X)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(352, 120)
        Me.GroupBox3.TabIndex = 273
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dimensions du groupe de rasters"
        '
        'Rapport
        '
        Me.Rapport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Rapport.Location = New System.Drawing.Point(160, 80)
        Me.Rapport.Name = "Rapport"
        Me.Rapport.Size = New System.Drawing.Size(104, 16)
        Me.Rapport.TabIndex = 13
        Me.Rapport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Largeur / Hauteur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'H
        '
        Me.H.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H.Location = New System.Drawing.Point(240, 40)
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(104, 16)
        Me.H.TabIndex = 11
        Me.H.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(176, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'W
        '
        Me.W.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.W.Location = New System.Drawing.Point(240, 16)
        Me.W.Name = "W"
        Me.W.Size = New System.Drawing.Size(104, 16)
        Me.W.TabIndex = 9
        Me.W.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(176, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Largeur"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Y
        '
        Me.Y.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y.Location = New System.Drawing.Point(56, 40)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(104, 16)
        Me.Y.TabIndex = 7
        Me.Y.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Y"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X.Location = New System.Drawing.Point(56, 16)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(104, 16)
        Me.X.TabIndex = 5
        Me.X.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "X"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(264, 192)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 274
        Me.Fermer.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(160, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 275
        Me.Button1.Text = "Appliquer"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Sup)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Inf)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 56)
        Me.GroupBox1.TabIndex = 278
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plage de dessin des rasters en fonction de la valeur du zoom"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(176, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 281
        Me.Label3.Text = "Limite supérieure"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Sup
        '
        Me.Sup.Location = New System.Drawing.Point(280, 24)
        Me.Sup.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.Sup.Name = "Sup"
        Me.Sup.Size = New System.Drawing.Size(64, 20)
        Me.Sup.TabIndex = 280
        Me.Sup.Value = New Decimal(New Integer() {1000000, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 279
        Me.Label1.Text = "Limite inférieure"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Inf
        '
        Me.Inf.Location = New System.Drawing.Point(112, 24)
        Me.Inf.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Inf.Name = "Inf"
        Me.Inf.Size = New System.Drawing.Size(64, 20)
        Me.Inf.TabIndex = 278
        '
        'DessinGroupeRastersProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 224)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinGroupeRastersProprietes"
        Me.Text = "Dimensions"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Sup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
