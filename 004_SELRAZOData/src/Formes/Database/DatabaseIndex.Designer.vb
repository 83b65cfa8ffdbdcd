Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseIndex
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
    'Elle peut être modifiée à l'aide du Concepteur de formes Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseIndex))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.MyListe = New Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.NomCle = New Selrazo.Windows.Forms.TextBox
        Me.IsUnique = New System.Windows.Forms.CheckBox
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsUnique)
        Me.PanelControls.Controls.Add(Me.NomCle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(490, 346)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(384, 288)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 48)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.DockPadding.All = 1
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = False
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Size = New System.Drawing.Size(472, 264)
        Me.MyListe.TabIndex = 173
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(272, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 48)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Appliquer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 304)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Nom de l'index"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomCle
        '
        Me.NomCle.BackColor = System.Drawing.Color.White
        Me.NomCle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomCle.Lines = New String(-1) {}
        Me.NomCle.Location = New System.Drawing.Point(8, 320)
        Me.NomCle.Name = "NomCle"
        Me.NomCle.Size = New System.Drawing.Size(216, 24)
        Me.NomCle.TabIndex = 176
        '
        'IsUnique
        '
        Me.IsUnique.Checked = True
        Me.IsUnique.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsUnique.Location = New System.Drawing.Point(8, 280)
        Me.IsUnique.Name = "IsUnique"
        Me.IsUnique.Size = New System.Drawing.Size(216, 16)
        Me.IsUnique.TabIndex = 177
        Me.IsUnique.Text = "Clé unique"
        '
        'DatabaseIndex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 346)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "VariableAnalyse"
        Me.Name = "DatabaseIndex"
        Me.Text = "Définition d'index"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents NomCle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsUnique As System.Windows.Forms.CheckBox
End Class
End Namespace
