Namespace Formes.Variables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTChangeValeur
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTChangeValeur))
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MyListe = New SELRAZO.Parseur.Formes.MyListeVariableCheckCtrl()
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.LabelTri = New System.Windows.Forms.Label()
        Me.Tri = New System.Windows.Forms.ComboBox()
        Me.IsDiscrete = New System.Windows.Forms.CheckBox()
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsInvCol = New System.Windows.Forms.CheckBox()
        Me.SchCoul = New SELRAZO.Windows.Forms.MyComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        'PanelControls
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.IsDiscrete)
        Me.PanelControls.Controls.Add(Me.LabelTri)
        Me.PanelControls.Controls.Add(Me.Tri)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(552, 368)
        'Fermer
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(451, 385)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 30)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        'Label3
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'MyListe
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = True
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe.Size = New System.Drawing.Size(539, 264)
        Me.MyListe.TabIndex = 173
        'Button1
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Tri"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 355)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 24)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Tri des items de la légende"
        Me.Button1.Texte = Nothing
        'Button2
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Texte"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(8, 286)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(160, 26)
        Me.Button2.TabIndex = 175
        Me.Button2.Text = "Texte des items de la légende"
        Me.Button2.Texte = Nothing
        'LabelTri
        Me.LabelTri.Location = New System.Drawing.Point(8, 315)
        Me.LabelTri.Name = "LabelTri"
        Me.LabelTri.Size = New System.Drawing.Size(120, 16)
        Me.LabelTri.TabIndex = 177
        Me.LabelTri.Text = "Type de tri"
        Me.LabelTri.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'Tri
        Me.Tri.Location = New System.Drawing.Point(8, 331)
        Me.Tri.Name = "Tri"
        Me.Tri.Size = New System.Drawing.Size(160, 22)
        Me.Tri.TabIndex = 176
        'IsDiscrete
        Me.IsDiscrete.Location = New System.Drawing.Point(174, 331)
        Me.IsDiscrete.Name = "IsDiscrete"
        Me.IsDiscrete.Size = New System.Drawing.Size(103, 48)
        Me.IsDiscrete.TabIndex = 178
        Me.IsDiscrete.Text = "Analyse sur variable discrète"
        'Button3
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "TableAttributs"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(174, 286)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 44)
        Me.Button3.TabIndex = 179
        Me.Button3.Text = "Valeurs distinctes de la variable"
        Me.Button3.Texte = Nothing
        'GroupBox3
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.IsInvCol)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(283, 286)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(264, 93)
        Me.GroupBox3.TabIndex = 195
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Couleurs"
        'RadioButton3
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(180, 59)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(75, 17)
        Me.RadioButton3.TabIndex = 193
        Me.RadioButton3.Text = "Bordures"
        Me.RadioButton3.UseVisualStyleBackColor = True
        'RadioButton2
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(180, 36)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(60, 17)
        Me.RadioButton2.TabIndex = 192
        Me.RadioButton2.Text = "Puces"
        Me.RadioButton2.UseVisualStyleBackColor = True
        'RadioButton1
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(180, 16)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(74, 17)
        Me.RadioButton1.TabIndex = 191
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Couleurs"
        Me.RadioButton1.UseVisualStyleBackColor = True
        'Button5
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "SchemaCouleurs"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(99, 59)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 24)
        Me.Button5.TabIndex = 190
        Me.Button5.Text = "Créer un shéma"
        Me.Button5.Texte = Nothing
        'IsInvCol
        Me.IsInvCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsInvCol.Location = New System.Drawing.Point(6, 54)
        Me.IsInvCol.Name = "IsInvCol"
        Me.IsInvCol.Size = New System.Drawing.Size(100, 33)
        Me.IsInvCol.TabIndex = 189
        Me.IsInvCol.Text = "Inverser les couleurs"
        'SchCoul
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchCoul.Location = New System.Drawing.Point(6, 32)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 188
        'Label4
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 16)
        Me.Label4.TabIndex = 187
        Me.Label4.Text = "Choisir un schéma"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        'MMTChangeValeur
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(552, 418)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "VariableAnalyse"
        Me.IsHeader = True
        Me.Name = "MMTChangeValeur"
        Me.Text = "Changement de variable"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents IsInvCol As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As SELRAZO.Windows.Forms.MyComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Fermer As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As SELRAZO.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Tri As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTri As System.Windows.Forms.Label
    Friend WithEvents IsDiscrete As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
End Class
End Namespace
