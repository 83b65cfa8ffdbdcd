Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LegendesDiagrammes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsEmpile As System.Windows.Forms.RadioButton
    Friend WithEvents IsImbrique As System.Windows.Forms.RadioButton
    Friend WithEvents ListeVal As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer
  
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents IsMasquer As System.Windows.Forms.CheckBox
    Friend WithEvents IsMasquerVariables As System.Windows.Forms.CheckBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LegendesDiagrammes))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.IsMasquerVariables = New System.Windows.Forms.CheckBox()
        Me.IsMasquer = New System.Windows.Forms.CheckBox()
        Me.IsEmpile = New System.Windows.Forms.RadioButton()
        Me.IsImbrique = New System.Windows.Forms.RadioButton()
        Me.ListeVal = New Selrazo.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TAncre = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(304, 206)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(232, 174)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 29
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(136, 174)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 28
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.TAncre)
        Me.GroupBox2.Controls.Add(Me.IsMasquerVariables)
        Me.GroupBox2.Controls.Add(Me.IsMasquer)
        Me.GroupBox2.Controls.Add(Me.IsEmpile)
        Me.GroupBox2.Controls.Add(Me.IsImbrique)
        Me.GroupBox2.Controls.Add(Me.ListeVal)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 160)
        Me.GroupBox2.TabIndex = 97
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légende des diagrammes"
        '
        'IsMasquerVariables
        '
        Me.IsMasquerVariables.BackColor = System.Drawing.Color.Transparent
        Me.IsMasquerVariables.Location = New System.Drawing.Point(128, 96)
        Me.IsMasquerVariables.Name = "IsMasquerVariables"
        Me.IsMasquerVariables.Size = New System.Drawing.Size(128, 24)
        Me.IsMasquerVariables.TabIndex = 102
        Me.IsMasquerVariables.Text = "Masquer la légende des variables"
        Me.IsMasquerVariables.UseVisualStyleBackColor = False
        '
        'IsMasquer
        '
        Me.IsMasquer.BackColor = System.Drawing.Color.Transparent
        Me.IsMasquer.Location = New System.Drawing.Point(128, 72)
        Me.IsMasquer.Name = "IsMasquer"
        Me.IsMasquer.Size = New System.Drawing.Size(128, 16)
        Me.IsMasquer.TabIndex = 101
        Me.IsMasquer.Text = "Masquer la légende"
        Me.IsMasquer.UseVisualStyleBackColor = False
        '
        'IsEmpile
        '
        Me.IsEmpile.Location = New System.Drawing.Point(16, 96)
        Me.IsEmpile.Name = "IsEmpile"
        Me.IsEmpile.Size = New System.Drawing.Size(96, 16)
        Me.IsEmpile.TabIndex = 99
        Me.IsEmpile.Text = "Empilés"
        '
        'IsImbrique
        '
        Me.IsImbrique.Checked = True
        Me.IsImbrique.Location = New System.Drawing.Point(16, 72)
        Me.IsImbrique.Name = "IsImbrique"
        Me.IsImbrique.Size = New System.Drawing.Size(96, 16)
        Me.IsImbrique.TabIndex = 98
        Me.IsImbrique.TabStop = True
        Me.IsImbrique.Text = "Imbriqués"
        '
        'ListeVal
        '
        Me.ListeVal.BackColor = System.Drawing.Color.White
        Me.ListeVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListeVal.Lines = New String(-1) {}
        Me.ListeVal.Location = New System.Drawing.Point(8, 32)
        Me.ListeVal.Multiline = True
        Me.ListeVal.Name = "ListeVal"
        Me.ListeVal.Size = New System.Drawing.Size(248, 24)
        Me.ListeVal.TabIndex = 96
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(248, 16)
        Me.Label12.TabIndex = 95
        Me.Label12.Text = "Liste des valeurs de la légende (&min;&max;...)"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label12.UseMnemonic = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(13, 123)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 328
        Me.Label2.Text = "Ancrage"
        '
        'TAncre
        '
        Me.TAncre.Location = New System.Drawing.Point(13, 136)
        Me.TAncre.Name = "TAncre"
        Me.TAncre.Size = New System.Drawing.Size(142, 22)
        Me.TAncre.TabIndex = 327
        '
        'LegendesDiagrammes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(304, 256)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "LegendesDiagrammes"
        Me.Text = "Legendes des diagrammes"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TAncre As System.Windows.Forms.ComboBox

End Class
End Namespace
