Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NbPrint
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NbPrint))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Nb = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Ajuster = New System.Windows.Forms.CheckBox
        Me.P = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.YC = New SELRAZO.Windows.Forms.TextBoxNumber
        Me.XC = New SELRAZO.Windows.Forms.TextBoxNumber
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.HC = New SELRAZO.Windows.Forms.TextBoxNumber
        Me.WC = New SELRAZO.Windows.Forms.TextBoxNumber
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.GR1 = New System.Windows.Forms.GroupBox
        Me.Y = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Imprimante = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Papier = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Oriente = New System.Windows.Forms.ComboBox
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GR1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Oriente)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Papier)
        Me.PanelControls.Controls.Add(Me.Imprimante)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Ajuster)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GR1)
        Me.PanelControls.Controls.Add(Me.Nb)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(478, 390)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(392, 410)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 85
        Me.Button4.Text = "Annuler"
        Me.Button4.Texte = Nothing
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
        Me.Button3.Location = New System.Drawing.Point(296, 410)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 84
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Nb
        '
        Me.Nb.Location = New System.Drawing.Point(416, 26)
        Me.Nb.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Nb.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Nb.Name = "Nb"
        Me.Nb.Size = New System.Drawing.Size(56, 20)
        Me.Nb.TabIndex = 87
        Me.Nb.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(354, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 29)
        Me.Label1.TabIndex = 86
        Me.Label1.Text = "Nombre de copies"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ajuster
        '
        Me.Ajuster.BackColor = System.Drawing.Color.Transparent
        Me.Ajuster.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ajuster.Location = New System.Drawing.Point(344, 52)
        Me.Ajuster.Name = "Ajuster"
        Me.Ajuster.Size = New System.Drawing.Size(128, 22)
        Me.Ajuster.TabIndex = 156
        Me.Ajuster.Text = "Ajuster à la page"
        Me.Ajuster.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Ajuster.UseVisualStyleBackColor = False
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(3, 132)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(469, 272)
        Me.P.TabIndex = 155
        Me.P.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.YC)
        Me.GroupBox1.Controls.Add(Me.XC)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.HC)
        Me.GroupBox1.Controls.Add(Me.WC)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Location = New System.Drawing.Point(142, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 72)
        Me.GroupBox1.TabIndex = 154
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Marges"
        '
        'YC
        '
        Me.YC.BackColor = System.Drawing.Color.White
        Me.YC.Location = New System.Drawing.Point(58, 48)
        Me.YC.Name = "YC"
        Me.YC.Size = New System.Drawing.Size(48, 20)
        Me.YC.TabIndex = 144
        '
        'XC
        '
        Me.XC.BackColor = System.Drawing.Color.White
        Me.XC.Location = New System.Drawing.Point(58, 24)
        Me.XC.Name = "XC"
        Me.XC.Size = New System.Drawing.Size(48, 20)
        Me.XC.TabIndex = 143
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 24)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Haut"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 24)
        Me.Label3.TabIndex = 141
        Me.Label3.Text = "Gauche"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HC
        '
        Me.HC.BackColor = System.Drawing.Color.White
        Me.HC.Location = New System.Drawing.Point(144, 48)
        Me.HC.Name = "HC"
        Me.HC.Size = New System.Drawing.Size(48, 20)
        Me.HC.TabIndex = 140
        '
        'WC
        '
        Me.WC.BackColor = System.Drawing.Color.White
        Me.WC.Location = New System.Drawing.Point(144, 24)
        Me.WC.Name = "WC"
        Me.WC.Size = New System.Drawing.Size(48, 20)
        Me.WC.TabIndex = 139
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(110, 44)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(36, 24)
        Me.Label12.TabIndex = 138
        Me.Label12.Text = "Bas"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(110, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(36, 24)
        Me.Label13.TabIndex = 137
        Me.Label13.Text = "Droite"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GR1
        '
        Me.GR1.BackColor = System.Drawing.Color.Transparent
        Me.GR1.Controls.Add(Me.Y)
        Me.GR1.Controls.Add(Me.X)
        Me.GR1.Controls.Add(Me.Label10)
        Me.GR1.Controls.Add(Me.Label11)
        Me.GR1.Location = New System.Drawing.Point(3, 6)
        Me.GR1.Name = "GR1"
        Me.GR1.Size = New System.Drawing.Size(133, 72)
        Me.GR1.TabIndex = 153
        Me.GR1.TabStop = False
        Me.GR1.Text = "Taille de la page"
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(62, 48)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 24)
        Me.Y.TabIndex = 146
        Me.Y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(62, 24)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(48, 24)
        Me.X.TabIndex = 145
        Me.X.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 24)
        Me.Label10.TabIndex = 138
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 24)
        Me.Label11.TabIndex = 137
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Imprimer"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(3, 81)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(156, 22)
        Me.Button1.TabIndex = 157
        Me.Button1.Text = "Imprimantes ..."
        Me.Button1.Texte = Nothing
        '
        'Imprimante
        '
        Me.Imprimante.Location = New System.Drawing.Point(3, 104)
        Me.Imprimante.Name = "Imprimante"
        Me.Imprimante.Size = New System.Drawing.Size(171, 22)
        Me.Imprimante.TabIndex = 158
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(320, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 15)
        Me.Label7.TabIndex = 161
        Me.Label7.Text = "Papier"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Papier
        '
        Me.Papier.Location = New System.Drawing.Point(320, 104)
        Me.Papier.Name = "Papier"
        Me.Papier.Size = New System.Drawing.Size(152, 22)
        Me.Papier.TabIndex = 160
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(180, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 163
        Me.Label4.Text = "Orientation"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Oriente
        '
        Me.Oriente.Location = New System.Drawing.Point(180, 104)
        Me.Oriente.Name = "Oriente"
        Me.Oriente.Size = New System.Drawing.Size(134, 22)
        Me.Oriente.TabIndex = 162
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Imprimer"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(180, 410)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 24)
        Me.Button2.TabIndex = 164
        Me.Button2.Text = "Imprimer"
        Me.Button2.Texte = Nothing
        '
        'NbPrint
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(478, 440)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Imprimer"
        Me.IsHeader = True
        Me.Name = "NbPrint"
        Me.Text = "Paramètres d'impressions"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GR1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
