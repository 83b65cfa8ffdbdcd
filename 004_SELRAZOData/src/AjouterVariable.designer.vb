<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AjouterVariable
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents F As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label As Selrazo.Windows.Forms.TextBox
    Public WithEvents Nom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents L As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Defaut As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Synt As Selrazo.Windows.Forms.TextBox
    Friend WithEvents VType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AjouterVariable))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.F = New Selrazo.Windows.Forms.TextBox
        Me.Label = New Selrazo.Windows.Forms.TextBox
        Me.Nom = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.L = New Selrazo.Windows.Forms.TextBox
        Me.Defaut = New Selrazo.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Synt = New Selrazo.Windows.Forms.TextBox
        Me.VType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.VType)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Defaut)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.L)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.F)
        Me.PanelControls.Controls.Add(Me.Label)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(386, 349)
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
        Me.Button1.Location = New System.Drawing.Point(160, 320)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 64
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'F
        '
        Me.F.BackColor = System.Drawing.Color.White
        Me.F.ForeColor = System.Drawing.SystemColors.WindowText
        Me.F.Lines = New String(-1) {}
        Me.F.Location = New System.Drawing.Point(248, 136)
        Me.F.Name = "F"
        Me.F.Size = New System.Drawing.Size(128, 24)
        Me.F.TabIndex = 61
        '
        'Label
        '
        Me.Label.BackColor = System.Drawing.Color.White
        Me.Label.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label.Lines = New String(-1) {}
        Me.Label.Location = New System.Drawing.Point(104, 40)
        Me.Label.Multiline = True
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(272, 48)
        Me.Label.TabIndex = 60
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(104, 8)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(152, 24)
        Me.Nom.TabIndex = 59
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 24)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Longueur :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(176, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 24)
        Me.Label3.TabIndex = 56
        Me.Label3.Text = "Format (facultatif) :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 48)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Label (facultatif):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 24)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "Nom :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.Fermer.Location = New System.Drawing.Point(280, 320)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 53
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'L
        '
        Me.L.BackColor = System.Drawing.Color.White
        Me.L.ForeColor = System.Drawing.SystemColors.WindowText
        Me.L.Lines = New String(-1) {}
        Me.L.Location = New System.Drawing.Point(104, 136)
        Me.L.Name = "L"
        Me.L.Size = New System.Drawing.Size(64, 24)
        Me.L.TabIndex = 65
        '
        'Defaut
        '
        Me.Defaut.BackColor = System.Drawing.Color.White
        Me.Defaut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Defaut.Lines = New String(-1) {}
        Me.Defaut.Location = New System.Drawing.Point(104, 176)
        Me.Defaut.Multiline = True
        Me.Defaut.Name = "Defaut"
        Me.Defaut.Size = New System.Drawing.Size(272, 48)
        Me.Defaut.TabIndex = 71
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 176)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 48)
        Me.Label6.TabIndex = 70
        Me.Label6.Text = "Valeur par défaut (facultatif) :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Synt)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 72)
        Me.GroupBox1.TabIndex = 72
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Syntaxe (facultatif)"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Mat"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(256, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 48)
        Me.Button3.TabIndex = 75
        Me.Button3.Text = "Assistant ..."
        Me.Button3.Texte = Nothing
        '
        'Synt
        '
        Me.Synt.BackColor = System.Drawing.Color.White
        Me.Synt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Synt.Lines = New String(-1) {}
        Me.Synt.Location = New System.Drawing.Point(8, 16)
        Me.Synt.Multiline = True
        Me.Synt.Name = "Synt"
        Me.Synt.Size = New System.Drawing.Size(240, 48)
        Me.Synt.TabIndex = 74
        '
        'VType
        '
        Me.VType.Items.AddRange(New Object() {"Numeric"})
        Me.VType.Location = New System.Drawing.Point(104, 104)
        Me.VType.Name = "VType"
        Me.VType.Size = New System.Drawing.Size(93, 22)
        Me.VType.TabIndex = 193
        Me.VType.Text = "Numeric"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 24)
        Me.Label5.TabIndex = 194
        Me.Label5.Text = "Type :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AjouterVariable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 349)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "AjouterVariable"
        Me.Text = "Ajouter une variable"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
