Namespace Formes.Transformations
Partial Class AjoutFondCarte
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AjoutFondCarte))
        Me.Add1 = New System.Windows.Forms.RadioButton()
        Me.Add2 = New System.Windows.Forms.RadioButton()
        Me.Add3 = New System.Windows.Forms.RadioButton()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Add3)
        Me.PanelControls.Controls.Add(Me.Add2)
        Me.PanelControls.Controls.Add(Me.Add1)
        Me.PanelControls.Size = New System.Drawing.Size(328, 190)
        '
        'Add1
        '
        Me.Add1.BackColor = System.Drawing.Color.Transparent
        Me.Add1.Location = New System.Drawing.Point(16, 8)
        Me.Add1.Name = "Add1"
        Me.Add1.Size = New System.Drawing.Size(296, 32)
        Me.Add1.TabIndex = 0
        Me.Add1.Text = "Ajouter en conservant la position et les dimensions d'origine"
        Me.Add1.UseVisualStyleBackColor = False
        '
        'Add2
        '
        Me.Add2.BackColor = System.Drawing.Color.Transparent
        Me.Add2.Location = New System.Drawing.Point(16, 48)
        Me.Add2.Name = "Add2"
        Me.Add2.Size = New System.Drawing.Size(296, 32)
        Me.Add2.TabIndex = 1
        Me.Add2.Text = "Ajouter en conservant les dimensions d'origine, mais en ajustant la position"
        Me.Add2.UseVisualStyleBackColor = False
        '
        'Add3
        '
        Me.Add3.BackColor = System.Drawing.Color.Transparent
        Me.Add3.Location = New System.Drawing.Point(16, 88)
        Me.Add3.Name = "Add3"
        Me.Add3.Size = New System.Drawing.Size(296, 32)
        Me.Add3.TabIndex = 2
        Me.Add3.Text = "Ajouter en ajustant la position et les dimensions des zones."
        Me.Add3.UseVisualStyleBackColor = False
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
        Me.Button4.Location = New System.Drawing.Point(248, 208)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 31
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
        Me.Button3.Location = New System.Drawing.Point(160, 208)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 30
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(16, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 56)
        Me.Button1.TabIndex = 32
        Me.Button1.Text = "Ajuster les dimensions du cadre pour inclure les deux fonds de carte"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(168, 128)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 56)
        Me.Button2.TabIndex = 33
        Me.Button2.Text = "Définir la position actuelle comme position d'origine"
        Me.Button2.Texte = Nothing
        '
        'AjoutFondCarte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 240)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "AjoutFondCarte"
        Me.Text = "Paramètres d'ajout"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
