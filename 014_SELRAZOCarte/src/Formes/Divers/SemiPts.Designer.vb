Imports Selrazo.Carte.Couches.Diagrammes.MyGraphItemFactory
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Couches.MyCoucheFactory
Namespace Formes.Divers
Partial Class SemiPts
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TypeDensite As System.Windows.Forms.ComboBox
    Friend WithEvents PBackPts As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Densite As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PtWidth As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IsLegend As System.Windows.Forms.CheckBox
    Friend WithEvents IsBack As System.Windows.Forms.CheckBox
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StylePT As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SemiPts))
        Me.Label11 = New System.Windows.Forms.Label
        Me.TypeDensite = New System.Windows.Forms.ComboBox
        Me.PBackPts = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Densite = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.PtWidth = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.P = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.IsLegend = New System.Windows.Forms.CheckBox
        Me.IsBack = New System.Windows.Forms.CheckBox
        Me.Aide = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.StylePT = New System.Windows.Forms.ComboBox
        CType(Me.Densite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PtWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(16, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Type de densité"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TypeDensite
        '
        Me.TypeDensite.Location = New System.Drawing.Point(16, 24)
        Me.TypeDensite.Name = "TypeDensite"
        Me.TypeDensite.Size = New System.Drawing.Size(144, 22)
        Me.TypeDensite.TabIndex = 70
        '
        'PBackPts
        '
        Me.PBackPts.BackColor = System.Drawing.Color.White
        Me.PBackPts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBackPts.Location = New System.Drawing.Point(128, 96)
        Me.PBackPts.Name = "PBackPts"
        Me.PBackPts.Size = New System.Drawing.Size(32, 24)
        Me.PBackPts.TabIndex = 69
        Me.PBackPts.TabStop = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(32, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 24)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "Arrière plan"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Densite
        '
        Me.Densite.Location = New System.Drawing.Point(184, 136)
        Me.Densite.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Densite.Name = "Densite"
        Me.Densite.Size = New System.Drawing.Size(40, 20)
        Me.Densite.TabIndex = 67
        Me.Densite.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(184, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Densité (n points = 1)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PtWidth
        '
        Me.PtWidth.Location = New System.Drawing.Point(120, 136)
        Me.PtWidth.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.PtWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PtWidth.Name = "PtWidth"
        Me.PtWidth.Size = New System.Drawing.Size(40, 20)
        Me.PtWidth.TabIndex = 65
        Me.PtWidth.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Diamètre"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(256, 312)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 73
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(144, 312)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 72
        Me.Button1.Text = "Appliquer"
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Brown
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(128, 64)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(32, 24)
        Me.P.TabIndex = 75
        Me.P.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 74
        Me.Label1.Text = "Couleur des points"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsLegend
        '
        Me.IsLegend.BackColor = System.Drawing.Color.Transparent
        Me.IsLegend.Location = New System.Drawing.Point(184, 48)
        Me.IsLegend.Name = "IsLegend"
        Me.IsLegend.Size = New System.Drawing.Size(136, 32)
        Me.IsLegend.TabIndex = 76
        Me.IsLegend.Text = "Appliquer la couleur des classes (si analyse)"
        '
        'IsBack
        '
        Me.IsBack.BackColor = System.Drawing.Color.Transparent
        Me.IsBack.Location = New System.Drawing.Point(184, 80)
        Me.IsBack.Name = "IsBack"
        Me.IsBack.Size = New System.Drawing.Size(136, 24)
        Me.IsBack.TabIndex = 77
        Me.IsBack.Text = "Appliquer l'arrière plan"
        '
        'Aide
        '
        Me.Aide.BackColor = System.Drawing.Color.Transparent
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Aide.Location = New System.Drawing.Point(8, 168)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(320, 136)
        Me.Aide.TabIndex = 78
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(176, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "Symbol"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'StylePT
        '
        Me.StylePT.Location = New System.Drawing.Point(176, 24)
        Me.StylePT.Name = "StylePT"
        Me.StylePT.Size = New System.Drawing.Size(144, 22)
        Me.StylePT.TabIndex = 79
        '
        'SemiPts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(338, 344)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.StylePT)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.IsBack)
        Me.PanelControls.Controls.Add(Me.IsLegend)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.TypeDensite)
        Me.PanelControls.Controls.Add(Me.PBackPts)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Densite)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.PtWidth)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "SemiPts"
        Me.Text = "Semi de points"
        CType(Me.Densite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PtWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

End Namespace
