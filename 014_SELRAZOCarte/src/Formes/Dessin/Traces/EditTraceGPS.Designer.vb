Namespace Formes.Dessin.Traces
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditTraceGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents P2 As System.Windows.Forms.PictureBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditTraceGPS))
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.IsFond = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.VInst = New System.Windows.Forms.Label()
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton12 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton11 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton10 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton7 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton8 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton9 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HGButton117 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton1 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TempsPos = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Denivm = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Denivp = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Distance1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Altitude = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.P2 = New System.Windows.Forms.PictureBox()
        Me.PanelControls.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.HBBand1.SuspendLayout
        Me.Panel3.SuspendLayout
        CType(Me.P2,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel3)
        Me.PanelControls.Controls.Add(Me.Panel5)
        Me.PanelControls.Size = New System.Drawing.Size(947, 438)
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.IsFond)
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Controls.Add(Me.VInst)
        Me.Panel5.Controls.Add(Me.HBBand1)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me.TempsPos)
        Me.Panel5.Controls.Add(Me.Label15)
        Me.Panel5.Controls.Add(Me.Denivm)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Denivp)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.Distance1)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.Altitude)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.Button1)
        Me.Panel5.Controls.Add(Me.Button2)
        Me.Panel5.Controls.Add(Me.Fermer)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 385)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(947, 53)
        Me.Panel5.TabIndex = 300
        '
        'IsFond
        '
        Me.IsFond.AutoSize = true
        Me.IsFond.Location = New System.Drawing.Point(630, 32)
        Me.IsFond.Name = "IsFond"
        Me.IsFond.Size = New System.Drawing.Size(66, 18)
        Me.IsFond.TabIndex = 302
        Me.IsFond.Text = "Afficher"
        Me.IsFond.UseVisualStyleBackColor = true
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 14)
        Me.Label1.TabIndex = 301
        Me.Label1.Text = "info"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VInst
        '
        Me.VInst.AutoSize = true
        Me.VInst.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VInst.Location = New System.Drawing.Point(558, 36)
        Me.VInst.Name = "VInst"
        Me.VInst.Size = New System.Drawing.Size(13, 14)
        Me.VInst.TabIndex = 300
        Me.VInst.Text = "a"
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = true
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangMargin = 0
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton12)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton11)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton10)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton7)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton8)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton9)
        Me.HBBand1.Controls.Add(Me.HGButton117)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Location = New System.Drawing.Point(3, 8)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(348, 26)
        Me.HBBand1.TabIndex = 286
        '
        'HoverGradientButton12
        '
        Me.HoverGradientButton12.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton12.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton12.BorderHover = true
        Me.HoverGradientButton12.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton12.BorderNormal = true
        Me.HoverGradientButton12.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton12.ImageIndex = 15
        Me.HoverGradientButton12.ImageString = "Vitesse"
        Me.HoverGradientButton12.Location = New System.Drawing.Point(0, 1)
        Me.HoverGradientButton12.Name = "HoverGradientButton12"
        Me.HoverGradientButton12.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton12.TabIndex = 33
        Me.HoverGradientButton12.Tag = "C_ALLURE"
        Me.HoverGradientButton12.ToolTipActive = true
        Me.HoverGradientButton12.ToolTipText = "Saisie d'allures"
        '
        'HoverGradientButton11
        '
        Me.HoverGradientButton11.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton11.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton11.BorderHover = true
        Me.HoverGradientButton11.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton11.BorderNormal = true
        Me.HoverGradientButton11.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton11.ImageIndex = 84
        Me.HoverGradientButton11.ImageString = "Etiquettes"
        Me.HoverGradientButton11.Location = New System.Drawing.Point(26, 1)
        Me.HoverGradientButton11.Name = "HoverGradientButton11"
        Me.HoverGradientButton11.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton11.TabIndex = 32
        Me.HoverGradientButton11.Tag = "C_MARK"
        Me.HoverGradientButton11.ToolTipActive = true
        Me.HoverGradientButton11.ToolTipText = "Annotations"
        '
        'HoverGradientButton10
        '
        Me.HoverGradientButton10.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton10.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton10.BorderHover = true
        Me.HoverGradientButton10.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton10.BorderNormal = true
        Me.HoverGradientButton10.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton10.ImageIndex = 84
        Me.HoverGradientButton10.ImageString = "Crayon"
        Me.HoverGradientButton10.Location = New System.Drawing.Point(52, 1)
        Me.HoverGradientButton10.Name = "HoverGradientButton10"
        Me.HoverGradientButton10.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton10.TabIndex = 31
        Me.HoverGradientButton10.Tag = "C_DESSIN"
        Me.HoverGradientButton10.ToolTipActive = true
        Me.HoverGradientButton10.ToolTipText = "Dessiner des points"
        '
        'HoverGradientButton7
        '
        Me.HoverGradientButton7.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton7.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton7.BorderHover = true
        Me.HoverGradientButton7.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton7.BorderNormal = true
        Me.HoverGradientButton7.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton7.ImageIndex = 84
        Me.HoverGradientButton7.ImageString = "InsererPoint"
        Me.HoverGradientButton7.Location = New System.Drawing.Point(78, 1)
        Me.HoverGradientButton7.Name = "HoverGradientButton7"
        Me.HoverGradientButton7.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton7.TabIndex = 29
        Me.HoverGradientButton7.Tag = "C_INSERTAV"
        Me.HoverGradientButton7.ToolTipActive = true
        Me.HoverGradientButton7.ToolTipText = "Insérez avant"
        '
        'HoverGradientButton8
        '
        Me.HoverGradientButton8.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton8.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton8.BorderHover = true
        Me.HoverGradientButton8.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton8.BorderNormal = true
        Me.HoverGradientButton8.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton8.ImageIndex = 84
        Me.HoverGradientButton8.ImageString = "InsererPoint"
        Me.HoverGradientButton8.Location = New System.Drawing.Point(104, 1)
        Me.HoverGradientButton8.Name = "HoverGradientButton8"
        Me.HoverGradientButton8.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton8.TabIndex = 28
        Me.HoverGradientButton8.Tag = "C_INSERTAP"
        Me.HoverGradientButton8.ToolTipActive = true
        Me.HoverGradientButton8.ToolTipText = "Insérez après"
        '
        'HoverGradientButton9
        '
        Me.HoverGradientButton9.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton9.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton9.BorderHover = true
        Me.HoverGradientButton9.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton9.BorderNormal = true
        Me.HoverGradientButton9.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton9.Image = CType(resources.GetObject("HoverGradientButton9.Image"),System.Drawing.Image)
        Me.HoverGradientButton9.ImageIndex = 83
        Me.HoverGradientButton9.ImageString = "DeplacementPoint"
        Me.HoverGradientButton9.Location = New System.Drawing.Point(130, 1)
        Me.HoverGradientButton9.Name = "HoverGradientButton9"
        Me.HoverGradientButton9.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton9.TabIndex = 30
        Me.HoverGradientButton9.Tag = "C_DEPLACER"
        Me.HoverGradientButton9.ToolTipActive = true
        Me.HoverGradientButton9.ToolTipText = "Déplacer un point"
        '
        'HGButton117
        '
        Me.HGButton117.BackColor1 = System.Drawing.Color.White
        Me.HGButton117.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton117.BorderHover = true
        Me.HGButton117.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton117.BorderNormal = true
        Me.HGButton117.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton117.ImageIndex = 15
        Me.HGButton117.ImageString = "SupprimerPoint"
        Me.HGButton117.Location = New System.Drawing.Point(156, 1)
        Me.HGButton117.Name = "HGButton117"
        Me.HGButton117.Size = New System.Drawing.Size(24, 24)
        Me.HGButton117.TabIndex = 27
        Me.HGButton117.Tag = "C_SUPPRPT"
        Me.HGButton117.ToolTipActive = true
        Me.HGButton117.ToolTipText = "Supprimer un point"
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = true
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = true
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.ImageIndex = 15
        Me.HoverGradientButton2.ImageString = "Reseau"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(182, 1)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 26
        Me.HoverGradientButton2.Tag = "C_BORD"
        Me.HoverGradientButton2.ToolTipActive = true
        Me.HoverGradientButton2.ToolTipText = "Couleur du tracé"
        '
        'HoverGradientButton1
        '
        Me.HoverGradientButton1.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton1.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton1.BorderHover = true
        Me.HoverGradientButton1.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton1.BorderNormal = true
        Me.HoverGradientButton1.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton1.ImageIndex = 15
        Me.HoverGradientButton1.ImageString = "Polygone"
        Me.HoverGradientButton1.Location = New System.Drawing.Point(208, 1)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton1.TabIndex = 25
        Me.HoverGradientButton1.Tag = "C_BACK"
        Me.HoverGradientButton1.ToolTipActive = true
        Me.HoverGradientButton1.ToolTipText = "Puces du tracé"
        '
        'HoverGradientButton4
        '
        Me.HoverGradientButton4.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton4.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton4.BorderHover = true
        Me.HoverGradientButton4.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton4.BorderNormal = true
        Me.HoverGradientButton4.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton4.ImageIndex = 79
        Me.HoverGradientButton4.ImageString = "FlecheNormale"
        Me.HoverGradientButton4.Location = New System.Drawing.Point(234, 1)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton4.TabIndex = 21
        Me.HoverGradientButton4.Tag = "C_NORMAL"
        Me.HoverGradientButton4.ToolTipActive = true
        Me.HoverGradientButton4.ToolTipText = "Mode normal"
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = true
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = true
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.ImageIndex = 15
        Me.HoverGradientButton6.ImageString = "Main"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(260, 1)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 24
        Me.HoverGradientButton6.Tag = "C_MAIN"
        Me.HoverGradientButton6.ToolTipActive = true
        Me.HoverGradientButton6.ToolTipText = "Déplacer"
        '
        'HoverGradientButton5
        '
        Me.HoverGradientButton5.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton5.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton5.BorderHover = true
        Me.HoverGradientButton5.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton5.BorderNormal = true
        Me.HoverGradientButton5.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton5.ImageIndex = 15
        Me.HoverGradientButton5.ImageString = "LoupePlus"
        Me.HoverGradientButton5.Location = New System.Drawing.Point(286, 1)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton5.TabIndex = 23
        Me.HoverGradientButton5.Tag = "C_ZOOMPLUS"
        Me.HoverGradientButton5.ToolTipActive = true
        Me.HoverGradientButton5.ToolTipText = "Zoomer"
        '
        'HoverGradientButton3
        '
        Me.HoverGradientButton3.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton3.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton3.BorderHover = true
        Me.HoverGradientButton3.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton3.BorderNormal = true
        Me.HoverGradientButton3.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton3.ImageIndex = 15
        Me.HoverGradientButton3.ImageString = "LoupeMoins"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(312, 1)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 22
        Me.HoverGradientButton3.Tag = "C_ZOOMMOINS"
        Me.HoverGradientButton3.ToolTipActive = true
        Me.HoverGradientButton3.ToolTipText = "Dézoomer"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(493, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 14)
        Me.Label3.TabIndex = 299
        Me.Label3.Text = "V instant. :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TempsPos
        '
        Me.TempsPos.AutoSize = true
        Me.TempsPos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TempsPos.Location = New System.Drawing.Point(412, 36)
        Me.TempsPos.Name = "TempsPos"
        Me.TempsPos.Size = New System.Drawing.Size(13, 14)
        Me.TempsPos.TabIndex = 298
        Me.TempsPos.Text = "a"
        '
        'Label15
        '
        Me.Label15.AutoSize = true
        Me.Label15.Location = New System.Drawing.Point(361, 36)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 14)
        Me.Label15.TabIndex = 297
        Me.Label15.Text = "Temps :"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivm
        '
        Me.Denivm.AutoSize = true
        Me.Denivm.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Denivm.Location = New System.Drawing.Point(558, 20)
        Me.Denivm.Name = "Denivm"
        Me.Denivm.Size = New System.Drawing.Size(13, 14)
        Me.Denivm.TabIndex = 296
        Me.Denivm.Text = "a"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(491, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 14)
        Me.Label7.TabIndex = 295
        Me.Label7.Text = "Dénivelé - :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Denivp
        '
        Me.Denivp.AutoSize = true
        Me.Denivp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Denivp.Location = New System.Drawing.Point(558, 6)
        Me.Denivp.Name = "Denivp"
        Me.Denivp.Size = New System.Drawing.Size(13, 14)
        Me.Denivp.TabIndex = 294
        Me.Denivp.Text = "a"
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(490, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 14)
        Me.Label6.TabIndex = 293
        Me.Label6.Text = "Dénivelé + :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Distance1
        '
        Me.Distance1.AutoSize = true
        Me.Distance1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Distance1.Location = New System.Drawing.Point(412, 20)
        Me.Distance1.Name = "Distance1"
        Me.Distance1.Size = New System.Drawing.Size(13, 14)
        Me.Distance1.TabIndex = 292
        Me.Distance1.Text = "a"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(351, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 14)
        Me.Label4.TabIndex = 291
        Me.Label4.Text = "Distance :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Altitude
        '
        Me.Altitude.AutoSize = true
        Me.Altitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Altitude.Location = New System.Drawing.Point(412, 6)
        Me.Altitude.Name = "Altitude"
        Me.Altitude.Size = New System.Drawing.Size(13, 14)
        Me.Altitude.TabIndex = 290
        Me.Altitude.Text = "a"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(357, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 14)
        Me.Label5.TabIndex = 289
        Me.Label5.Text = "Altitude :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Bitmap"
        Me.Button1.IsBack = false
        Me.Button1.IsBord = false
        Me.Button1.IsTexte = false
        Me.Button1.Location = New System.Drawing.Point(630, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 27)
        Me.Button1.TabIndex = 288
        Me.Button1.Text = "Fond cartographique"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = false
        Me.Button2.IsBord = false
        Me.Button2.IsTexte = false
        Me.Button2.Location = New System.Drawing.Point(746, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 44)
        Me.Button2.TabIndex = 281
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = false
        Me.Fermer.IsBord = false
        Me.Fermer.IsTexte = false
        Me.Fermer.Location = New System.Drawing.Point(848, 6)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 44)
        Me.Fermer.TabIndex = 280
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.P2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(947, 385)
        Me.Panel3.TabIndex = 245
        '
        'P2
        '
        Me.P2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P2.Location = New System.Drawing.Point(0, 0)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(947, 385)
        Me.P2.TabIndex = 0
        Me.P2.TabStop = false
        '
        'EditTraceGPS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(947, 488)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = true
        Me.Name = "EditTraceGPS"
        Me.Text = "Edition du parcours"
        Me.PanelControls.ResumeLayout(false)
        Me.Panel5.ResumeLayout(false)
        Me.Panel5.PerformLayout
        Me.HBBand1.ResumeLayout(false)
        Me.Panel3.ResumeLayout(false)
        CType(Me.P2,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton8 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton9 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton117 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents HoverGradientButton10 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton11 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents VInst As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TempsPos As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Denivm As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Denivp As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Distance1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Altitude As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IsFond As System.Windows.Forms.CheckBox
    Friend WithEvents HoverGradientButton12 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
