Namespace Formes.Dessin.Traces
Partial Class AllureGPS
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As system.ComponentModel.ComponentResourceManager = New system.ComponentModel.ComponentResourceManager(GetType(AllureGPS))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.P2 = New System.Windows.Forms.PictureBox()
        Me.TempsPos = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Distance1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Altitude = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FinFiger = New System.Windows.Forms.CheckBox()
        Me.DebFiger = New System.Windows.Forms.CheckBox()
        Me.TFin = New System.Windows.Forms.Label()
        Me.TDeb = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DistanceDeb = New Selrazo.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DistanceFin = New Selrazo.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Temps = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Vitesse = New Selrazo.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button15 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Size = New System.Drawing.Size(683, 337)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.P2)
        Me.Panel1.Controls.Add(Me.TempsPos)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Distance1)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Altitude)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.P)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Fermer)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(683, 337)
        Me.Panel1.TabIndex = 243
        '
        'P2
        '
        Me.P2.AllowDrop = True
        Me.P2.Dock = System.Windows.Forms.DockStyle.Top
        Me.P2.Location = New System.Drawing.Point(0, 137)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(683, 155)
        Me.P2.TabIndex = 317
        Me.P2.TabStop = False
        '
        'TempsPos
        '
        Me.TempsPos.AutoSize = True
        Me.TempsPos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempsPos.Location = New System.Drawing.Point(425, 370)
        Me.TempsPos.Name = "TempsPos"
        Me.TempsPos.Size = New System.Drawing.Size(13, 14)
        Me.TempsPos.TabIndex = 316
        Me.TempsPos.Text = "a"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(374, 370)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 14)
        Me.Label15.TabIndex = 315
        Me.Label15.Text = "Temps :"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Distance1
        '
        Me.Distance1.AutoSize = True
        Me.Distance1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Distance1.Location = New System.Drawing.Point(315, 371)
        Me.Distance1.Name = "Distance1"
        Me.Distance1.Size = New System.Drawing.Size(13, 14)
        Me.Distance1.TabIndex = 314
        Me.Distance1.Text = "a"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(254, 371)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 14)
        Me.Label3.TabIndex = 313
        Me.Label3.Text = "Distance :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Altitude
        '
        Me.Altitude.AutoSize = True
        Me.Altitude.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Altitude.Location = New System.Drawing.Point(315, 357)
        Me.Altitude.Name = "Altitude"
        Me.Altitude.Size = New System.Drawing.Size(13, 14)
        Me.Altitude.TabIndex = 312
        Me.Altitude.Text = "a"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(260, 357)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 14)
        Me.Label7.TabIndex = 311
        Me.Label7.Text = "Altitude :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.AllowDrop = True
        Me.P.Dock = System.Windows.Forms.DockStyle.Top
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(683, 137)
        Me.P.TabIndex = 310
        Me.P.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.FinFiger)
        Me.GroupBox1.Controls.Add(Me.DebFiger)
        Me.GroupBox1.Controls.Add(Me.TFin)
        Me.GroupBox1.Controls.Add(Me.TDeb)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.DistanceDeb)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.DistanceFin)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 298)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(238, 86)
        Me.GroupBox1.TabIndex = 309
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intervalles"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(67, 28)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(23, 21)
        Me.Button4.TabIndex = 321
        Me.Button4.Text = ">"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(118, 28)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(23, 21)
        Me.Button3.TabIndex = 320
        Me.Button3.Text = "<"
        Me.Button3.Texte = Nothing
        '
        'FinFiger
        '
        Me.FinFiger.AutoSize = True
        Me.FinFiger.Location = New System.Drawing.Point(147, 31)
        Me.FinFiger.Name = "FinFiger"
        Me.FinFiger.Size = New System.Drawing.Size(50, 18)
        Me.FinFiger.TabIndex = 319
        Me.FinFiger.Text = "Figer"
        Me.FinFiger.UseVisualStyleBackColor = True
        '
        'DebFiger
        '
        Me.DebFiger.AutoSize = True
        Me.DebFiger.Location = New System.Drawing.Point(19, 31)
        Me.DebFiger.Name = "DebFiger"
        Me.DebFiger.Size = New System.Drawing.Size(50, 18)
        Me.DebFiger.TabIndex = 318
        Me.DebFiger.Text = "Figer"
        Me.DebFiger.UseVisualStyleBackColor = True
        '
        'TFin
        '
        Me.TFin.Location = New System.Drawing.Point(118, 71)
        Me.TFin.Name = "TFin"
        Me.TFin.Size = New System.Drawing.Size(71, 14)
        Me.TFin.TabIndex = 302
        Me.TFin.Text = "00:00:00"
        Me.TFin.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TDeb
        '
        Me.TDeb.Location = New System.Drawing.Point(19, 71)
        Me.TDeb.Name = "TDeb"
        Me.TDeb.Size = New System.Drawing.Size(71, 14)
        Me.TDeb.TabIndex = 301
        Me.TDeb.Text = "00:00:00"
        Me.TDeb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 12)
        Me.Label5.TabIndex = 296
        Me.Label5.Text = "Debut"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DistanceDeb
        '
        Me.DistanceDeb.BackColor = System.Drawing.Color.White
        Me.DistanceDeb.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DistanceDeb.Lines = New String(-1) {}
        Me.DistanceDeb.Location = New System.Drawing.Point(19, 50)
        Me.DistanceDeb.Name = "DistanceDeb"
        Me.DistanceDeb.Size = New System.Drawing.Size(71, 18)
        Me.DistanceDeb.TabIndex = 297
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(118, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 12)
        Me.Label4.TabIndex = 298
        Me.Label4.Text = "Fin"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DistanceFin
        '
        Me.DistanceFin.BackColor = System.Drawing.Color.White
        Me.DistanceFin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DistanceFin.Lines = New String(-1) {}
        Me.DistanceFin.Location = New System.Drawing.Point(118, 50)
        Me.DistanceFin.Name = "DistanceFin"
        Me.DistanceFin.Size = New System.Drawing.Size(71, 18)
        Me.DistanceFin.TabIndex = 299
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(98, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(10, 12)
        Me.Label6.TabIndex = 300
        Me.Label6.Text = "-"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.Temps)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Vitesse)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Button15)
        Me.GroupBox3.Location = New System.Drawing.Point(247, 298)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(432, 56)
        Me.GroupBox3.TabIndex = 308
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Allure"
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Chrono"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(315, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(111, 40)
        Me.Button1.TabIndex = 305
        Me.Button1.Text = "Calcul de l'allure en fonction d'un temps"
        Me.Button1.Texte = Nothing
        '
        'Temps
        '
        Me.Temps.BackColor = System.Drawing.Color.White
        Me.Temps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Temps.Lines = New String(-1) {}
        Me.Temps.Location = New System.Drawing.Point(238, 29)
        Me.Temps.Name = "Temps"
        Me.Temps.Size = New System.Drawing.Size(71, 18)
        Me.Temps.TabIndex = 304
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(241, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 12)
        Me.Label2.TabIndex = 303
        Me.Label2.Text = "Temps"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Vitesse
        '
        Me.Vitesse.BackColor = System.Drawing.Color.White
        Me.Vitesse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Vitesse.Lines = New String(-1) {}
        Me.Vitesse.Location = New System.Drawing.Point(16, 29)
        Me.Vitesse.Name = "Vitesse"
        Me.Vitesse.Size = New System.Drawing.Size(71, 18)
        Me.Vitesse.TabIndex = 302
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 12)
        Me.Label1.TabIndex = 301
        Me.Label1.Text = "Vitesse"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button15
        '
        Me.Button15.Back = Nothing
        Me.Button15.Bord = Nothing
        Me.Button15.ImageString = "Vitesse"
        Me.Button15.IsBack = False
        Me.Button15.IsBord = False
        Me.Button15.IsTexte = False
        Me.Button15.Location = New System.Drawing.Point(93, 14)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(111, 35)
        Me.Button15.TabIndex = 280
        Me.Button15.Text = "Calcul de l'allure en fonction d'une vitesse"
        Me.Button15.Texte = Nothing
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
        Me.Button2.Location = New System.Drawing.Point(481, 360)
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
        Me.Fermer.Location = New System.Drawing.Point(583, 360)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 278
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'AllureGPS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(683, 387)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "AllureGPS"
        Me.Text = "Saisie des allures"
        Me.PanelControls.ResumeLayout(false)
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        CType(Me.P2,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.P,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.GroupBox3.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button15 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DistanceDeb As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Vitesse As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DistanceFin As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Temps As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents TFin As System.Windows.Forms.Label
    Friend WithEvents TDeb As System.Windows.Forms.Label
    Friend WithEvents TempsPos As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Distance1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Altitude As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P2 As System.Windows.Forms.PictureBox
    Friend WithEvents FinFiger As System.Windows.Forms.CheckBox
    Friend WithEvents DebFiger As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
End Namespace
