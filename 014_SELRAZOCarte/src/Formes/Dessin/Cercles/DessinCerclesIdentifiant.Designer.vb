Namespace Formes.Dessin.Cercles
Partial Class DessinCerclesIdentifiant
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton117 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LX As System.Windows.Forms.Label
    Friend WithEvents LY As System.Windows.Forms.Label
    Friend WithEvents TY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsLongLat As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Rayon As Selrazo.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinCerclesIdentifiant))
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HGButton117 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddID = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListeID = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TX = New Selrazo.Windows.Forms.TextBox()
        Me.LX = New System.Windows.Forms.Label()
        Me.LY = New System.Windows.Forms.Label()
        Me.TY = New Selrazo.Windows.Forms.TextBox()
        Me.IsLongLat = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Rayon = New Selrazo.Windows.Forms.TextBox()
        Me.PanelControls.SuspendLayout()
        Me.HBBand1.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Rayon)
        Me.PanelControls.Controls.Add(Me.IsLongLat)
        Me.PanelControls.Controls.Add(Me.LY)
        Me.PanelControls.Controls.Add(Me.TY)
        Me.PanelControls.Controls.Add(Me.LX)
        Me.PanelControls.Controls.Add(Me.TX)
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(210, 272)
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangMargin = 10
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Controls.Add(Me.HGButton117)
        Me.HBBand1.Location = New System.Drawing.Point(0, 0)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(120, 32)
        Me.HBBand1.TabIndex = 226
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = True
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = True
        Me.HoverGradientButton6.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.HoverGradientButton6.ForeColor = System.Drawing.Color.Black
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.Image = CType(resources.GetObject("HoverGradientButton6.Image"), System.Drawing.Image)
        Me.HoverGradientButton6.ImageIndex = 50
        Me.HoverGradientButton6.ImageString = "Add"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(10, 4)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 19
        Me.HoverGradientButton6.Tag = "C_AJOUTER"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HoverGradientButton6.ToolTipText = "Ajouter / Modifier"
        '
        'HoverGradientButton4
        '
        Me.HoverGradientButton4.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton4.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton4.BorderHover = True
        Me.HoverGradientButton4.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton4.BorderNormal = True
        Me.HoverGradientButton4.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton4.Image = CType(resources.GetObject("HoverGradientButton4.Image"), System.Drawing.Image)
        Me.HoverGradientButton4.ImageIndex = 79
        Me.HoverGradientButton4.ImageString = "FlecheNormale"
        Me.HoverGradientButton4.Location = New System.Drawing.Point(36, 4)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton4.TabIndex = 17
        Me.HoverGradientButton4.Tag = "C_NORMAL"
        Me.HoverGradientButton4.ToolTipActive = True
        Me.HoverGradientButton4.ToolTipText = "Mode normal"
        '
        'HoverGradientButton3
        '
        Me.HoverGradientButton3.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton3.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton3.BorderHover = True
        Me.HoverGradientButton3.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton3.BorderNormal = True
        Me.HoverGradientButton3.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton3.Image = CType(resources.GetObject("HoverGradientButton3.Image"), System.Drawing.Image)
        Me.HoverGradientButton3.ImageIndex = 73
        Me.HoverGradientButton3.ImageString = "Crayon"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(62, 4)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 16
        Me.HoverGradientButton3.Tag = "C_DESSIN"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HoverGradientButton3.ToolTipText = "Dessiner des points"
        '
        'HGButton117
        '
        Me.HGButton117.BackColor1 = System.Drawing.Color.White
        Me.HGButton117.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton117.BorderHover = True
        Me.HGButton117.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton117.BorderNormal = True
        Me.HGButton117.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton117.Image = CType(resources.GetObject("HGButton117.Image"), System.Drawing.Image)
        Me.HGButton117.ImageIndex = 15
        Me.HGButton117.ImageString = "SupprimerPoint"
        Me.HGButton117.Location = New System.Drawing.Point(88, 4)
        Me.HGButton117.Name = "HGButton117"
        Me.HGButton117.Size = New System.Drawing.Size(24, 24)
        Me.HGButton117.TabIndex = 10
        Me.HGButton117.Tag = "C_SUPPRPT"
        Me.HGButton117.ToolTipActive = True
        Me.HGButton117.ToolTipText = "Supprimer le point"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(112, 296)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 225
        Me.Button2.Text = "Fermer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 264)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 24)
        Me.Label1.TabIndex = 223
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AddID
        '
        Me.AddID.BackColor = System.Drawing.Color.White
        Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddID.Lines = New String(-1) {}
        Me.AddID.Location = New System.Drawing.Point(8, 88)
        Me.AddID.Multiline = True
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(192, 32)
        Me.AddID.TabIndex = 222
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 221
        Me.Label3.Text = "Identifiant à ajouter"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeID
        '
        Me.ListeID.Location = New System.Drawing.Point(8, 48)
        Me.ListeID.Name = "ListeID"
        Me.ListeID.Size = New System.Drawing.Size(192, 22)
        Me.ListeID.TabIndex = 228
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 227
        Me.Label2.Text = "Liste des identifiants du groupe"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TX
        '
        Me.TX.BackColor = System.Drawing.Color.White
        Me.TX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TX.Lines = New String(-1) {}
        Me.TX.Location = New System.Drawing.Point(80, 176)
        Me.TX.Name = "TX"
        Me.TX.Size = New System.Drawing.Size(124, 24)
        Me.TX.TabIndex = 229
        '
        'LX
        '
        Me.LX.BackColor = System.Drawing.Color.Transparent
        Me.LX.Location = New System.Drawing.Point(8, 176)
        Me.LX.Name = "LX"
        Me.LX.Size = New System.Drawing.Size(64, 24)
        Me.LX.TabIndex = 230
        Me.LX.Text = "Longitude"
        Me.LX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LY
        '
        Me.LY.BackColor = System.Drawing.Color.Transparent
        Me.LY.Location = New System.Drawing.Point(8, 200)
        Me.LY.Name = "LY"
        Me.LY.Size = New System.Drawing.Size(64, 24)
        Me.LY.TabIndex = 232
        Me.LY.Text = "Latitude"
        Me.LY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TY
        '
        Me.TY.BackColor = System.Drawing.Color.White
        Me.TY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TY.Lines = New String(-1) {}
        Me.TY.Location = New System.Drawing.Point(80, 200)
        Me.TY.Name = "TY"
        Me.TY.Size = New System.Drawing.Size(124, 24)
        Me.TY.TabIndex = 231
        '
        'IsLongLat
        '
        Me.IsLongLat.BackColor = System.Drawing.Color.Transparent
        Me.IsLongLat.Location = New System.Drawing.Point(8, 232)
        Me.IsLongLat.Name = "IsLongLat"
        Me.IsLongLat.Size = New System.Drawing.Size(192, 24)
        Me.IsLongLat.TabIndex = 233
        Me.IsLongLat.Text = "Coordonnées en Longitude / Latitude"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 24)
        Me.Label4.TabIndex = 235
        Me.Label4.Text = "Rayon"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Rayon
        '
        Me.Rayon.BackColor = System.Drawing.Color.White
        Me.Rayon.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rayon.Lines = New String(-1) {}
        Me.Rayon.Location = New System.Drawing.Point(80, 128)
        Me.Rayon.Name = "Rayon"
        Me.Rayon.Size = New System.Drawing.Size(124, 24)
        Me.Rayon.TabIndex = 234
        '
        'DessinCerclesIdentifiant
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(210, 322)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinCerclesIdentifiant"
        Me.Text = "Cercles"
        Me.PanelControls.ResumeLayout(False)
        Me.HBBand1.ResumeLayout(False)

    End Sub
End Class
End Namespace
