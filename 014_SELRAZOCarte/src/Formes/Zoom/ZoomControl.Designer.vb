Namespace Formes.Zoom
Partial Class ZoomControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        If Not Me.CC Is Nothing Then
            If Not CC.Carte Is Nothing Then
                RemoveHandler CC.Carte.DessinChanged, AddressOf Initialisation
            End If
        End If
    End Sub
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Y As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents X As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PosY As System.Windows.Forms.Label
    Friend WithEvents PosX As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ZoomFactor As Selrazo.Windows.Forms.TextBoxNumber

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Y = New Selrazo.Windows.Forms.TextBoxNumber
        Me.X = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.PosY = New System.Windows.Forms.Label
        Me.PosX = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ZoomFactor = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Centre"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 69)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(200, 24)
        Me.Button3.TabIndex = 126
        Me.Button3.Text = "Centrer sur les coordonnées"
        Me.Button3.Texte = Nothing
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(104, 37)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(104, 24)
        Me.Y.TabIndex = 125
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(8, 37)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(88, 24)
        Me.X.TabIndex = 124
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(104, 18)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(16, 16)
        Me.Label14.TabIndex = 123
        Me.Label14.Text = "Y"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 18)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(16, 16)
        Me.Label16.TabIndex = 122
        Me.Label16.Text = "X"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PosY
        '
        Me.PosY.BackColor = System.Drawing.Color.Transparent
        Me.PosY.Location = New System.Drawing.Point(104, 21)
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(88, 16)
        Me.PosY.TabIndex = 121
        Me.PosY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PosX
        '
        Me.PosX.BackColor = System.Drawing.Color.Transparent
        Me.PosX.Location = New System.Drawing.Point(8, 21)
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(88, 16)
        Me.PosX.TabIndex = 120
        Me.PosX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.Location = New System.Drawing.Point(0, 167)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(232, 217)
        Me.P.TabIndex = 119
        Me.P.TabStop = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(3, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 16)
        Me.Label6.TabIndex = 117
        Me.Label6.Text = "Zoom (%)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Loupe"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(128, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 21)
        Me.Button1.TabIndex = 116
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.PosY)
        Me.GroupBox1.Controls.Add(Me.PosX)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(218, 104)
        Me.GroupBox1.TabIndex = 127
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Coordonnées"
        '
        'ZoomFactor
        '
        Me.ZoomFactor.BackColor = System.Drawing.Color.White
        Me.ZoomFactor.Location = New System.Drawing.Point(61, 3)
        Me.ZoomFactor.Name = "ZoomFactor"
        Me.ZoomFactor.Size = New System.Drawing.Size(61, 20)
        Me.ZoomFactor.TabIndex = 128
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.ImageString = "Rafraichir"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(128, 140)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 21)
        Me.Button2.TabIndex = 129
        Me.Button2.Text = "Rafraichir"
        Me.Button2.Texte = Nothing
        '
        'ZoomControl
        '
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ZoomFactor)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.P)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button1)
        Me.Name = "ZoomControl"
        Me.Size = New System.Drawing.Size(232, 384)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
