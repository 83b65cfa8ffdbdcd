Imports Selrazo.Windows.Forms
Namespace Formes
Partial Class Automate2
    Inherits MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTE: la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form. 
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button4 = New Selrazo.Windows.Forms.Button(components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Rep = New Selrazo.Windows.Forms.TextBox
        Me.Pref = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.png = New System.Windows.Forms.CheckBox
        Me.mic = New System.Windows.Forms.CheckBox
        Me.jpg = New System.Windows.Forms.CheckBox
        Me.bmp = New System.Windows.Forms.CheckBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(components)
        Me.Info = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.TInfo = New System.Windows.Forms.Label
        Me.ListVar = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ListeClasses = New System.Windows.Forms.ListView
        Me.NbClasses = New System.Windows.Forms.Label
        Me.NbID = New System.Windows.Forms.Label
        Me.ListeIDClasse = New System.Windows.Forms.ListView
        Me.Button3 = New Selrazo.Windows.Forms.Button(components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(components)
        Me.Ana = New System.Windows.Forms.CheckBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.ListeGR = New System.Windows.Forms.ComboBox
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.ListeGR)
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
        Me.PanelControls.Size = New System.Drawing.Size(770, 326)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ImageString = "Dossier"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(392, 24)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 123
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(135, 9)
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
        Me.Rep.Location = New System.Drawing.Point(138, 25)
        Me.Rep.Multiline = True
        Me.Rep.Name = "Rep"
        Me.Rep.Size = New System.Drawing.Size(248, 24)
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
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.GroupBox6.Controls.Add(Me.png)
        Me.GroupBox6.Controls.Add(Me.mic)
        Me.GroupBox6.Controls.Add(Me.jpg)
        Me.GroupBox6.Controls.Add(Me.bmp)
        Me.GroupBox6.Location = New System.Drawing.Point(664, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(104, 152)
        Me.GroupBox6.TabIndex = 161
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Format d'export"
        '
        'png
        '
        Me.png.Location = New System.Drawing.Point(16, 77)
        Me.png.Name = "png"
        Me.png.Size = New System.Drawing.Size(80, 26)
        Me.png.TabIndex = 3
        Me.png.Text = "png"
        '
        'mic
        '
        Me.mic.Checked = True
        Me.mic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mic.Location = New System.Drawing.Point(16, 109)
        Me.mic.Name = "mic"
        Me.mic.Size = New System.Drawing.Size(80, 16)
        Me.mic.TabIndex = 2
        Me.mic.Text = "mic"
        '
        'jpg
        '
        Me.jpg.Location = New System.Drawing.Point(16, 51)
        Me.jpg.Name = "jpg"
        Me.jpg.Size = New System.Drawing.Size(80, 18)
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
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(664, 280)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(96, 24)
        Me.Button6.TabIndex = 160
        Me.Button6.Text = "Interrompre"
        Me.Button6.Texte = Nothing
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
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(664, 344)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 158
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(664, 312)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 157
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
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
        Me.ListVar.Size = New System.Drawing.Size(240, 22)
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
        Me.ListeClasses.UseCompatibleStateImageBehavior = False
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
        Me.ListeIDClasse.UseCompatibleStateImageBehavior = False
        Me.ListeIDClasse.View = System.Windows.Forms.View.List
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 171
        Me.Button3.Text = "Tout sélectionner"
        Me.Button3.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(120, 120)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(128, 24)
        Me.Button5.TabIndex = 172
        Me.Button5.Text = "Tout désélectionner"
        Me.Button5.Texte = Nothing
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
        Me.Ana.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 9)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(121, 16)
        Me.Label20.TabIndex = 177
        Me.Label20.Text = "Liste des couches"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeGR
        '
        Me.ListeGR.Location = New System.Drawing.Point(8, 25)
        Me.ListeGR.Name = "ListeGR"
        Me.ListeGR.Size = New System.Drawing.Size(121, 22)
        Me.ListeGR.TabIndex = 178
        '
        'Automate2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(770, 376)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Automate2"
        Me.Text = "Automatisation"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#Region "Init"
    Friend WithEvents png As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
#End Region
#Region "Objets Supporté par le writter"
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Rep As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Pref As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents mic As System.Windows.Forms.CheckBox
    Friend WithEvents jpg As System.Windows.Forms.CheckBox
    Friend WithEvents bmp As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TInfo As System.Windows.Forms.Label
    Friend WithEvents ListVar As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListeClasses As System.Windows.Forms.ListView
    Friend WithEvents NbClasses As System.Windows.Forms.Label
    Friend WithEvents NbID As System.Windows.Forms.Label
    Friend WithEvents ListeIDClasse As System.Windows.Forms.ListView
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Ana As System.Windows.Forms.CheckBox
#End Region
End Class
End Namespace
