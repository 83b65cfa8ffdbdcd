Imports Selrazo.Carte.Couches.Zoom
Imports Selrazo.Carte.Couches

Namespace Formes.Transformations
Partial Class AjoutFondCarte
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Add1 As System.Windows.Forms.RadioButton
    Friend WithEvents Add2 As System.Windows.Forms.RadioButton
    Friend WithEvents Add3 As System.Windows.Forms.RadioButton
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button

    'REQUIRED BY THE WINDOWS FORM DESIGNER
    Private components As System.ComponentModel.IContainer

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
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Add4 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Save2 = New System.Windows.Forms.RadioButton()
        Me.Save1 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.GroupBox2.SuspendLayout
        Me.SuspendLayout
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(291, 262)
        '
        'Add1
        '
        Me.Add1.BackColor = System.Drawing.Color.Transparent
        Me.Add1.Checked = true
        Me.Add1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Add1.Location = New System.Drawing.Point(6, 15)
        Me.Add1.Name = "Add1"
        Me.Add1.Size = New System.Drawing.Size(268, 32)
        Me.Add1.TabIndex = 0
        Me.Add1.TabStop = true
        Me.Add1.Text = "Position et dimensions d'origine"
        Me.Add1.UseVisualStyleBackColor = false
        '
        'Add2
        '
        Me.Add2.BackColor = System.Drawing.Color.Transparent
        Me.Add2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Add2.Location = New System.Drawing.Point(6, 43)
        Me.Add2.Name = "Add2"
        Me.Add2.Size = New System.Drawing.Size(268, 32)
        Me.Add2.TabIndex = 1
        Me.Add2.Text = "Dimensions d'origine en changeant la position"
        Me.Add2.UseVisualStyleBackColor = false
        '
        'Add3
        '
        Me.Add3.BackColor = System.Drawing.Color.Transparent
        Me.Add3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Add3.Location = New System.Drawing.Point(6, 72)
        Me.Add3.Name = "Add3"
        Me.Add3.Size = New System.Drawing.Size(241, 32)
        Me.Add3.TabIndex = 2
        Me.Add3.Text = "Changer la position et les dimensions des zones (en proportions)."
        Me.Add3.UseVisualStyleBackColor = false
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"),System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = false
        Me.Button4.IsBord = false
        Me.Button4.IsTexte = false
        Me.Button4.Location = New System.Drawing.Point(218, 287)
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
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"),System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = false
        Me.Button3.IsBord = false
        Me.Button3.IsTexte = false
        Me.Button3.Location = New System.Drawing.Point(130, 287)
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
        Me.Button1.IsBack = false
        Me.Button1.IsBord = false
        Me.Button1.IsTexte = false
        Me.Button1.Location = New System.Drawing.Point(12, 242)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(133, 39)
        Me.Button1.TabIndex = 32
        Me.Button1.Text = "Visualiser les deux cartes simultanément"
        Me.Button1.Texte = Nothing
        '
        'Add4
        '
        Me.Add4.BackColor = System.Drawing.Color.Transparent
        Me.Add4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Add4.Location = New System.Drawing.Point(7, 104)
        Me.Add4.Name = "Add4"
        Me.Add4.Size = New System.Drawing.Size(267, 32)
        Me.Add4.TabIndex = 34
        Me.Add4.Text = "Changer la position et les dimensions des zones."
        Me.Add4.UseVisualStyleBackColor = false
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Add1)
        Me.GroupBox1.Controls.Add(Me.Add4)
        Me.GroupBox1.Controls.Add(Me.Add2)
        Me.GroupBox1.Controls.Add(Me.Add3)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 137)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Choix du positionnement"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Save2)
        Me.GroupBox2.Controls.Add(Me.Save1)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(7, 148)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(275, 88)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Choix d'enregistrement"
        '
        'Save2
        '
        Me.Save2.BackColor = System.Drawing.Color.Transparent
        Me.Save2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Save2.Location = New System.Drawing.Point(2, 50)
        Me.Save2.Name = "Save2"
        Me.Save2.Size = New System.Drawing.Size(268, 32)
        Me.Save2.TabIndex = 3
        Me.Save2.Text = "Nouvelle couche indépendante"
        Me.Save2.UseVisualStyleBackColor = false
        '
        'Save1
        '
        Me.Save1.BackColor = System.Drawing.Color.Transparent
        Me.Save1.Checked = true
        Me.Save1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Save1.Location = New System.Drawing.Point(2, 19)
        Me.Save1.Name = "Save1"
        Me.Save1.Size = New System.Drawing.Size(268, 32)
        Me.Save1.TabIndex = 2
        Me.Save1.TabStop = true
        Me.Save1.Text = "Intégrer au fond de carte"
        Me.Save1.UseVisualStyleBackColor = false
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IsBack = false
        Me.Button2.IsBord = false
        Me.Button2.IsTexte = false
        Me.Button2.Location = New System.Drawing.Point(149, 242)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(133, 39)
        Me.Button2.TabIndex = 37
        Me.Button2.Text = "Ajuster à la carte d'origine"
        Me.Button2.Texte = Nothing
        '
        'AjoutFondCarte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(291, 312)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = true
        Me.Name = "AjoutFondCarte"
        Me.Text = "Paramètres d'ajout"
        Me.PanelControls.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox2.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Add4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Save2 As System.Windows.Forms.RadioButton
    Friend WithEvents Save1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
End Class
End Namespace
