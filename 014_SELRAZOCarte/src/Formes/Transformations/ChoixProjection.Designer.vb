Imports Selrazo.Parseur.GeoProjections
Namespace Formes.Transformations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChoixProjection
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChoixProjection))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Angle = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.CoordDestination = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Eappla = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Eb = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Ea = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.ELib = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ENom = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SHIFTGREEN = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.SCALEFACT = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.RZ = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.RY = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.RX = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.DZ = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DY = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.DX = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.DLIB = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.DNOM = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ProjID = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.P9 = New System.Windows.Forms.Label
        Me.L9 = New System.Windows.Forms.Label
        Me.P8 = New System.Windows.Forms.Label
        Me.L8 = New System.Windows.Forms.Label
        Me.P7 = New System.Windows.Forms.Label
        Me.L7 = New System.Windows.Forms.Label
        Me.P6 = New System.Windows.Forms.Label
        Me.L6 = New System.Windows.Forms.Label
        Me.P5 = New System.Windows.Forms.Label
        Me.L5 = New System.Windows.Forms.Label
        Me.P4 = New System.Windows.Forms.Label
        Me.L4 = New System.Windows.Forms.Label
        Me.P3 = New System.Windows.Forms.Label
        Me.L3 = New System.Windows.Forms.Label
        Me.P2 = New System.Windows.Forms.Label
        Me.L2 = New System.Windows.Forms.Label
        Me.P1 = New System.Windows.Forms.Label
        Me.L1 = New System.Windows.Forms.Label
        Me.Type = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ProjectionDestination = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Unite = New System.Windows.Forms.ComboBox
        Me.ProjectionSource = New System.Windows.Forms.Label
        Me.CoordSource = New System.Windows.Forms.Label
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.Pays = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Transfo = New System.Windows.Forms.ComboBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.Transfo)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Pays)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.CoordSource)
        Me.PanelControls.Controls.Add(Me.ProjectionSource)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Unite)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.ProjectionDestination)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.CoordDestination)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(850, 390)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(672, 408)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(760, 408)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(680, 24)
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(160, 22)
        Me.Angle.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Projection source"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(680, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Unité angulaire"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(448, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Type de coordonnées de la source"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(448, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 16)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Type de coordonnées de destination"
        '
        'CoordDestination
        '
        Me.CoordDestination.Location = New System.Drawing.Point(448, 64)
        Me.CoordDestination.Name = "CoordDestination"
        Me.CoordDestination.Size = New System.Drawing.Size(224, 22)
        Me.CoordDestination.TabIndex = 33
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Eappla)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Eb)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Ea)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.ELib)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.ENom)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 96)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 144)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ellipsoïde de référence"
        '
        'Eappla
        '
        Me.Eappla.Location = New System.Drawing.Point(176, 120)
        Me.Eappla.Name = "Eappla"
        Me.Eappla.Size = New System.Drawing.Size(248, 16)
        Me.Eappla.TabIndex = 25
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 120)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(152, 16)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Applatissement"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Eb
        '
        Me.Eb.Location = New System.Drawing.Point(176, 96)
        Me.Eb.Name = "Eb"
        Me.Eb.Size = New System.Drawing.Size(248, 16)
        Me.Eb.TabIndex = 23
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(152, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Demi petit-axe"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ea
        '
        Me.Ea.Location = New System.Drawing.Point(176, 72)
        Me.Ea.Name = "Ea"
        Me.Ea.Size = New System.Drawing.Size(248, 16)
        Me.Ea.TabIndex = 21
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 16)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Demi grand-axe"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ELib
        '
        Me.ELib.Location = New System.Drawing.Point(176, 48)
        Me.ELib.Name = "ELib"
        Me.ELib.Size = New System.Drawing.Size(248, 16)
        Me.ELib.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Libellé"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ENom
        '
        Me.ENom.Location = New System.Drawing.Point(176, 24)
        Me.ENom.Name = "ENom"
        Me.ENom.Size = New System.Drawing.Size(248, 16)
        Me.ENom.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.SHIFTGREEN)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.SCALEFACT)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.RZ)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.RY)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.RX)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.DZ)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.DY)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.DX)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.DLIB)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.DNOM)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 248)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(440, 152)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Datum associé"
        '
        'SHIFTGREEN
        '
        Me.SHIFTGREEN.Location = New System.Drawing.Point(352, 96)
        Me.SHIFTGREEN.Name = "SHIFTGREEN"
        Me.SHIFTGREEN.Size = New System.Drawing.Size(64, 16)
        Me.SHIFTGREEN.TabIndex = 35
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(288, 96)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(48, 16)
        Me.Label27.TabIndex = 34
        Me.Label27.Text = "Shift"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SCALEFACT
        '
        Me.SCALEFACT.Location = New System.Drawing.Point(352, 72)
        Me.SCALEFACT.Name = "SCALEFACT"
        Me.SCALEFACT.Size = New System.Drawing.Size(64, 16)
        Me.SCALEFACT.TabIndex = 33
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(288, 72)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(48, 16)
        Me.Label29.TabIndex = 32
        Me.Label29.Text = "Scale"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RZ
        '
        Me.RZ.Location = New System.Drawing.Point(216, 120)
        Me.RZ.Name = "RZ"
        Me.RZ.Size = New System.Drawing.Size(64, 16)
        Me.RZ.TabIndex = 31
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(152, 120)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(48, 16)
        Me.Label21.TabIndex = 30
        Me.Label21.Text = "Rz"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RY
        '
        Me.RY.Location = New System.Drawing.Point(216, 96)
        Me.RY.Name = "RY"
        Me.RY.Size = New System.Drawing.Size(64, 16)
        Me.RY.TabIndex = 29
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(152, 96)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(48, 16)
        Me.Label23.TabIndex = 28
        Me.Label23.Text = "Ry"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RX
        '
        Me.RX.Location = New System.Drawing.Point(216, 72)
        Me.RX.Name = "RX"
        Me.RX.Size = New System.Drawing.Size(64, 16)
        Me.RX.TabIndex = 27
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(152, 72)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(48, 16)
        Me.Label25.TabIndex = 26
        Me.Label25.Text = "Rx"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DZ
        '
        Me.DZ.Location = New System.Drawing.Point(72, 120)
        Me.DZ.Name = "DZ"
        Me.DZ.Size = New System.Drawing.Size(64, 16)
        Me.DZ.TabIndex = 25
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Dz"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DY
        '
        Me.DY.Location = New System.Drawing.Point(72, 96)
        Me.DY.Name = "DY"
        Me.DY.Size = New System.Drawing.Size(64, 16)
        Me.DY.TabIndex = 23
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Dy"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DX
        '
        Me.DX.Location = New System.Drawing.Point(72, 72)
        Me.DX.Name = "DX"
        Me.DX.Size = New System.Drawing.Size(64, 16)
        Me.DX.TabIndex = 21
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(8, 72)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(48, 16)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Dx"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DLIB
        '
        Me.DLIB.Location = New System.Drawing.Point(176, 48)
        Me.DLIB.Name = "DLIB"
        Me.DLIB.Size = New System.Drawing.Size(248, 16)
        Me.DLIB.TabIndex = 19
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(8, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(152, 16)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Libellé"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DNOM
        '
        Me.DNOM.Location = New System.Drawing.Point(176, 24)
        Me.DNOM.Name = "DNOM"
        Me.DNOM.Size = New System.Drawing.Size(248, 16)
        Me.DNOM.TabIndex = 17
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(8, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(152, 16)
        Me.Label19.TabIndex = 16
        Me.Label19.Text = "Nom"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.ProjID)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.P9)
        Me.GroupBox3.Controls.Add(Me.L9)
        Me.GroupBox3.Controls.Add(Me.P8)
        Me.GroupBox3.Controls.Add(Me.L8)
        Me.GroupBox3.Controls.Add(Me.P7)
        Me.GroupBox3.Controls.Add(Me.L7)
        Me.GroupBox3.Controls.Add(Me.P6)
        Me.GroupBox3.Controls.Add(Me.L6)
        Me.GroupBox3.Controls.Add(Me.P5)
        Me.GroupBox3.Controls.Add(Me.L5)
        Me.GroupBox3.Controls.Add(Me.P4)
        Me.GroupBox3.Controls.Add(Me.L4)
        Me.GroupBox3.Controls.Add(Me.P3)
        Me.GroupBox3.Controls.Add(Me.L3)
        Me.GroupBox3.Controls.Add(Me.P2)
        Me.GroupBox3.Controls.Add(Me.L2)
        Me.GroupBox3.Controls.Add(Me.P1)
        Me.GroupBox3.Controls.Add(Me.L1)
        Me.GroupBox3.Controls.Add(Me.Type)
        Me.GroupBox3.Location = New System.Drawing.Point(464, 96)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(376, 304)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Paramètres de la projection"
        '
        'ProjID
        '
        Me.ProjID.BackColor = System.Drawing.Color.Transparent
        Me.ProjID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjID.Location = New System.Drawing.Point(184, 280)
        Me.ProjID.Name = "ProjID"
        Me.ProjID.Size = New System.Drawing.Size(56, 16)
        Me.ProjID.TabIndex = 53
        Me.ProjID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(8, 280)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(160, 16)
        Me.Label18.TabIndex = 52
        Me.Label18.Text = "Identifiant de la projection :"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P9
        '
        Me.P9.Location = New System.Drawing.Point(184, 248)
        Me.P9.Name = "P9"
        Me.P9.Size = New System.Drawing.Size(100, 16)
        Me.P9.TabIndex = 51
        '
        'L9
        '
        Me.L9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L9.Location = New System.Drawing.Point(16, 248)
        Me.L9.Name = "L9"
        Me.L9.Size = New System.Drawing.Size(152, 16)
        Me.L9.TabIndex = 50
        Me.L9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P8
        '
        Me.P8.Location = New System.Drawing.Point(184, 224)
        Me.P8.Name = "P8"
        Me.P8.Size = New System.Drawing.Size(100, 16)
        Me.P8.TabIndex = 49
        '
        'L8
        '
        Me.L8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L8.Location = New System.Drawing.Point(16, 224)
        Me.L8.Name = "L8"
        Me.L8.Size = New System.Drawing.Size(152, 16)
        Me.L8.TabIndex = 48
        Me.L8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P7
        '
        Me.P7.Location = New System.Drawing.Point(184, 200)
        Me.P7.Name = "P7"
        Me.P7.Size = New System.Drawing.Size(100, 16)
        Me.P7.TabIndex = 47
        '
        'L7
        '
        Me.L7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L7.Location = New System.Drawing.Point(16, 200)
        Me.L7.Name = "L7"
        Me.L7.Size = New System.Drawing.Size(152, 16)
        Me.L7.TabIndex = 46
        Me.L7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P6
        '
        Me.P6.Location = New System.Drawing.Point(184, 176)
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(100, 16)
        Me.P6.TabIndex = 45
        '
        'L6
        '
        Me.L6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L6.Location = New System.Drawing.Point(16, 176)
        Me.L6.Name = "L6"
        Me.L6.Size = New System.Drawing.Size(152, 16)
        Me.L6.TabIndex = 44
        Me.L6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P5
        '
        Me.P5.Location = New System.Drawing.Point(184, 152)
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(100, 16)
        Me.P5.TabIndex = 43
        '
        'L5
        '
        Me.L5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L5.Location = New System.Drawing.Point(16, 152)
        Me.L5.Name = "L5"
        Me.L5.Size = New System.Drawing.Size(152, 16)
        Me.L5.TabIndex = 42
        Me.L5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P4
        '
        Me.P4.Location = New System.Drawing.Point(184, 128)
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(100, 16)
        Me.P4.TabIndex = 41
        '
        'L4
        '
        Me.L4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L4.Location = New System.Drawing.Point(16, 128)
        Me.L4.Name = "L4"
        Me.L4.Size = New System.Drawing.Size(152, 16)
        Me.L4.TabIndex = 40
        Me.L4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P3
        '
        Me.P3.Location = New System.Drawing.Point(184, 104)
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(100, 16)
        Me.P3.TabIndex = 39
        '
        'L3
        '
        Me.L3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L3.Location = New System.Drawing.Point(16, 104)
        Me.L3.Name = "L3"
        Me.L3.Size = New System.Drawing.Size(152, 16)
        Me.L3.TabIndex = 38
        Me.L3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P2
        '
        Me.P2.Location = New System.Drawing.Point(184, 80)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(100, 16)
        Me.P2.TabIndex = 37
        '
        'L2
        '
        Me.L2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L2.Location = New System.Drawing.Point(16, 80)
        Me.L2.Name = "L2"
        Me.L2.Size = New System.Drawing.Size(152, 16)
        Me.L2.TabIndex = 36
        Me.L2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P1
        '
        Me.P1.Location = New System.Drawing.Point(184, 56)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(100, 16)
        Me.P1.TabIndex = 35
        '
        'L1
        '
        Me.L1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L1.Location = New System.Drawing.Point(16, 56)
        Me.L1.Name = "L1"
        Me.L1.Size = New System.Drawing.Size(152, 16)
        Me.L1.TabIndex = 34
        Me.L1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Type
        '
        Me.Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Type.Location = New System.Drawing.Point(16, 24)
        Me.Type.Name = "Type"
        Me.Type.Size = New System.Drawing.Size(344, 16)
        Me.Type.TabIndex = 33
        Me.Type.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 16)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Projection de destination"
        '
        'ProjectionDestination
        '
        Me.ProjectionDestination.Location = New System.Drawing.Point(8, 64)
        Me.ProjectionDestination.Name = "ProjectionDestination"
        Me.ProjectionDestination.Size = New System.Drawing.Size(288, 22)
        Me.ProjectionDestination.TabIndex = 38
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(680, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Unité de longueur"
        '
        'Unite
        '
        Me.Unite.Location = New System.Drawing.Point(680, 64)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(160, 22)
        Me.Unite.TabIndex = 40
        '
        'ProjectionSource
        '
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectionSource.Location = New System.Drawing.Point(8, 24)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.Size = New System.Drawing.Size(312, 16)
        Me.ProjectionSource.TabIndex = 42
        Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CoordSource
        '
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordSource.Location = New System.Drawing.Point(448, 24)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.Size = New System.Drawing.Size(192, 16)
        Me.CoordSource.TabIndex = 43
        Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(464, 408)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(184, 24)
        Me.Button3.TabIndex = 44
        Me.Button3.Text = "Appliquer sans transformer"
        Me.Button3.Texte = Nothing
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(304, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 16)
        Me.Label13.TabIndex = 46
        Me.Label13.Text = "Par pays"
        '
        'Pays
        '
        Me.Pays.Location = New System.Drawing.Point(304, 64)
        Me.Pays.Name = "Pays"
        Me.Pays.Size = New System.Drawing.Size(135, 22)
        Me.Pays.TabIndex = 45
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(304, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(135, 16)
        Me.Label16.TabIndex = 48
        Me.Label16.Text = "Par transformation"
        '
        'Transfo
        '
        Me.Transfo.Location = New System.Drawing.Point(304, 24)
        Me.Transfo.Name = "Transfo"
        Me.Transfo.Size = New System.Drawing.Size(135, 22)
        Me.Transfo.TabIndex = 47
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(16, 408)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(224, 24)
        Me.Button4.TabIndex = 49
        Me.Button4.Text = "Définir une nouvelle projection ..."
        Me.Button4.Texte = Nothing
        '
        'ChoixProjection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(850, 440)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "ChoixProjection"
        Me.Text = "Choix de la projection"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Angle As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ENom As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ELib As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Eb As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Ea As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Eappla As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DZ As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DY As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DX As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents DLIB As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents DNOM As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents RZ As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents RY As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents RX As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Type As System.Windows.Forms.Label
    Friend WithEvents P9 As System.Windows.Forms.Label
    Friend WithEvents L9 As System.Windows.Forms.Label
    Friend WithEvents P8 As System.Windows.Forms.Label
    Friend WithEvents L8 As System.Windows.Forms.Label
    Friend WithEvents P7 As System.Windows.Forms.Label
    Friend WithEvents L7 As System.Windows.Forms.Label
    Friend WithEvents P6 As System.Windows.Forms.Label
    Friend WithEvents L6 As System.Windows.Forms.Label
    Friend WithEvents P5 As System.Windows.Forms.Label
    Friend WithEvents L5 As System.Windows.Forms.Label
    Friend WithEvents P4 As System.Windows.Forms.Label
    Friend WithEvents L4 As System.Windows.Forms.Label
    Friend WithEvents P3 As System.Windows.Forms.Label
    Friend WithEvents L3 As System.Windows.Forms.Label
    Friend WithEvents P2 As System.Windows.Forms.Label
    Friend WithEvents L2 As System.Windows.Forms.Label
    Friend WithEvents P1 As System.Windows.Forms.Label
    Friend WithEvents L1 As System.Windows.Forms.Label
    Friend WithEvents SHIFTGREEN As System.Windows.Forms.Label
    Friend WithEvents SCALEFACT As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ProjectionDestination As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Unite As System.Windows.Forms.ComboBox
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents CoordDestination As System.Windows.Forms.ComboBox
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Pays As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Transfo As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents ProjID As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
End Class
End Namespace
