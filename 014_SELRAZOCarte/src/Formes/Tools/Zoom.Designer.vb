Namespace Formes.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Zoom
    Inherits Selrazo.Carte.Formes.Tools.ToolWindowFactory

    'Form réécrit la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Zoom))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.PosX = New System.Windows.Forms.Label()
        Me.PosY = New System.Windows.Forms.Label()
        Me.Intersect = New System.Windows.Forms.CheckBox()
        Me.Y = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.X = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ZoomFactor = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.IsRedim = New System.Windows.Forms.CheckBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "Find"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Loupe"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(6, 374)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(272, 28)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "Zoom (%)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.Location = New System.Drawing.Point(0, 56)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(200, 200)
        Me.P.TabIndex = 107
        Me.P.TabStop = False
        '
        'PosX
        '
        Me.PosX.BackColor = System.Drawing.Color.Transparent
        Me.PosX.Location = New System.Drawing.Point(96, 3)
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(96, 16)
        Me.PosX.TabIndex = 108
        Me.PosX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PosY
        '
        Me.PosY.BackColor = System.Drawing.Color.Transparent
        Me.PosY.Location = New System.Drawing.Point(96, 27)
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(96, 16)
        Me.PosY.TabIndex = 109
        Me.PosY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Intersect
        '
        Me.Intersect.BackColor = System.Drawing.Color.Transparent
        Me.Intersect.Location = New System.Drawing.Point(6, 343)
        Me.Intersect.Name = "Intersect"
        Me.Intersect.Size = New System.Drawing.Size(264, 32)
        Me.Intersect.TabIndex = 110
        Me.Intersect.Text = "Afficher uniquement les zones entièrement incluses dans le cadre"
        Me.Intersect.UseVisualStyleBackColor = False
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(30, 311)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(128, 24)
        Me.Y.TabIndex = 114
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(30, 287)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(128, 24)
        Me.X.TabIndex = 113
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(6, 311)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(16, 24)
        Me.Label14.TabIndex = 112
        Me.Label14.Text = "Y"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(6, 287)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(16, 24)
        Me.Label16.TabIndex = 111
        Me.Label16.Text = "X"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(166, 287)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 48)
        Me.Button3.TabIndex = 115
        Me.Button3.Text = "Centrer sur les coordonnées"
        Me.Button3.Texte = Nothing
        '
        'ZoomFactor
        '
        Me.ZoomFactor.BackColor = System.Drawing.Color.White
        Me.ZoomFactor.Location = New System.Drawing.Point(0, 16)
        Me.ZoomFactor.Name = "ZoomFactor"
        Me.ZoomFactor.Size = New System.Drawing.Size(85, 24)
        Me.ZoomFactor.TabIndex = 116
        '
        'IsRedim
        '
        Me.IsRedim.BackColor = System.Drawing.Color.Transparent
        Me.IsRedim.Location = New System.Drawing.Point(9, 259)
        Me.IsRedim.Name = "IsRedim"
        Me.IsRedim.Size = New System.Drawing.Size(261, 22)
        Me.IsRedim.TabIndex = 117
        Me.IsRedim.Text = "Redimensionner le cadre en proportion"
        Me.IsRedim.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "Refresh"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Rafraichir"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(198, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 47)
        Me.Button4.TabIndex = 118
        Me.Button4.Text = "Rafraichir la vignette"
        Me.Button4.Texte = Nothing
        '
        'Zoom
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(282, 407)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.IsRedim)
        Me.Controls.Add(Me.ZoomFactor)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Y)
        Me.Controls.Add(Me.X)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Intersect)
        Me.Controls.Add(Me.PosY)
        Me.Controls.Add(Me.PosX)
        Me.Controls.Add(Me.P)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Zoom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Zoom"
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents IsRedim As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents PosX As System.Windows.Forms.Label
    Friend WithEvents PosY As System.Windows.Forms.Label
    Friend WithEvents Intersect As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Y As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents X As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents ZoomFactor As Selrazo.Windows.Forms.TextBoxNumber
End Class
End Namespace
