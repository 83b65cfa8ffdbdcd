Imports Selrazo.Windows.Forms

Partial Class ProprietesVariable
    Inherits MyToolBoxStyle

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents L As MyNumericUpDown
    Friend WithEvents VType As System.Windows.Forms.ComboBox
    Friend WithEvents Fermer As Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Nom As Windows.Forms.TextBox
    Friend WithEvents Label As Windows.Forms.TextBox
    Friend WithEvents F As Windows.Forms.TextBox
    Friend WithEvents Button1 As Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProprietesVariable))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Nom = New Selrazo.Windows.Forms.TextBox()
        Me.Label = New Selrazo.Windows.Forms.TextBox()
        Me.F = New Selrazo.Windows.Forms.TextBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.L = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.VType = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.VType)
        Me.PanelControls.Controls.Add(Me.L)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.F)
        Me.PanelControls.Controls.Add(Me.Label)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(368, 202)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(265, 172)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 41
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 21)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "Nom :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 41)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Label :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 24)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Format :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 138)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 16)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Longueur :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Type :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(81, 6)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(152, 24)
        Me.Nom.TabIndex = 47
        '
        'Label
        '
        Me.Label.BackColor = System.Drawing.Color.White
        Me.Label.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label.Lines = New String(-1) {}
        Me.Label.Location = New System.Drawing.Point(81, 62)
        Me.Label.Multiline = True
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(280, 41)
        Me.Label.TabIndex = 48
        '
        'F
        '
        Me.F.BackColor = System.Drawing.Color.White
        Me.F.ForeColor = System.Drawing.SystemColors.WindowText
        Me.F.Lines = New String(-1) {}
        Me.F.Location = New System.Drawing.Point(81, 108)
        Me.F.Name = "F"
        Me.F.Size = New System.Drawing.Size(152, 24)
        Me.F.TabIndex = 49
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(147, 172)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 52
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'L
        '
        Me.L.Location = New System.Drawing.Point(81, 137)
        Me.L.Maximum = New Decimal(New Integer() {8092, 0, 0, 0})
        Me.L.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.L.Name = "L"
        Me.L.Size = New System.Drawing.Size(67, 20)
        Me.L.TabIndex = 300
        Me.L.Value = New Decimal(New Integer() {64, 0, 0, 0})
        '
        'VType
        '
        Me.VType.Items.AddRange(New Object() {"Numeric"})
        Me.VType.Location = New System.Drawing.Point(81, 36)
        Me.VType.Name = "VType"
        Me.VType.Size = New System.Drawing.Size(93, 22)
        Me.VType.TabIndex = 301
        Me.VType.Text = "Numeric"
        '
        'ProprietesVariable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 202)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "ProprietesVariable"
        Me.Text = "Propriétés"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
