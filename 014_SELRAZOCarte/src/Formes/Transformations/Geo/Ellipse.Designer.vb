Namespace Formes.Transformations.Geo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ellipse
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Ellipse))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Ef = New System.Windows.Forms.Label
        Me.Eb = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Ea = New Selrazo.Windows.Forms.TextBoxNumber
        Me.ELibelle = New Selrazo.Windows.Forms.TextBox
        Me.ENom = New Selrazo.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.LEllipses = New System.Windows.Forms.ComboBox
        Me.IsModifiable = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(192, 200)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Ajouter"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(368, 200)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Fermer"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Ef)
        Me.GroupBox1.Controls.Add(Me.Eb)
        Me.GroupBox1.Controls.Add(Me.Ea)
        Me.GroupBox1.Controls.Add(Me.ELibelle)
        Me.GroupBox1.Controls.Add(Me.ENom)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 144)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ellipsoïde de référence"
        '
        'Ef
        '
        Me.Ef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ef.Location = New System.Drawing.Point(168, 112)
        Me.Ef.Name = "Ef"
        Me.Ef.Size = New System.Drawing.Size(152, 24)
        Me.Ef.TabIndex = 133
        Me.Ef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Eb
        '
        Me.Eb.BackColor = System.Drawing.Color.White
        Me.Eb.Location = New System.Drawing.Point(168, 88)
        Me.Eb.Name = "Eb"
        Me.Eb.Size = New System.Drawing.Size(128, 24)
        Me.Eb.TabIndex = 132
        '
        'Ea
        '
        Me.Ea.BackColor = System.Drawing.Color.White
        Me.Ea.Location = New System.Drawing.Point(168, 64)
        Me.Ea.Name = "Ea"
        Me.Ea.Size = New System.Drawing.Size(128, 24)
        Me.Ea.TabIndex = 131
        '
        'ELibelle
        '
        Me.ELibelle.BackColor = System.Drawing.Color.White
        Me.ELibelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ELibelle.Lines = New String(-1) {}
        Me.ELibelle.Location = New System.Drawing.Point(168, 40)
        Me.ELibelle.Name = "ELibelle"
        Me.ELibelle.Size = New System.Drawing.Size(256, 24)
        Me.ELibelle.TabIndex = 130
        '
        'ENom
        '
        Me.ENom.BackColor = System.Drawing.Color.White
        Me.ENom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ENom.Lines = New String(-1) {}
        Me.ENom.Location = New System.Drawing.Point(168, 16)
        Me.ENom.Name = "ENom"
        Me.ENom.Size = New System.Drawing.Size(184, 24)
        Me.ENom.TabIndex = 129
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 120)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(152, 16)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Applatissement"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(152, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Demi petit-axe"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 16)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Demi grand-axe"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Libellé"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Supprimer"
        Me.Button3.Location = New System.Drawing.Point(280, 200)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Supprimer"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 16)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Liste des ellipses"
        '
        'LEllipses
        '
        Me.LEllipses.Location = New System.Drawing.Point(8, 24)
        Me.LEllipses.Name = "LEllipses"
        Me.LEllipses.Size = New System.Drawing.Size(184, 22)
        Me.LEllipses.TabIndex = 47
        '
        'IsModifiable
        '
        Me.IsModifiable.BackColor = System.Drawing.Color.Transparent
        Me.IsModifiable.Location = New System.Drawing.Point(336, 16)
        Me.IsModifiable.Name = "IsModifiable"
        Me.IsModifiable.Size = New System.Drawing.Size(112, 32)
        Me.IsModifiable.TabIndex = 133
        Me.IsModifiable.Text = "Modifiable"
        Me.IsModifiable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ellipse
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 232)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.IsModifiable)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.LEllipses)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Ellipse"
        Me.Text = "définition des ellipsoïdes personnalisées"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LEllipses As System.Windows.Forms.ComboBox
    Friend WithEvents ENom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents ELibelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Ea As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Eb As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Ef As System.Windows.Forms.Label
    Friend WithEvents IsModifiable As System.Windows.Forms.Label
End Class
End Namespace
