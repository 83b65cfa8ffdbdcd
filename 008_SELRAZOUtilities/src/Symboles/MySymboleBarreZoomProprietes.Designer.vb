Namespace Symboles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MySymboleBarreZoomProprietes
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
    Friend WithEvents IsAffiche As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Largeur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents HB As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents StyleBarre As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents MargeX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents TVal As System.Windows.Forms.TextBox
    Friend WithEvents ListeValeur As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySymboleBarreZoomProprietes))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsAffiche = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Largeur = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.HB = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.StyleBarre = New System.Windows.Forms.ComboBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MargeX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListeValeur = New System.Windows.Forms.ListBox()
        Me.TVal = New System.Windows.Forms.TextBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.TVal)
        Me.PanelControls.Controls.Add(Me.ListeValeur)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.StyleBarre)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.IsAffiche)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(255, 229)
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
        Me.Button2.Location = New System.Drawing.Point(145, 253)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'IsAffiche
        '
        Me.IsAffiche.BackColor = System.Drawing.Color.Transparent
        Me.IsAffiche.Location = New System.Drawing.Point(8, 8)
        Me.IsAffiche.Name = "IsAffiche"
        Me.IsAffiche.Size = New System.Drawing.Size(120, 16)
        Me.IsAffiche.TabIndex = 57
        Me.IsAffiche.Text = "Afficher"
        Me.IsAffiche.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 72)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Position"
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(40, 42)
        Me.Y.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Y.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(56, 20)
        Me.Y.TabIndex = 64
        Me.Y.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(40, 14)
        Me.X.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.X.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(56, 20)
        Me.X.TabIndex = 63
        Me.X.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Y"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "X"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Largeur)
        Me.GroupBox2.Controls.Add(Me.HB)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 110)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(131, 72)
        Me.GroupBox2.TabIndex = 70
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Taille"
        '
        'Largeur
        '
        Me.Largeur.Location = New System.Drawing.Point(66, 43)
        Me.Largeur.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.Largeur.Name = "Largeur"
        Me.Largeur.Size = New System.Drawing.Size(56, 20)
        Me.Largeur.TabIndex = 73
        Me.Largeur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'HB
        '
        Me.HB.Location = New System.Drawing.Point(66, 16)
        Me.HB.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.HB.Name = "HB"
        Me.HB.Size = New System.Drawing.Size(56, 20)
        Me.HB.TabIndex = 72
        Me.HB.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(10, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 21)
        Me.Label4.TabIndex = 71
        Me.Label4.Text = "Largeur"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(10, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 70
        Me.Label3.Text = "Hauteur"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(8, 185)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 13)
        Me.Label8.TabIndex = 73
        Me.Label8.Text = "Style"
        '
        'StyleBarre
        '
        Me.StyleBarre.Location = New System.Drawing.Point(8, 201)
        Me.StyleBarre.Name = "StyleBarre"
        Me.StyleBarre.Size = New System.Drawing.Size(96, 22)
        Me.StyleBarre.TabIndex = 72
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Polygone"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 229)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(131, 48)
        Me.Button3.TabIndex = 74
        Me.Button3.Text = "Arrière plan"
        Me.Button3.Texte = Nothing
        '
        'MargeX
        '
        Me.MargeX.Location = New System.Drawing.Point(66, 43)
        Me.MargeX.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.MargeX.Name = "MargeX"
        Me.MargeX.Size = New System.Drawing.Size(56, 20)
        Me.MargeX.TabIndex = 73
        Me.MargeX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.ImageString = "Add"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(219, 223)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(30, 24)
        Me.Button8.TabIndex = 75
        Me.Button8.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(145, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 21)
        Me.Label5.TabIndex = 76
        Me.Label5.Text = "Liste des valeurs"
        '
        'ListeValeur
        '
        Me.ListeValeur.FormattingEnabled = True
        Me.ListeValeur.ItemHeight = 14
        Me.ListeValeur.Location = New System.Drawing.Point(145, 19)
        Me.ListeValeur.Name = "ListeValeur"
        Me.ListeValeur.Size = New System.Drawing.Size(104, 172)
        Me.ListeValeur.TabIndex = 77
        '
        'TVal
        '
        Me.TVal.Location = New System.Drawing.Point(145, 198)
        Me.TVal.Name = "TVal"
        Me.TVal.Size = New System.Drawing.Size(104, 20)
        Me.TVal.TabIndex = 78
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Supprimer"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(185, 223)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(28, 24)
        Me.Button1.TabIndex = 79
        Me.Button1.Texte = Nothing
        '
        'MySymboleBarreZoomProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(255, 279)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MySymboleBarreZoomProprietes"
        Me.Text = "Propriétés du potar de zoom"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
