Namespace Formes.Assistants
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistMIFTOMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée en utilisant le Concepteur Windows Form.  
    'Ne la modifiez pas en utilisant l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistMIFTOMSH))
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.FDest = New Selrazo.Windows.Forms.TextBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.FSource = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.RDest = New Selrazo.Windows.Forms.TextBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.RSource = New Selrazo.Windows.Forms.TextBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(424, 344)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 24)
        Me.Button5.TabIndex = 38
        Me.Button5.Text = "Fermer"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(312, 344)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 37
        Me.Button6.Text = "Lancer"
        '
        'Genere
        '
        Me.Genere.BackColor = System.Drawing.Color.Transparent
        Me.Genere.Checked = True
        Me.Genere.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Genere.Location = New System.Drawing.Point(8, 344)
        Me.Genere.Name = "Genere"
        Me.Genere.Size = New System.Drawing.Size(128, 24)
        Me.Genere.TabIndex = 36
        Me.Genere.Text = "Générer la syntaxe"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.FDest)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.FSource)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 152)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Migrer un fichier Mapinfo Interchange format (.mif/.mid)"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(480, 24)
        Me.Label5.TabIndex = 132
        Me.Label5.Text = "Deux autres fichiers sont créés en association au fichier .msh, ils portent la mê" & _
            "me racine avec les extensions .msx et .selrazo. Le fichier .selrazo contient les informa" & _
            "tions relatives à chaque forme."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FDest
        '
        Me.FDest.BackColor = System.Drawing.Color.White
        Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FDest.Lines = New String(-1) {}
        Me.FDest.Location = New System.Drawing.Point(16, 88)
        Me.FDest.Name = "FDest"
        Me.FDest.Size = New System.Drawing.Size(384, 24)
        Me.FDest.TabIndex = 130
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(408, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 129
        Me.Button1.Text = "Parcourir"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 16)
        Me.Label1.TabIndex = 128
        Me.Label1.Text = "Fichier Cynorel Shape .msh de destination "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FSource
        '
        Me.FSource.BackColor = System.Drawing.Color.White
        Me.FSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FSource.Lines = New String(-1) {}
        Me.FSource.Location = New System.Drawing.Point(16, 40)
        Me.FSource.Name = "FSource"
        Me.FSource.Size = New System.Drawing.Size(384, 24)
        Me.FSource.TabIndex = 127
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(408, 40)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 126
        Me.Button4.Text = "Parcourir"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(272, 16)
        Me.Label6.TabIndex = 125
        Me.Label6.Text = "Fichier Mapinfo Interchange Fromat .mif à migrer"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.RDest)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.RSource)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(512, 168)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Migrer un répertoire entier"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(480, 40)
        Me.Label4.TabIndex = 131
        Me.Label4.Text = "Le répertoire source doit être renseigné. Si le répertoire de destination n'est p" & _
            "as spécifié, alors le répertoire source est aussi le répertoire de destination. " & _
            "Les noms de fichiers Cynorel sont les mêmes que ceux de de Mapinfo, seules les " & _
            "extensions changent."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RDest
        '
        Me.RDest.BackColor = System.Drawing.Color.White
        Me.RDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RDest.Lines = New String(-1) {}
        Me.RDest.Location = New System.Drawing.Point(16, 88)
        Me.RDest.Name = "RDest"
        Me.RDest.Size = New System.Drawing.Size(384, 24)
        Me.RDest.TabIndex = 130
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(408, 88)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 129
        Me.Button2.Text = "Parcourir"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 16)
        Me.Label2.TabIndex = 128
        Me.Label2.Text = "Répertoire de destination des formes Cynorel (.msh, .selrazo, .msx)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RSource
        '
        Me.RSource.BackColor = System.Drawing.Color.White
        Me.RSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RSource.Lines = New String(-1) {}
        Me.RSource.Location = New System.Drawing.Point(16, 40)
        Me.RSource.Name = "RSource"
        Me.RSource.Size = New System.Drawing.Size(384, 24)
        Me.RSource.TabIndex = 127
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(408, 40)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 126
        Me.Button3.Text = "Parcourir"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(304, 16)
        Me.Label3.TabIndex = 125
        Me.Label3.Text = "Répertoire source où se trouvent les fichiers Mapinfo (.mif)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AssistMIFTOMSH
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 376)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Genere)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "AssistMIFTOMSH"
        Me.Text = "Assistant d'importation vers des formes Cynorel"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Genere As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents FSource As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents RDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents RSource As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
End Namespace
