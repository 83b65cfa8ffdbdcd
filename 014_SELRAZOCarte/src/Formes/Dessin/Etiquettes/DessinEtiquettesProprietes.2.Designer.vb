Namespace Formes.Dessin.Etiquettes
Partial Public Class DessinEtiquettesProprietes

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée en utilisant le Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinEtiquettesProprietes))
        Me.Libelle = New SELRAZO.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.ListVar = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Filtre = New SELRAZO.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsChevauchement = New System.Windows.Forms.CheckBox()
        Me.Button8 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsPosition = New System.Windows.Forms.CheckBox()
        Me.LTri = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.IsTriAscendant = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.IsPosition)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button5)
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
        Me.PanelControls.Size = New System.Drawing.Size(379, 251)
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 24)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(192, 41)
        Me.Libelle.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 8)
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
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(286, 270)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 28)
        Me.Button1.TabIndex = 57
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
        Me.Button2.Location = New System.Drawing.Point(189, 270)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 28)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 196)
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
        Me.PApercu.Location = New System.Drawing.Point(8, 214)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(366, 50)
        Me.PApercu.TabIndex = 191
        Me.PApercu.TabStop = False
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(8, 86)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(192, 22)
        Me.ListVar.TabIndex = 217
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 65)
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
        Me.Filtre.Location = New System.Drawing.Point(206, 168)
        Me.Filtre.Multiline = True
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(130, 24)
        Me.Filtre.TabIndex = 219
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(203, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 15)
        Me.Label6.TabIndex = 218
        Me.Label6.Text = "Filtre"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(342, 168)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(32, 24)
        Me.Button3.TabIndex = 220
        Me.Button3.Text = "..."
        Me.Button3.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Flux"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(206, 47)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 36)
        Me.Button5.TabIndex = 222
        Me.Button5.Text = "Flèche ..."
        Me.Button5.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(206, 86)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(168, 39)
        Me.Button7.TabIndex = 223
        Me.Button7.Text = "Changer la position relative ..."
        Me.Button7.Texte = Nothing
        '
        'IsChevauchement
        '
        Me.IsChevauchement.BackColor = System.Drawing.Color.Transparent
        Me.IsChevauchement.Location = New System.Drawing.Point(6, 13)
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
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Texte"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(206, 8)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(168, 33)
        Me.Button8.TabIndex = 281
        Me.Button8.Text = "Texte"
        Me.Button8.Texte = Nothing
        '
        'IsPosition
        '
        Me.IsPosition.BackColor = System.Drawing.Color.Transparent
        Me.IsPosition.Location = New System.Drawing.Point(206, 133)
        Me.IsPosition.Name = "IsPosition"
        Me.IsPosition.Size = New System.Drawing.Size(168, 16)
        Me.IsPosition.TabIndex = 282
        Me.IsPosition.Text = "Réinitialiser les positions"
        Me.IsPosition.UseVisualStyleBackColor = False
        Me.IsPosition.Visible = False
        '
        'LTri
        '
        Me.LTri.Location = New System.Drawing.Point(5, 54)
        Me.LTri.Name = "LTri"
        Me.LTri.Size = New System.Drawing.Size(178, 22)
        Me.LTri.TabIndex = 284
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(6, 32)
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
        Me.GroupBox1.Location = New System.Drawing.Point(8, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 79)
        Me.GroupBox1.TabIndex = 285
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Chevauchement"
        '
        'IsTriAscendant
        '
        Me.IsTriAscendant.AutoSize = True
        Me.IsTriAscendant.Location = New System.Drawing.Point(102, 35)
        Me.IsTriAscendant.Name = "IsTriAscendant"
        Me.IsTriAscendant.Size = New System.Drawing.Size(79, 18)
        Me.IsTriAscendant.TabIndex = 286
        Me.IsTriAscendant.Text = "Ascendant"
        Me.IsTriAscendant.UseVisualStyleBackColor = True
        '
        'DessinEtiquettesProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(379, 301)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinEtiquettesProprietes"
        Me.Text = "Etiquettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
