Namespace Formes.Variables
    Partial Class DonneesImportCSV

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents Panel6 As System.Windows.Forms.Panel
        Private components As System.ComponentModel.IContainer
        Friend WithEvents PanelCarte As System.Windows.Forms.Panel
        Friend WithEvents DCarte As Selrazo.Data.DonneeControl
        Friend WithEvents PanelCSV As System.Windows.Forms.Panel
        Friend WithEvents DCSV As Selrazo.Data.DonneeControl
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents Panel4 As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
        Friend WithEvents Jointure As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Panel5 As System.Windows.Forms.Panel
        Friend WithEvents Aide1 As System.Windows.Forms.Label
        Friend WithEvents Aide2 As System.Windows.Forms.Label
        Friend WithEvents Aide3 As System.Windows.Forms.Label
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DonneesImportCSV))
            Me.PanelCarte = New System.Windows.Forms.Panel
            Me.PanelCSV = New System.Windows.Forms.Panel
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Jointure = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Panel4 = New System.Windows.Forms.Panel
            Me.Panel5 = New System.Windows.Forms.Panel
            Me.Aide3 = New System.Windows.Forms.Label
            Me.Aide2 = New System.Windows.Forms.Label
            Me.Aide1 = New System.Windows.Forms.Label
            Me.Panel6 = New System.Windows.Forms.Panel
            Me.PanelControls.SuspendLayout()
            Me.Panel1.SuspendLayout()
            Me.Panel5.SuspendLayout()
            Me.Panel6.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.PanelCSV)
            Me.PanelControls.Controls.Add(Me.Panel4)
            Me.PanelControls.Controls.Add(Me.PanelCarte)
            Me.PanelControls.Controls.Add(Me.Panel1)
            Me.PanelControls.Controls.Add(Me.Panel5)
            Me.PanelControls.Location = New System.Drawing.Point(0, 0)
            Me.PanelControls.Size = New System.Drawing.Size(856, 544)
            '
            'PanelCarte
            '
            Me.PanelCarte.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PanelCarte.Dock = System.Windows.Forms.DockStyle.Left
            Me.PanelCarte.Location = New System.Drawing.Point(0, 88)
            Me.PanelCarte.Name = "PanelCarte"
            Me.PanelCarte.Size = New System.Drawing.Size(440, 416)
            Me.PanelCarte.TabIndex = 0
            '
            'PanelCSV
            '
            Me.PanelCSV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PanelCSV.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PanelCSV.Location = New System.Drawing.Point(456, 88)
            Me.PanelCSV.Name = "PanelDBF"
            Me.PanelCSV.Size = New System.Drawing.Size(400, 416)
            Me.PanelCSV.TabIndex = 0
            '
            'Panel1
            '
            Me.Panel1.Controls.Add(Me.Panel6)
            Me.Panel1.Controls.Add(Me.Button3)
            Me.Panel1.Controls.Add(Me.Button2)
            Me.Panel1.Controls.Add(Me.Button1)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Panel1.Location = New System.Drawing.Point(0, 504)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(856, 40)
            Me.Panel1.TabIndex = 1
            '
            'Button3
            '
            Me.Button3.Back = Nothing
            Me.Button3.Bord = Nothing
            Me.Button3.IconFile = "Lock"
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.ImageString = ""
            Me.Button3.IsBack = False
            Me.Button3.IsBord = False
            Me.Button3.IsTexte = False
            Me.Button3.Location = New System.Drawing.Point(114, 5)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(192, 31)
            Me.Button3.TabIndex = 174
            Me.Button3.Text = "Désactiver la sélection automatique d'identifiant"
            Me.Button3.Texte = Nothing
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.IconFile = ""
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "VariableAnalyse"
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(314, 5)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(104, 31)
            Me.Button2.TabIndex = 173
            Me.Button2.Text = "Ajouter une variable"
            Me.Button2.Texte = Nothing
            '
            'Button1
            '
            Me.Button1.Back = Nothing
            Me.Button1.Bord = Nothing
            Me.Button1.IconFile = "FolderOpen"
            Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
            Me.Button1.ImageString = ""
            Me.Button1.IsBack = False
            Me.Button1.IsBord = False
            Me.Button1.IsTexte = False
            Me.Button1.Location = New System.Drawing.Point(4, 7)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(104, 29)
            Me.Button1.TabIndex = 172
            Me.Button1.Text = "Ouvrir un fichier"
            Me.Button1.Texte = Nothing
            '
            'Fermer
            '
            Me.Fermer.Back = Nothing
            Me.Fermer.Bord = Nothing
            Me.Fermer.IconFile = ""
            Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
            Me.Fermer.ImageString = "Valider"
            Me.Fermer.IsBack = False
            Me.Fermer.IsBord = False
            Me.Fermer.IsTexte = False
            Me.Fermer.Location = New System.Drawing.Point(117, 7)
            Me.Fermer.Name = "Fermer"
            Me.Fermer.Size = New System.Drawing.Size(96, 27)
            Me.Fermer.TabIndex = 171
            Me.Fermer.Text = "Fermer"
            Me.Fermer.Texte = Nothing
            '
            'Jointure
            '
            Me.Jointure.Back = Nothing
            Me.Jointure.Bord = Nothing
            Me.Jointure.IconFile = "Play"
            Me.Jointure.Image = CType(resources.GetObject("Jointure.Image"), System.Drawing.Image)
            Me.Jointure.ImageString = ""
            Me.Jointure.IsBack = False
            Me.Jointure.IsBord = False
            Me.Jointure.IsTexte = False
            Me.Jointure.Location = New System.Drawing.Point(5, 7)
            Me.Jointure.Name = "Jointure"
            Me.Jointure.Size = New System.Drawing.Size(96, 27)
            Me.Jointure.TabIndex = 171
            Me.Jointure.Text = "Jointure"
            Me.Jointure.Texte = Nothing
            '
            'Panel4
            '
            Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
            Me.Panel4.Location = New System.Drawing.Point(440, 88)
            Me.Panel4.Name = "Panel4"
            Me.Panel4.Size = New System.Drawing.Size(16, 416)
            Me.Panel4.TabIndex = 1
            '
            'Panel5
            '
            Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Panel5.Controls.Add(Me.Aide3)
            Me.Panel5.Controls.Add(Me.Aide2)
            Me.Panel5.Controls.Add(Me.Aide1)
            Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
            Me.Panel5.Location = New System.Drawing.Point(0, 0)
            Me.Panel5.Name = "Panel5"
            Me.Panel5.Size = New System.Drawing.Size(856, 88)
            Me.Panel5.TabIndex = 2
            '
            'Aide3
            '
            Me.Aide3.Location = New System.Drawing.Point(8, 64)
            Me.Aide3.Name = "Aide3"
            Me.Aide3.Size = New System.Drawing.Size(704, 16)
            Me.Aide3.TabIndex = 2
            Me.Aide3.Text = "3- Si les 2 conditions précédentes sont vérifiées, et que les types de variable co" & _
                "rrespondent, vous pouvez lancer la jointure."
            '
            'Aide2
            '
            Me.Aide2.Location = New System.Drawing.Point(8, 32)
            Me.Aide2.Name = "Aide2"
            Me.Aide2.Size = New System.Drawing.Size(664, 32)
            Me.Aide2.TabIndex = 1
            Me.Aide2.Text = resources.GetString("Aide2.Text")
            '
            'Aide1
            '
            Me.Aide1.Location = New System.Drawing.Point(8, 0)
            Me.Aide1.Name = "Aide1"
            Me.Aide1.Size = New System.Drawing.Size(704, 32)
            Me.Aide1.TabIndex = 0
            Me.Aide1.Text = resources.GetString("Aide1.Text")
            '
            'Panel6
            '
            Me.Panel6.Controls.Add(Me.Fermer)
            Me.Panel6.Controls.Add(Me.Jointure)
            Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
            Me.Panel6.Location = New System.Drawing.Point(638, 0)
            Me.Panel6.Name = "Panel6"
            Me.Panel6.Size = New System.Drawing.Size(218, 40)
            Me.Panel6.TabIndex = 175
            '
            'DonneesImportCSV
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(856, 544)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.ImageString = "TableAttributs"
            Me.IsHeader = False
            Me.Name = "DonneesImportCSV"
            Me.Text = "Importation de données CSV"
            Me.PanelControls.ResumeLayout(False)
            Me.Panel1.ResumeLayout(False)
            Me.Panel5.ResumeLayout(False)
            Me.Panel6.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
