Namespace Formes.Duplication
Partial Class AggregationPolygones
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

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MyStatVars As Selrazo.Data.MyChoixVariable
    Friend WithEvents DelSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents AddSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MyKeepVars As Selrazo.Data.MyChoixVariable
    Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsResultat As System.Windows.Forms.CheckBox
    Friend WithEvents IsGenere As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Public WithEvents Filtre As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AggregationPolygones))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MyKeepVars = New Selrazo.Data.MyChoixVariable()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MyStatVars = New Selrazo.Data.MyChoixVariable()
        Me.DelSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FDest = New Selrazo.Windows.Forms.TextBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsGenere = New System.Windows.Forms.CheckBox()
        Me.IsResultat = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Filtre = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.MyStatVars.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Filtre)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.IsResultat)
        Me.PanelControls.Controls.Add(Me.IsGenere)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.FDest)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(491, 483)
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
        Me.Button1.Location = New System.Drawing.Point(307, 448)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 30)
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
        Me.Fermer.Location = New System.Drawing.Point(395, 448)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 30)
        Me.Fermer.TabIndex = 194
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 197
        Me.Label1.Text = "Variable de regroupement"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Liste
        '
        Me.Liste.Location = New System.Drawing.Point(12, 67)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(176, 22)
        Me.Liste.TabIndex = 196
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.MyKeepVars)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 95)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(471, 155)
        Me.GroupBox1.TabIndex = 199
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Choix des variables à conserver"
        '
        'MyKeepVars
        '
        Me.MyKeepVars.BackColor = System.Drawing.Color.Transparent
        Me.MyKeepVars.IsNumericOnly = False
        Me.MyKeepVars.Location = New System.Drawing.Point(6, 19)
        Me.MyKeepVars.Name = "MyKeepVars"
        Me.MyKeepVars.Size = New System.Drawing.Size(459, 130)
        Me.MyKeepVars.TabIndex = 198
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.MyStatVars)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 256)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(471, 173)
        Me.GroupBox2.TabIndex = 200
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Variables numériques aggégées (somme)"
        '
        'MyStatVars
        '
        Me.MyStatVars.BackColor = System.Drawing.Color.Transparent
        Me.MyStatVars.Controls.Add(Me.DelSuppr)
        Me.MyStatVars.Controls.Add(Me.AddSuppr)
        Me.MyStatVars.IsNumericOnly = False
        Me.MyStatVars.Location = New System.Drawing.Point(6, 19)
        Me.MyStatVars.Name = "MyStatVars"
        Me.MyStatVars.Size = New System.Drawing.Size(459, 148)
        Me.MyStatVars.TabIndex = 198
        '
        'DelSuppr
        '
        Me.DelSuppr.Back = Nothing
        Me.DelSuppr.Bord = Nothing
        Me.DelSuppr.IconFile = ""
        Me.DelSuppr.ImageString = ""
        Me.DelSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DelSuppr.IsBack = False
        Me.DelSuppr.IsBord = False
        Me.DelSuppr.IsTexte = False
        Me.DelSuppr.Location = New System.Drawing.Point(226, 100)
        Me.DelSuppr.Name = "DelSuppr"
        Me.DelSuppr.Size = New System.Drawing.Size(48, 24)
        Me.DelSuppr.TabIndex = 184
        Me.DelSuppr.Text = "<"
        Me.DelSuppr.Texte = Nothing
        '
        'AddSuppr
        '
        Me.AddSuppr.Back = Nothing
        Me.AddSuppr.Bord = Nothing
        Me.AddSuppr.IconFile = ""
        Me.AddSuppr.ImageString = ""
        Me.AddSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AddSuppr.IsBack = False
        Me.AddSuppr.IsBord = False
        Me.AddSuppr.IsTexte = False
        Me.AddSuppr.Location = New System.Drawing.Point(226, 60)
        Me.AddSuppr.Name = "AddSuppr"
        Me.AddSuppr.Size = New System.Drawing.Size(48, 24)
        Me.AddSuppr.TabIndex = 183
        Me.AddSuppr.Text = ">"
        Me.AddSuppr.Texte = Nothing
        '
        'FDest
        '
        Me.FDest.BackColor = System.Drawing.Color.White
        Me.FDest.Enabled = False
        Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FDest.Lines = New String(-1) {}
        Me.FDest.Location = New System.Drawing.Point(12, 25)
        Me.FDest.Name = "FDest"
        Me.FDest.Size = New System.Drawing.Size(471, 24)
        Me.FDest.TabIndex = 203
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
        Me.Button2.Location = New System.Drawing.Point(395, 1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 202
        Me.Button2.Text = "Parcourir"
        Me.Button2.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(288, 16)
        Me.Label2.TabIndex = 201
        Me.Label2.Text = "Fichier Cynorel Shape .msh en sortie "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.Button3.Location = New System.Drawing.Point(155, 448)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(137, 30)
        Me.Button3.TabIndex = 204
        Me.Button3.Text = "Voir la syntaxe"
        Me.Button3.Texte = Nothing
        '
        'IsGenere
        '
        Me.IsGenere.AutoSize = True
        Me.IsGenere.Location = New System.Drawing.Point(12, 460)
        Me.IsGenere.Name = "IsGenere"
        Me.IsGenere.Size = New System.Drawing.Size(119, 18)
        Me.IsGenere.TabIndex = 205
        Me.IsGenere.Text = "Générer la syntaxe"
        Me.IsGenere.UseVisualStyleBackColor = True
        '
        'IsResultat
        '
        Me.IsResultat.AutoSize = True
        Me.IsResultat.Location = New System.Drawing.Point(12, 436)
        Me.IsResultat.Name = "IsResultat"
        Me.IsResultat.Size = New System.Drawing.Size(106, 18)
        Me.IsResultat.TabIndex = 206
        Me.IsResultat.Text = "Ouvrir le résultat"
        Me.IsResultat.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(190, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(205, 16)
        Me.Label3.TabIndex = 207
        Me.Label3.Text = "Filtre du fond de carte (facultatif)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Filtre
        '
        Me.Filtre.BackColor = System.Drawing.Color.White
        Me.Filtre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Filtre.Lines = New String(-1) {}
        Me.Filtre.Location = New System.Drawing.Point(193, 67)
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(253, 24)
        Me.Filtre.TabIndex = 208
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
        Me.Button4.Location = New System.Drawing.Point(452, 67)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(31, 24)
        Me.Button4.TabIndex = 209
        Me.Button4.Texte = Nothing
        '
        'AggregationPolygones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(491, 483)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "AggregationPolygones"
        Me.Text = "Variable de regroupement"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.MyStatVars.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
