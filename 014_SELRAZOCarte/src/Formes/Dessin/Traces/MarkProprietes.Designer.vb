Namespace Formes.Dessin.Traces
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MarkProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form redéfinit la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MarkProprietes))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListeMacro = New System.Windows.Forms.ComboBox()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.IsAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TempsPos = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.VMax = New System.Windows.Forms.Label()
        Me.VMin = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.VInst = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.pctPente = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Denivm = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Denivp = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Latitude = New System.Windows.Forms.Label()
        Me.Longitude = New System.Windows.Forms.Label()
        Me.Distance1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Altitude = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.VMoy = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TempsTot = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.DenivmTot = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DenivpTot = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DistTot = New System.Windows.Forms.Label()
        Me.AltMax = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.AltMin = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Texte = New Selrazo.Windows.Forms.TextBox()
        Me.LPasX = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.OffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Size = New System.Drawing.Size(640, 164)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.ListeMacro)
        Me.Panel1.Controls.Add(Me.P)
        Me.Panel1.Controls.Add(Me.IsAll)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.Texte)
        Me.Panel1.Controls.Add(Me.LPasX)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Fermer)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 164)
        Me.Panel1.TabIndex = 243
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(190, 12)
        Me.Label5.TabIndex = 307
        Me.Label5.Text = "Liste des informations disponibles"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListeMacro
        '
        Me.ListeMacro.FormattingEnabled = True
        Me.ListeMacro.Location = New System.Drawing.Point(6, 22)
        Me.ListeMacro.Name = "ListeMacro"
        Me.ListeMacro.Size = New System.Drawing.Size(188, 22)
        Me.ListeMacro.TabIndex = 302
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.Location = New System.Drawing.Point(6, 128)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(188, 53)
        Me.P.TabIndex = 306
        Me.P.TabStop = False
        '
        'IsAll
        '
        Me.IsAll.AutoSize = True
        Me.IsAll.Location = New System.Drawing.Point(6, 187)
        Me.IsAll.Name = "IsAll"
        Me.IsAll.Size = New System.Drawing.Size(190, 18)
        Me.IsAll.TabIndex = 302
        Me.IsAll.Text = "Appliquer à toutes les annotations"
        Me.IsAll.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TempsPos)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.VMax)
        Me.GroupBox4.Controls.Add(Me.VMin)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.VInst)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.pctPente)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.Denivm)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Denivp)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Latitude)
        Me.GroupBox4.Controls.Add(Me.Longitude)
        Me.GroupBox4.Controls.Add(Me.Distance1)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Altitude)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.VMoy)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.TempsTot)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.DenivmTot)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.DenivpTot)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.DistTot)
        Me.GroupBox4.Controls.Add(Me.AltMax)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.AltMin)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Location = New System.Drawing.Point(200, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(434, 122)
        Me.GroupBox4.TabIndex = 300
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Parcours"
        '
        'TempsPos
        '
        Me.TempsPos.AutoSize = True
        Me.TempsPos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempsPos.Location = New System.Drawing.Point(373, 86)
        Me.TempsPos.Name = "TempsPos"
        Me.TempsPos.Size = New System.Drawing.Size(13, 14)
        Me.TempsPos.TabIndex = 300
        Me.TempsPos.Text = "a"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(322, 86)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 14)
        Me.Label15.TabIndex = 299
        Me.Label15.Text = "Temps :"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMax
        '
        Me.VMax.AutoSize = True
        Me.VMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VMax.Location = New System.Drawing.Point(373, 58)
        Me.VMax.Name = "VMax"
        Me.VMax.Size = New System.Drawing.Size(13, 14)
        Me.VMax.TabIndex = 298
        Me.VMax.Text = "a"
        '
        'VMin
        '
        Me.VMin.AutoSize = True
        Me.VMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VMin.Location = New System.Drawing.Point(373, 44)
        Me.VMin.Name = "VMin"
        Me.VMin.Size = New System.Drawing.Size(13, 14)
        Me.VMin.TabIndex = 297
        Me.VMin.Text = "a"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(323, 58)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(44, 14)
        Me.Label23.TabIndex = 296
        Me.Label23.Text = "V Max :"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(327, 44)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(40, 14)
        Me.Label24.TabIndex = 295
        Me.Label24.Text = "V Min :"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VInst
        '
        Me.VInst.AutoSize = True
        Me.VInst.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VInst.Location = New System.Drawing.Point(373, 16)
        Me.VInst.Name = "VInst"
        Me.VInst.Size = New System.Drawing.Size(13, 14)
        Me.VInst.TabIndex = 294
        Me.VInst.Text = "a"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(308, 16)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(59, 14)
        Me.Label26.TabIndex = 293
        Me.Label26.Text = "V instant. :"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pctPente
        '
        Me.pctPente.AutoSize = True
        Me.pctPente.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctPente.Location = New System.Drawing.Point(224, 100)
        Me.pctPente.Name = "pctPente"
        Me.pctPente.Size = New System.Drawing.Size(13, 14)
        Me.pctPente.TabIndex = 292
        Me.pctPente.Text = "a"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(157, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 14)
        Me.Label13.TabIndex = 291
        Me.Label13.Text = "% pente :"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivm
        '
        Me.Denivm.AutoSize = True
        Me.Denivm.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Denivm.Location = New System.Drawing.Point(224, 86)
        Me.Denivm.Name = "Denivm"
        Me.Denivm.Size = New System.Drawing.Size(13, 14)
        Me.Denivm.TabIndex = 290
        Me.Denivm.Text = "a"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(157, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 14)
        Me.Label7.TabIndex = 289
        Me.Label7.Text = "Dénivelé - :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivp
        '
        Me.Denivp.AutoSize = True
        Me.Denivp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Denivp.Location = New System.Drawing.Point(224, 72)
        Me.Denivp.Name = "Denivp"
        Me.Denivp.Size = New System.Drawing.Size(13, 14)
        Me.Denivp.TabIndex = 288
        Me.Denivp.Text = "a"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(156, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 14)
        Me.Label6.TabIndex = 287
        Me.Label6.Text = "Dénivelé + :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Latitude
        '
        Me.Latitude.AutoSize = True
        Me.Latitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Latitude.Location = New System.Drawing.Point(224, 58)
        Me.Latitude.Name = "Latitude"
        Me.Latitude.Size = New System.Drawing.Size(13, 14)
        Me.Latitude.TabIndex = 286
        Me.Latitude.Text = "a"
        '
        'Longitude
        '
        Me.Longitude.AutoSize = True
        Me.Longitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Longitude.Location = New System.Drawing.Point(224, 44)
        Me.Longitude.Name = "Longitude"
        Me.Longitude.Size = New System.Drawing.Size(13, 14)
        Me.Longitude.TabIndex = 285
        Me.Longitude.Text = "a"
        '
        'Distance1
        '
        Me.Distance1.AutoSize = True
        Me.Distance1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Distance1.Location = New System.Drawing.Point(224, 30)
        Me.Distance1.Name = "Distance1"
        Me.Distance1.Size = New System.Drawing.Size(13, 14)
        Me.Distance1.TabIndex = 284
        Me.Distance1.Text = "a"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 14)
        Me.Label3.TabIndex = 283
        Me.Label3.Text = "Latitude :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(158, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 14)
        Me.Label2.TabIndex = 282
        Me.Label2.Text = "Longitude :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(163, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 14)
        Me.Label1.TabIndex = 281
        Me.Label1.Text = "Distance :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Altitude
        '
        Me.Altitude.AutoSize = True
        Me.Altitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Altitude.Location = New System.Drawing.Point(224, 16)
        Me.Altitude.Name = "Altitude"
        Me.Altitude.Size = New System.Drawing.Size(13, 14)
        Me.Altitude.TabIndex = 280
        Me.Altitude.Text = "a"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(169, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 14)
        Me.Label4.TabIndex = 279
        Me.Label4.Text = "Altitude :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMoy
        '
        Me.VMoy.AutoSize = True
        Me.VMoy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VMoy.Location = New System.Drawing.Point(82, 100)
        Me.VMoy.Name = "VMoy"
        Me.VMoy.Size = New System.Drawing.Size(13, 14)
        Me.VMoy.TabIndex = 278
        Me.VMoy.Text = "a"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(32, 100)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 14)
        Me.Label10.TabIndex = 277
        Me.Label10.Text = "V Moy :"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TempsTot
        '
        Me.TempsTot.AutoSize = True
        Me.TempsTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempsTot.Location = New System.Drawing.Point(82, 86)
        Me.TempsTot.Name = "TempsTot"
        Me.TempsTot.Size = New System.Drawing.Size(13, 14)
        Me.TempsTot.TabIndex = 276
        Me.TempsTot.Text = "a"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(18, 86)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 14)
        Me.Label22.TabIndex = 275
        Me.Label22.Text = "Temps tot :"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DenivmTot
        '
        Me.DenivmTot.AutoSize = True
        Me.DenivmTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DenivmTot.Location = New System.Drawing.Point(82, 72)
        Me.DenivmTot.Name = "DenivmTot"
        Me.DenivmTot.Size = New System.Drawing.Size(13, 14)
        Me.DenivmTot.TabIndex = 274
        Me.DenivmTot.Text = "a"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 14)
        Me.Label12.TabIndex = 273
        Me.Label12.Text = "Dénivelé - :"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DenivpTot
        '
        Me.DenivpTot.AutoSize = True
        Me.DenivpTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DenivpTot.Location = New System.Drawing.Point(82, 58)
        Me.DenivpTot.Name = "DenivpTot"
        Me.DenivpTot.Size = New System.Drawing.Size(13, 14)
        Me.DenivpTot.TabIndex = 272
        Me.DenivpTot.Text = "a"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 58)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 14)
        Me.Label11.TabIndex = 271
        Me.Label11.Text = "Dénivelé + :"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DistTot
        '
        Me.DistTot.AutoSize = True
        Me.DistTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DistTot.Location = New System.Drawing.Point(82, 44)
        Me.DistTot.Name = "DistTot"
        Me.DistTot.Size = New System.Drawing.Size(13, 14)
        Me.DistTot.TabIndex = 269
        Me.DistTot.Text = "a"
        '
        'AltMax
        '
        Me.AltMax.AutoSize = True
        Me.AltMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AltMax.Location = New System.Drawing.Point(82, 30)
        Me.AltMax.Name = "AltMax"
        Me.AltMax.Size = New System.Drawing.Size(13, 14)
        Me.AltMax.TabIndex = 268
        Me.AltMax.Text = "a"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 30)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 14)
        Me.Label16.TabIndex = 266
        Me.Label16.Text = "Altitude max :"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(23, 44)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(55, 14)
        Me.Label17.TabIndex = 265
        Me.Label17.Text = "Distance :"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AltMin
        '
        Me.AltMin.AutoSize = True
        Me.AltMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AltMin.Location = New System.Drawing.Point(82, 16)
        Me.AltMin.Name = "AltMin"
        Me.AltMin.Size = New System.Drawing.Size(13, 14)
        Me.AltMin.TabIndex = 264
        Me.AltMin.Text = "a"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 14)
        Me.Label19.TabIndex = 263
        Me.Label19.Text = "Altitude min :"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Texte
        '
        Me.Texte.BackColor = System.Drawing.Color.White
        Me.Texte.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Texte.Lines = New String(-1) {}
        Me.Texte.Location = New System.Drawing.Point(6, 61)
        Me.Texte.Multiline = True
        Me.Texte.Name = "Texte"
        Me.Texte.Size = New System.Drawing.Size(188, 64)
        Me.Texte.TabIndex = 299
        '
        'LPasX
        '
        Me.LPasX.Location = New System.Drawing.Point(12, 46)
        Me.LPasX.Name = "LPasX"
        Me.LPasX.Size = New System.Drawing.Size(46, 12)
        Me.LPasX.TabIndex = 298
        Me.LPasX.Text = "Texte"
        Me.LPasX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.OffsetY)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.OffsetX)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Location = New System.Drawing.Point(200, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(434, 53)
        Me.GroupBox1.TabIndex = 281
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dessin"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(302, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 17)
        Me.Label8.TabIndex = 301
        Me.Label8.Text = "Décalage Y"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OffsetY
        '
        Me.OffsetY.Location = New System.Drawing.Point(377, 29)
        Me.OffsetY.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.OffsetY.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.OffsetY.Name = "OffsetY"
        Me.OffsetY.Size = New System.Drawing.Size(49, 20)
        Me.OffsetY.TabIndex = 300
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(302, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 17)
        Me.Label9.TabIndex = 299
        Me.Label9.Text = "Décalage X"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OffsetX
        '
        Me.OffsetX.Location = New System.Drawing.Point(377, 8)
        Me.OffsetX.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.OffsetX.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.OffsetX.Name = "OffsetX"
        Me.OffsetX.Size = New System.Drawing.Size(49, 20)
        Me.OffsetX.TabIndex = 298
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Polygone"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(189, 14)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(107, 33)
        Me.Button1.TabIndex = 281
        Me.Button1.Text = "Puce"
        Me.Button1.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(35, 14)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(112, 33)
        Me.Button6.TabIndex = 280
        Me.Button6.Text = "Propriétés du texte"
        Me.Button6.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(474, 187)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(77, 24)
        Me.Button2.TabIndex = 279
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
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
        Me.Fermer.Location = New System.Drawing.Point(557, 187)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(77, 24)
        Me.Fermer.TabIndex = 278
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'MarkProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(640, 214)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MarkProprietes"
        Me.Text = "Propiétés de l'annotation"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Texte As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LPasX As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TempsPos As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents VMax As System.Windows.Forms.Label
    Friend WithEvents VMin As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents VInst As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents pctPente As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Denivm As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Denivp As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Latitude As System.Windows.Forms.Label
    Friend WithEvents Longitude As System.Windows.Forms.Label
    Friend WithEvents Distance1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Altitude As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents VMoy As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TempsTot As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents DenivmTot As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents DenivpTot As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DistTot As System.Windows.Forms.Label
    Friend WithEvents AltMax As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents AltMin As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents IsAll As System.Windows.Forms.CheckBox
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OffsetY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OffsetX As System.Windows.Forms.NumericUpDown
    Friend WithEvents ListeMacro As System.Windows.Forms.ComboBox
End Class
End Namespace
