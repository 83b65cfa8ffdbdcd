Namespace Formes.Variables
Partial Class DonneesImportDBF

#Region " Code généré par le Concepteur Windows Form "

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Titre As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Public WithEvents FichierSELRAZO As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Syntaxe As Selrazo.Windows.Forms.Button
    Friend WithEvents Genere As System.Windows.Forms.CheckBox
    Friend WithEvents PanelDBF As System.Windows.Forms.Panel
    Friend WithEvents DDBF As Selrazo.Data.DonneeControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DonneesImportDBF))
        Me.PanelDBF = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Titre = New System.Windows.Forms.Label
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FichierSELRAZO = New Selrazo.Windows.Forms.TextBox
        Me.Syntaxe = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.PanelDBF)
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Controls.Add(Me.Panel5)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(823, 544)
        '
        'PanelDBF
        '
        Me.PanelDBF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDBF.Location = New System.Drawing.Point(0, 40)
        Me.PanelDBF.Name = "PanelDBF"
        Me.PanelDBF.Size = New System.Drawing.Size(823, 464)
        Me.PanelDBF.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Syntaxe)
        Me.Panel1.Controls.Add(Me.Genere)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 504)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(823, 40)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Fermer)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(602, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(221, 40)
        Me.Panel2.TabIndex = 175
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
        Me.Fermer.Location = New System.Drawing.Point(117, 6)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 31)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = "SaveAs"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(5, 6)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 31)
        Me.Button3.TabIndex = 174
        Me.Button3.Text = "Enregistrer"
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
        Me.Button2.Location = New System.Drawing.Point(150, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(145, 29)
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
        Me.Button1.Location = New System.Drawing.Point(8, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 29)
        Me.Button1.TabIndex = 172
        Me.Button1.Text = "Ouvrir un fichier"
        Me.Button1.Texte = Nothing
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.Titre)
        Me.Panel5.Controls.Add(Me.Button4)
        Me.Panel5.Controls.Add(Me.FichierSELRAZO)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(823, 40)
        Me.Panel5.TabIndex = 2
        '
        'Titre
        '
        Me.Titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titre.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Titre.Location = New System.Drawing.Point(11, 7)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(97, 24)
        Me.Titre.TabIndex = 180
        Me.Titre.Text = "Fichier en sortie"
        Me.Titre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "FolderOpen"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = ""
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(383, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 28)
        Me.Button4.TabIndex = 179
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'FichierSELRAZO
        '
        Me.FichierSELRAZO.BackColor = System.Drawing.Color.White
        Me.FichierSELRAZO.Enabled = False
        Me.FichierSELRAZO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FichierSELRAZO.Lines = New String(-1) {}
        Me.FichierSELRAZO.Location = New System.Drawing.Point(112, 8)
        Me.FichierSELRAZO.Name = "FichierSELRAZO"
        Me.FichierSELRAZO.Size = New System.Drawing.Size(252, 24)
        Me.FichierSELRAZO.TabIndex = 178
        '
        'Syntaxe
        '
        Me.Syntaxe.Back = Nothing
        Me.Syntaxe.Bord = Nothing
        Me.Syntaxe.IconFile = ""
        Me.Syntaxe.Image = CType(resources.GetObject("Syntaxe.Image"), System.Drawing.Image)
        Me.Syntaxe.ImageString = "Mat"
        Me.Syntaxe.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Syntaxe.IsBack = False
        Me.Syntaxe.IsBord = False
        Me.Syntaxe.IsTexte = False
        Me.Syntaxe.Location = New System.Drawing.Point(441, 3)
        Me.Syntaxe.Name = "Syntaxe"
        Me.Syntaxe.Size = New System.Drawing.Size(111, 36)
        Me.Syntaxe.TabIndex = 179
        Me.Syntaxe.Text = "Voir la syntaxe"
        Me.Syntaxe.Texte = Nothing
        '
        'Genere
        '
        Me.Genere.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Genere.Location = New System.Drawing.Point(301, 4)
        Me.Genere.Name = "Genere"
        Me.Genere.Size = New System.Drawing.Size(128, 35)
        Me.Genere.TabIndex = 178
        Me.Genere.Text = "Générer la syntaxe"
        '
        'DonneesImportDBF
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(823, 544)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "DonneesImportDBF"
        Me.Text = "Importation de données DBase"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
