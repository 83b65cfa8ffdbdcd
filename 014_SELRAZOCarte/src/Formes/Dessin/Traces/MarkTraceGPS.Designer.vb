Namespace Formes.Dessin.Traces
Partial Class MarkTraceGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
    components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MarkTraceGPS))
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.mPasPics = New Selrazo.Windows.Forms.TextBox
    Me.Label5 = New System.Windows.Forms.Label
    Me.Button15 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button12 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.P = New System.Windows.Forms.PictureBox
    Me.Label7 = New System.Windows.Forms.Label
    Me.ListeMacro = New System.Windows.Forms.ComboBox
    Me.Texte = New Selrazo.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.PasY = New Selrazo.Windows.Forms.TextBox
    Me.Label4 = New System.Windows.Forms.Label
    Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Label3 = New System.Windows.Forms.Label
    Me.OffsetY = New System.Windows.Forms.NumericUpDown
    Me.Label2 = New System.Windows.Forms.Label
    Me.OffsetX = New System.Windows.Forms.NumericUpDown
    Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.PasX = New Selrazo.Windows.Forms.TextBox
    Me.LPasX = New System.Windows.Forms.Label
    Me.BSpline = New Selrazo.Windows.Forms.Button(Me.components)
    Me.PanelControls.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox4.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelControls
    '
    Me.PanelControls.Controls.Add(Me.Panel1)
    Me.PanelControls.Size = New System.Drawing.Size(597, 231)
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.GroupBox3)
    Me.Panel1.Controls.Add(Me.P)
    Me.Panel1.Controls.Add(Me.Label7)
    Me.Panel1.Controls.Add(Me.ListeMacro)
    Me.Panel1.Controls.Add(Me.Texte)
    Me.Panel1.Controls.Add(Me.Label1)
    Me.Panel1.Controls.Add(Me.GroupBox2)
    Me.Panel1.Controls.Add(Me.GroupBox1)
    Me.Panel1.Controls.Add(Me.Button2)
    Me.Panel1.Controls.Add(Me.Fermer)
    Me.Panel1.Controls.Add(Me.GroupBox4)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(597, 231)
    Me.Panel1.TabIndex = 243
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.Button11)
    Me.GroupBox3.Controls.Add(Me.Button10)
    Me.GroupBox3.Controls.Add(Me.mPasPics)
    Me.GroupBox3.Controls.Add(Me.Label5)
    Me.GroupBox3.Controls.Add(Me.Button15)
    Me.GroupBox3.Controls.Add(Me.Button12)
    Me.GroupBox3.Location = New System.Drawing.Point(5, 76)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(588, 55)
    Me.GroupBox3.TabIndex = 308
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Annotations en fonction des pics d'altitude et de vitesse"
    '
    'Button11
    '
    Me.Button11.Back = Nothing
    Me.Button11.Bord = Nothing
    Me.Button11.ImageString = "Vitesse"
    Me.Button11.IsBack = False
    Me.Button11.IsBord = False
    Me.Button11.IsTexte = False
    Me.Button11.Location = New System.Drawing.Point(388, 19)
    Me.Button11.Name = "Button11"
    Me.Button11.Size = New System.Drawing.Size(111, 30)
    Me.Button11.TabIndex = 299
    Me.Button11.Text = "minimums de vitesse"
    Me.Button11.Texte = Nothing
    '
    'Button10
    '
    Me.Button10.Back = Nothing
    Me.Button10.Bord = Nothing
    Me.Button10.ImageString = "Montagne"
    Me.Button10.IsBack = False
    Me.Button10.IsBord = False
    Me.Button10.IsTexte = False
    Me.Button10.Location = New System.Drawing.Point(127, 19)
    Me.Button10.Name = "Button10"
    Me.Button10.Size = New System.Drawing.Size(114, 30)
    Me.Button10.TabIndex = 298
    Me.Button10.Text = "Minimums d'altitude"
    Me.Button10.Texte = Nothing
    '
    'mPasPics
    '
    Me.mPasPics.BackColor = System.Drawing.Color.White
    Me.mPasPics.ForeColor = System.Drawing.SystemColors.WindowText
    Me.mPasPics.Lines = New String(-1) {}
    Me.mPasPics.Location = New System.Drawing.Point(509, 31)
    Me.mPasPics.Name = "mPasPics"
    Me.mPasPics.Size = New System.Drawing.Size(71, 18)
    Me.mPasPics.TabIndex = 297
    '
    'Label5
    '
    Me.Label5.Location = New System.Drawing.Point(506, 16)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(54, 12)
    Me.Label5.TabIndex = 296
    Me.Label5.Text = "Intervalles"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Button15
    '
    Me.Button15.Back = Nothing
    Me.Button15.Bord = Nothing
    Me.Button15.ImageString = "Vitesse"
    Me.Button15.IsBack = False
    Me.Button15.IsBord = False
    Me.Button15.IsTexte = False
    Me.Button15.Location = New System.Drawing.Point(271, 19)
    Me.Button15.Name = "Button15"
    Me.Button15.Size = New System.Drawing.Size(111, 30)
    Me.Button15.TabIndex = 280
    Me.Button15.Text = "Calcul des pics de vitesse"
    Me.Button15.Texte = Nothing
    '
    'Button12
    '
    Me.Button12.Back = Nothing
    Me.Button12.Bord = Nothing
    Me.Button12.ImageString = "Montagne"
    Me.Button12.IsBack = False
    Me.Button12.IsBord = False
    Me.Button12.IsTexte = False
    Me.Button12.Location = New System.Drawing.Point(10, 19)
    Me.Button12.Name = "Button12"
    Me.Button12.Size = New System.Drawing.Size(114, 30)
    Me.Button12.TabIndex = 280
    Me.Button12.Text = "Calcul des pics d'altitude"
    Me.Button12.Texte = Nothing
    '
    'P
    '
    Me.P.BackColor = System.Drawing.Color.White
    Me.P.Location = New System.Drawing.Point(393, 137)
    Me.P.Name = "P"
    Me.P.Size = New System.Drawing.Size(201, 111)
    Me.P.TabIndex = 307
    Me.P.TabStop = False
    '
    'Label7
    '
    Me.Label7.Location = New System.Drawing.Point(198, 138)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(189, 12)
    Me.Label7.TabIndex = 303
    Me.Label7.Text = "Liste des informations disponibles"
    Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ListeMacro
    '
    Me.ListeMacro.FormattingEnabled = True
    Me.ListeMacro.Location = New System.Drawing.Point(201, 152)
    Me.ListeMacro.Name = "ListeMacro"
    Me.ListeMacro.Size = New System.Drawing.Size(186, 22)
    Me.ListeMacro.TabIndex = 302
    '
    'Texte
    '
    Me.Texte.BackColor = System.Drawing.Color.White
    Me.Texte.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Texte.Lines = New String(-1) {}
    Me.Texte.Location = New System.Drawing.Point(198, 192)
    Me.Texte.Multiline = True
    Me.Texte.Name = "Texte"
    Me.Texte.Size = New System.Drawing.Size(189, 56)
    Me.Texte.TabIndex = 301
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(198, 177)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(46, 12)
    Me.Label1.TabIndex = 300
    Me.Label1.Text = "Texte"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.Button9)
    Me.GroupBox2.Controls.Add(Me.Button7)
    Me.GroupBox2.Controls.Add(Me.PasY)
    Me.GroupBox2.Controls.Add(Me.Label4)
    Me.GroupBox2.Controls.Add(Me.Button3)
    Me.GroupBox2.Location = New System.Drawing.Point(306, 6)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(287, 70)
    Me.GroupBox2.TabIndex = 281
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Annotations automatiques en fonction du temps"
    '
    'Button9
    '
    Me.Button9.Back = Nothing
    Me.Button9.Bord = Nothing
    Me.Button9.ImageString = "Lunettes"
    Me.Button9.IsBack = False
    Me.Button9.IsBord = False
    Me.Button9.IsTexte = False
    Me.Button9.Location = New System.Drawing.Point(210, 43)
    Me.Button9.Name = "Button9"
    Me.Button9.Size = New System.Drawing.Size(69, 21)
    Me.Button9.TabIndex = 300
    Me.Button9.Text = "Voir"
    Me.Button9.Texte = Nothing
    '
    'Button7
    '
    Me.Button7.Back = Nothing
    Me.Button7.Bord = Nothing
    Me.Button7.ImageString = "TableAttributs"
    Me.Button7.IsBack = False
    Me.Button7.IsBord = False
    Me.Button7.IsTexte = False
    Me.Button7.Location = New System.Drawing.Point(127, 43)
    Me.Button7.Name = "Button7"
    Me.Button7.Size = New System.Drawing.Size(77, 21)
    Me.Button7.TabIndex = 299
    Me.Button7.Text = "Créer un tableau"
    Me.Button7.Texte = Nothing
    '
    'PasY
    '
    Me.PasY.BackColor = System.Drawing.Color.White
    Me.PasY.ForeColor = System.Drawing.SystemColors.WindowText
    Me.PasY.Lines = New String(-1) {}
    Me.PasY.Location = New System.Drawing.Point(208, 19)
    Me.PasY.Name = "PasY"
    Me.PasY.Size = New System.Drawing.Size(71, 18)
    Me.PasY.TabIndex = 297
    '
    'Label4
    '
    Me.Label4.Location = New System.Drawing.Point(148, 19)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(54, 12)
    Me.Label4.TabIndex = 296
    Me.Label4.Text = "Intervalles"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Button3
    '
    Me.Button3.Back = Nothing
    Me.Button3.Bord = Nothing
    Me.Button3.ImageString = "CourbeAxe"
    Me.Button3.IsBack = False
    Me.Button3.IsBord = False
    Me.Button3.IsTexte = False
    Me.Button3.Location = New System.Drawing.Point(10, 19)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(111, 45)
    Me.Button3.TabIndex = 280
    Me.Button3.Text = "Calcul automatique des annotations"
    Me.Button3.Texte = Nothing
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.Button4)
    Me.GroupBox1.Controls.Add(Me.Label3)
    Me.GroupBox1.Controls.Add(Me.OffsetY)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.OffsetX)
    Me.GroupBox1.Controls.Add(Me.Button1)
    Me.GroupBox1.Controls.Add(Me.Button6)
    Me.GroupBox1.Location = New System.Drawing.Point(5, 138)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(187, 140)
    Me.GroupBox1.TabIndex = 280
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Dessin"
    '
    'Button4
    '
    Me.Button4.Back = Nothing
    Me.Button4.Bord = Nothing
    Me.Button4.ImageString = "Centre"
    Me.Button4.IsBack = False
    Me.Button4.IsBord = False
    Me.Button4.IsTexte = False
    Me.Button4.Location = New System.Drawing.Point(10, 97)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(98, 36)
    Me.Button4.TabIndex = 298
    Me.Button4.Text = "Réinitialiser les positions"
    Me.Button4.Texte = Nothing
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(114, 94)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(69, 17)
    Me.Label3.TabIndex = 297
    Me.Label3.Text = "Décalage Y"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'OffsetY
    '
    Me.OffsetY.Location = New System.Drawing.Point(123, 113)
    Me.OffsetY.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
    Me.OffsetY.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
    Me.OffsetY.Name = "OffsetY"
    Me.OffsetY.Size = New System.Drawing.Size(49, 20)
    Me.OffsetY.TabIndex = 296
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(114, 51)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(69, 17)
    Me.Label2.TabIndex = 295
    Me.Label2.Text = "Décalage X"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'OffsetX
    '
    Me.OffsetX.Location = New System.Drawing.Point(123, 71)
    Me.OffsetX.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
    Me.OffsetX.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
    Me.OffsetX.Name = "OffsetX"
    Me.OffsetX.Size = New System.Drawing.Size(49, 20)
    Me.OffsetX.TabIndex = 282
    '
    'Button1
    '
    Me.Button1.Back = Nothing
    Me.Button1.Bord = Nothing
    Me.Button1.ImageString = "Polygone"
    Me.Button1.IsBack = False
    Me.Button1.IsBord = False
    Me.Button1.IsTexte = False
    Me.Button1.Location = New System.Drawing.Point(10, 58)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(98, 33)
    Me.Button1.TabIndex = 281
    Me.Button1.Text = "Puce"
    Me.Button1.Texte = Nothing
    '
    'Button6
    '
    Me.Button6.Back = Nothing
    Me.Button6.Bord = Nothing
    Me.Button6.ImageString = "Texte"
    Me.Button6.IsBack = False
    Me.Button6.IsBord = False
    Me.Button6.IsTexte = False
    Me.Button6.Location = New System.Drawing.Point(10, 19)
    Me.Button6.Name = "Button6"
    Me.Button6.Size = New System.Drawing.Size(98, 33)
    Me.Button6.TabIndex = 280
    Me.Button6.Text = "Propriétés du texte"
    Me.Button6.Texte = Nothing
    '
    'Button2
    '
    Me.Button2.Back = Nothing
    Me.Button2.Bord = Nothing
    Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
    Me.Button2.ImageString = "ValiderVert"
    Me.Button2.IsBack = False
    Me.Button2.IsBord = False
    Me.Button2.IsTexte = False
    Me.Button2.Location = New System.Drawing.Point(395, 254)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(96, 24)
    Me.Button2.TabIndex = 279
    Me.Button2.Text = "Appliquer"
    Me.Button2.Texte = Nothing
    '
    'Fermer
    '
    Me.Fermer.Back = Nothing
    Me.Fermer.Bord = Nothing
    Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
    Me.Fermer.ImageString = "Valider"
    Me.Fermer.IsBack = False
    Me.Fermer.IsBord = False
    Me.Fermer.IsTexte = False
    Me.Fermer.Location = New System.Drawing.Point(497, 254)
    Me.Fermer.Name = "Fermer"
    Me.Fermer.Size = New System.Drawing.Size(96, 24)
    Me.Fermer.TabIndex = 278
    Me.Fermer.Text = "Fermer"
    Me.Fermer.Texte = Nothing
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.Button8)
    Me.GroupBox4.Controls.Add(Me.Button5)
    Me.GroupBox4.Controls.Add(Me.PasX)
    Me.GroupBox4.Controls.Add(Me.LPasX)
    Me.GroupBox4.Controls.Add(Me.BSpline)
    Me.GroupBox4.Location = New System.Drawing.Point(5, 6)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(295, 70)
    Me.GroupBox4.TabIndex = 277
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Annotations automatiques en fonction des distances"
    '
    'Button8
    '
    Me.Button8.Back = Nothing
    Me.Button8.Bord = Nothing
    Me.Button8.ImageString = "Lunettes"
    Me.Button8.IsBack = False
    Me.Button8.IsBord = False
    Me.Button8.IsTexte = False
    Me.Button8.Location = New System.Drawing.Point(220, 43)
    Me.Button8.Name = "Button8"
    Me.Button8.Size = New System.Drawing.Size(69, 21)
    Me.Button8.TabIndex = 299
    Me.Button8.Text = "Voir"
    Me.Button8.Texte = Nothing
    '
    'Button5
    '
    Me.Button5.Back = Nothing
    Me.Button5.Bord = Nothing
    Me.Button5.ImageString = "TableAttributs"
    Me.Button5.IsBack = False
    Me.Button5.IsBord = False
    Me.Button5.IsTexte = False
    Me.Button5.Location = New System.Drawing.Point(130, 43)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(84, 21)
    Me.Button5.TabIndex = 298
    Me.Button5.Text = "Créer un tableau"
    Me.Button5.Texte = Nothing
    '
    'PasX
    '
    Me.PasX.BackColor = System.Drawing.Color.White
    Me.PasX.ForeColor = System.Drawing.SystemColors.WindowText
    Me.PasX.Lines = New String(-1) {}
    Me.PasX.Location = New System.Drawing.Point(212, 19)
    Me.PasX.Name = "PasX"
    Me.PasX.Size = New System.Drawing.Size(71, 18)
    Me.PasX.TabIndex = 297
    '
    'LPasX
    '
    Me.LPasX.Location = New System.Drawing.Point(152, 19)
    Me.LPasX.Name = "LPasX"
    Me.LPasX.Size = New System.Drawing.Size(54, 12)
    Me.LPasX.TabIndex = 296
    Me.LPasX.Text = "Intervalles"
    Me.LPasX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'BSpline
    '
    Me.BSpline.Back = Nothing
    Me.BSpline.Bord = Nothing
    Me.BSpline.ImageString = "Distance"
    Me.BSpline.IsBack = False
    Me.BSpline.IsBord = False
    Me.BSpline.IsTexte = False
    Me.BSpline.Location = New System.Drawing.Point(10, 19)
    Me.BSpline.Name = "BSpline"
    Me.BSpline.Size = New System.Drawing.Size(114, 45)
    Me.BSpline.TabIndex = 280
    Me.BSpline.Text = "Calcul automatique des annotations"
    Me.BSpline.Texte = Nothing
    '
    'MarkTraceGPS
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(597, 281)
    Me.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.ForeColor = System.Drawing.Color.Black
    Me.IsHeader = True
    Me.Name = "MarkTraceGPS"
    Me.Text = "Propiétés des annotations"
    Me.PanelControls.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox1.ResumeLayout(False)
    CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox4.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents BSpline As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents PasX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PasY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OffsetY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OffsetX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ListeMacro As System.Windows.Forms.ComboBox
    Friend WithEvents Texte As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button15 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents mPasPics As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button12 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents LPasX As System.Windows.Forms.Label
End Class
End Namespace
