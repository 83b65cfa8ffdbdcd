Namespace Formes.Dessin.Flux
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinFluxIdentifiantsChemin
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LX As System.Windows.Forms.Label
    Friend WithEvents LY As System.Windows.Forms.Label
    Friend WithEvents TY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsLongLat As System.Windows.Forms.CheckBox
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton8 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton9 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton10 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton11 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton118 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinFluxIdentifiantsChemin))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.AddID = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListeID = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TX = New Selrazo.Windows.Forms.TextBox
        Me.LX = New System.Windows.Forms.Label
        Me.LY = New System.Windows.Forms.Label
        Me.TY = New Selrazo.Windows.Forms.TextBox
        Me.IsLongLat = New System.Windows.Forms.CheckBox
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HGButton118 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton7 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton8 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton9 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton10 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton11 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HBBand1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(72, 256)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 225
        Me.Button2.Text = "Fermer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 224)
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
        Me.AddID.Size = New System.Drawing.Size(168, 32)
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
        Me.ListeID.Size = New System.Drawing.Size(168, 22)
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
        Me.TX.Location = New System.Drawing.Point(64, 136)
        Me.TX.Name = "TX"
        Me.TX.Size = New System.Drawing.Size(112, 24)
        Me.TX.TabIndex = 229
        '
        'LX
        '
        Me.LX.BackColor = System.Drawing.Color.Transparent
        Me.LX.Location = New System.Drawing.Point(0, 136)
        Me.LX.Name = "LX"
        Me.LX.Size = New System.Drawing.Size(56, 24)
        Me.LX.TabIndex = 230
        Me.LX.Text = "Longitude"
        Me.LX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LY
        '
        Me.LY.BackColor = System.Drawing.Color.Transparent
        Me.LY.Location = New System.Drawing.Point(0, 160)
        Me.LY.Name = "LY"
        Me.LY.Size = New System.Drawing.Size(56, 24)
        Me.LY.TabIndex = 232
        Me.LY.Text = "Latitude"
        Me.LY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TY
        '
        Me.TY.BackColor = System.Drawing.Color.White
        Me.TY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TY.Lines = New String(-1) {}
        Me.TY.Location = New System.Drawing.Point(64, 160)
        Me.TY.Name = "TY"
        Me.TY.Size = New System.Drawing.Size(112, 24)
        Me.TY.TabIndex = 231
        '
        'IsLongLat
        '
        Me.IsLongLat.BackColor = System.Drawing.Color.Transparent
        Me.IsLongLat.Location = New System.Drawing.Point(8, 192)
        Me.IsLongLat.Name = "IsLongLat"
        Me.IsLongLat.Size = New System.Drawing.Size(160, 24)
        Me.IsLongLat.TabIndex = 233
        Me.IsLongLat.Text = "Coordonnées en Longitude / Latitude"
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangMargin = 10
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HGButton118)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton7)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton8)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton9)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton10)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton11)
        Me.HBBand1.Location = New System.Drawing.Point(0, 0)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(224, 32)
        Me.HBBand1.TabIndex = 234
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = True
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = True
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.Image = CType(resources.GetObject("HoverGradientButton6.Image"), System.Drawing.Image)
        Me.HoverGradientButton6.ImageIndex = 50
        Me.HoverGradientButton6.ImageString = "NuagePoints"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(10, 4)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 22
        Me.HoverGradientButton6.Tag = "C_AJOUTER"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HoverGradientButton6.ToolTipText = "Ajouter / Modifier"
        '
        'HGButton118
        '
        Me.HGButton118.BackColor1 = System.Drawing.Color.White
        Me.HGButton118.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton118.BorderHover = True
        Me.HGButton118.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton118.BorderNormal = True
        Me.HGButton118.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton118.Image = CType(resources.GetObject("HGButton118.Image"), System.Drawing.Image)
        Me.HGButton118.ImageIndex = 14
        Me.HGButton118.Location = New System.Drawing.Point(36, 4)
        Me.HGButton118.Name = "HGButton118"
        Me.HGButton118.Size = New System.Drawing.Size(24, 24)
        Me.HGButton118.TabIndex = 21
        Me.HGButton118.Tag = "C_SUPPRFLUX"
        Me.HGButton118.ToolTipActive = True
        Me.HGButton118.ToolTipText = "Supprimer la zone"
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = True
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = True
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.Image = CType(resources.GetObject("HoverGradientButton2.Image"), System.Drawing.Image)
        Me.HoverGradientButton2.ImageIndex = 79
        Me.HoverGradientButton2.ImageString = "FlecheNormale"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(62, 4)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 17
        Me.HoverGradientButton2.Tag = "C_NORMAL"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Mode normal"
        '
        'HoverGradientButton7
        '
        Me.HoverGradientButton7.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton7.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton7.BorderHover = True
        Me.HoverGradientButton7.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton7.BorderNormal = True
        Me.HoverGradientButton7.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton7.Image = CType(resources.GetObject("HoverGradientButton7.Image"), System.Drawing.Image)
        Me.HoverGradientButton7.ImageIndex = 73
        Me.HoverGradientButton7.ImageString = "Crayon"
        Me.HoverGradientButton7.Location = New System.Drawing.Point(88, 4)
        Me.HoverGradientButton7.Name = "HoverGradientButton7"
        Me.HoverGradientButton7.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton7.TabIndex = 16
        Me.HoverGradientButton7.Tag = "C_DESSIN"
        Me.HoverGradientButton7.ToolTipActive = True
        Me.HoverGradientButton7.ToolTipText = "Dessiner des points"
        '
        'HoverGradientButton8
        '
        Me.HoverGradientButton8.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton8.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton8.BorderHover = True
        Me.HoverGradientButton8.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton8.BorderNormal = True
        Me.HoverGradientButton8.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton8.Image = CType(resources.GetObject("HoverGradientButton8.Image"), System.Drawing.Image)
        Me.HoverGradientButton8.ImageIndex = 84
        Me.HoverGradientButton8.ImageString = "InsererPoint"
        Me.HoverGradientButton8.Location = New System.Drawing.Point(114, 4)
        Me.HoverGradientButton8.Name = "HoverGradientButton8"
        Me.HoverGradientButton8.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton8.TabIndex = 15
        Me.HoverGradientButton8.Tag = "C_INSERTAV"
        Me.HoverGradientButton8.ToolTipActive = True
        Me.HoverGradientButton8.ToolTipText = "Insérez avant"
        '
        'HoverGradientButton9
        '
        Me.HoverGradientButton9.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton9.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton9.BorderHover = True
        Me.HoverGradientButton9.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton9.BorderNormal = True
        Me.HoverGradientButton9.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton9.Image = CType(resources.GetObject("HoverGradientButton9.Image"), System.Drawing.Image)
        Me.HoverGradientButton9.ImageIndex = 84
        Me.HoverGradientButton9.ImageString = "InsererPoint"
        Me.HoverGradientButton9.Location = New System.Drawing.Point(140, 4)
        Me.HoverGradientButton9.Name = "HoverGradientButton9"
        Me.HoverGradientButton9.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton9.TabIndex = 14
        Me.HoverGradientButton9.Tag = "C_INSERTAP"
        Me.HoverGradientButton9.ToolTipActive = True
        Me.HoverGradientButton9.ToolTipText = "Insérez après"
        '
        'HoverGradientButton10
        '
        Me.HoverGradientButton10.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton10.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton10.BorderHover = True
        Me.HoverGradientButton10.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton10.BorderNormal = True
        Me.HoverGradientButton10.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton10.Image = CType(resources.GetObject("HoverGradientButton10.Image"), System.Drawing.Image)
        Me.HoverGradientButton10.ImageIndex = 83
        Me.HoverGradientButton10.ImageString = "DeplacementPoint"
        Me.HoverGradientButton10.Location = New System.Drawing.Point(166, 4)
        Me.HoverGradientButton10.Name = "HoverGradientButton10"
        Me.HoverGradientButton10.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton10.TabIndex = 20
        Me.HoverGradientButton10.Tag = "C_DEPLACER"
        Me.HoverGradientButton10.ToolTipActive = True
        Me.HoverGradientButton10.ToolTipText = "Déplacer un point"
        '
        'HoverGradientButton11
        '
        Me.HoverGradientButton11.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton11.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton11.BorderHover = True
        Me.HoverGradientButton11.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton11.BorderNormal = True
        Me.HoverGradientButton11.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton11.Image = CType(resources.GetObject("HoverGradientButton11.Image"), System.Drawing.Image)
        Me.HoverGradientButton11.ImageIndex = 15
        Me.HoverGradientButton11.ImageString = "SupprimerPoint"
        Me.HoverGradientButton11.Location = New System.Drawing.Point(192, 4)
        Me.HoverGradientButton11.Name = "HoverGradientButton11"
        Me.HoverGradientButton11.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton11.TabIndex = 10
        Me.HoverGradientButton11.Tag = "C_SUPPRPT"
        Me.HoverGradientButton11.ToolTipActive = True
        Me.HoverGradientButton11.ToolTipText = "Supprimer un point"
        '
        'DessinFluxIdentifiantsChemin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(226, 290)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.IsLongLat)
        Me.PanelControls.Controls.Add(Me.LY)
        Me.PanelControls.Controls.Add(Me.TY)
        Me.PanelControls.Controls.Add(Me.LX)
        Me.PanelControls.Controls.Add(Me.TX)
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinFluxIdentifiantsChemin"
        Me.Text = "Chemin de flux"
        Me.HBBand1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
