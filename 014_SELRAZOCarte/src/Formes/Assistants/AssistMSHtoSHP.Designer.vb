Namespace Formes.Assistants
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistMSHtoSHP
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Genere As System.Windows.Forms.CheckBox
    Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
    Public WithEvents FSource As Selrazo.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistMSHtoSHP))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FDest = New Selrazo.Windows.Forms.TextBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FSource = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FDest)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.FSource)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export .msh vers .shp"
        '
        'FDest
        '
        Me.FDest.BackColor = System.Drawing.Color.White
        Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FDest.Lines = New String(-1) {}
        Me.FDest.Location = New System.Drawing.Point(16, 88)
        Me.FDest.Name = "FDest"
        Me.FDest.Size = New System.Drawing.Size(384, 24)
        Me.FDest.TabIndex = 130
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(408, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 129
        Me.Button1.Text = "Parcourir"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 16)
        Me.Label1.TabIndex = 128
        Me.Label1.Text = "Fichier Shapefile (.shp) à créer "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FSource
        '
        Me.FSource.BackColor = System.Drawing.Color.White
        Me.FSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FSource.Lines = New String(-1) {}
        Me.FSource.Location = New System.Drawing.Point(16, 40)
        Me.FSource.Name = "FSource"
        Me.FSource.Size = New System.Drawing.Size(384, 24)
        Me.FSource.TabIndex = 127
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(408, 40)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 126
        Me.Button4.Text = "Parcourir"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(248, 16)
        Me.Label6.TabIndex = 125
        Me.Label6.Text = "Fichier Cynorel Shapes à exporter (.msh)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(432, 152)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 24)
        Me.Button5.TabIndex = 34
        Me.Button5.Text = "Fermer"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(320, 152)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 33
        Me.Button6.Text = "Lancer"
        '
        'Genere
        '
        Me.Genere.Checked = True
        Me.Genere.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Genere.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Genere.Location = New System.Drawing.Point(16, 152)
        Me.Genere.Name = "Genere"
        Me.Genere.Size = New System.Drawing.Size(128, 24)
        Me.Genere.TabIndex = 32
        Me.Genere.Text = "Générer la syntaxe"
        '
        'AssistMSHtoSHP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 184)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Genere)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AssistMSHtoSHP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assistant d'export de formes Cynorel Shapes vers ESRI Shapfile"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
