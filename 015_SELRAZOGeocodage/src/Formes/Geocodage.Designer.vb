Namespace Formes

Partial Class Geocodage
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region " Code généré par le Concepteur Windows Form "

    Protected Overloads Overrides Sub Dispose([Disposing] As Boolean)
        If [Disposing] Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose([Disposing])
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ADRESSE As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PAYS As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents API As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PCT As System.Windows.Forms.Label
    Friend WithEvents NbKO As System.Windows.Forms.Label
    Friend WithEvents NbOK As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Etape As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents FicIN As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents PBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCT_TRAITE As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents COMMUNE As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CP As System.Windows.Forms.Label
    Friend WithEvents CODE_COMMUNE As System.Windows.Forms.Label
    Friend WithEvents POK As System.Windows.Forms.PictureBox
    Friend WithEvents PKO As System.Windows.Forms.PictureBox
    Friend WithEvents GenereSyntaxe As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Dept As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LPays As System.Windows.Forms.ComboBox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Geocodage))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PKO = New System.Windows.Forms.PictureBox
        Me.POK = New System.Windows.Forms.PictureBox
        Me.PCT_TRAITE = New System.Windows.Forms.Label
        Me.PBox = New System.Windows.Forms.PictureBox
        Me.Etape = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PCT = New System.Windows.Forms.Label
        Me.NbKO = New System.Windows.Forms.Label
        Me.NbOK = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.PAYS = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.ADRESSE = New System.Windows.Forms.Label
        Me.LPays = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Dept = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.CODE_COMMUNE = New System.Windows.Forms.Label
        Me.CP = New System.Windows.Forms.Label
        Me.COMMUNE = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FicIN = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GenereSyntaxe = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ApiCode = New System.Windows.Forms.TextBox
        Me.ApiKey = New System.Windows.Forms.TextBox
        Me.API = New System.Windows.Forms.ComboBox
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PKO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.POK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.PanelControls.Controls.Add(Me.GenereSyntaxe)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Size = New System.Drawing.Size(522, 511)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(444, 529)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 32)
        Me.Button4.TabIndex = 82
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Appliquer
        '
        Me.Appliquer.Back = Nothing
        Me.Appliquer.Bord = Nothing
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.IsBack = False
        Me.Appliquer.IsBord = False
        Me.Appliquer.IsTexte = False
        Me.Appliquer.Location = New System.Drawing.Point(324, 529)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(112, 32)
        Me.Appliquer.TabIndex = 96
        Me.Appliquer.Text = "Importer sur la carte"
        Me.Appliquer.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.PKO)
        Me.GroupBox1.Controls.Add(Me.POK)
        Me.GroupBox1.Controls.Add(Me.PCT_TRAITE)
        Me.GroupBox1.Controls.Add(Me.PBox)
        Me.GroupBox1.Controls.Add(Me.Etape)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.PCT)
        Me.GroupBox1.Controls.Add(Me.NbKO)
        Me.GroupBox1.Controls.Add(Me.NbOK)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 305)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 152)
        Me.GroupBox1.TabIndex = 125
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Statistiques et infos"
        '
        'PKO
        '
        Me.PKO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PKO.Location = New System.Drawing.Point(336, 80)
        Me.PKO.Name = "PKO"
        Me.PKO.Size = New System.Drawing.Size(152, 8)
        Me.PKO.TabIndex = 105
        Me.PKO.TabStop = False
        '
        'POK
        '
        Me.POK.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.POK.Location = New System.Drawing.Point(336, 40)
        Me.POK.Name = "POK"
        Me.POK.Size = New System.Drawing.Size(152, 8)
        Me.POK.TabIndex = 104
        Me.POK.TabStop = False
        '
        'PCT_TRAITE
        '
        Me.PCT_TRAITE.BackColor = System.Drawing.Color.Transparent
        Me.PCT_TRAITE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PCT_TRAITE.Location = New System.Drawing.Point(8, 96)
        Me.PCT_TRAITE.Name = "PCT_TRAITE"
        Me.PCT_TRAITE.Size = New System.Drawing.Size(120, 16)
        Me.PCT_TRAITE.TabIndex = 103
        Me.PCT_TRAITE.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PBox
        '
        Me.PBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PBox.Location = New System.Drawing.Point(8, 120)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(488, 24)
        Me.PBox.TabIndex = 102
        Me.PBox.TabStop = False
        '
        'Etape
        '
        Me.Etape.BackColor = System.Drawing.Color.Transparent
        Me.Etape.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Etape.Location = New System.Drawing.Point(8, 32)
        Me.Etape.Name = "Etape"
        Me.Etape.Size = New System.Drawing.Size(160, 40)
        Me.Etape.TabIndex = 101
        Me.Etape.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "Etape en cours"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PCT
        '
        Me.PCT.BackColor = System.Drawing.Color.Transparent
        Me.PCT.Location = New System.Drawing.Point(336, 96)
        Me.PCT.Name = "PCT"
        Me.PCT.Size = New System.Drawing.Size(160, 16)
        Me.PCT.TabIndex = 99
        Me.PCT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NbKO
        '
        Me.NbKO.BackColor = System.Drawing.Color.Transparent
        Me.NbKO.Location = New System.Drawing.Point(336, 56)
        Me.NbKO.Name = "NbKO"
        Me.NbKO.Size = New System.Drawing.Size(160, 16)
        Me.NbKO.TabIndex = 98
        Me.NbKO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NbOK
        '
        Me.NbOK.BackColor = System.Drawing.Color.Transparent
        Me.NbOK.Location = New System.Drawing.Point(336, 16)
        Me.NbOK.Name = "NbOK"
        Me.NbOK.Size = New System.Drawing.Size(160, 16)
        Me.NbOK.TabIndex = 97
        Me.NbOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(184, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 16)
        Me.Label6.TabIndex = 96
        Me.Label6.Text = "Pourcentage de succès"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(184, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 95
        Me.Label5.Text = "Nombre de points rejets"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(184, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "Nombre de points géocodés"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.PAYS)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.ADRESSE)
        Me.GroupBox2.Controls.Add(Me.LPays)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Dept)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.CODE_COMMUNE)
        Me.GroupBox2.Controls.Add(Me.CP)
        Me.GroupBox2.Controls.Add(Me.COMMUNE)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Button9)
        Me.GroupBox2.Controls.Add(Me.FicIN)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 73)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(504, 168)
        Me.GroupBox2.TabIndex = 126
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fichier à géocoder"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(381, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 16)
        Me.Label12.TabIndex = 141
        Me.Label12.Text = "Pays"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PAYS
        '
        Me.PAYS.BackColor = System.Drawing.Color.Transparent
        Me.PAYS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAYS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PAYS.Location = New System.Drawing.Point(384, 104)
        Me.PAYS.Name = "PAYS"
        Me.PAYS.Size = New System.Drawing.Size(112, 16)
        Me.PAYS.TabIndex = 140
        Me.PAYS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(256, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 139
        Me.Label11.Text = "Adresse"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ADRESSE
        '
        Me.ADRESSE.BackColor = System.Drawing.Color.Transparent
        Me.ADRESSE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ADRESSE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ADRESSE.Location = New System.Drawing.Point(256, 104)
        Me.ADRESSE.Name = "ADRESSE"
        Me.ADRESSE.Size = New System.Drawing.Size(120, 16)
        Me.ADRESSE.TabIndex = 138
        Me.ADRESSE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LPays
        '
        Me.LPays.Location = New System.Drawing.Point(8, 104)
        Me.LPays.Name = "LPays"
        Me.LPays.Size = New System.Drawing.Size(120, 22)
        Me.LPays.TabIndex = 137
        Me.LPays.Text = "FRANCE"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 136
        Me.Label7.Text = "Pays"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(384, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 135
        Me.Label3.Text = "Département"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Dept
        '
        Me.Dept.BackColor = System.Drawing.Color.Transparent
        Me.Dept.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Dept.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Dept.Location = New System.Drawing.Point(384, 144)
        Me.Dept.Name = "Dept"
        Me.Dept.Size = New System.Drawing.Size(112, 16)
        Me.Dept.TabIndex = 134
        Me.Dept.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(256, 128)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 16)
        Me.Label8.TabIndex = 133
        Me.Label8.Text = "Code Commune"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(128, 128)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 132
        Me.Label9.Text = "Code Postal"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 128)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 16)
        Me.Label10.TabIndex = 131
        Me.Label10.Text = "Commune"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CODE_COMMUNE
        '
        Me.CODE_COMMUNE.BackColor = System.Drawing.Color.Transparent
        Me.CODE_COMMUNE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CODE_COMMUNE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CODE_COMMUNE.Location = New System.Drawing.Point(256, 144)
        Me.CODE_COMMUNE.Name = "CODE_COMMUNE"
        Me.CODE_COMMUNE.Size = New System.Drawing.Size(120, 16)
        Me.CODE_COMMUNE.TabIndex = 130
        Me.CODE_COMMUNE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CP
        '
        Me.CP.BackColor = System.Drawing.Color.Transparent
        Me.CP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CP.Location = New System.Drawing.Point(128, 144)
        Me.CP.Name = "CP"
        Me.CP.Size = New System.Drawing.Size(120, 16)
        Me.CP.TabIndex = 129
        Me.CP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'COMMUNE
        '
        Me.COMMUNE.BackColor = System.Drawing.Color.Transparent
        Me.COMMUNE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.COMMUNE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.COMMUNE.Location = New System.Drawing.Point(8, 144)
        Me.COMMUNE.Name = "COMMUNE"
        Me.COMMUNE.Size = New System.Drawing.Size(112, 16)
        Me.COMMUNE.TabIndex = 128
        Me.COMMUNE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(472, 40)
        Me.Label1.TabIndex = 127
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.ImageString = "Dossier"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(408, 64)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(88, 24)
        Me.Button9.TabIndex = 126
        Me.Button9.Text = "Parcourir"
        Me.Button9.Texte = Nothing
        '
        'FicIN
        '
        Me.FicIN.BackColor = System.Drawing.Color.Transparent
        Me.FicIN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FicIN.Location = New System.Drawing.Point(8, 72)
        Me.FicIN.Name = "FicIN"
        Me.FicIN.Size = New System.Drawing.Size(384, 16)
        Me.FicIN.TabIndex = 125
        Me.FicIN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button8)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 241)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(504, 64)
        Me.GroupBox3.TabIndex = 127
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Exécution"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(400, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 40)
        Me.Button3.TabIndex = 106
        Me.Button3.Text = "Interrompre le traitement"
        Me.Button3.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(200, 16)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(184, 40)
        Me.Button8.TabIndex = 105
        Me.Button8.Text = "Effectuer une deuxième passe sur les rejets"
        Me.Button8.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Lecture"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(176, 40)
        Me.Button1.TabIndex = 104
        Me.Button1.Text = "Lancer le traitement"
        Me.Button1.Texte = Nothing
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Button7)
        Me.GroupBox4.Controls.Add(Me.Button6)
        Me.GroupBox4.Controls.Add(Me.Button5)
        Me.GroupBox4.Controls.Add(Me.Button2)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 457)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(504, 64)
        Me.GroupBox4.TabIndex = 128
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Résultats"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Loupe"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(8, 16)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(112, 40)
        Me.Button7.TabIndex = 106
        Me.Button7.Text = "Visualiser les données géocodées"
        Me.Button7.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Loupe"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(264, 16)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(112, 40)
        Me.Button6.TabIndex = 105
        Me.Button6.Text = "Visualiser les rejets"
        Me.Button6.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "SelrazoOpaque"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(128, 16)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(120, 40)
        Me.Button5.TabIndex = 104
        Me.Button5.Text = "Sauvegarder le fichier géocodé sous ..."
        Me.Button5.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "SelrazoOpaque"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(384, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 40)
        Me.Button2.TabIndex = 103
        Me.Button2.Text = "Sauvegarder le fichier de rejets"
        Me.Button2.Texte = Nothing
        '
        'GenereSyntaxe
        '
        Me.GenereSyntaxe.BackColor = System.Drawing.Color.Transparent
        Me.GenereSyntaxe.Checked = True
        Me.GenereSyntaxe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GenereSyntaxe.Location = New System.Drawing.Point(12, 537)
        Me.GenereSyntaxe.Name = "GenereSyntaxe"
        Me.GenereSyntaxe.Size = New System.Drawing.Size(208, 16)
        Me.GenereSyntaxe.TabIndex = 129
        Me.GenereSyntaxe.Text = "Générer la syntaxe"
        Me.GenereSyntaxe.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.ApiCode)
        Me.GroupBox5.Controls.Add(Me.ApiKey)
        Me.GroupBox5.Controls.Add(Me.API)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(504, 70)
        Me.GroupBox5.TabIndex = 130
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "API"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(290, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 16)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Code"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(300, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 16)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Clé"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(335, 44)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(161, 20)
        Me.ApiCode.TabIndex = 22
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(335, 19)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(161, 20)
        Me.ApiKey.TabIndex = 21
        '
        'API
        '
        Me.API.FormattingEnabled = True
        Me.API.Location = New System.Drawing.Point(16, 30)
        Me.API.Name = "API"
        Me.API.Size = New System.Drawing.Size(197, 22)
        Me.API.TabIndex = 20
        '
        'Geocodage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(522, 561)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Geocodage"
        Me.Text = "Géocodage"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PKO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.POK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
