Namespace Formes.Dessin.Etiquettes
Partial Class DessinEtiquettesModify
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinEtiquettesModify))
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.CL = New System.Windows.Forms.ComboBox()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.IsPosition = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsPosition)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.CL)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(363, 76)
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(192, 24)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(168, 60)
        Me.P.TabIndex = 67
        Me.P.TabStop = False
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Texte"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(8, 52)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(176, 32)
        Me.Button5.TabIndex = 66
        Me.Button5.Text = "Modifier les propriétés"
        Me.Button5.Texte = Nothing
        '
        'CL
        '
        Me.CL.Location = New System.Drawing.Point(8, 24)
        Me.CL.Name = "CL"
        Me.CL.Size = New System.Drawing.Size(176, 22)
        Me.CL.TabIndex = 65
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
        Me.Button4.Location = New System.Drawing.Point(288, 90)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 32)
        Me.Button4.TabIndex = 64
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
        Me.Button3.Location = New System.Drawing.Point(192, 90)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 63
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 69
        Me.Label1.Text = "Liste des etiquettes"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(192, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 70
        Me.Label2.Text = "Aperçu"
        '
        'IsPosition
        '
        Me.IsPosition.BackColor = System.Drawing.Color.Transparent
        Me.IsPosition.Location = New System.Drawing.Point(8, 90)
        Me.IsPosition.Name = "IsPosition"
        Me.IsPosition.Size = New System.Drawing.Size(168, 16)
        Me.IsPosition.TabIndex = 283
        Me.IsPosition.Text = "Réinitialiser les positions"
        Me.IsPosition.UseVisualStyleBackColor = False
        '
        'DessinEtiquettesModify
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(363, 126)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinEtiquettesModify"
        Me.Text = "Etiquettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
