Namespace Formes.Transformations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoundsCarte
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BoundsCarte))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.APPH = New Selrazo.Windows.Forms.TextBoxNumber
        Me.APPW = New Selrazo.Windows.Forms.TextBoxNumber
        Me.APPY = New Selrazo.Windows.Forms.TextBoxNumber
        Me.APPX = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CoordDestination = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ProjectionDestination = New System.Windows.Forms.ComboBox
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.Location = New System.Drawing.Point(168, 256)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Appliquer"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.APPH)
        Me.GroupBox3.Controls.Add(Me.APPW)
        Me.GroupBox3.Controls.Add(Me.APPY)
        Me.GroupBox3.Controls.Add(Me.APPX)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(240, 120)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dimensions à appliquer"
        '
        'APPH
        '
        Me.APPH.BackColor = System.Drawing.Color.White
        Me.APPH.Location = New System.Drawing.Point(80, 88)
        Me.APPH.Name = "APPH"
        Me.APPH.Size = New System.Drawing.Size(128, 24)
        Me.APPH.TabIndex = 10
        '
        'APPW
        '
        Me.APPW.BackColor = System.Drawing.Color.White
        Me.APPW.Location = New System.Drawing.Point(80, 64)
        Me.APPW.Name = "APPW"
        Me.APPW.Size = New System.Drawing.Size(128, 24)
        Me.APPW.TabIndex = 9
        '
        'APPY
        '
        Me.APPY.BackColor = System.Drawing.Color.White
        Me.APPY.Location = New System.Drawing.Point(80, 40)
        Me.APPY.Name = "APPY"
        Me.APPY.Size = New System.Drawing.Size(128, 24)
        Me.APPY.TabIndex = 8
        '
        'APPX
        '
        Me.APPX.BackColor = System.Drawing.Color.White
        Me.APPX.Location = New System.Drawing.Point(80, 16)
        Me.APPX.Name = "APPX"
        Me.APPX.Size = New System.Drawing.Size(128, 24)
        Me.APPX.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 24)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Hauteur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 64)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 24)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 40)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 24)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Y"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 24)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "X"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CoordDestination)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ProjectionDestination)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 112)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Projection (facultatif)"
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
        Me.CoordDestination.Size = New System.Drawing.Size(224, 22)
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
        Me.ProjectionDestination.Size = New System.Drawing.Size(224, 22)
        Me.ProjectionDestination.TabIndex = 40
        '
        'BoundsCarte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(258, 290)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "BoundsCarte"
        Me.Text = "Choix des dimensions de la carte"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents APPX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents APPY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents APPW As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents APPH As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CoordDestination As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ProjectionDestination As System.Windows.Forms.ComboBox
End Class
End Namespace
