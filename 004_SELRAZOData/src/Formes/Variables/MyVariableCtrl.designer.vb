Namespace Formes.Variables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyVariableCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VType As System.Windows.Forms.ComboBox
    Friend WithEvents VNom As System.Windows.Forms.TextBox
    Friend WithEvents VLabel As System.Windows.Forms.TextBox
    Friend WithEvents VFormat As System.Windows.Forms.TextBox
    Friend WithEvents VLongueur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyVariableCtrl))
        Me.VType = New System.Windows.Forms.ComboBox()
        Me.VNom = New System.Windows.Forms.TextBox()
        Me.VLabel = New System.Windows.Forms.TextBox()
        Me.VFormat = New System.Windows.Forms.TextBox()
        Me.VLongueur = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        CType(Me.VLongueur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VType
        '
        Me.VType.Dock = System.Windows.Forms.DockStyle.Left
        Me.VType.Items.AddRange(New Object() {"N", "C"})
        Me.VType.Location = New System.Drawing.Point(224, 0)
        Me.VType.Name = "VType"
        Me.VType.Size = New System.Drawing.Size(80, 21)
        Me.VType.TabIndex = 191
        Me.VType.Text = "N"
        '
        'VNom
        '
        Me.VNom.BackColor = System.Drawing.Color.White
        Me.VNom.Dock = System.Windows.Forms.DockStyle.Left
        Me.VNom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VNom.Location = New System.Drawing.Point(24, 0)
        Me.VNom.Name = "VNom"
        Me.VNom.Size = New System.Drawing.Size(200, 20)
        Me.VNom.TabIndex = 192
        Me.VNom.Text = ""
        '
        'VLabel
        '
        Me.VLabel.BackColor = System.Drawing.Color.White
        Me.VLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.VLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VLabel.Location = New System.Drawing.Point(424, 0)
        Me.VLabel.Multiline = True
        Me.VLabel.Name = "VLabel"
        Me.VLabel.Size = New System.Drawing.Size(288, 20)
        Me.VLabel.TabIndex = 193
        Me.VLabel.Text = ""
        '
        'VFormat
        '
        Me.VFormat.BackColor = System.Drawing.Color.White
        Me.VFormat.Dock = System.Windows.Forms.DockStyle.Left
        Me.VFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VFormat.Location = New System.Drawing.Point(304, 0)
        Me.VFormat.Name = "VFormat"
        Me.VFormat.Size = New System.Drawing.Size(60, 20)
        Me.VFormat.TabIndex = 194
        Me.VFormat.Text = ""
        '
        'VLongueur
        '
        Me.VLongueur.Dock = System.Windows.Forms.DockStyle.Left
        Me.VLongueur.Location = New System.Drawing.Point(364, 0)
        Me.VLongueur.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.VLongueur.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.VLongueur.Name = "VLongueur"
        Me.VLongueur.Size = New System.Drawing.Size(60, 20)
        Me.VLongueur.TabIndex = 195
        Me.VLongueur.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button2
        '
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Supprimer"
        Me.Button2.Location = New System.Drawing.Point(712, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(24, 20)
        Me.Button2.TabIndex = 196
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(24, 20)
        Me.Panel1.TabIndex = 190
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Down"
        Me.Button1.Location = New System.Drawing.Point(736, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 20)
        Me.Button1.TabIndex = 197
        '
        'Button3
        '
        Me.Button3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Up"
        Me.Button3.Location = New System.Drawing.Point(760, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 20)
        Me.Button3.TabIndex = 198
        '
        'MyVariableCtrl
        '
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.VLabel)
        Me.Controls.Add(Me.VLongueur)
        Me.Controls.Add(Me.VFormat)
        Me.Controls.Add(Me.VType)
        Me.Controls.Add(Me.VNom)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MyVariableCtrl"
        Me.Size = New System.Drawing.Size(784, 20)
        CType(Me.VLongueur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
