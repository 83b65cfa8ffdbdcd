Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiseEnPage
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

    'REMARQUE :
    'la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HC As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents WC As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GR1 As System.Windows.Forms.GroupBox
    Friend WithEvents Y As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents X As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents YC As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents XC As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Page As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Oriente As System.Windows.Forms.ComboBox
    Friend WithEvents Ajuster As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MiseEnPage))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.YC = New Selrazo.Windows.Forms.TextBoxNumber
        Me.XC = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.HC = New Selrazo.Windows.Forms.TextBoxNumber
        Me.WC = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.GR1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Oriente = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Page = New System.Windows.Forms.ComboBox
        Me.Y = New Selrazo.Windows.Forms.TextBoxNumber
        Me.X = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.Ajuster = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GR1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(504, 496)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(400, 496)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.YC)
        Me.GroupBox1.Controls.Add(Me.XC)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.HC)
        Me.GroupBox1.Controls.Add(Me.WC)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Location = New System.Drawing.Point(256, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(224, 88)
        Me.GroupBox1.TabIndex = 140
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Position de la carte"
        '
        'YC
        '
        Me.YC.BackColor = System.Drawing.Color.White
        Me.YC.Location = New System.Drawing.Point(40, 48)
        Me.YC.Name = "YC"
        Me.YC.Size = New System.Drawing.Size(48, 20)
        Me.YC.TabIndex = 144
        '
        'XC
        '
        Me.XC.BackColor = System.Drawing.Color.White
        Me.XC.Location = New System.Drawing.Point(40, 24)
        Me.XC.Name = "XC"
        Me.XC.Size = New System.Drawing.Size(48, 20)
        Me.XC.TabIndex = 143
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 142
        Me.Label1.Text = "Y"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 141
        Me.Label2.Text = "X"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HC
        '
        Me.HC.BackColor = System.Drawing.Color.White
        Me.HC.Location = New System.Drawing.Point(160, 48)
        Me.HC.Name = "HC"
        Me.HC.Size = New System.Drawing.Size(48, 20)
        Me.HC.TabIndex = 140
        '
        'WC
        '
        Me.WC.BackColor = System.Drawing.Color.White
        Me.WC.Location = New System.Drawing.Point(160, 24)
        Me.WC.Name = "WC"
        Me.WC.Size = New System.Drawing.Size(48, 20)
        Me.WC.TabIndex = 139
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(104, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 24)
        Me.Label12.TabIndex = 138
        Me.Label12.Text = "Hauteur"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(104, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 24)
        Me.Label13.TabIndex = 137
        Me.Label13.Text = "Largeur"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GR1
        '
        Me.GR1.BackColor = System.Drawing.Color.Transparent
        Me.GR1.Controls.Add(Me.Label4)
        Me.GR1.Controls.Add(Me.Oriente)
        Me.GR1.Controls.Add(Me.Label3)
        Me.GR1.Controls.Add(Me.Page)
        Me.GR1.Controls.Add(Me.Y)
        Me.GR1.Controls.Add(Me.X)
        Me.GR1.Controls.Add(Me.Label10)
        Me.GR1.Controls.Add(Me.Label11)
        Me.GR1.Location = New System.Drawing.Point(8, 8)
        Me.GR1.Name = "GR1"
        Me.GR1.Size = New System.Drawing.Size(240, 88)
        Me.GR1.TabIndex = 139
        Me.GR1.TabStop = False
        Me.GR1.Text = "Taille du cadre"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(128, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 144
        Me.Label4.Text = "Orientation"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Oriente
        '
        Me.Oriente.Location = New System.Drawing.Point(128, 24)
        Me.Oriente.Name = "Oriente"
        Me.Oriente.Size = New System.Drawing.Size(96, 22)
        Me.Oriente.TabIndex = 143
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(128, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 142
        Me.Label3.Text = "Format"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Page
        '
        Me.Page.Location = New System.Drawing.Point(128, 64)
        Me.Page.Name = "Page"
        Me.Page.Size = New System.Drawing.Size(96, 22)
        Me.Page.TabIndex = 141
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(64, 48)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 20)
        Me.Y.TabIndex = 140
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(64, 24)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(48, 20)
        Me.X.TabIndex = 139
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 24)
        Me.Label10.TabIndex = 138
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 24)
        Me.Label11.TabIndex = 137
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(8, 112)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(592, 376)
        Me.P.TabIndex = 141
        Me.P.TabStop = False
        '
        'Ajuster
        '
        Me.Ajuster.BackColor = System.Drawing.Color.Transparent
        Me.Ajuster.Location = New System.Drawing.Point(8, 496)
        Me.Ajuster.Name = "Ajuster"
        Me.Ajuster.Size = New System.Drawing.Size(208, 16)
        Me.Ajuster.TabIndex = 152
        Me.Ajuster.Text = "Ajuster la carte à la taille du cadre"
        '
        'MiseEnPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(610, 528)
        Me.PanelControls.Controls.Add(Me.Ajuster)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GR1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MiseEnPage"
        Me.Text = "Mise en page de la carte"
        Me.GroupBox1.ResumeLayout(False)
        Me.GR1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
