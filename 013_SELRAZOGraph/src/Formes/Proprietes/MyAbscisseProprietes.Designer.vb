Namespace Formes.Proprietes
Partial Class MyAbscisseProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchRadar As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsValeur As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

    'REMARQUE : la procédure suivante est requise par le Windows Form Designer
    'Elle peut être modifiée à l'aide du Windows Form Designer.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyAbscisseProprietes))
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsValeur = New System.Windows.Forms.CheckBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsValeur)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchRadar)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(597, 168)
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(177, 49)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(414, 127)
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
        Me.Button6.Location = New System.Drawing.Point(5, 130)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(166, 46)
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
        Me.Button4.Location = New System.Drawing.Point(495, 182)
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
        Me.Button3.Location = New System.Drawing.Point(383, 182)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(383, 21)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(135, 22)
        Me.NomFic.TabIndex = 358
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(380, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 357
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchRadar
        '
        Me.SchRadar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchRadar.ItemHeight = 16
        Me.SchRadar.Location = New System.Drawing.Point(177, 21)
        Me.SchRadar.Name = "SchRadar"
        Me.SchRadar.Size = New System.Drawing.Size(203, 22)
        Me.SchRadar.TabIndex = 356
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(174, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 355
        Me.Label2.Text = "Abscisses prédéfinis"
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
        Me.Button11.Location = New System.Drawing.Point(530, 21)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 24)
        Me.Button11.TabIndex = 354
        Me.Button11.Text = "Créer"
        Me.Button11.Texte = Nothing
        '
        'IsValeur
        '
        Me.IsValeur.AutoSize = True
        Me.IsValeur.Location = New System.Drawing.Point(4, 106)
        Me.IsValeur.Name = "IsValeur"
        Me.IsValeur.Size = New System.Drawing.Size(134, 18)
        Me.IsValeur.TabIndex = 359
        Me.IsValeur.Text = "Affichage des valeurs"
        Me.IsValeur.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Etiquettes"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(4, 35)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(166, 46)
        Me.Button1.TabIndex = 360
        Me.Button1.Text = "Arrière plan"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "DatabaseConnect"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(5, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(163, 23)
        Me.Button2.TabIndex = 361
        Me.Button2.Text = "Données"
        Me.Button2.Texte = Nothing
        '
        'MyAbscisseProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(597, 218)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyAbscisseProprietes"
        Me.Text = "Proprietes des Abscisses"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
