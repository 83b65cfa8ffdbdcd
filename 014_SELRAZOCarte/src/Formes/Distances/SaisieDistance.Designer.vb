Namespace Formes.Distances
Partial Class SaisieDistance
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Unite As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Dist As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Distance As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SaisieDistance))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Dist = New Selrazo.Windows.Forms.TextBox()
        Me.Distance = New System.Windows.Forms.Label()
        Me.Unite = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Y = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.X = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Dist)
        Me.GroupBox2.Controls.Add(Me.Distance)
        Me.GroupBox2.Controls.Add(Me.Unite)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Y)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.X)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 128)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Distance"
        '
        'Dist
        '
        Me.Dist.BackColor = System.Drawing.Color.White
        Me.Dist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dist.Lines = New String(-1) {}
        Me.Dist.Location = New System.Drawing.Point(168, 88)
        Me.Dist.Multiline = True
        Me.Dist.Name = "Dist"
        Me.Dist.Size = New System.Drawing.Size(136, 24)
        Me.Dist.TabIndex = 109
        '
        'Distance
        '
        Me.Distance.Location = New System.Drawing.Point(48, 88)
        Me.Distance.Name = "Distance"
        Me.Distance.Size = New System.Drawing.Size(104, 24)
        Me.Distance.TabIndex = 108
        Me.Distance.Text = "Distance"
        Me.Distance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Unite
        '
        Me.Unite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Unite.Location = New System.Drawing.Point(176, 64)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(128, 16)
        Me.Unite.TabIndex = 15
        Me.Unite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Unité"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Y
        '
        Me.Y.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y.Location = New System.Drawing.Point(176, 40)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(128, 16)
        Me.Y.TabIndex = 9
        Me.Y.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Hauteur de la carte"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X.Location = New System.Drawing.Point(176, 16)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(128, 16)
        Me.X.TabIndex = 7
        Me.X.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Largeur de la carte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "ValiderVert"
        Me.Fermer.Location = New System.Drawing.Point(232, 144)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 79
        Me.Fermer.Text = "Appliquer"
        '
        'SaisieDistance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 174)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "SaisieDistance"
        Me.Text = "Choix d'une distance"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
