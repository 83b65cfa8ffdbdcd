Namespace Formes.Transformations.Geo

Partial Public Class TraceInfoControl
    Inherits System.Windows.Forms.UserControl

#Region "Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ChangeGraph As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TempsPos As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents VMax As System.Windows.Forms.Label
    Friend WithEvents VMin As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents VInst As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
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
    Friend WithEvents P As System.Windows.Forms.PictureBox
#End Region

#Region "icomponents"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TraceInfoControl))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ChangeGraph = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TempsPos = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.VMax = New System.Windows.Forms.Label
        Me.VMin = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.VInst = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.pctPente = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Denivm = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Denivp = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Latitude = New System.Windows.Forms.Label
        Me.Longitude = New System.Windows.Forms.Label
        Me.Distance1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Altitude = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.VMoy = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TempsTot = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.DenivmTot = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.DenivpTot = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.DistTot = New System.Windows.Forms.Label
        Me.AltMax = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.AltMin = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ChangeGraph)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.P)
        Me.SplitContainer1.Size = New System.Drawing.Size(434, 583)
        Me.SplitContainer1.SplitterDistance = 275
        Me.SplitContainer1.TabIndex = 257
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Barres3DRafraichir"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(166, 177)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(148, 24)
        Me.Button1.TabIndex = 306
        Me.Button1.Text = "Rafraichir"
        Me.Button1.Texte = Nothing
        '
        'ChangeGraph
        '
        Me.ChangeGraph.FormattingEnabled = True
        Me.ChangeGraph.Location = New System.Drawing.Point(166, 147)
        Me.ChangeGraph.Name = "ChangeGraph"
        Me.ChangeGraph.Size = New System.Drawing.Size(148, 21)
        Me.ChangeGraph.TabIndex = 305
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TempsPos)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.VMax)
        Me.GroupBox3.Controls.Add(Me.VMin)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.VInst)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 139)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(157, 133)
        Me.GroupBox3.TabIndex = 258
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Temps et vitesse"
        '
        'TempsPos
        '
        Me.TempsPos.AutoSize = True
        Me.TempsPos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempsPos.Location = New System.Drawing.Point(72, 86)
        Me.TempsPos.Name = "TempsPos"
        Me.TempsPos.Size = New System.Drawing.Size(13, 14)
        Me.TempsPos.TabIndex = 260
        Me.TempsPos.Text = "a"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(21, 86)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.TabIndex = 259
        Me.Label15.Text = "Temps :"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMax
        '
        Me.VMax.AutoSize = True
        Me.VMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VMax.Location = New System.Drawing.Point(72, 58)
        Me.VMax.Name = "VMax"
        Me.VMax.Size = New System.Drawing.Size(13, 14)
        Me.VMax.TabIndex = 257
        Me.VMax.Text = "a"
        '
        'VMin
        '
        Me.VMin.AutoSize = True
        Me.VMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VMin.Location = New System.Drawing.Point(72, 44)
        Me.VMin.Name = "VMin"
        Me.VMin.Size = New System.Drawing.Size(13, 14)
        Me.VMin.TabIndex = 256
        Me.VMin.Text = "a"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(22, 58)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 13)
        Me.Label23.TabIndex = 253
        Me.Label23.Text = "V Max :"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(26, 44)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(40, 13)
        Me.Label24.TabIndex = 252
        Me.Label24.Text = "V Min :"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VInst
        '
        Me.VInst.AutoSize = True
        Me.VInst.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VInst.Location = New System.Drawing.Point(72, 16)
        Me.VInst.Name = "VInst"
        Me.VInst.Size = New System.Drawing.Size(13, 14)
        Me.VInst.TabIndex = 251
        Me.VInst.Text = "a"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(7, 16)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(57, 13)
        Me.Label26.TabIndex = 250
        Me.Label26.Text = "V instant. :"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pctPente)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Denivm)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Denivp)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Latitude)
        Me.GroupBox2.Controls.Add(Me.Longitude)
        Me.GroupBox2.Controls.Add(Me.Distance1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Altitude)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(157, 133)
        Me.GroupBox2.TabIndex = 257
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Position"
        '
        'pctPente
        '
        Me.pctPente.AutoSize = True
        Me.pctPente.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctPente.Location = New System.Drawing.Point(72, 100)
        Me.pctPente.Name = "pctPente"
        Me.pctPente.Size = New System.Drawing.Size(13, 14)
        Me.pctPente.TabIndex = 264
        Me.pctPente.Text = "a"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(5, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 13)
        Me.Label13.TabIndex = 263
        Me.Label13.Text = "% pente :"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivm
        '
        Me.Denivm.AutoSize = True
        Me.Denivm.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Denivm.Location = New System.Drawing.Point(72, 86)
        Me.Denivm.Name = "Denivm"
        Me.Denivm.Size = New System.Drawing.Size(13, 14)
        Me.Denivm.TabIndex = 262
        Me.Denivm.Text = "a"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 261
        Me.Label7.Text = "Dénivelé - :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivp
        '
        Me.Denivp.AutoSize = True
        Me.Denivp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Denivp.Location = New System.Drawing.Point(72, 72)
        Me.Denivp.Name = "Denivp"
        Me.Denivp.Size = New System.Drawing.Size(13, 14)
        Me.Denivp.TabIndex = 260
        Me.Denivp.Text = "a"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 259
        Me.Label6.Text = "Dénivelé + :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Latitude
        '
        Me.Latitude.AutoSize = True
        Me.Latitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Latitude.Location = New System.Drawing.Point(72, 58)
        Me.Latitude.Name = "Latitude"
        Me.Latitude.Size = New System.Drawing.Size(13, 14)
        Me.Latitude.TabIndex = 258
        Me.Latitude.Text = "a"
        '
        'Longitude
        '
        Me.Longitude.AutoSize = True
        Me.Longitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Longitude.Location = New System.Drawing.Point(72, 44)
        Me.Longitude.Name = "Longitude"
        Me.Longitude.Size = New System.Drawing.Size(13, 14)
        Me.Longitude.TabIndex = 257
        Me.Longitude.Text = "a"
        '
        'Distance1
        '
        Me.Distance1.AutoSize = True
        Me.Distance1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Distance1.Location = New System.Drawing.Point(72, 30)
        Me.Distance1.Name = "Distance1"
        Me.Distance1.Size = New System.Drawing.Size(13, 14)
        Me.Distance1.TabIndex = 256
        Me.Distance1.Text = "a"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 254
        Me.Label3.Text = "Latitude :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 253
        Me.Label2.Text = "Longitude :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 252
        Me.Label1.Text = "Distance :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Altitude
        '
        Me.Altitude.AutoSize = True
        Me.Altitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Altitude.Location = New System.Drawing.Point(72, 16)
        Me.Altitude.Name = "Altitude"
        Me.Altitude.Size = New System.Drawing.Size(13, 14)
        Me.Altitude.TabIndex = 251
        Me.Altitude.Text = "a"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 250
        Me.Label4.Text = "Altitude :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.VMoy)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TempsTot)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.DenivmTot)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.DenivpTot)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.DistTot)
        Me.GroupBox1.Controls.Add(Me.AltMax)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.AltMin)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Location = New System.Drawing.Point(166, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(156, 133)
        Me.GroupBox1.TabIndex = 256
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parcours"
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
        Me.Label10.Size = New System.Drawing.Size(43, 13)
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
        Me.Label22.Size = New System.Drawing.Size(60, 13)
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
        Me.Label12.Size = New System.Drawing.Size(61, 13)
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
        Me.Label11.Size = New System.Drawing.Size(64, 13)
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
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 266
        Me.Label16.Text = "Altitude max :"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(23, 44)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(55, 13)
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
        Me.Label19.Size = New System.Drawing.Size(67, 13)
        Me.Label19.TabIndex = 263
        Me.Label19.Text = "Altitude min :"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.AllowDrop = True
        Me.P.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(434, 304)
        Me.P.TabIndex = 257
        Me.P.TabStop = False
        '
        'TraceInfoControl
        '
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "TraceInfoControl"
        Me.Size = New System.Drawing.Size(434, 583)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
