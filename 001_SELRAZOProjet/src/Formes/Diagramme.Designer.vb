Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagramme
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Diagramme))
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsVsup = New System.Windows.Forms.CheckBox()
        Me.HMax = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ep = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PSupT = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.IsAfficheVal = New System.Windows.Forms.CheckBox()
        Me.PLibelle = New Selrazo.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LSup = New System.Windows.Forms.ComboBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ButtonSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PApercu = New System.Windows.Forms.PictureBox()
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(184, 72)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 64)
        Me.Button6.TabIndex = 117
        Me.Button6.Text = "Couleur des disques"
        '
        'IsVsup
        '
        Me.IsVsup.BackColor = System.Drawing.Color.Transparent
        Me.IsVsup.Location = New System.Drawing.Point(16, 64)
        Me.IsVsup.Name = "IsVsup"
        Me.IsVsup.Size = New System.Drawing.Size(152, 16)
        Me.IsVsup.TabIndex = 111
        Me.IsVsup.Text = "Variable supplementaire"
        '
        'HMax
        '
        Me.HMax.Location = New System.Drawing.Point(8, 120)
        Me.HMax.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.HMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HMax.Name = "HMax"
        Me.HMax.Size = New System.Drawing.Size(48, 20)
        Me.HMax.TabIndex = 110
        Me.HMax.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(56, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 24)
        Me.Label1.TabIndex = 109
        Me.Label1.Text = "Hauteur maximale (°/000 de la carte)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ep
        '
        Me.Ep.Location = New System.Drawing.Point(8, 88)
        Me.Ep.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Ep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Ep.Name = "Ep"
        Me.Ep.Size = New System.Drawing.Size(48, 20)
        Me.Ep.TabIndex = 108
        Me.Ep.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(64, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 24)
        Me.Label3.TabIndex = 107
        Me.Label3.Text = "Largeur (°/000 de la carte)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PSupT
        '
        Me.PSupT.BackColor = System.Drawing.Color.Black
        Me.PSupT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PSupT.Location = New System.Drawing.Point(8, 176)
        Me.PSupT.Name = "PSupT"
        Me.PSupT.Size = New System.Drawing.Size(32, 24)
        Me.PSupT.TabIndex = 106
        Me.PSupT.TabStop = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(40, 176)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 24)
        Me.Label10.TabIndex = 105
        Me.Label10.Text = "Couleur du texte"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsAfficheVal
        '
        Me.IsAfficheVal.BackColor = System.Drawing.Color.Transparent
        Me.IsAfficheVal.Location = New System.Drawing.Point(16, 152)
        Me.IsAfficheVal.Name = "IsAfficheVal"
        Me.IsAfficheVal.Size = New System.Drawing.Size(120, 16)
        Me.IsAfficheVal.TabIndex = 104
        Me.IsAfficheVal.Text = "Afficher les valeurs"
        '
        'PLibelle
        '
        Me.PLibelle.BackColor = System.Drawing.Color.White
        Me.PLibelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PLibelle.Lines = New String(-1) {}
        Me.PLibelle.Location = New System.Drawing.Point(160, 32)
        Me.PLibelle.Multiline = True
        Me.PLibelle.Name = "PLibelle"
        Me.PLibelle.Size = New System.Drawing.Size(144, 24)
        Me.PLibelle.TabIndex = 103
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(160, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(128, 16)
        Me.Label9.TabIndex = 102
        Me.Label9.Text = "Label de la variable"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(16, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 16)
        Me.Label8.TabIndex = 101
        Me.Label8.Text = "Nom de variable"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LSup
        '
        Me.LSup.Location = New System.Drawing.Point(16, 32)
        Me.LSup.Name = "LSup"
        Me.LSup.Size = New System.Drawing.Size(136, 22)
        Me.LSup.TabIndex = 100
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(216, 216)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 114
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(104, 216)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 113
        Me.Button1.Text = "Appliquer"
        '
        'ButtonSymbole
        '
        Me.ButtonSymbole.Image = CType(resources.GetObject("ButtonSymbole.Image"), System.Drawing.Image)
        Me.ButtonSymbole.ImageString = "Points"
        Me.ButtonSymbole.Location = New System.Drawing.Point(184, 176)
        Me.ButtonSymbole.Name = "ButtonSymbole"
        Me.ButtonSymbole.Size = New System.Drawing.Size(120, 32)
        Me.ButtonSymbole.TabIndex = 115
        Me.ButtonSymbole.Text = "Charger un symbole"
        Me.ButtonSymbole.Visible = False
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(168, 64)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(144, 104)
        Me.PApercu.TabIndex = 116
        Me.PApercu.TabStop = False
        Me.PApercu.Visible = False
        '
        'Diagramme
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 250)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.ButtonSymbole)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsVsup)
        Me.PanelControls.Controls.Add(Me.HMax)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Ep)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.PSupT)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.IsAfficheVal)
        Me.PanelControls.Controls.Add(Me.PLibelle)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.LSup)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Diagramme"
        Me.Text = "Disques"
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsVsup As System.Windows.Forms.CheckBox
    Friend WithEvents HMax As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ep As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PSupT As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents IsAfficheVal As System.Windows.Forms.CheckBox
    Friend WithEvents PLibelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LSup As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents ButtonSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox

End Class
End Namespace
