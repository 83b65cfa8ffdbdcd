Namespace Formes.Transformations.Geo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectionsControl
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ProjectionDestination As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CoordDestination As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProjectionsControl))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CoordSource = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProjectionSource = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CoordDestination = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ProjectionDestination = New System.Windows.Forms.ComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CoordSource)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ProjectionSource)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 120)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Projection actuelle"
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
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Type de coordonnées :"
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
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Nom de la projection :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CoordDestination)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ProjectionDestination)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 152)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Projection cible"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(8, 112)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(128, 32)
        Me.Button3.TabIndex = 46
        Me.Button3.Text = "Appliquer sans transformer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(144, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 32)
        Me.Button1.TabIndex = 45
        Me.Button1.Text = "Appliquer"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 16)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Type de coordonnées de destination"
        '
        'CoordDestination
        '
        Me.CoordDestination.Location = New System.Drawing.Point(8, 80)
        Me.CoordDestination.Name = "CoordDestination"
        Me.CoordDestination.Size = New System.Drawing.Size(224, 21)
        Me.CoordDestination.TabIndex = 42
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 16)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "Nom de la projection"
        '
        'ProjectionDestination
        '
        Me.ProjectionDestination.Location = New System.Drawing.Point(8, 32)
        Me.ProjectionDestination.Name = "ProjectionDestination"
        Me.ProjectionDestination.Size = New System.Drawing.Size(224, 21)
        Me.ProjectionDestination.TabIndex = 40
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 296)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(240, 24)
        Me.Button4.TabIndex = 50
        Me.Button4.Text = "Définir une nouvelle projection ..."
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 328)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(240, 24)
        Me.Button2.TabIndex = 51
        Me.Button2.Text = "Plus de paramètres ..."
        '
        'ProjectionsControl
        '
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ProjectionsControl"
        Me.Size = New System.Drawing.Size(256, 360)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
