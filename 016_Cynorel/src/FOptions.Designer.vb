<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FOptions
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

    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents AutoFile As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Pilote As System.Windows.Forms.ComboBox
    Friend WithEvents PWD As Selrazo.Windows.Forms.TextBox
    Friend WithEvents User As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Base As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ConfigFile As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Serveur As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ConnStr As Selrazo.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FOptions))
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AutoFile = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ConnStr = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Serveur = New Selrazo.Windows.Forms.TextBox
        Me.Pilote = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.PWD = New Selrazo.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.User = New Selrazo.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Base = New Selrazo.Windows.Forms.TextBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ConfigFile = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.ConfigFile)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.AutoFile)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(546, 294)
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(440, 312)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 37
        Me.Button3.Text = "Annuler"
        Me.Button3.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(328, 312)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 36
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(448, 32)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 40
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'AutoFile
        '
        Me.AutoFile.BackColor = System.Drawing.Color.White
        Me.AutoFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AutoFile.Lines = New String(-1) {}
        Me.AutoFile.Location = New System.Drawing.Point(16, 32)
        Me.AutoFile.Name = "AutoFile"
        Me.AutoFile.Size = New System.Drawing.Size(424, 20)
        Me.AutoFile.TabIndex = 39
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Fichier Auto Executable"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ConnStr)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Serveur)
        Me.GroupBox1.Controls.Add(Me.Pilote)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.PWD)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.User)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Base)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 184)
        Me.GroupBox1.TabIndex = 120
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Paramètres SQL par défaut"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(272, 16)
        Me.Label4.TabIndex = 131
        Me.Label4.Text = "ou bien Chaîne de connexion complète"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ConnStr
        '
        Me.ConnStr.AllowDrop = True
        Me.ConnStr.BackColor = System.Drawing.Color.White
        Me.ConnStr.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnStr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ConnStr.Lines = New String(-1) {}
        Me.ConnStr.Location = New System.Drawing.Point(16, 144)
        Me.ConnStr.Name = "ConnStr"
        Me.ConnStr.Size = New System.Drawing.Size(352, 23)
        Me.ConnStr.TabIndex = 130
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(256, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 24)
        Me.Label3.TabIndex = 129
        Me.Label3.Text = "Serveur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Serveur
        '
        Me.Serveur.AllowDrop = True
        Me.Serveur.BackColor = System.Drawing.Color.White
        Me.Serveur.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serveur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Serveur.Lines = New String(-1) {}
        Me.Serveur.Location = New System.Drawing.Point(256, 56)
        Me.Serveur.Name = "Serveur"
        Me.Serveur.Size = New System.Drawing.Size(112, 23)
        Me.Serveur.TabIndex = 128
        '
        'Pilote
        '
        Me.Pilote.Items.AddRange(New Object() {"ORACLE", "ACCESS", "EXCEL", "SAS"})
        Me.Pilote.Location = New System.Drawing.Point(8, 56)
        Me.Pilote.Name = "Pilote"
        Me.Pilote.Size = New System.Drawing.Size(112, 22)
        Me.Pilote.TabIndex = 127
        Me.Pilote.Text = "ORACLE"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 24)
        Me.Label5.TabIndex = 126
        Me.Label5.Text = "Pilote"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(256, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 125
        Me.Label7.Text = "Mot de passe"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PWD
        '
        Me.PWD.AllowDrop = True
        Me.PWD.BackColor = System.Drawing.Color.White
        Me.PWD.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PWD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PWD.Lines = New String(-1) {}
        Me.PWD.Location = New System.Drawing.Point(256, 96)
        Me.PWD.Name = "PWD"
        Me.PWD.Size = New System.Drawing.Size(112, 23)
        Me.PWD.TabIndex = 124
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(136, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 16)
        Me.Label8.TabIndex = 123
        Me.Label8.Text = "Nom d'utilisateur"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'User
        '
        Me.User.AllowDrop = True
        Me.User.BackColor = System.Drawing.Color.White
        Me.User.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.User.ForeColor = System.Drawing.SystemColors.WindowText
        Me.User.Lines = New String(-1) {}
        Me.User.Location = New System.Drawing.Point(136, 96)
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(112, 23)
        Me.User.TabIndex = 122
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(136, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 24)
        Me.Label9.TabIndex = 121
        Me.Label9.Text = "Base"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Base
        '
        Me.Base.AllowDrop = True
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = New System.Drawing.Point(136, 56)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(112, 23)
        Me.Base.TabIndex = 120
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(448, 72)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 123
        Me.Button1.Text = "Parcourir"
        Me.Button1.Texte = Nothing
        '
        'ConfigFile
        '
        Me.ConfigFile.BackColor = System.Drawing.Color.White
        Me.ConfigFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ConfigFile.Lines = New String(-1) {}
        Me.ConfigFile.Location = New System.Drawing.Point(16, 72)
        Me.ConfigFile.Name = "ConfigFile"
        Me.ConfigFile.Size = New System.Drawing.Size(424, 20)
        Me.ConfigFile.TabIndex = 122
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "Fichier de configuration"
        '
        'FOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 344)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = True
        Me.Name = "FOptions"
        Me.Text = "Options Générales"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
