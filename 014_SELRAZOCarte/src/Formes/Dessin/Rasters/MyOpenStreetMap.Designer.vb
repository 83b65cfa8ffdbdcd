Namespace Formes.Dessin.Rasters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyOpenStreetMap
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.'
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                Call components.Dispose()
            End If
        End If
        Call MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer.'
    Private components As System.ComponentModel.IContainer

    Friend WithEvents IsOpenStreet As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Pwd As System.Windows.Forms.TextBox
    Friend WithEvents User As System.Windows.Forms.TextBox
    Friend WithEvents Adresse As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelCode As System.Windows.Forms.Label
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents LabelKey As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyOpenStreetMap))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IsOpenStreet = New System.Windows.Forms.CheckBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Pwd = New System.Windows.Forms.TextBox()
        Me.User = New System.Windows.Forms.TextBox()
        Me.Adresse = New System.Windows.Forms.TextBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ApiCode = New System.Windows.Forms.TextBox()
        Me.LabelCode = New System.Windows.Forms.Label()
        Me.ApiKey = New System.Windows.Forms.TextBox()
        Me.LabelKey = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ApiCode)
        Me.PanelControls.Controls.Add(Me.LabelCode)
        Me.PanelControls.Controls.Add(Me.ApiKey)
        Me.PanelControls.Controls.Add(Me.LabelKey)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsOpenStreet)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(466, 183)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(371, 194)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 226
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(111, 25)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(56, 20)
        Me.Opac.TabIndex = 258
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(44, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 257
        Me.Label1.Text = "Opacité"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsOpenStreet
        '
        Me.IsOpenStreet.BackColor = System.Drawing.Color.Transparent
        Me.IsOpenStreet.Location = New System.Drawing.Point(12, 3)
        Me.IsOpenStreet.Name = "IsOpenStreet"
        Me.IsOpenStreet.Size = New System.Drawing.Size(139, 16)
        Me.IsOpenStreet.TabIndex = 259
        Me.IsOpenStreet.Text = "Activer OpenStreetMap"
        Me.IsOpenStreet.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "LoupePlus"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(12, 51)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(155, 49)
        Me.Button1.TabIndex = 260
        Me.Button1.Text = "Calculer les bornes du zoom"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Pwd)
        Me.GroupBox1.Controls.Add(Me.User)
        Me.GroupBox1.Controls.Add(Me.Adresse)
        Me.GroupBox1.Location = New System.Drawing.Point(182, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(277, 182)
        Me.GroupBox1.TabIndex = 261
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Proxy pour la connexion internet (facultatif)"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "DatabaseConnect"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(9, 140)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(262, 36)
        Me.Button2.TabIndex = 262
        Me.Button2.Text = "Tester la connexion internet"
        Me.Button2.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 14)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Mot de passe"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 14)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Utilisateur"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 14)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Adresse"
        '
        'Pwd
        '
        Me.Pwd.Location = New System.Drawing.Point(9, 114)
        Me.Pwd.Name = "Pwd"
        Me.Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Pwd.Size = New System.Drawing.Size(132, 20)
        Me.Pwd.TabIndex = 9
        Me.Pwd.UseSystemPasswordChar = True
        '
        'User
        '
        Me.User.Location = New System.Drawing.Point(9, 71)
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(132, 20)
        Me.User.TabIndex = 8
        '
        'Adresse
        '
        Me.Adresse.Location = New System.Drawing.Point(9, 32)
        Me.Adresse.Name = "Adresse"
        Me.Adresse.Size = New System.Drawing.Size(262, 20)
        Me.Adresse.TabIndex = 7
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "PrimaryKey"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(209, 194)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(156, 24)
        Me.Button3.TabIndex = 263
        Me.Button3.Text = "Réinitialiser les verrous"
        Me.Button3.Texte = Nothing
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(47, 133)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(120, 20)
        Me.ApiCode.TabIndex = 267
        '
        'LabelCode
        '
        Me.LabelCode.Location = New System.Drawing.Point(3, 133)
        Me.LabelCode.Name = "LabelCode"
        Me.LabelCode.Size = New System.Drawing.Size(38, 16)
        Me.LabelCode.TabIndex = 266
        Me.LabelCode.Text = "Code"
        Me.LabelCode.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(47, 107)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(120, 20)
        Me.ApiKey.TabIndex = 265
        '
        'LabelKey
        '
        Me.LabelKey.Location = New System.Drawing.Point(13, 107)
        Me.LabelKey.Name = "LabelKey"
        Me.LabelKey.Size = New System.Drawing.Size(28, 16)
        Me.LabelKey.TabIndex = 264
        Me.LabelKey.Text = "Clé"
        Me.LabelKey.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyOpenStreetMap
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 233)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyOpenStreetMap"
        Me.Text = "OpenStreetMap"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
