<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Rechercher
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Valeur As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents MotEntier As System.Windows.Forms.CheckBox
    Friend WithEvents Multi As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Bas As System.Windows.Forms.RadioButton
    Friend WithEvents Haut As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Syntaxe As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Variables As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rechercher))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Valeur = New Selrazo.Windows.Forms.TextBox()
        Me.Variables = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CaseSensitive = New System.Windows.Forms.CheckBox()
        Me.MotEntier = New System.Windows.Forms.CheckBox()
        Me.Multi = New System.Windows.Forms.CheckBox()
        Me.Syntaxe = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Bas = New System.Windows.Forms.RadioButton()
        Me.Haut = New System.Windows.Forms.RadioButton()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Multi)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(405, 150)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "Jumelles"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Lunettes"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(209, 122)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 54
        Me.Button1.Text = "Rechercher"
        Me.Button1.Texte = Nothing
        '
        'Valeur
        '
        Me.Valeur.BackColor = System.Drawing.Color.White
        Me.Valeur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Valeur.Lines = New String(-1) {}
        Me.Valeur.Location = New System.Drawing.Point(189, 33)
        Me.Valeur.Name = "Valeur"
        Me.Valeur.Size = New System.Drawing.Size(201, 24)
        Me.Valeur.TabIndex = 53
        '
        'Variables
        '
        Me.Variables.Location = New System.Drawing.Point(8, 33)
        Me.Variables.Name = "Variables"
        Me.Variables.Size = New System.Drawing.Size(175, 22)
        Me.Variables.TabIndex = 55
        Me.Variables.Text = "ComboBox1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Variables"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(189, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Valeur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CaseSensitive
        '
        Me.CaseSensitive.BackColor = System.Drawing.Color.Transparent
        Me.CaseSensitive.Location = New System.Drawing.Point(8, 65)
        Me.CaseSensitive.Name = "CaseSensitive"
        Me.CaseSensitive.Size = New System.Drawing.Size(125, 16)
        Me.CaseSensitive.TabIndex = 58
        Me.CaseSensitive.Text = "Respecter la casse"
        Me.CaseSensitive.UseVisualStyleBackColor = False
        '
        'MotEntier
        '
        Me.MotEntier.BackColor = System.Drawing.Color.Transparent
        Me.MotEntier.Location = New System.Drawing.Point(8, 87)
        Me.MotEntier.Name = "MotEntier"
        Me.MotEntier.Size = New System.Drawing.Size(81, 16)
        Me.MotEntier.TabIndex = 59
        Me.MotEntier.Text = "Mot entier"
        Me.MotEntier.UseVisualStyleBackColor = False
        '
        'Multi
        '
        Me.Multi.BackColor = System.Drawing.Color.Transparent
        Me.Multi.Location = New System.Drawing.Point(3, 122)
        Me.Multi.Name = "Multi"
        Me.Multi.Size = New System.Drawing.Size(176, 16)
        Me.Multi.TabIndex = 60
        Me.Multi.Text = "Recherche multi-critères"
        Me.Multi.UseVisualStyleBackColor = False
        '
        'Syntaxe
        '
        Me.Syntaxe.BackColor = System.Drawing.Color.White
        Me.Syntaxe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Syntaxe.Lines = New String(-1) {}
        Me.Syntaxe.Location = New System.Drawing.Point(6, 37)
        Me.Syntaxe.Multiline = True
        Me.Syntaxe.Name = "Syntaxe"
        Me.Syntaxe.Size = New System.Drawing.Size(384, 70)
        Me.Syntaxe.TabIndex = 61
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(6, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Syntaxe"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Bas
        '
        Me.Bas.BackColor = System.Drawing.Color.Transparent
        Me.Bas.Checked = True
        Me.Bas.Location = New System.Drawing.Point(189, 86)
        Me.Bas.Name = "Bas"
        Me.Bas.Size = New System.Drawing.Size(87, 16)
        Me.Bas.TabIndex = 63
        Me.Bas.TabStop = True
        Me.Bas.Text = "Vers le bas"
        Me.Bas.UseVisualStyleBackColor = False
        '
        'Haut
        '
        Me.Haut.BackColor = System.Drawing.Color.Transparent
        Me.Haut.Location = New System.Drawing.Point(189, 65)
        Me.Haut.Name = "Haut"
        Me.Haut.Size = New System.Drawing.Size(90, 16)
        Me.Haut.TabIndex = 64
        Me.Haut.Text = "Vers le haut"
        Me.Haut.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(319, 122)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 65
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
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
        Me.Button3.Location = New System.Drawing.Point(285, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(105, 20)
        Me.Button3.TabIndex = 66
        Me.Button3.Text = "..."
        Me.Button3.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Valeur)
        Me.GroupBox1.Controls.Add(Me.Variables)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Haut)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Bas)
        Me.GroupBox1.Controls.Add(Me.CaseSensitive)
        Me.GroupBox1.Controls.Add(Me.MotEntier)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 113)
        Me.GroupBox1.TabIndex = 67
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Recherche sur un critère"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Syntaxe)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 152)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(396, 113)
        Me.GroupBox2.TabIndex = 68
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Recherche multi-critères"
        Me.GroupBox2.Visible = False
        '
        'Rechercher
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(405, 150)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "Rechercher"
        Me.Text = "Rechercher"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
