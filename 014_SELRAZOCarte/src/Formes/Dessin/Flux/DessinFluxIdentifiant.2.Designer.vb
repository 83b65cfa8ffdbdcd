Imports SELRAZO.Windows.Forms
Imports SELRAZO.Config
Imports System.ComponentModel
Namespace Formes.Dessin.Flux
    Partial Class DessinFluxIdentifiant
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinFluxIdentifiant))
            Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Label1 = New System.Windows.Forms.Label()
            Me.ListeID = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.AddID = New SELRAZO.Windows.Forms.TextBox()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.HBBand1 = New SELRAZO.Windows.Forms.HoverButtonBand()
            Me.HoverGradientButton4 = New SELRAZO.Windows.Forms.HoverGradientButton()
            Me.HoverGradientButton3 = New SELRAZO.Windows.Forms.HoverGradientButton()
            Me.HGButton118 = New SELRAZO.Windows.Forms.HoverGradientButton()
            Me.HGButton119 = New SELRAZO.Windows.Forms.HoverGradientButton()
            Me.PanelControls.SuspendLayout()
            Me.HBBand1.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.HBBand1)
            Me.PanelControls.Controls.Add(Me.ListeID)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.AddID)
            Me.PanelControls.Controls.Add(Me.Label3)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Size = New System.Drawing.Size(180, 133)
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
            Me.Button2.Location = New System.Drawing.Point(97, 156)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(80, 24)
            Me.Button2.TabIndex = 225
            Me.Button2.Text = "Fermer"
            Me.Button2.Texte = Nothing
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
            Me.Button1.Location = New System.Drawing.Point(9, 156)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(80, 24)
            Me.Button1.TabIndex = 224
            Me.Button1.Text = "Appliquer"
            Me.Button1.Texte = Nothing
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.Transparent
            Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(5, 112)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(168, 41)
            Me.Label1.TabIndex = 223
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'ListeID
            '
            Me.ListeID.Location = New System.Drawing.Point(5, 19)
            Me.ListeID.Name = "ListeID"
            Me.ListeID.Size = New System.Drawing.Size(168, 22)
            Me.ListeID.TabIndex = 234
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Transparent
            Me.Label2.Location = New System.Drawing.Point(5, 3)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(168, 16)
            Me.Label2.TabIndex = 233
            Me.Label2.Text = "Liste des identifiants du groupe"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'AddID
            '
            Me.AddID.BackColor = System.Drawing.Color.White
            Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
            Me.AddID.Lines = New String(-1) {}
            Me.AddID.Location = New System.Drawing.Point(5, 57)
            Me.AddID.Name = "AddID"
            Me.AddID.Size = New System.Drawing.Size(168, 20)
            Me.AddID.TabIndex = 232
            '
            'Label3
            '
            Me.Label3.BackColor = System.Drawing.Color.Transparent
            Me.Label3.Location = New System.Drawing.Point(5, 40)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(120, 18)
            Me.Label3.TabIndex = 231
            Me.Label3.Text = "Identifiant à ajouter"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'HBBand1
            '
            Me.HBBand1.AutoArrange = True
            Me.HBBand1.AutoArrangeButtonSpace = 2
            Me.HBBand1.AutoArrangMargin = 10
            Me.HBBand1.BackColor = System.Drawing.Color.Transparent
            Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
            Me.HBBand1.BackColor2 = System.Drawing.Color.White
            Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
            Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
            Me.HBBand1.Controls.Add(Me.HGButton118)
            Me.HBBand1.Controls.Add(Me.HGButton119)
            Me.HBBand1.Location = New System.Drawing.Point(3, 83)
            Me.HBBand1.Name = "HBBand1"
            Me.HBBand1.Size = New System.Drawing.Size(125, 27)
            Me.HBBand1.TabIndex = 235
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
            Me.HoverGradientButton4.Location = New System.Drawing.Point(10, 2)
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
            Me.HoverGradientButton3.Location = New System.Drawing.Point(36, 2)
            Me.HoverGradientButton3.Name = "HoverGradientButton3"
            Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
            Me.HoverGradientButton3.TabIndex = 16
            Me.HoverGradientButton3.Tag = "C_DESSIN"
            Me.HoverGradientButton3.ToolTipActive = True
            Me.HoverGradientButton3.ToolTipText = "Dessiner des points"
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
            Me.HGButton118.Location = New System.Drawing.Point(62, 2)
            Me.HGButton118.Name = "HGButton118"
            Me.HGButton118.Size = New System.Drawing.Size(24, 24)
            Me.HGButton118.TabIndex = 13
            Me.HGButton118.Tag = "C_SUPPRZONE"
            Me.HGButton118.ToolTipActive = True
            Me.HGButton118.ToolTipText = "Supprimer la zone"
            '
            'HGButton119
            '
            Me.HGButton119.BackColor1 = System.Drawing.Color.White
            Me.HGButton119.BackColor2 = System.Drawing.SystemColors.Control
            Me.HGButton119.BorderHover = True
            Me.HGButton119.BorderHoverColor = System.Drawing.Color.Red
            Me.HGButton119.BorderNormal = True
            Me.HGButton119.HoverForeColor = System.Drawing.Color.Empty
            Me.HGButton119.Image = CType(resources.GetObject("HGButton119.Image"), System.Drawing.Image)
            Me.HGButton119.ImageIndex = 82
            Me.HGButton119.ImageString = "Add"
            Me.HGButton119.Location = New System.Drawing.Point(88, 2)
            Me.HGButton119.Name = "HGButton119"
            Me.HGButton119.Size = New System.Drawing.Size(24, 24)
            Me.HGButton119.TabIndex = 12
            Me.HGButton119.Tag = "C_FINALISER"
            Me.HGButton119.ToolTipActive = True
            Me.HGButton119.ToolTipText = "Finaliser la zone"
            '
            'DessinFluxIdentifiant
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(180, 183)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "DessinFluxIdentifiant"
            Me.Text = "Dessin de flux"
            Me.PanelControls.ResumeLayout(False)
            Me.HBBand1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
