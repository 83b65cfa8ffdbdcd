Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseCheck
  Inherits Selrazo.Windows.Forms.MyToolBoxStyle

  'Form remplace la méthode Dispose pour nettoyer la liste des composants.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents Fermer As Selrazo.Windows.Forms.Button

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseCheck))
    Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Label3 = New System.Windows.Forms.Label
    Me.MyListe = New Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
    Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.Label1 = New System.Windows.Forms.Label
    Me.Valeurdefaut = New Selrazo.Windows.Forms.TextBox
    Me.NomCle = New Selrazo.Windows.Forms.TextBox
    Me.Label5 = New System.Windows.Forms.Label
    Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
    Me.PanelControls.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelControls
    '
    Me.PanelControls.Controls.Add(Me.Button4)
    Me.PanelControls.Controls.Add(Me.Label5)
    Me.PanelControls.Controls.Add(Me.NomCle)
    Me.PanelControls.Controls.Add(Me.Valeurdefaut)
    Me.PanelControls.Controls.Add(Me.Label1)
    Me.PanelControls.Controls.Add(Me.Button1)
    Me.PanelControls.Controls.Add(Me.MyListe)
    Me.PanelControls.Controls.Add(Me.Label3)
    Me.PanelControls.Controls.Add(Me.Fermer)
    Me.PanelControls.Name = "PanelControls"
    Me.PanelControls.Size = New System.Drawing.Size(266, 342)
    '
    'Fermer
    '
    Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
    Me.Fermer.ImageString = "Valider"
    Me.Fermer.Location = New System.Drawing.Point(160, 360)
    Me.Fermer.Name = "Fermer"
    Me.Fermer.Size = New System.Drawing.Size(96, 24)
    Me.Fermer.TabIndex = 171
    Me.Fermer.Text = "Fermer"
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.Color.Transparent
    Me.Label3.Location = New System.Drawing.Point(8, 8)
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
    Me.MyListe.IsSingleChecked = True
    Me.MyListe.Location = New System.Drawing.Point(8, 24)
    Me.MyListe.Name = "MyListe"
    Me.MyListe.Size = New System.Drawing.Size(248, 240)
    Me.MyListe.TabIndex = 173
    '
    'Button1
    '
    Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
    Me.Button1.ImageString = "ValiderVert"
    Me.Button1.Location = New System.Drawing.Point(48, 360)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(104, 24)
    Me.Button1.TabIndex = 174
    Me.Button1.Text = "Appliquer"
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.Color.Transparent
    Me.Label1.Location = New System.Drawing.Point(8, 272)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(144, 16)
    Me.Label1.TabIndex = 175
    Me.Label1.Text = "Contrainte d'intégrité"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'Valeurdefaut
    '
    Me.Valeurdefaut.BackColor = System.Drawing.Color.White
    Me.Valeurdefaut.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Valeurdefaut.Lines = New String(-1) {}
    Me.Valeurdefaut.Location = New System.Drawing.Point(8, 288)
    Me.Valeurdefaut.Name = "Valeurdefaut"
    Me.Valeurdefaut.Size = New System.Drawing.Size(248, 24)
    Me.Valeurdefaut.TabIndex = 176
    '
    'NomCle
    '
    Me.NomCle.BackColor = System.Drawing.Color.White
    Me.NomCle.ForeColor = System.Drawing.SystemColors.WindowText
    Me.NomCle.Lines = New String(-1) {}
    Me.NomCle.Location = New System.Drawing.Point(8, 328)
    Me.NomCle.Name = "NomCle"
    Me.NomCle.Size = New System.Drawing.Size(248, 24)
    Me.NomCle.TabIndex = 198
    '
    'Label5
    '
    Me.Label5.BackColor = System.Drawing.Color.Transparent
    Me.Label5.Location = New System.Drawing.Point(8, 312)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(216, 16)
    Me.Label5.TabIndex = 199
    Me.Label5.Text = "Nom de la contrainte d'intégrité"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'Button4
    '
    Me.Button4.ImageString = "Mat"
    Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.Button4.Location = New System.Drawing.Point(168, 264)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(88, 24)
    Me.Button4.TabIndex = 200
    Me.Button4.Text = "Assistant"
    '
    'DatabaseCheck
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(266, 392)
    Me.ControlBox = False
    Me.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.ForeColor = System.Drawing.Color.Black
    Me.ImageString = "VariableAnalyse"
    Me.IsHeader = True
    Me.Name = "DatabaseCheck"
    Me.Text = "Contrainte d'intégrité"
    Me.PanelControls.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents MyListe As Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
  Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents NomCle As Selrazo.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Public WithEvents Valeurdefaut As Selrazo.Windows.Forms.TextBox
  Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
End Class
End Namespace
