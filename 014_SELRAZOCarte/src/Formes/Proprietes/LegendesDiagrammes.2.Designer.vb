Namespace Formes.Proprietes
Partial Class LegendesDiagrammes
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LegendesDiagrammes))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.mFormat = New SELRAZO.Windows.Forms.TextBox()
        Me.IsMasquer = New System.Windows.Forms.CheckBox()
        Me.IsEmpile = New System.Windows.Forms.RadioButton()
        Me.IsImbrique = New System.Windows.Forms.RadioButton()
        Me.ListeVal = New SELRAZO.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(304, 117)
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
        Me.Button4.Location = New System.Drawing.Point(232, 139)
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
        Me.Button3.Location = New System.Drawing.Point(144, 139)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 28
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.mFormat)
        Me.GroupBox2.Controls.Add(Me.IsMasquer)
        Me.GroupBox2.Controls.Add(Me.IsEmpile)
        Me.GroupBox2.Controls.Add(Me.IsImbrique)
        Me.GroupBox2.Controls.Add(Me.ListeVal)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 125)
        Me.GroupBox2.TabIndex = 97
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légende des diagrammes"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(128, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 102
        Me.Label1.Text = "Format"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.UseMnemonic = False
        '
        'mFormat
        '
        Me.mFormat.BackColor = System.Drawing.Color.White
        Me.mFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mFormat.Lines = New String(-1) {}
        Me.mFormat.Location = New System.Drawing.Point(192, 64)
        Me.mFormat.Multiline = True
        Me.mFormat.Name = "mFormat"
        Me.mFormat.Size = New System.Drawing.Size(84, 24)
        Me.mFormat.TabIndex = 101
        '
        'IsMasquer
        '
        Me.IsMasquer.BackColor = System.Drawing.Color.Transparent
        Me.IsMasquer.Location = New System.Drawing.Point(128, 96)
        Me.IsMasquer.Name = "IsMasquer"
        Me.IsMasquer.Size = New System.Drawing.Size(104, 24)
        Me.IsMasquer.TabIndex = 100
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
        Me.ListeVal.Size = New System.Drawing.Size(272, 24)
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
        'LegendesDiagrammes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(304, 167)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "LegendesDiagrammes"
        Me.Text = "Legendes des diagrammes"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
