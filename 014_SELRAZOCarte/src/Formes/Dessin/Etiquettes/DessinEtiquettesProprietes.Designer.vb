Namespace Formes.Dessin.Etiquettes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinEtiquettesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Window Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Window Form Designer
    'It can be modified using the Window Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents ListVar As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Filtre As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsChevauchement As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsPosition As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents IsTriAscendant As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LTri As System.Windows.Forms.ComboBox
    Friend WithEvents LFusion As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsReinitFusion As System.Windows.Forms.CheckBox
    Friend WithEvents IsFusionFond As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinEtiquettesProprietes))
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.ListVar = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Filtre = New Selrazo.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsChevauchement = New System.Windows.Forms.CheckBox
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsPosition = New System.Windows.Forms.CheckBox
        Me.LTri = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.IsTriAscendant = New System.Windows.Forms.CheckBox
        Me.LFusion = New System.Windows.Forms.ComboBox
        Me.IsFusionFond = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.IsReinitFusion = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Filtre)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(576, 275)
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 69)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(284, 56)
        Me.Libelle.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(9, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Libelle"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(479, 242)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(91, 28)
        Me.Button1.TabIndex = 57
        Me.Button1.Text = "Fermer"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(390, 242)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(83, 28)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(298, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 192
        Me.Label7.Text = "Aperçu"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(298, 25)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(272, 100)
        Me.PApercu.TabIndex = 191
        Me.PApercu.TabStop = False
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(9, 26)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(117, 22)
        Me.ListVar.TabIndex = 217
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(9, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 18)
        Me.Label5.TabIndex = 216
        Me.Label5.Text = "Liste des variables"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Filtre
        '
        Me.Filtre.BackColor = System.Drawing.Color.White
        Me.Filtre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Filtre.Lines = New String(-1) {}
        Me.Filtre.Location = New System.Drawing.Point(251, 131)
        Me.Filtre.Multiline = True
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(281, 24)
        Me.Filtre.TabIndex = 219
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(203, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 15)
        Me.Label6.TabIndex = 218
        Me.Label6.Text = "Filtre"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IconFile = "Execute"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(538, 132)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 24)
        Me.Button3.TabIndex = 220
        Me.Button3.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IconFile = ""
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Centre"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(7, 19)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(167, 24)
        Me.Button7.TabIndex = 223
        Me.Button7.Text = "Modifier ..."
        Me.Button7.Texte = Nothing
        '
        'IsChevauchement
        '
        Me.IsChevauchement.BackColor = System.Drawing.Color.Transparent
        Me.IsChevauchement.Location = New System.Drawing.Point(6, 22)
        Me.IsChevauchement.Name = "IsChevauchement"
        Me.IsChevauchement.Size = New System.Drawing.Size(175, 16)
        Me.IsChevauchement.TabIndex = 280
        Me.IsChevauchement.Text = "Autoriser le chevauchement"
        Me.IsChevauchement.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IconFile = "Text2"
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = ""
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(8, 131)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(190, 25)
        Me.Button8.TabIndex = 281
        Me.Button8.Text = "Paramètres"
        Me.Button8.Texte = Nothing
        '
        'IsPosition
        '
        Me.IsPosition.BackColor = System.Drawing.Color.Transparent
        Me.IsPosition.Location = New System.Drawing.Point(7, 49)
        Me.IsPosition.Name = "IsPosition"
        Me.IsPosition.Size = New System.Drawing.Size(108, 18)
        Me.IsPosition.TabIndex = 282
        Me.IsPosition.Text = "Réinitialiser"
        Me.IsPosition.UseVisualStyleBackColor = False
        '
        'LTri
        '
        Me.LTri.Location = New System.Drawing.Point(5, 67)
        Me.LTri.Name = "LTri"
        Me.LTri.Size = New System.Drawing.Size(178, 22)
        Me.LTri.TabIndex = 284
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(6, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 19)
        Me.Label2.TabIndex = 283
        Me.Label2.Text = "Variable de tri"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.IsTriAscendant)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.LTri)
        Me.GroupBox1.Controls.Add(Me.IsChevauchement)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 162)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(190, 108)
        Me.GroupBox1.TabIndex = 285
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chevauchement et tri"
        '
        'IsTriAscendant
        '
        Me.IsTriAscendant.AutoSize = True
        Me.IsTriAscendant.Location = New System.Drawing.Point(102, 48)
        Me.IsTriAscendant.Name = "IsTriAscendant"
        Me.IsTriAscendant.Size = New System.Drawing.Size(79, 18)
        Me.IsTriAscendant.TabIndex = 286
        Me.IsTriAscendant.Text = "Ascendant"
        Me.IsTriAscendant.UseVisualStyleBackColor = True
        '
        'LFusion
        '
        Me.LFusion.Location = New System.Drawing.Point(6, 19)
        Me.LFusion.Name = "LFusion"
        Me.LFusion.Size = New System.Drawing.Size(168, 22)
        Me.LFusion.TabIndex = 286
        '
        'IsFusionFond
        '
        Me.IsFusionFond.AutoSize = True
        Me.IsFusionFond.Location = New System.Drawing.Point(9, 45)
        Me.IsFusionFond.Name = "IsFusionFond"
        Me.IsFusionFond.Size = New System.Drawing.Size(85, 18)
        Me.IsFusionFond.TabIndex = 288
        Me.IsFusionFond.Text = "Fond unique"
        Me.IsFusionFond.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.IsReinitFusion)
        Me.GroupBox2.Controls.Add(Me.LFusion)
        Me.GroupBox2.Controls.Add(Me.IsFusionFond)
        Me.GroupBox2.Location = New System.Drawing.Point(204, 162)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(180, 108)
        Me.GroupBox2.TabIndex = 289
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Rattacher des étiquettes"
        '
        'IsReinitFusion
        '
        Me.IsReinitFusion.AutoSize = True
        Me.IsReinitFusion.Location = New System.Drawing.Point(9, 69)
        Me.IsReinitFusion.Name = "IsReinitFusion"
        Me.IsReinitFusion.Size = New System.Drawing.Size(140, 18)
        Me.IsReinitFusion.TabIndex = 289
        Me.IsReinitFusion.Text = "Recalculer les positions"
        Me.IsReinitFusion.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Controls.Add(Me.IsPosition)
        Me.GroupBox3.Location = New System.Drawing.Point(390, 162)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(180, 77)
        Me.GroupBox3.TabIndex = 290
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Positions relatives"
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = Nothing
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(130, 26)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(162, 22)
        Me.SchCoul.TabIndex = 313
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(132, 9)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(139, 16)
        Me.Label20.TabIndex = 312
        Me.Label20.Text = "Apparences prédéfinies"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DessinEtiquettesProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 275)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "DessinEtiquettesProprietes"
        Me.Text = "Etiquettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
