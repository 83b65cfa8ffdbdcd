Namespace Formes.Tools
Partial Class Distance
    Inherits Selrazo.Carte.Formes.Tools.ToolWindowFactory

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Distance))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Format = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.DCum = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Dist = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Unite = New System.Windows.Forms.Label
        Me.CoordSource = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.ProjectionSource = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "SupprimerPoint"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 184)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(189, 24)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Supprimer le dernier point"
        Me.Button1.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Format)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.DCum)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Dist)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Y)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.X)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 168)
        Me.GroupBox2.TabIndex = 78
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Distances"
        '
        'Format
        '
        Me.Format.Location = New System.Drawing.Point(176, 136)
        Me.Format.Name = "Format"
        Me.Format.Size = New System.Drawing.Size(128, 22)
        Me.Format.TabIndex = 17
        Me.Format.Text = "# ##0"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Format"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DCum
        '
        Me.DCum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DCum.Location = New System.Drawing.Point(176, 88)
        Me.DCum.Name = "DCum"
        Me.DCum.Size = New System.Drawing.Size(128, 16)
        Me.DCum.TabIndex = 13
        Me.DCum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Distance cumulée"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Dist
        '
        Me.Dist.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Dist.Location = New System.Drawing.Point(176, 64)
        Me.Dist.Name = "Dist"
        Me.Dist.Size = New System.Drawing.Size(128, 16)
        Me.Dist.TabIndex = 11
        Me.Dist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Distance du dernier point"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.Label3.Location = New System.Drawing.Point(64, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Coordonnée Y"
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
        Me.Label1.Location = New System.Drawing.Point(64, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Coordonnée X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Unite)
        Me.GroupBox3.Controls.Add(Me.CoordSource)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.ProjectionSource)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Location = New System.Drawing.Point(326, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 168)
        Me.GroupBox3.TabIndex = 79
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Projection"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(6, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Unité :"
        '
        'Unite
        '
        Me.Unite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Unite.Location = New System.Drawing.Point(6, 128)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(128, 24)
        Me.Unite.TabIndex = 49
        Me.Unite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CoordSource
        '
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordSource.Location = New System.Drawing.Point(8, 88)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.Size = New System.Drawing.Size(216, 24)
        Me.CoordSource.TabIndex = 46
        Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(8, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "Type de coordonnées :"
        '
        'ProjectionSource
        '
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectionSource.Location = New System.Drawing.Point(8, 40)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.Size = New System.Drawing.Size(216, 24)
        Me.ProjectionSource.TabIndex = 44
        Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(8, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 16)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Nom de la projection :"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Compas"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Distance"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(398, 182)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(168, 24)
        Me.Button2.TabIndex = 80
        Me.Button2.Text = "Modifier la projection"
        Me.Button2.Texte = Nothing
        '
        'Distance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(573, 211)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Distance"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Distances"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Unite As System.Windows.Forms.Label
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Dist As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DCum As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Format As System.Windows.Forms.ComboBox
End Class
End Namespace
