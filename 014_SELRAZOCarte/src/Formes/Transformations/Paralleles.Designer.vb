Namespace Formes.Transformations
Partial Class Paralleles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Supprimer requis par le Concepteur Windows Form
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsMeridiens As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MEst As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MO As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MP As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Datum_WGS84 As System.Windows.Forms.RadioButton
    Friend WithEvents Datum_Autre As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Paralleles))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MP = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.IsMeridiens = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.MEst = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MO = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Datum_WGS84 = New System.Windows.Forms.RadioButton()
        Me.Datum_Autre = New System.Windows.Forms.RadioButton()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2.SuspendLayout()
        CType(Me.MP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MEst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(120, 232)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 125
        Me.Button2.Text = "Fermer"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.MP)
        Me.GroupBox2.Controls.Add(Me.IsMeridiens)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.MEst)
        Me.GroupBox2.Controls.Add(Me.MO)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 168)
        Me.GroupBox2.TabIndex = 135
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parallèles"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Reseau"
        Me.Button3.Location = New System.Drawing.Point(16, 128)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 24)
        Me.Button3.TabIndex = 141
        Me.Button3.Text = "Dessin des traits"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(72, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 24)
        Me.Label11.TabIndex = 140
        Me.Label11.Text = "Pas"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MP
        '
        Me.MP.Location = New System.Drawing.Point(16, 72)
        Me.MP.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MP.Name = "MP"
        Me.MP.Size = New System.Drawing.Size(48, 20)
        Me.MP.TabIndex = 139
        Me.MP.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'IsMeridiens
        '
        Me.IsMeridiens.Location = New System.Drawing.Point(16, 104)
        Me.IsMeridiens.Name = "IsMeridiens"
        Me.IsMeridiens.Size = New System.Drawing.Size(160, 16)
        Me.IsMeridiens.TabIndex = 136
        Me.IsMeridiens.Text = "Afficher les parallèles"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(72, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 24)
        Me.Label9.TabIndex = 135
        Me.Label9.Text = "Latitude nord"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(72, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 24)
        Me.Label10.TabIndex = 134
        Me.Label10.Text = "Latitude sud"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MEst
        '
        Me.MEst.Location = New System.Drawing.Point(16, 48)
        Me.MEst.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MEst.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.MEst.Name = "MEst"
        Me.MEst.Size = New System.Drawing.Size(48, 20)
        Me.MEst.TabIndex = 1
        Me.MEst.Value = New Decimal(New Integer() {180, 0, 0, 0})
        '
        'MO
        '
        Me.MO.Location = New System.Drawing.Point(16, 24)
        Me.MO.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MO.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.MO.Name = "MO"
        Me.MO.Size = New System.Drawing.Size(48, 20)
        Me.MO.TabIndex = 0
        Me.MO.Value = New Decimal(New Integer() {180, 0, 0, -2147483648})
        '
        'Datum_WGS84
        '
        Me.Datum_WGS84.BackColor = System.Drawing.Color.Transparent
        Me.Datum_WGS84.Checked = True
        Me.Datum_WGS84.Location = New System.Drawing.Point(16, 184)
        Me.Datum_WGS84.Name = "Datum_WGS84"
        Me.Datum_WGS84.Size = New System.Drawing.Size(144, 16)
        Me.Datum_WGS84.TabIndex = 142
        Me.Datum_WGS84.TabStop = True
        Me.Datum_WGS84.Text = "Datum WGS84"
        '
        'Datum_Autre
        '
        Me.Datum_Autre.BackColor = System.Drawing.Color.Transparent
        Me.Datum_Autre.Location = New System.Drawing.Point(16, 208)
        Me.Datum_Autre.Name = "Datum_Autre"
        Me.Datum_Autre.Size = New System.Drawing.Size(144, 16)
        Me.Datum_Autre.TabIndex = 143
        Me.Datum_Autre.Text = "Datum de la projection"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(24, 232)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 144
        Me.Button1.Text = "Appliquer"
        '
        'Paralleles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(218, 264)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Datum_Autre)
        Me.PanelControls.Controls.Add(Me.Datum_WGS84)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Paralleles"
        Me.Text = "Définition des parallèles"
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.MP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MEst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
