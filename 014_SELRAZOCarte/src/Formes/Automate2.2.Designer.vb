Namespace Formes
Partial Class Automate2
    Inherits Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Automate2))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Rep = New SELRAZO.Windows.Forms.TextBox
        Me.Pref = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.mic = New System.Windows.Forms.CheckBox
        Me.jpg = New System.Windows.Forms.CheckBox
        Me.bmp = New System.Windows.Forms.CheckBox
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.TInfo = New System.Windows.Forms.Label
        Me.ListVar = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ListeClasses = New System.Windows.Forms.ListView
        Me.NbClasses = New System.Windows.Forms.Label
        Me.NbID = New System.Windows.Forms.Label
        Me.ListeIDClasse = New System.Windows.Forms.ListView
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Ana = New System.Windows.Forms.CheckBox
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(392, 24)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 123
        Me.Button4.Text = "Parcourir"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 122
        Me.Label3.Text = "Répertoire de sortie"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Rep
        '
        Me.Rep.BackColor = System.Drawing.Color.White
        Me.Rep.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Rep.Lines = New String(-1) {}
        Me.Rep.Location = New System.Drawing.Point(8, 24)
        Me.Rep.Multiline = True
        Me.Rep.Name = "Rep"
        Me.Rep.Size = New System.Drawing.Size(376, 24)
        Me.Rep.TabIndex = 121
        '
        'Pref
        '
        Me.Pref.BackColor = System.Drawing.Color.White
        Me.Pref.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pref.Lines = New String(-1) {}
        Me.Pref.Location = New System.Drawing.Point(496, 24)
        Me.Pref.Name = "Pref"
        Me.Pref.Size = New System.Drawing.Size(160, 24)
        Me.Pref.TabIndex = 120
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(496, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 16)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "Suffixe des fichiers de sortie"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'P
        '
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(272, 168)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(384, 200)
        Me.P.TabIndex = 162
        Me.P.TabStop = False
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.mic)
        Me.GroupBox6.Controls.Add(Me.jpg)
        Me.GroupBox6.Controls.Add(Me.bmp)
        Me.GroupBox6.Location = New System.Drawing.Point(664, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(104, 96)
        Me.GroupBox6.TabIndex = 161
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Format d'export"
        '
        'mic
        '
        Me.mic.Checked = True
        Me.mic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mic.Location = New System.Drawing.Point(16, 72)
        Me.mic.Name = "mic"
        Me.mic.Size = New System.Drawing.Size(80, 16)
        Me.mic.TabIndex = 2
        Me.mic.Text = "mic"
        '
        'jpg
        '
        Me.jpg.Location = New System.Drawing.Point(16, 48)
        Me.jpg.Name = "jpg"
        Me.jpg.Size = New System.Drawing.Size(80, 16)
        Me.jpg.TabIndex = 1
        Me.jpg.Text = "jpg"
        '
        'bmp
        '
        Me.bmp.Checked = True
        Me.bmp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.bmp.Location = New System.Drawing.Point(16, 24)
        Me.bmp.Name = "bmp"
        Me.bmp.Size = New System.Drawing.Size(80, 16)
        Me.bmp.TabIndex = 0
        Me.bmp.Text = "bmp"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(680, 280)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 24)
        Me.Button6.TabIndex = 160
        Me.Button6.Text = "Interrompre"
        Me.Button6.Visible = False
        '
        'Info
        '
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.ForeColor = System.Drawing.Color.IndianRed
        Me.Info.Location = New System.Drawing.Point(272, 72)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(384, 88)
        Me.Info.TabIndex = 159
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(680, 344)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 158
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(680, 312)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 157
        Me.Button1.Text = "Appliquer"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(656, 168)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 163
        Me.Label2.Text = "Aperçu"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TInfo
        '
        Me.TInfo.BackColor = System.Drawing.Color.Transparent
        Me.TInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TInfo.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.TInfo.Location = New System.Drawing.Point(272, 56)
        Me.TInfo.Name = "TInfo"
        Me.TInfo.Size = New System.Drawing.Size(296, 16)
        Me.TInfo.TabIndex = 164
        Me.TInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(8, 96)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(240, 21)
        Me.ListVar.TabIndex = 166
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(232, 16)
        Me.Label5.TabIndex = 165
        Me.Label5.Text = "Variable de classe pour les fonds de carte"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeClasses
        '
        Me.ListeClasses.CheckBoxes = True
        Me.ListeClasses.Location = New System.Drawing.Point(8, 160)
        Me.ListeClasses.Name = "ListeClasses"
        Me.ListeClasses.Size = New System.Drawing.Size(240, 95)
        Me.ListeClasses.TabIndex = 167
        Me.ListeClasses.View = System.Windows.Forms.View.Details
        '
        'NbClasses
        '
        Me.NbClasses.BackColor = System.Drawing.Color.Transparent
        Me.NbClasses.Location = New System.Drawing.Point(8, 144)
        Me.NbClasses.Name = "NbClasses"
        Me.NbClasses.Size = New System.Drawing.Size(232, 16)
        Me.NbClasses.TabIndex = 168
        Me.NbClasses.Text = "Liste des classes"
        Me.NbClasses.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NbID
        '
        Me.NbID.BackColor = System.Drawing.Color.Transparent
        Me.NbID.Location = New System.Drawing.Point(8, 256)
        Me.NbID.Name = "NbID"
        Me.NbID.Size = New System.Drawing.Size(264, 16)
        Me.NbID.TabIndex = 169
        Me.NbID.Text = "Liste des identifiants"
        Me.NbID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeIDClasse
        '
        Me.ListeIDClasse.Location = New System.Drawing.Point(8, 272)
        Me.ListeIDClasse.Name = "ListeIDClasse"
        Me.ListeIDClasse.Size = New System.Drawing.Size(240, 95)
        Me.ListeIDClasse.TabIndex = 170
        Me.ListeIDClasse.View = System.Windows.Forms.View.List
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(8, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 171
        Me.Button3.Text = "Tout sélectionner"
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(120, 120)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(128, 24)
        Me.Button5.TabIndex = 172
        Me.Button5.Text = "Tout désélectionner"
        '
        'Ana
        '
        Me.Ana.BackColor = System.Drawing.Color.Transparent
        Me.Ana.Checked = True
        Me.Ana.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Ana.Location = New System.Drawing.Point(8, 56)
        Me.Ana.Name = "Ana"
        Me.Ana.Size = New System.Drawing.Size(240, 16)
        Me.Ana.TabIndex = 173
        Me.Ana.Text = "Relancer l'analyse locale"
        '
        'Automate2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(770, 376)
        Me.PanelControls.Controls.Add(Me.Ana)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.ListeIDClasse)
        Me.PanelControls.Controls.Add(Me.NbID)
        Me.PanelControls.Controls.Add(Me.NbClasses)
        Me.PanelControls.Controls.Add(Me.ListeClasses)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.TInfo)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.GroupBox6)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Rep)
        Me.PanelControls.Controls.Add(Me.Pref)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.Name = "Automate2"
        Me.Text = "Automatisation"
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
