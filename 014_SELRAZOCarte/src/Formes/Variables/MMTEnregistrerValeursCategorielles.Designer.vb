Namespace Formes.Variables
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTEnregistrerValeursCategorielles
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTEnregistrerValeursCategorielles))
        Me.ListVar = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RTout = New System.Windows.Forms.RadioButton()
        Me.RPartiel = New System.Windows.Forms.RadioButton()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.RPartiel)
        Me.PanelControls.Controls.Add(Me.RTout)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Size = New System.Drawing.Size(178, 206)
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(8, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(168, 22)
        Me.ListVar.TabIndex = 219
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(160, 32)
        Me.Label5.TabIndex = 218
        Me.Label5.Text = "Liste des variables disponibles dans la table"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RTout
        '
        Me.RTout.BackColor = System.Drawing.Color.Transparent
        Me.RTout.Location = New System.Drawing.Point(8, 72)
        Me.RTout.Name = "RTout"
        Me.RTout.Size = New System.Drawing.Size(168, 24)
        Me.RTout.TabIndex = 220
        Me.RTout.Text = "Remplacer toutes les valeurs"
        Me.RTout.UseVisualStyleBackColor = False
        '
        'RPartiel
        '
        Me.RPartiel.BackColor = System.Drawing.Color.Transparent
        Me.RPartiel.Checked = True
        Me.RPartiel.Location = New System.Drawing.Point(8, 96)
        Me.RPartiel.Name = "RPartiel"
        Me.RPartiel.Size = New System.Drawing.Size(168, 34)
        Me.RPartiel.TabIndex = 221
        Me.RPartiel.TabStop = True
        Me.RPartiel.Text = "Ne mettre à jour que les valeurs renseignées"
        Me.RPartiel.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(96, 208)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 40)
        Me.Button1.TabIndex = 223
        Me.Button1.Text = "Fermer"
        Me.Button1.Texte = Nothing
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
        Me.Button2.Location = New System.Drawing.Point(8, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 40)
        Me.Button2.TabIndex = 222
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 136)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(160, 56)
        Me.Button3.TabIndex = 224
        Me.Button3.Text = "Créer une nouvelle variable"
        Me.Button3.Texte = Nothing
        '
        'MMTEnregistrerValeursCategorielles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(178, 256)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MMTEnregistrerValeursCategorielles"
        Me.Text = "MMTEnregistrerValeursCategorielles"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListVar As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RTout As System.Windows.Forms.RadioButton
    Friend WithEvents RPartiel As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
End Class
End Namespace
