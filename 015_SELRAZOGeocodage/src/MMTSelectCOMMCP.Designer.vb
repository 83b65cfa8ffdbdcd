Partial Class MMTSelectCOMMCP
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTSelectCOMMCP))
        Me.Titre = New System.Windows.Forms.Label
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TCommune = New Selrazo.Windows.Forms.TextBox
        Me.TCP = New Selrazo.Windows.Forms.TextBox
        Me.AddCommune = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddCodePostal = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.IsADRESSE = New System.Windows.Forms.RadioButton
        Me.IsCOMMDEPT = New System.Windows.Forms.RadioButton
        Me.IsCOMM = New System.Windows.Forms.RadioButton
        Me.IsCODECOMM = New System.Windows.Forms.RadioButton
        Me.IsCOMMCP = New System.Windows.Forms.RadioButton
        Me.AddAdresse = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TAdresse = New Selrazo.Windows.Forms.TextBox
        Me.AddPays = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TPays = New Selrazo.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Titre
        '
        Me.Titre.Dock = System.Windows.Forms.DockStyle.Top
        Me.Titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titre.Location = New System.Drawing.Point(0, 0)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(512, 32)
        Me.Titre.TabIndex = 172
        Me.Titre.Text = "Sélectionner les variables Commune et Code Postal"
        Me.Titre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(16, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 280)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 169
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        Me.IL1.Images.SetKeyName(0, "")
        Me.IL1.Images.SetKeyName(1, "")
        Me.IL1.Images.SetKeyName(2, "")
        '
        'TCommune
        '
        Me.TCommune.BackColor = System.Drawing.Color.White
        Me.TCommune.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TCommune.Lines = New String(-1) {}
        Me.TCommune.Location = New System.Drawing.Point(376, 48)
        Me.TCommune.Name = "TCommune"
        Me.TCommune.Size = New System.Drawing.Size(120, 24)
        Me.TCommune.TabIndex = 179
        '
        'TCP
        '
        Me.TCP.BackColor = System.Drawing.Color.White
        Me.TCP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TCP.Lines = New String(-1) {}
        Me.TCP.Location = New System.Drawing.Point(376, 80)
        Me.TCP.Name = "TCP"
        Me.TCP.Size = New System.Drawing.Size(120, 24)
        Me.TCP.TabIndex = 180
        '
        'AddCommune
        '
        Me.AddCommune.Back = Nothing
        Me.AddCommune.Bord = Nothing
        Me.AddCommune.IsBack = False
        Me.AddCommune.IsBord = False
        Me.AddCommune.IsTexte = False
        Me.AddCommune.Location = New System.Drawing.Point(248, 48)
        Me.AddCommune.Name = "AddCommune"
        Me.AddCommune.Size = New System.Drawing.Size(120, 24)
        Me.AddCommune.TabIndex = 181
        Me.AddCommune.Text = "Commune >"
        Me.AddCommune.Texte = Nothing
        '
        'AddCodePostal
        '
        Me.AddCodePostal.Back = Nothing
        Me.AddCodePostal.Bord = Nothing
        Me.AddCodePostal.IsBack = False
        Me.AddCodePostal.IsBord = False
        Me.AddCodePostal.IsTexte = False
        Me.AddCodePostal.Location = New System.Drawing.Point(248, 80)
        Me.AddCodePostal.Name = "AddCodePostal"
        Me.AddCodePostal.Size = New System.Drawing.Size(120, 24)
        Me.AddCodePostal.TabIndex = 182
        Me.AddCodePostal.Text = "Code Postal >"
        Me.AddCodePostal.Texte = Nothing
        '
        'Info
        '
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 336)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(512, 40)
        Me.Info.TabIndex = 184
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.IsADRESSE)
        Me.GroupBox1.Controls.Add(Me.IsCOMMDEPT)
        Me.GroupBox1.Controls.Add(Me.IsCOMM)
        Me.GroupBox1.Controls.Add(Me.IsCODECOMM)
        Me.GroupBox1.Controls.Add(Me.IsCOMMCP)
        Me.GroupBox1.Location = New System.Drawing.Point(264, 183)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 137)
        Me.GroupBox1.TabIndex = 185
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type de recherche"
        '
        'IsADRESSE
        '
        Me.IsADRESSE.Location = New System.Drawing.Point(24, 105)
        Me.IsADRESSE.Name = "IsADRESSE"
        Me.IsADRESSE.Size = New System.Drawing.Size(192, 24)
        Me.IsADRESSE.TabIndex = 4
        Me.IsADRESSE.Text = "Par adresse (Connexion Internet)"
        '
        'IsCOMMDEPT
        '
        Me.IsCOMMDEPT.Location = New System.Drawing.Point(24, 44)
        Me.IsCOMMDEPT.Name = "IsCOMMDEPT"
        Me.IsCOMMDEPT.Size = New System.Drawing.Size(192, 24)
        Me.IsCOMMDEPT.TabIndex = 3
        Me.IsCOMMDEPT.Text = "Par commune et département"
        '
        'IsCOMM
        '
        Me.IsCOMM.Location = New System.Drawing.Point(24, 84)
        Me.IsCOMM.Name = "IsCOMM"
        Me.IsCOMM.Size = New System.Drawing.Size(192, 24)
        Me.IsCOMM.TabIndex = 2
        Me.IsCOMM.Text = "Par commune seule"
        '
        'IsCODECOMM
        '
        Me.IsCODECOMM.Location = New System.Drawing.Point(24, 64)
        Me.IsCODECOMM.Name = "IsCODECOMM"
        Me.IsCODECOMM.Size = New System.Drawing.Size(192, 24)
        Me.IsCODECOMM.TabIndex = 1
        Me.IsCODECOMM.Text = "Par code commune"
        '
        'IsCOMMCP
        '
        Me.IsCOMMCP.Checked = True
        Me.IsCOMMCP.Location = New System.Drawing.Point(24, 24)
        Me.IsCOMMCP.Name = "IsCOMMCP"
        Me.IsCOMMCP.Size = New System.Drawing.Size(192, 24)
        Me.IsCOMMCP.TabIndex = 0
        Me.IsCOMMCP.TabStop = True
        Me.IsCOMMCP.Text = "Par commune et code postal"
        '
        'AddAdresse
        '
        Me.AddAdresse.Back = Nothing
        Me.AddAdresse.Bord = Nothing
        Me.AddAdresse.IsBack = False
        Me.AddAdresse.IsBord = False
        Me.AddAdresse.IsTexte = False
        Me.AddAdresse.Location = New System.Drawing.Point(248, 110)
        Me.AddAdresse.Name = "AddAdresse"
        Me.AddAdresse.Size = New System.Drawing.Size(120, 24)
        Me.AddAdresse.TabIndex = 187
        Me.AddAdresse.Text = "Adresse >"
        Me.AddAdresse.Texte = Nothing
        '
        'TAdresse
        '
        Me.TAdresse.BackColor = System.Drawing.Color.White
        Me.TAdresse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TAdresse.Lines = New String(-1) {}
        Me.TAdresse.Location = New System.Drawing.Point(376, 110)
        Me.TAdresse.Name = "TAdresse"
        Me.TAdresse.Size = New System.Drawing.Size(120, 24)
        Me.TAdresse.TabIndex = 186
        '
        'AddPays
        '
        Me.AddPays.Back = Nothing
        Me.AddPays.Bord = Nothing
        Me.AddPays.IsBack = False
        Me.AddPays.IsBord = False
        Me.AddPays.IsTexte = False
        Me.AddPays.Location = New System.Drawing.Point(248, 140)
        Me.AddPays.Name = "AddPays"
        Me.AddPays.Size = New System.Drawing.Size(120, 24)
        Me.AddPays.TabIndex = 189
        Me.AddPays.Text = "Pays >"
        Me.AddPays.Texte = Nothing
        '
        'TPays
        '
        Me.TPays.BackColor = System.Drawing.Color.White
        Me.TPays.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TPays.Lines = New String(-1) {}
        Me.TPays.Location = New System.Drawing.Point(376, 140)
        Me.TPays.Name = "TPays"
        Me.TPays.Size = New System.Drawing.Size(120, 24)
        Me.TPays.TabIndex = 188
        '
        'MMTSelectCOMMCP
        '
        Me.Controls.Add(Me.AddPays)
        Me.Controls.Add(Me.TPays)
        Me.Controls.Add(Me.AddAdresse)
        Me.Controls.Add(Me.TAdresse)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Titre)
        Me.Controls.Add(Me.AddCodePostal)
        Me.Controls.Add(Me.AddCommune)
        Me.Controls.Add(Me.TCP)
        Me.Controls.Add(Me.TCommune)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSelectCOMMCP"
        Me.Size = New System.Drawing.Size(512, 376)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList

    Friend WithEvents Info As System.Windows.Forms.Label
    Public WithEvents TCommune As Selrazo.Windows.Forms.TextBox
    Public WithEvents TCP As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddCommune As Selrazo.Windows.Forms.Button
    Friend WithEvents AddCodePostal As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents IsCOMMCP As System.Windows.Forms.RadioButton
    Public WithEvents IsCODECOMM As System.Windows.Forms.RadioButton
    Public WithEvents IsCOMM As System.Windows.Forms.RadioButton
    Public WithEvents IsCOMMDEPT As System.Windows.Forms.RadioButton
    Public WithEvents IsADRESSE As System.Windows.Forms.RadioButton
    Friend WithEvents AddAdresse As Selrazo.Windows.Forms.Button
    Public WithEvents TAdresse As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddPays As Selrazo.Windows.Forms.Button
    Public WithEvents TPays As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Titre As System.Windows.Forms.Label
End Class
