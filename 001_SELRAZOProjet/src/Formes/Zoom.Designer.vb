Option Strict Off
Option Explicit On

Namespace Formes
Partial Class Zoom
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Zoom))
        Me.IsSelection = New System.Windows.Forms.RadioButton
        Me.IsCoordonnees = New System.Windows.Forms.RadioButton
        Me.COORDONNEES = New System.Windows.Forms.GroupBox
        Me.H = New Selrazo.Windows.Forms.TextBox
        Me.W = New Selrazo.Windows.Forms.TextBox
        Me.Y = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.X = New Selrazo.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CENTREXY = New System.Windows.Forms.GroupBox
        Me.PctXY = New Selrazo.Windows.Forms.TextBox
        Me.CentreY = New Selrazo.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.CentreX = New Selrazo.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.CENTRELL = New System.Windows.Forms.GroupBox
        Me.PctLL = New Selrazo.Windows.Forms.TextBox
        Me.CentreLat = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CentreLong = New Selrazo.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.IsCentreXY = New System.Windows.Forms.RadioButton
        Me.IsCentreLL = New System.Windows.Forms.RadioButton
        Me.COORDONNEES.SuspendLayout()
        Me.CENTREXY.SuspendLayout()
        Me.CENTRELL.SuspendLayout()
        Me.SuspendLayout()
        '
        'IsSelection
        '
        Me.IsSelection.BackColor = System.Drawing.Color.Transparent
        Me.IsSelection.Location = New System.Drawing.Point(8, 8)
        Me.IsSelection.Name = "IsSelection"
        Me.IsSelection.Size = New System.Drawing.Size(200, 24)
        Me.IsSelection.TabIndex = 0
        Me.IsSelection.Text = "Le zoom est appliqué à la sélection d'objets"
        '
        'IsCoordonnees
        '
        Me.IsCoordonnees.BackColor = System.Drawing.Color.Transparent
        Me.IsCoordonnees.Location = New System.Drawing.Point(8, 40)
        Me.IsCoordonnees.Name = "IsCoordonnees"
        Me.IsCoordonnees.Size = New System.Drawing.Size(208, 40)
        Me.IsCoordonnees.TabIndex = 1
        Me.IsCoordonnees.Text = "Le zoom est appliqué au rectangle défini par ses coordonnées X, Y, Width et Heigh" & _
            "t"
        '
        'COORDONNEES
        '
        Me.COORDONNEES.BackColor = System.Drawing.Color.Transparent
        Me.COORDONNEES.Controls.Add(Me.H)
        Me.COORDONNEES.Controls.Add(Me.W)
        Me.COORDONNEES.Controls.Add(Me.Y)
        Me.COORDONNEES.Controls.Add(Me.Label3)
        Me.COORDONNEES.Controls.Add(Me.Label2)
        Me.COORDONNEES.Controls.Add(Me.Label1)
        Me.COORDONNEES.Controls.Add(Me.X)
        Me.COORDONNEES.Controls.Add(Me.Label13)
        Me.COORDONNEES.Location = New System.Drawing.Point(224, 8)
        Me.COORDONNEES.Name = "COORDONNEES"
        Me.COORDONNEES.Size = New System.Drawing.Size(208, 152)
        Me.COORDONNEES.TabIndex = 2
        Me.COORDONNEES.TabStop = False
        Me.COORDONNEES.Text = "Coordonnées"
        '
        'H
        '
        Me.H.BackColor = System.Drawing.Color.White
        Me.H.ForeColor = System.Drawing.SystemColors.WindowText
        Me.H.Lines = New String(-1) {}
        Me.H.Location = New System.Drawing.Point(72, 120)
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(128, 24)
        Me.H.TabIndex = 216
        '
        'W
        '
        Me.W.BackColor = System.Drawing.Color.White
        Me.W.ForeColor = System.Drawing.SystemColors.WindowText
        Me.W.Lines = New String(-1) {}
        Me.W.Location = New System.Drawing.Point(72, 88)
        Me.W.Name = "W"
        Me.W.Size = New System.Drawing.Size(128, 24)
        Me.W.TabIndex = 215
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Y.Lines = New String(-1) {}
        Me.Y.Location = New System.Drawing.Point(72, 56)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(128, 24)
        Me.Y.TabIndex = 214
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 24)
        Me.Label3.TabIndex = 213
        Me.Label3.Text = "Hauteur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 24)
        Me.Label2.TabIndex = 212
        Me.Label2.Text = "Largeur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 24)
        Me.Label1.TabIndex = 211
        Me.Label1.Text = "Y"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.ForeColor = System.Drawing.SystemColors.WindowText
        Me.X.Lines = New String(-1) {}
        Me.X.Location = New System.Drawing.Point(72, 24)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(128, 24)
        Me.X.TabIndex = 210
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 24)
        Me.Label13.TabIndex = 209
        Me.Label13.Text = "X"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(120, 184)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 40)
        Me.Fermer.TabIndex = 190
        Me.Fermer.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(8, 184)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 40)
        Me.Button1.TabIndex = 189
        Me.Button1.Text = "Appliquer"
        '
        'CENTREXY
        '
        Me.CENTREXY.BackColor = System.Drawing.Color.Transparent
        Me.CENTREXY.Controls.Add(Me.PctXY)
        Me.CENTREXY.Controls.Add(Me.CentreY)
        Me.CENTREXY.Controls.Add(Me.Label5)
        Me.CENTREXY.Controls.Add(Me.Label6)
        Me.CENTREXY.Controls.Add(Me.CentreX)
        Me.CENTREXY.Controls.Add(Me.Label7)
        Me.CENTREXY.Location = New System.Drawing.Point(224, 8)
        Me.CENTREXY.Name = "CENTREXY"
        Me.CENTREXY.Size = New System.Drawing.Size(208, 128)
        Me.CENTREXY.TabIndex = 191
        Me.CENTREXY.TabStop = False
        Me.CENTREXY.Text = "Centre X/Y"
        '
        'PctXY
        '
        Me.PctXY.BackColor = System.Drawing.Color.White
        Me.PctXY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PctXY.Lines = New String(-1) {}
        Me.PctXY.Location = New System.Drawing.Point(72, 88)
        Me.PctXY.Name = "PctXY"
        Me.PctXY.Size = New System.Drawing.Size(72, 24)
        Me.PctXY.TabIndex = 215
        '
        'CentreY
        '
        Me.CentreY.BackColor = System.Drawing.Color.White
        Me.CentreY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CentreY.Lines = New String(-1) {}
        Me.CentreY.Location = New System.Drawing.Point(72, 56)
        Me.CentreY.Name = "CentreY"
        Me.CentreY.Size = New System.Drawing.Size(128, 24)
        Me.CentreY.TabIndex = 214
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 24)
        Me.Label5.TabIndex = 212
        Me.Label5.Text = "Pct"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 24)
        Me.Label6.TabIndex = 211
        Me.Label6.Text = "Y"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CentreX
        '
        Me.CentreX.BackColor = System.Drawing.Color.White
        Me.CentreX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CentreX.Lines = New String(-1) {}
        Me.CentreX.Location = New System.Drawing.Point(72, 24)
        Me.CentreX.Name = "CentreX"
        Me.CentreX.Size = New System.Drawing.Size(128, 24)
        Me.CentreX.TabIndex = 210
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 24)
        Me.Label7.TabIndex = 209
        Me.Label7.Text = "X"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CENTRELL
        '
        Me.CENTRELL.BackColor = System.Drawing.Color.Transparent
        Me.CENTRELL.Controls.Add(Me.PctLL)
        Me.CENTRELL.Controls.Add(Me.CentreLat)
        Me.CENTRELL.Controls.Add(Me.Label4)
        Me.CENTRELL.Controls.Add(Me.Label8)
        Me.CENTRELL.Controls.Add(Me.CentreLong)
        Me.CENTRELL.Controls.Add(Me.Label9)
        Me.CENTRELL.Location = New System.Drawing.Point(224, 8)
        Me.CENTRELL.Name = "CENTRELL"
        Me.CENTRELL.Size = New System.Drawing.Size(208, 128)
        Me.CENTRELL.TabIndex = 192
        Me.CENTRELL.TabStop = False
        Me.CENTRELL.Text = "Centre Longitude / Latitude"
        '
        'PctLL
        '
        Me.PctLL.BackColor = System.Drawing.Color.White
        Me.PctLL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PctLL.Lines = New String(-1) {}
        Me.PctLL.Location = New System.Drawing.Point(88, 88)
        Me.PctLL.Name = "PctLL"
        Me.PctLL.Size = New System.Drawing.Size(72, 24)
        Me.PctLL.TabIndex = 215
        '
        'CentreLat
        '
        Me.CentreLat.BackColor = System.Drawing.Color.White
        Me.CentreLat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CentreLat.Lines = New String(-1) {}
        Me.CentreLat.Location = New System.Drawing.Point(88, 56)
        Me.CentreLat.Name = "CentreLat"
        Me.CentreLat.Size = New System.Drawing.Size(112, 24)
        Me.CentreLat.TabIndex = 214
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 24)
        Me.Label4.TabIndex = 212
        Me.Label4.Text = "Pct"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 24)
        Me.Label8.TabIndex = 211
        Me.Label8.Text = "Latitude"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CentreLong
        '
        Me.CentreLong.BackColor = System.Drawing.Color.White
        Me.CentreLong.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CentreLong.Lines = New String(-1) {}
        Me.CentreLong.Location = New System.Drawing.Point(88, 24)
        Me.CentreLong.Name = "CentreLong"
        Me.CentreLong.Size = New System.Drawing.Size(112, 24)
        Me.CentreLong.TabIndex = 210
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 24)
        Me.Label9.TabIndex = 209
        Me.Label9.Text = "Longitude"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsCentreXY
        '
        Me.IsCentreXY.BackColor = System.Drawing.Color.Transparent
        Me.IsCentreXY.Location = New System.Drawing.Point(8, 88)
        Me.IsCentreXY.Name = "IsCentreXY"
        Me.IsCentreXY.Size = New System.Drawing.Size(208, 40)
        Me.IsCentreXY.TabIndex = 193
        Me.IsCentreXY.Text = "Le zoom est défini en fonction des coordonnées d'un point et d'un facteur de zoom" & _
            ""
        '
        'IsCentreLL
        '
        Me.IsCentreLL.BackColor = System.Drawing.Color.Transparent
        Me.IsCentreLL.Location = New System.Drawing.Point(8, 136)
        Me.IsCentreLL.Name = "IsCentreLL"
        Me.IsCentreLL.Size = New System.Drawing.Size(208, 40)
        Me.IsCentreLL.TabIndex = 194
        Me.IsCentreLL.Text = "Le zoom est défini en fonction de la longitude, de la latitude et d'un facteur de " & _
            "zoom "
        '
        'Zoom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 232)
        Me.PanelControls.Controls.Add(Me.IsCentreLL)
        Me.PanelControls.Controls.Add(Me.IsCentreXY)
        Me.PanelControls.Controls.Add(Me.CENTRELL)
        Me.PanelControls.Controls.Add(Me.CENTREXY)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.COORDONNEES)
        Me.PanelControls.Controls.Add(Me.IsCoordonnees)
        Me.PanelControls.Controls.Add(Me.IsSelection)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Zoom"
        Me.Text = "Zoom"
        Me.COORDONNEES.ResumeLayout(False)
        Me.CENTREXY.ResumeLayout(False)
        Me.CENTRELL.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents IsSelection As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents X As Selrazo.Windows.Forms.TextBox
    Public WithEvents Y As Selrazo.Windows.Forms.TextBox
    Public WithEvents W As Selrazo.Windows.Forms.TextBox
    Public WithEvents H As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents COORDONNEES As System.Windows.Forms.GroupBox
    Friend WithEvents CENTREXY As System.Windows.Forms.GroupBox
    Friend WithEvents CENTRELL As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents IsCoordonnees As System.Windows.Forms.RadioButton
    Public WithEvents PctXY As Selrazo.Windows.Forms.TextBox
    Public WithEvents CentreY As Selrazo.Windows.Forms.TextBox
    Public WithEvents CentreX As Selrazo.Windows.Forms.TextBox
    Public WithEvents PctLL As Selrazo.Windows.Forms.TextBox
    Public WithEvents CentreLat As Selrazo.Windows.Forms.TextBox
    Public WithEvents CentreLong As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsCentreXY As System.Windows.Forms.RadioButton
    Friend WithEvents IsCentreLL As System.Windows.Forms.RadioButton
#End Region

End Class
End Namespace
