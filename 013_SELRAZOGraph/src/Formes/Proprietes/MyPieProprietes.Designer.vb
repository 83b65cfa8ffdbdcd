Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyPieProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Inclinaison As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Extrusion As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Is3D As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rayon As System.Windows.Forms.TextBox
    Friend WithEvents PosY As System.Windows.Forms.TextBox
    Friend WithEvents PosX As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchRadar As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsValeur As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Epaisseur3D As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    'REMARK: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyPieProprietes))
        Me.Epaisseur3D = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.Inclinaison = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Extrusion = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Is3D = New System.Windows.Forms.CheckBox
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PosX = New System.Windows.Forms.TextBox
        Me.PosY = New System.Windows.Forms.TextBox
        Me.Rayon = New System.Windows.Forms.TextBox
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsValeur = New System.Windows.Forms.CheckBox
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.Epaisseur3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inclinaison, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Extrusion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.IsValeur)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchRadar)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Rayon)
        Me.PanelControls.Controls.Add(Me.PosY)
        Me.PanelControls.Controls.Add(Me.PosX)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Is3D)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Inclinaison)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Extrusion)
        Me.PanelControls.Controls.Add(Me.Epaisseur3D)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(597, 297)
        '
        'Epaisseur3D
        '
        Me.Epaisseur3D.Location = New System.Drawing.Point(5, 20)
        Me.Epaisseur3D.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Epaisseur3D.Name = "Epaisseur3D"
        Me.Epaisseur3D.Size = New System.Drawing.Size(48, 20)
        Me.Epaisseur3D.TabIndex = 291
        Me.Epaisseur3D.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(59, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Epaisseur 3D"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(171, 48)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(420, 259)
        Me.P.TabIndex = 285
        Me.P.TabStop = False
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Etiquettes"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(5, 217)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(160, 52)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Apparence"
        Me.Button6.Texte = Nothing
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
        Me.Button4.Location = New System.Drawing.Point(495, 313)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 32)
        Me.Button4.TabIndex = 280
        Me.Button4.Text = "Fermer"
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
        Me.Button3.Location = New System.Drawing.Point(383, 313)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(59, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 16)
        Me.Label4.TabIndex = 321
        Me.Label4.Text = "Inclinaison"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Inclinaison
        '
        Me.Inclinaison.Location = New System.Drawing.Point(5, 42)
        Me.Inclinaison.Name = "Inclinaison"
        Me.Inclinaison.Size = New System.Drawing.Size(48, 20)
        Me.Inclinaison.TabIndex = 320
        Me.Inclinaison.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(59, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 16)
        Me.Label5.TabIndex = 319
        Me.Label5.Text = "Extrusion"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Extrusion
        '
        Me.Extrusion.Location = New System.Drawing.Point(5, 64)
        Me.Extrusion.Name = "Extrusion"
        Me.Extrusion.Size = New System.Drawing.Size(48, 20)
        Me.Extrusion.TabIndex = 318
        Me.Extrusion.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Is3D
        '
        Me.Is3D.AutoSize = True
        Me.Is3D.Location = New System.Drawing.Point(5, 2)
        Me.Is3D.Name = "Is3D"
        Me.Is3D.Size = New System.Drawing.Size(90, 18)
        Me.Is3D.TabIndex = 322
        Me.Is3D.Text = "Affichage 3D"
        Me.Is3D.UseVisualStyleBackColor = True
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(3, 285)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(162, 22)
        Me.SchCoul.TabIndex = 327
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(3, 263)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(168, 19)
        Me.Label20.TabIndex = 326
        Me.Label20.Text = "Schémas de couleurs prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(58, 140)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 331
        Me.Label13.Text = "Position Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(59, 118)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 16)
        Me.Label14.TabIndex = 329
        Me.Label14.Text = "Position X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(59, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 16)
        Me.Label1.TabIndex = 333
        Me.Label1.Text = "Rayon"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PosX
        '
        Me.PosX.Location = New System.Drawing.Point(5, 116)
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(52, 20)
        Me.PosX.TabIndex = 334
        '
        'PosY
        '
        Me.PosY.Location = New System.Drawing.Point(5, 138)
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(52, 20)
        Me.PosY.TabIndex = 335
        '
        'Rayon
        '
        Me.Rayon.Location = New System.Drawing.Point(5, 88)
        Me.Rayon.Name = "Rayon"
        Me.Rayon.Size = New System.Drawing.Size(52, 20)
        Me.Rayon.TabIndex = 336
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Etiquettes"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(3, 313)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(162, 32)
        Me.Button9.TabIndex = 342
        Me.Button9.Text = "Légende"
        Me.Button9.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(383, 19)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(135, 24)
        Me.NomFic.TabIndex = 363
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(380, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 362
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchRadar
        '
        Me.SchRadar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchRadar.ItemHeight = 16
        Me.SchRadar.Location = New System.Drawing.Point(171, 20)
        Me.SchRadar.Name = "SchRadar"
        Me.SchRadar.Size = New System.Drawing.Size(206, 22)
        Me.SchRadar.TabIndex = 361
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(168, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 360
        Me.Label2.Text = "Slices prédéfinis"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "Creer"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(530, 20)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 22)
        Me.Button11.TabIndex = 359
        Me.Button11.Text = "Créer"
        Me.Button11.Texte = Nothing
        '
        'IsValeur
        '
        Me.IsValeur.AutoSize = True
        Me.IsValeur.Location = New System.Drawing.Point(6, 193)
        Me.IsValeur.Name = "IsValeur"
        Me.IsValeur.Size = New System.Drawing.Size(134, 18)
        Me.IsValeur.TabIndex = 364
        Me.IsValeur.Text = "Affichage des valeurs"
        Me.IsValeur.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "DatabaseConnect"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(6, 164)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(159, 23)
        Me.Button5.TabIndex = 372
        Me.Button5.Text = "Données"
        Me.Button5.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Routes"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(171, 313)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(166, 32)
        Me.Button2.TabIndex = 373
        Me.Button2.Text = "Borures"
        Me.Button2.Texte = Nothing
        '
        'MyPieProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(597, 347)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyPieProprietes"
        Me.Text = "Proprietes des camemberts"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Epaisseur3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inclinaison, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Extrusion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
