Imports Selrazo.Carte.Base
Namespace Formes.Duplication

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupeVariable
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

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Public WithEvents Filtre As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IsGenere As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GroupeVariable))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Filtre = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IsGenere = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FDest = New Selrazo.Windows.Forms.TextBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Filtre)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.IsGenere)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.FDest)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(432, 153)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(226, 118)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 30)
        Me.Button1.TabIndex = 195
        Me.Button1.Text = "Créer"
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
        Me.Fermer.Location = New System.Drawing.Point(338, 118)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 30)
        Me.Fermer.TabIndex = 194
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(15, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 197
        Me.Label1.Text = "Variable de groupe"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Liste
        '
        Me.Liste.Location = New System.Drawing.Point(15, 68)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(176, 22)
        Me.Liste.TabIndex = 196
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "Execute"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(387, 66)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(39, 24)
        Me.Button4.TabIndex = 217
        Me.Button4.Texte = Nothing
        '
        'Filtre
        '
        Me.Filtre.BackColor = System.Drawing.Color.White
        Me.Filtre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Filtre.Lines = New String(-1) {}
        Me.Filtre.Location = New System.Drawing.Point(197, 66)
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(184, 24)
        Me.Filtre.TabIndex = 216
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(194, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(205, 16)
        Me.Label3.TabIndex = 215
        Me.Label3.Text = "Filtre du fond de carte (facultatif)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsGenere
        '
        Me.IsGenere.AutoSize = True
        Me.IsGenere.Location = New System.Drawing.Point(15, 96)
        Me.IsGenere.Name = "IsGenere"
        Me.IsGenere.Size = New System.Drawing.Size(119, 18)
        Me.IsGenere.TabIndex = 214
        Me.IsGenere.Text = "Générer la syntaxe"
        Me.IsGenere.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Mat"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(15, 118)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(137, 30)
        Me.Button3.TabIndex = 213
        Me.Button3.Text = "Voir la syntaxe"
        Me.Button3.Texte = Nothing
        '
        'FDest
        '
        Me.FDest.BackColor = System.Drawing.Color.White
        Me.FDest.Enabled = False
        Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FDest.Lines = New String(-1) {}
        Me.FDest.Location = New System.Drawing.Point(15, 25)
        Me.FDest.Name = "FDest"
        Me.FDest.Size = New System.Drawing.Size(317, 24)
        Me.FDest.TabIndex = 212
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "FolderOpen"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(338, 25)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 211
        Me.Button2.Text = "Parcourir"
        Me.Button2.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(288, 16)
        Me.Label2.TabIndex = 210
        Me.Label2.Text = "Prefixes des fichiers Cynorel Shape .msh en sortie "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupeVariable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 153)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "GroupeVariable"
        Me.Text = "Créer des fonds de carte"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
