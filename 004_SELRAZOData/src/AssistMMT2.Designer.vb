Partial Class AssistMMT2
  Inherits Selrazo.Windows.Forms.MyToolBoxStyle

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistMMT2))
    Me.MMTOuvre1 = New Selrazo.Data.MMTOuvre()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.Ajouter = New System.Windows.Forms.TabPage()
    Me.MmtAjouter1 = New Selrazo.Data.MMTAjouter()
    Me.Formats = New System.Windows.Forms.TabPage()
    Me.MMTFormats1 = New Selrazo.Data.Formes.MyVariablesFormatCtrl()
    Me.Supprimer = New System.Windows.Forms.TabPage()
    Me.MmtSupprime1 = New Selrazo.Data.MMTSupprime()
    Me.Renommer = New System.Windows.Forms.TabPage()
    Me.MMTRenomme1 = New Selrazo.Data.MMTRenomme()
    Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Labels = New System.Windows.Forms.TabPage()
    Me.MMTLabels1 = New Selrazo.Data.Formes.MyVariablesLabelCtrl()
    Me.Longueurs = New System.Windows.Forms.TabPage()
    Me.MMTLongueurs1 = New Selrazo.Data.Formes.MyVariablesLongCtrl()
    Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.TableMMT1 = New Selrazo.Data.EXCELTableMMT()
    Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
    Me.IsSyntaxe = New System.Windows.Forms.CheckBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PanelControls.SuspendLayout()
    Me.TabControl1.SuspendLayout()
    Me.Ajouter.SuspendLayout()
    Me.Formats.SuspendLayout()
    Me.Supprimer.SuspendLayout()
    Me.Renommer.SuspendLayout()
    Me.MMTRenomme1.SuspendLayout()
    Me.Labels.SuspendLayout()
    Me.Longueurs.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelControls
    '
    Me.PanelControls.Controls.Add(Me.Label1)
    Me.PanelControls.Controls.Add(Me.IsSyntaxe)
    Me.PanelControls.Controls.Add(Me.Button7)
    Me.PanelControls.Controls.Add(Me.Fermer)
    Me.PanelControls.Controls.Add(Me.TableMMT1)
    Me.PanelControls.Controls.Add(Me.TabControl1)
    Me.PanelControls.Controls.Add(Me.MMTOuvre1)
    Me.PanelControls.Location = New System.Drawing.Point(0, 0)
    Me.PanelControls.Size = New System.Drawing.Size(520, 608)
    '
    'MMTOuvre1
    '
    Me.MMTOuvre1.BackColor = System.Drawing.Color.Transparent
    Me.MMTOuvre1.Fichier = Nothing
    Me.MMTOuvre1.Location = New System.Drawing.Point(0, 0)
    Me.MMTOuvre1.Name = "MMTOuvre1"
    Me.MMTOuvre1.Size = New System.Drawing.Size(517, 96)
    Me.MMTOuvre1.TabIndex = 43
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.Ajouter)
    Me.TabControl1.Controls.Add(Me.Formats)
    Me.TabControl1.Controls.Add(Me.Supprimer)
    Me.TabControl1.Controls.Add(Me.Renommer)
    Me.TabControl1.Controls.Add(Me.Labels)
    Me.TabControl1.Controls.Add(Me.Longueurs)
    Me.TabControl1.Location = New System.Drawing.Point(0, 96)
    Me.TabControl1.Multiline = True
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(512, 384)
    Me.TabControl1.TabIndex = 44
    '
    'Ajouter
    '
    Me.Ajouter.Controls.Add(Me.MmtAjouter1)
    Me.Ajouter.Location = New System.Drawing.Point(4, 42)
    Me.Ajouter.Name = "Ajouter"
    Me.Ajouter.Size = New System.Drawing.Size(504, 338)
    Me.Ajouter.TabIndex = 0
    Me.Ajouter.Text = "Ajouter des variables"
    '
    'MmtAjouter1
    '
    Me.MmtAjouter1.BackColor = System.Drawing.Color.Transparent
    Me.MmtAjouter1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MmtAjouter1.Location = New System.Drawing.Point(0, 0)
    Me.MmtAjouter1.Name = "MmtAjouter1"
    Me.MmtAjouter1.Size = New System.Drawing.Size(504, 338)
    Me.MmtAjouter1.TabIndex = 0
    '
    'Formats
    '
    Me.Formats.Controls.Add(Me.MMTFormats1)
    Me.Formats.Location = New System.Drawing.Point(4, 42)
    Me.Formats.Name = "Formats"
    Me.Formats.Size = New System.Drawing.Size(504, 338)
    Me.Formats.TabIndex = 3
    Me.Formats.Text = "Formats"
    '
    'MMTFormats1
    '
    Me.MMTFormats1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MMTFormats1.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.MMTFormats1.ForeColor = System.Drawing.Color.Black
    Me.MMTFormats1.Location = New System.Drawing.Point(0, 0)
    Me.MMTFormats1.Name = "MMTFormats1"
    Me.MMTFormats1.Size = New System.Drawing.Size(504, 338)
    Me.MMTFormats1.TabIndex = 1
    '
    'Supprimer
    '
    Me.Supprimer.Controls.Add(Me.MmtSupprime1)
    Me.Supprimer.Location = New System.Drawing.Point(4, 42)
    Me.Supprimer.Name = "Supprimer"
    Me.Supprimer.Size = New System.Drawing.Size(504, 338)
    Me.Supprimer.TabIndex = 1
    Me.Supprimer.Text = "Supprimer des variables"
    '
    'MmtSupprime1
    '
    Me.MmtSupprime1.BackColor = System.Drawing.Color.Transparent
    Me.MmtSupprime1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MmtSupprime1.Location = New System.Drawing.Point(0, 0)
    Me.MmtSupprime1.Name = "MmtSupprime1"
    Me.MmtSupprime1.Size = New System.Drawing.Size(504, 338)
    Me.MmtSupprime1.TabIndex = 0
    '
    'Renommer
    '
    Me.Renommer.Controls.Add(Me.MMTRenomme1)
    Me.Renommer.Location = New System.Drawing.Point(4, 42)
    Me.Renommer.Name = "Renommer"
    Me.Renommer.Size = New System.Drawing.Size(504, 338)
    Me.Renommer.TabIndex = 2
    Me.Renommer.Text = "Renommer des variables"
    '
    'MMTRenomme1
    '
    Me.MMTRenomme1.BackColor = System.Drawing.Color.Transparent
    Me.MMTRenomme1.Controls.Add(Me.Button3)
    Me.MMTRenomme1.Controls.Add(Me.Button4)
    Me.MMTRenomme1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MMTRenomme1.Location = New System.Drawing.Point(0, 0)
    Me.MMTRenomme1.Name = "MMTRenomme1"
    Me.MMTRenomme1.Size = New System.Drawing.Size(504, 338)
    Me.MMTRenomme1.TabIndex = 44
    '
    'Button3
    '
    Me.Button3.Back = Nothing
    Me.Button3.Bord = Nothing
    Me.Button3.IconFile = ""
    Me.Button3.ImageString = ""
    Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.Button3.IsBack = False
    Me.Button3.IsBord = False
    Me.Button3.IsTexte = False
    Me.Button3.Location = New System.Drawing.Point(376, 312)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(120, 24)
    Me.Button3.TabIndex = 182
    Me.Button3.Text = "Supprimer"
    Me.Button3.Texte = Nothing
    '
    'Button4
    '
    Me.Button4.Back = Nothing
    Me.Button4.Bord = Nothing
    Me.Button4.IconFile = ""
    Me.Button4.ImageString = ""
    Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.Button4.IsBack = False
    Me.Button4.IsBord = False
    Me.Button4.IsTexte = False
    Me.Button4.Location = New System.Drawing.Point(248, 312)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(120, 24)
    Me.Button4.TabIndex = 181
    Me.Button4.Text = "Ajouter / Modifier"
    Me.Button4.Texte = Nothing
    '
    'Labels
    '
    Me.Labels.Controls.Add(Me.MMTLabels1)
    Me.Labels.Location = New System.Drawing.Point(4, 42)
    Me.Labels.Name = "Labels"
    Me.Labels.Size = New System.Drawing.Size(504, 338)
    Me.Labels.TabIndex = 4
    Me.Labels.Text = "Labels"
    '
    'MMTLabels1
    '
    Me.MMTLabels1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MMTLabels1.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.MMTLabels1.ForeColor = System.Drawing.Color.Black
    Me.MMTLabels1.Location = New System.Drawing.Point(0, 0)
    Me.MMTLabels1.Name = "MMTLabels1"
    Me.MMTLabels1.Size = New System.Drawing.Size(504, 338)
    Me.MMTLabels1.TabIndex = 0
    '
    'Longueurs
    '
    Me.Longueurs.Controls.Add(Me.MMTLongueurs1)
    Me.Longueurs.Location = New System.Drawing.Point(4, 42)
    Me.Longueurs.Name = "Longueurs"
    Me.Longueurs.Size = New System.Drawing.Size(504, 338)
    Me.Longueurs.TabIndex = 5
    Me.Longueurs.Text = "Longueurs"
    '
    'MMTLongueurs1
    '
    Me.MMTLongueurs1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MMTLongueurs1.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.MMTLongueurs1.ForeColor = System.Drawing.Color.Black
    Me.MMTLongueurs1.Location = New System.Drawing.Point(0, 0)
    Me.MMTLongueurs1.Name = "MMTLongueurs1"
    Me.MMTLongueurs1.Size = New System.Drawing.Size(504, 338)
    Me.MMTLongueurs1.TabIndex = 2
    '
    'Button6
    '
    Me.Button6.Back = Nothing
    Me.Button6.Bord = Nothing
    Me.Button6.IconFile = ""
    Me.Button6.ImageString = ""
    Me.Button6.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.Button6.IsBack = False
    Me.Button6.IsBord = False
    Me.Button6.IsTexte = False
    Me.Button6.Location = New System.Drawing.Point(376, 312)
    Me.Button6.Name = "Button6"
    Me.Button6.Size = New System.Drawing.Size(120, 24)
    Me.Button6.TabIndex = 181
    Me.Button6.Text = "Ajouter / Modifier"
    Me.Button6.Texte = Nothing
    '
    'Button5
    '
    Me.Button5.Back = Nothing
    Me.Button5.Bord = Nothing
    Me.Button5.IconFile = ""
    Me.Button5.ImageString = ""
    Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.Button5.IsBack = False
    Me.Button5.IsBord = False
    Me.Button5.IsTexte = False
    Me.Button5.Location = New System.Drawing.Point(376, 312)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(120, 24)
    Me.Button5.TabIndex = 181
    Me.Button5.Text = "Ajouter / Modifier"
    Me.Button5.Texte = Nothing
    '
    'TableMMT1
    '
    Me.TableMMT1.BackColor = System.Drawing.Color.Transparent
    Me.TableMMT1.ExtensionFichier = "selrazo"
    Me.TableMMT1.Location = New System.Drawing.Point(0, 512)
    Me.TableMMT1.Name = "TableMMT1"
    Me.TableMMT1.Size = New System.Drawing.Size(323, 96)
    Me.TableMMT1.TabIndex = 45
    '
    'Button7
    '
    Me.Button7.Back = Nothing
    Me.Button7.Bord = Nothing
    Me.Button7.IconFile = ""
    Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
    Me.Button7.ImageString = "ValiderVert"
    Me.Button7.IsBack = False
    Me.Button7.IsBord = False
    Me.Button7.IsTexte = False
    Me.Button7.Location = New System.Drawing.Point(384, 544)
    Me.Button7.Name = "Button7"
    Me.Button7.Size = New System.Drawing.Size(112, 24)
    Me.Button7.TabIndex = 66
    Me.Button7.Text = "Appliquer"
    Me.Button7.Texte = Nothing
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
    Me.Fermer.Location = New System.Drawing.Point(384, 576)
    Me.Fermer.Name = "Fermer"
    Me.Fermer.Size = New System.Drawing.Size(112, 24)
    Me.Fermer.TabIndex = 65
    Me.Fermer.Text = "Fermer"
    Me.Fermer.Texte = Nothing
    '
    'IsSyntaxe
    '
    Me.IsSyntaxe.BackColor = System.Drawing.Color.Transparent
    Me.IsSyntaxe.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.IsSyntaxe.Location = New System.Drawing.Point(320, 520)
    Me.IsSyntaxe.Name = "IsSyntaxe"
    Me.IsSyntaxe.Size = New System.Drawing.Size(176, 16)
    Me.IsSyntaxe.TabIndex = 67
    Me.IsSyntaxe.Text = "Générer la syntaxe"
    Me.IsSyntaxe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.IsSyntaxe.UseVisualStyleBackColor = False
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.Color.Transparent
    Me.Label1.Location = New System.Drawing.Point(0, 480)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(304, 32)
    Me.Label1.TabIndex = 68
    Me.Label1.Text = "Laissez le champ NOM de Table vide si vous ne souhaitez  pas exporter la table ve" &
    "rs un autre fichier que le fichier source"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'AssistMMT2
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(520, 608)
    Me.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.ForeColor = System.Drawing.Color.Black
    Me.IsHeader = False
    Me.Name = "AssistMMT2"
    Me.Text = "Attributs de la table Cynorel"
    Me.PanelControls.ResumeLayout(False)
    Me.TabControl1.ResumeLayout(False)
    Me.Ajouter.ResumeLayout(False)
    Me.Formats.ResumeLayout(False)
    Me.Supprimer.ResumeLayout(False)
    Me.Renommer.ResumeLayout(False)
    Me.MMTRenomme1.ResumeLayout(False)
    Me.Labels.ResumeLayout(False)
    Me.Longueurs.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents MMTOuvre1 As Selrazo.Data.MMTOuvre
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents Ajouter As System.Windows.Forms.TabPage
  Friend WithEvents Supprimer As System.Windows.Forms.TabPage
  Friend WithEvents Renommer As System.Windows.Forms.TabPage
  Friend WithEvents Formats As System.Windows.Forms.TabPage
  Friend WithEvents Labels As System.Windows.Forms.TabPage
  Friend WithEvents Longueurs As System.Windows.Forms.TabPage
  Friend WithEvents MMTRenomme1 As Selrazo.Data.MMTRenomme
  Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
  Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
  Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
  Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
  Public WithEvents TableMMT1 As Selrazo.Data.EXCELTableMMT
  Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
  Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
  Friend WithEvents IsSyntaxe As System.Windows.Forms.CheckBox
  Friend WithEvents MmtAjouter1 As Selrazo.Data.MMTAjouter
  Friend WithEvents MmtSupprime1 As Selrazo.Data.MMTSupprime
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents MMTLabels1 As Selrazo.Data.Formes.MyVariablesLabelCtrl
  Friend WithEvents MMTFormats1 As Selrazo.Data.Formes.MyVariablesFormatCtrl
  Friend WithEvents MMTLongueurs1 As Selrazo.Data.Formes.MyVariablesLongCtrl
End Class
