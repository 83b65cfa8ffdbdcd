<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTSelectFlux
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Public WithEvents TID As Selrazo.Windows.Forms.TextBox
    Public WithEvents TVAL As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddID As Selrazo.Windows.Forms.Button
    Friend WithEvents AddValeur As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AddIDOri As Selrazo.Windows.Forms.Button
    Friend WithEvents ParentORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GRORI As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GRDest As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ParentDEST As System.Windows.Forms.ComboBox
    Friend WithEvents AddIDDest As Selrazo.Windows.Forms.Button
    Public WithEvents TIDOri As Selrazo.Windows.Forms.TextBox
    Public WithEvents TIDDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents LDest As System.Windows.Forms.Label
    Friend WithEvents Discretisation As System.Windows.Forms.RadioButton
    Friend WithEvents TailleProportionnelle As System.Windows.Forms.RadioButton
    Friend WithEvents Discret_Proportion As System.Windows.Forms.RadioButton

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTSelectFlux))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TID = New Selrazo.Windows.Forms.TextBox()
        Me.TVAL = New Selrazo.Windows.Forms.TextBox()
        Me.AddID = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddValeur = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LORI = New System.Windows.Forms.Label()
        Me.GRORI = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ParentORI = New System.Windows.Forms.ComboBox()
        Me.AddIDOri = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TIDOri = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LDest = New System.Windows.Forms.Label()
        Me.GRDest = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ParentDEST = New System.Windows.Forms.ComboBox()
        Me.AddIDDest = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TIDDest = New Selrazo.Windows.Forms.TextBox()
        Me.Discretisation = New System.Windows.Forms.RadioButton()
        Me.TailleProportionnelle = New System.Windows.Forms.RadioButton()
        Me.Discret_Proportion = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(568, 32)
        Me.Label2.TabIndex = 172
        Me.Label2.Text = "Sélectionner les variables"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(16, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 304)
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
        'TID
        '
        Me.TID.BackColor = System.Drawing.Color.White
        Me.TID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TID.Lines = New String(-1) {}
        Me.TID.Location = New System.Drawing.Point(376, 40)
        Me.TID.Name = "TID"
        Me.TID.Size = New System.Drawing.Size(120, 24)
        Me.TID.TabIndex = 179
        '
        'TVAL
        '
        Me.TVAL.BackColor = System.Drawing.Color.White
        Me.TVAL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TVAL.Lines = New String(-1) {}
        Me.TVAL.Location = New System.Drawing.Point(376, 72)
        Me.TVAL.Name = "TVAL"
        Me.TVAL.Size = New System.Drawing.Size(120, 24)
        Me.TVAL.TabIndex = 180
        '
        'AddID
        '
        Me.AddID.Back = Nothing
        Me.AddID.Bord = Nothing
        Me.AddID.Image = CType(resources.GetObject("AddID.Image"), System.Drawing.Image)
        Me.AddID.ImageString = "Identifiants"
        Me.AddID.IsBack = False
        Me.AddID.IsBord = False
        Me.AddID.IsTexte = False
        Me.AddID.Location = New System.Drawing.Point(240, 40)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(136, 24)
        Me.AddID.TabIndex = 181
        Me.AddID.Text = "Variable ID >"
        Me.AddID.Texte = Nothing
        '
        'AddValeur
        '
        Me.AddValeur.Back = Nothing
        Me.AddValeur.Bord = Nothing
        Me.AddValeur.ImageString = ""
        Me.AddValeur.IsBack = False
        Me.AddValeur.IsBord = False
        Me.AddValeur.IsTexte = False
        Me.AddValeur.Location = New System.Drawing.Point(240, 72)
        Me.AddValeur.Name = "AddValeur"
        Me.AddValeur.Size = New System.Drawing.Size(136, 24)
        Me.AddValeur.TabIndex = 182
        Me.AddValeur.Text = "Variable Valeur >"
        Me.AddValeur.Texte = Nothing
        '
        'Info
        '
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 352)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(568, 40)
        Me.Info.TabIndex = 184
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LORI)
        Me.GroupBox1.Controls.Add(Me.GRORI)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ParentORI)
        Me.GroupBox1.Controls.Add(Me.AddIDOri)
        Me.GroupBox1.Controls.Add(Me.TIDOri)
        Me.GroupBox1.Location = New System.Drawing.Point(248, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 96)
        Me.GroupBox1.TabIndex = 192
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Origine"
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(160, 48)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(160, 64)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(128, 21)
        Me.GRORI.TabIndex = 193
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 192
        Me.Label1.Text = "Type de parent"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(16, 64)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(128, 21)
        Me.ParentORI.TabIndex = 191
        '
        'AddIDOri
        '
        Me.AddIDOri.Back = Nothing
        Me.AddIDOri.Bord = Nothing
        Me.AddIDOri.Image = CType(resources.GetObject("AddIDOri.Image"), System.Drawing.Image)
        Me.AddIDOri.ImageString = "Identifiants"
        Me.AddIDOri.IsBack = False
        Me.AddIDOri.IsBord = False
        Me.AddIDOri.IsTexte = False
        Me.AddIDOri.Location = New System.Drawing.Point(8, 16)
        Me.AddIDOri.Name = "AddIDOri"
        Me.AddIDOri.Size = New System.Drawing.Size(136, 29)
        Me.AddIDOri.TabIndex = 188
        Me.AddIDOri.Text = "Variable ID origine >"
        Me.AddIDOri.Texte = Nothing
        '
        'TIDOri
        '
        Me.TIDOri.BackColor = System.Drawing.Color.White
        Me.TIDOri.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TIDOri.Lines = New String(-1) {}
        Me.TIDOri.Location = New System.Drawing.Point(152, 16)
        Me.TIDOri.Name = "TIDOri"
        Me.TIDOri.Size = New System.Drawing.Size(136, 24)
        Me.TIDOri.TabIndex = 187
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LDest)
        Me.GroupBox2.Controls.Add(Me.GRDest)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ParentDEST)
        Me.GroupBox2.Controls.Add(Me.AddIDDest)
        Me.GroupBox2.Controls.Add(Me.TIDDest)
        Me.GroupBox2.Location = New System.Drawing.Point(248, 248)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(304, 96)
        Me.GroupBox2.TabIndex = 193
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Destination"
        '
        'LDest
        '
        Me.LDest.BackColor = System.Drawing.Color.Transparent
        Me.LDest.Location = New System.Drawing.Point(160, 48)
        Me.LDest.Name = "LDest"
        Me.LDest.Size = New System.Drawing.Size(112, 16)
        Me.LDest.TabIndex = 194
        Me.LDest.Text = "Nom du groupe"
        Me.LDest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRDest
        '
        Me.GRDest.Location = New System.Drawing.Point(160, 64)
        Me.GRDest.Name = "GRDest"
        Me.GRDest.Size = New System.Drawing.Size(128, 21)
        Me.GRDest.TabIndex = 193
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 192
        Me.Label5.Text = "Type de parent"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentDEST
        '
        Me.ParentDEST.Location = New System.Drawing.Point(16, 64)
        Me.ParentDEST.Name = "ParentDEST"
        Me.ParentDEST.Size = New System.Drawing.Size(128, 21)
        Me.ParentDEST.TabIndex = 191
        '
        'AddIDDest
        '
        Me.AddIDDest.Back = Nothing
        Me.AddIDDest.Bord = Nothing
        Me.AddIDDest.Image = CType(resources.GetObject("AddIDDest.Image"), System.Drawing.Image)
        Me.AddIDDest.ImageString = "Identifiants"
        Me.AddIDDest.IsBack = False
        Me.AddIDDest.IsBord = False
        Me.AddIDDest.IsTexte = False
        Me.AddIDDest.Location = New System.Drawing.Point(8, 16)
        Me.AddIDDest.Name = "AddIDDest"
        Me.AddIDDest.Size = New System.Drawing.Size(136, 29)
        Me.AddIDDest.TabIndex = 188
        Me.AddIDDest.Text = "Variable ID destination >"
        Me.AddIDDest.Texte = Nothing
        '
        'TIDDest
        '
        Me.TIDDest.BackColor = System.Drawing.Color.White
        Me.TIDDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TIDDest.Lines = New String(-1) {}
        Me.TIDDest.Location = New System.Drawing.Point(152, 16)
        Me.TIDDest.Name = "TIDDest"
        Me.TIDDest.Size = New System.Drawing.Size(136, 24)
        Me.TIDDest.TabIndex = 187
        '
        'Discretisation
        '
        Me.Discretisation.Checked = True
        Me.Discretisation.Location = New System.Drawing.Point(240, 104)
        Me.Discretisation.Name = "Discretisation"
        Me.Discretisation.Size = New System.Drawing.Size(96, 32)
        Me.Discretisation.TabIndex = 194
        Me.Discretisation.TabStop = True
        Me.Discretisation.Text = "Discrétisation"
        '
        'TailleProportionnelle
        '
        Me.TailleProportionnelle.Location = New System.Drawing.Point(328, 104)
        Me.TailleProportionnelle.Name = "TailleProportionnelle"
        Me.TailleProportionnelle.Size = New System.Drawing.Size(104, 32)
        Me.TailleProportionnelle.TabIndex = 195
        Me.TailleProportionnelle.Text = "Taille proportionnelle"
        '
        'Discret_Proportion
        '
        Me.Discret_Proportion.Location = New System.Drawing.Point(432, 104)
        Me.Discret_Proportion.Name = "Discret_Proportion"
        Me.Discret_Proportion.Size = New System.Drawing.Size(104, 32)
        Me.Discret_Proportion.TabIndex = 196
        Me.Discret_Proportion.Text = "Discrétisation proportionnelle"
        '
        'MMTSelectFlux
        '
        Me.Controls.Add(Me.Discret_Proportion)
        Me.Controls.Add(Me.TailleProportionnelle)
        Me.Controls.Add(Me.Discretisation)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.AddValeur)
        Me.Controls.Add(Me.AddID)
        Me.Controls.Add(Me.TVAL)
        Me.Controls.Add(Me.TID)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSelectFlux"
        Me.Size = New System.Drawing.Size(568, 392)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
