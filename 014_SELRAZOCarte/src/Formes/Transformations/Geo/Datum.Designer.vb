Namespace Formes.Transformations.Geo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Datum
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Datum))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LEllipses = New System.Windows.Forms.ComboBox()
        Me.ScaleFactor = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rz = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ry = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.rx = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dz = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dy = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.dx = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.ELibelle = New Selrazo.Windows.Forms.TextBox()
        Me.ENom = New Selrazo.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LDatums = New System.Windows.Forms.ComboBox()
        Me.IsModifiable = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(16, 304)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Ajouter / Modifier"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(216, 304)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Fermer"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.LEllipses)
        Me.GroupBox1.Controls.Add(Me.ScaleFactor)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.rz)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ry)
        Me.GroupBox1.Controls.Add(Me.rx)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.dz)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dy)
        Me.GroupBox1.Controls.Add(Me.dx)
        Me.GroupBox1.Controls.Add(Me.ELibelle)
        Me.GroupBox1.Controls.Add(Me.ENom)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 240)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propriétés du datum"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(176, 200)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 32)
        Me.Button4.TabIndex = 145
        Me.Button4.Text = "Ajouter une ellipsoïde..."
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 192)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 144
        Me.Label7.Text = "Ellipsoïde associée"
        '
        'LEllipses
        '
        Me.LEllipses.Location = New System.Drawing.Point(8, 208)
        Me.LEllipses.Name = "LEllipses"
        Me.LEllipses.Size = New System.Drawing.Size(160, 22)
        Me.LEllipses.TabIndex = 143
        '
        'ScaleFactor
        '
        Me.ScaleFactor.BackColor = System.Drawing.Color.White
        Me.ScaleFactor.Location = New System.Drawing.Point(152, 152)
        Me.ScaleFactor.Name = "ScaleFactor"
        Me.ScaleFactor.Size = New System.Drawing.Size(136, 24)
        Me.ScaleFactor.TabIndex = 142
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(32, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 141
        Me.Label5.Text = "Facteur d'echelle"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rz
        '
        Me.rz.BackColor = System.Drawing.Color.White
        Me.rz.Location = New System.Drawing.Point(208, 120)
        Me.rz.Name = "rz"
        Me.rz.Size = New System.Drawing.Size(80, 24)
        Me.rz.TabIndex = 140
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(160, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 139
        Me.Label2.Text = "rz"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ry
        '
        Me.ry.BackColor = System.Drawing.Color.White
        Me.ry.Location = New System.Drawing.Point(208, 96)
        Me.ry.Name = "ry"
        Me.ry.Size = New System.Drawing.Size(80, 24)
        Me.ry.TabIndex = 138
        '
        'rx
        '
        Me.rx.BackColor = System.Drawing.Color.White
        Me.rx.Location = New System.Drawing.Point(208, 72)
        Me.rx.Name = "rx"
        Me.rx.Size = New System.Drawing.Size(80, 24)
        Me.rx.TabIndex = 137
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(160, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 136
        Me.Label3.Text = "ry"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(160, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 135
        Me.Label4.Text = "rx"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dz
        '
        Me.dz.BackColor = System.Drawing.Color.White
        Me.dz.Location = New System.Drawing.Point(64, 120)
        Me.dz.Name = "dz"
        Me.dz.Size = New System.Drawing.Size(80, 24)
        Me.dz.TabIndex = 134
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 133
        Me.Label1.Text = "dz"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dy
        '
        Me.dy.BackColor = System.Drawing.Color.White
        Me.dy.Location = New System.Drawing.Point(64, 96)
        Me.dy.Name = "dy"
        Me.dy.Size = New System.Drawing.Size(80, 24)
        Me.dy.TabIndex = 132
        '
        'dx
        '
        Me.dx.BackColor = System.Drawing.Color.White
        Me.dx.Location = New System.Drawing.Point(64, 72)
        Me.dx.Name = "dx"
        Me.dx.Size = New System.Drawing.Size(80, 24)
        Me.dx.TabIndex = 131
        '
        'ELibelle
        '
        Me.ELibelle.BackColor = System.Drawing.Color.White
        Me.ELibelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ELibelle.Lines = New String(-1) {}
        Me.ELibelle.Location = New System.Drawing.Point(64, 40)
        Me.ELibelle.Name = "ELibelle"
        Me.ELibelle.Size = New System.Drawing.Size(224, 24)
        Me.ELibelle.TabIndex = 130
        '
        'ENom
        '
        Me.ENom.BackColor = System.Drawing.Color.White
        Me.ENom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ENom.Lines = New String(-1) {}
        Me.ENom.Location = New System.Drawing.Point(64, 16)
        Me.ENom.Name = "ENom"
        Me.ENom.Size = New System.Drawing.Size(184, 24)
        Me.ENom.TabIndex = 129
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 104)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "dy"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(16, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "dx"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Libellé"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Supprimer"
        Me.Button3.Location = New System.Drawing.Point(128, 304)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Supprimer"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 16)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Liste des datums"
        '
        'LDatums
        '
        Me.LDatums.Location = New System.Drawing.Point(8, 24)
        Me.LDatums.Name = "LDatums"
        Me.LDatums.Size = New System.Drawing.Size(184, 22)
        Me.LDatums.TabIndex = 47
        '
        'IsModifiable
        '
        Me.IsModifiable.BackColor = System.Drawing.Color.Transparent
        Me.IsModifiable.Location = New System.Drawing.Point(200, 8)
        Me.IsModifiable.Name = "IsModifiable"
        Me.IsModifiable.Size = New System.Drawing.Size(112, 32)
        Me.IsModifiable.TabIndex = 133
        Me.IsModifiable.Text = "Modifiable"
        Me.IsModifiable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Datum
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(314, 336)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.IsModifiable)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.LDatums)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Datum"
        Me.Text = "définition des datums personnalisés"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ENom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents ELibelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents dy As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents dx As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents LDatums As System.Windows.Forms.ComboBox
    Friend WithEvents dz As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rz As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ry As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents rx As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LEllipses As System.Windows.Forms.ComboBox
    Friend WithEvents ScaleFactor As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsModifiable As System.Windows.Forms.Label
End Class
End Namespace
