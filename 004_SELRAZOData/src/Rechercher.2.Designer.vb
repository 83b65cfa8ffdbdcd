Partial Class Rechercher
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Rechercher))
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Valeur = New SELRAZO.Windows.Forms.TextBox()
        Me.Variables = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CaseSensitive = New System.Windows.Forms.CheckBox()
        Me.MotEntier = New System.Windows.Forms.CheckBox()
        Me.Multi = New System.Windows.Forms.CheckBox()
        Me.Syntaxe = New SELRAZO.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Bas = New System.Windows.Forms.RadioButton()
        Me.Haut = New System.Windows.Forms.RadioButton()
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(224, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 54
        Me.Button1.Text = "Rechercher"
        '
        'Valeur
        '
        Me.Valeur.BackColor = System.Drawing.Color.White
        Me.Valeur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Valeur.Lines = New String(-1) {}
        Me.Valeur.Location = New System.Drawing.Point(152, 32)
        Me.Valeur.Name = "Valeur"
        Me.Valeur.Size = New System.Drawing.Size(152, 24)
        Me.Valeur.TabIndex = 53
        '
        'Variables
        '
        Me.Variables.Location = New System.Drawing.Point(16, 32)
        Me.Variables.Name = "Variables"
        Me.Variables.Size = New System.Drawing.Size(121, 22)
        Me.Variables.TabIndex = 55
        Me.Variables.Text = "ComboBox1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Variables"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(152, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Valeur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CaseSensitive
        '
        Me.CaseSensitive.BackColor = System.Drawing.Color.Transparent
        Me.CaseSensitive.Location = New System.Drawing.Point(16, 64)
        Me.CaseSensitive.Name = "CaseSensitive"
        Me.CaseSensitive.Size = New System.Drawing.Size(136, 16)
        Me.CaseSensitive.TabIndex = 58
        Me.CaseSensitive.Text = "Respecter la casse"
        '
        'MotEntier
        '
        Me.MotEntier.BackColor = System.Drawing.Color.Transparent
        Me.MotEntier.Location = New System.Drawing.Point(16, 88)
        Me.MotEntier.Name = "MotEntier"
        Me.MotEntier.Size = New System.Drawing.Size(136, 16)
        Me.MotEntier.TabIndex = 59
        Me.MotEntier.Text = "Mot entier"
        '
        'Multi
        '
        Me.Multi.BackColor = System.Drawing.Color.Transparent
        Me.Multi.Location = New System.Drawing.Point(16, 208)
        Me.Multi.Name = "Multi"
        Me.Multi.Size = New System.Drawing.Size(176, 16)
        Me.Multi.TabIndex = 60
        Me.Multi.Text = "Recherche multi-critères"
        '
        'Syntaxe
        '
        Me.Syntaxe.BackColor = System.Drawing.Color.White
        Me.Syntaxe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Syntaxe.Lines = New String(-1) {}
        Me.Syntaxe.Location = New System.Drawing.Point(16, 144)
        Me.Syntaxe.Multiline = True
        Me.Syntaxe.Name = "Syntaxe"
        Me.Syntaxe.Size = New System.Drawing.Size(248, 56)
        Me.Syntaxe.TabIndex = 61
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 128)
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
        Me.Bas.Location = New System.Drawing.Point(200, 88)
        Me.Bas.Name = "Bas"
        Me.Bas.Size = New System.Drawing.Size(104, 16)
        Me.Bas.TabIndex = 63
        Me.Bas.TabStop = True
        Me.Bas.Text = "Vers le bas"
        '
        'Haut
        '
        Me.Haut.BackColor = System.Drawing.Color.Transparent
        Me.Haut.Location = New System.Drawing.Point(200, 64)
        Me.Haut.Name = "Haut"
        Me.Haut.Size = New System.Drawing.Size(104, 16)
        Me.Haut.TabIndex = 64
        Me.Haut.Text = "Vers le haut"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(224, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 65
        Me.Button2.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(272, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 24)
        Me.Button3.TabIndex = 66
        Me.Button3.Text = "..."
        '
        'Rechercher
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 242)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Haut)
        Me.PanelControls.Controls.Add(Me.Bas)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Syntaxe)
        Me.PanelControls.Controls.Add(Me.Multi)
        Me.PanelControls.Controls.Add(Me.MotEntier)
        Me.PanelControls.Controls.Add(Me.CaseSensitive)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Variables)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Valeur)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Rechercher"
        Me.Text = "Rechercher"
        Me.ResumeLayout(False)

    End Sub

End Class
