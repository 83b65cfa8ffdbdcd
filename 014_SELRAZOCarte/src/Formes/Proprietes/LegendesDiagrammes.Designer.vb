Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LegendesDiagrammes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Supprime les ressources utilisées.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MargeY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MargeX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SchText As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    'REMARQUE: la procédure suivante est requise pour le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LegendesDiagrammes))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.SchText = New Selrazo.Windows.Forms.MyComboBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.MargeY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.MargeX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.mFormat = New Selrazo.Windows.Forms.TextBox
        Me.IsEmpile = New System.Windows.Forms.RadioButton
        Me.IsImbrique = New System.Windows.Forms.RadioButton
        Me.ListeVal = New Selrazo.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.IsMasquer = New System.Windows.Forms.CheckBox
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.IsMasquer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(658, 239)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(560, 204)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(86, 29)
        Me.Button4.TabIndex = 29
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(461, 204)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(93, 29)
        Me.Button3.TabIndex = 28
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.SchText)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.SchCoul)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.MargeY)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.MargeX)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.mFormat)
        Me.GroupBox2.Controls.Add(Me.IsEmpile)
        Me.GroupBox2.Controls.Add(Me.IsImbrique)
        Me.GroupBox2.Controls.Add(Me.ListeVal)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(354, 190)
        Me.GroupBox2.TabIndex = 97
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légende des diagrammes"
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "Text2"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Texte"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(252, 115)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 28)
        Me.Button1.TabIndex = 321
        Me.Button1.Text = "Police"
        Me.Button1.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(188, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 18)
        Me.Label3.TabIndex = 320
        Me.Label3.Text = "Texte"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchText
        '
        Me.SchText.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchText.Images = Nothing
        Me.SchText.ItemHeight = 16
        Me.SchText.Location = New System.Drawing.Point(187, 145)
        Me.SchText.Name = "SchText"
        Me.SchText.ShowText = True
        Me.SchText.Size = New System.Drawing.Size(161, 22)
        Me.SchText.TabIndex = 319
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Fill2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "FondZones"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(76, 114)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 28)
        Me.Button2.TabIndex = 318
        Me.Button2.Text = "Apparence"
        Me.Button2.Texte = Nothing
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = Nothing
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(11, 145)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(161, 22)
        Me.SchCoul.TabIndex = 317
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 18)
        Me.Label4.TabIndex = 316
        Me.Label4.Text = "Arrière plan"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(56, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 304
        Me.Label11.Text = "Marge Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeY
        '
        Me.MargeY.Location = New System.Drawing.Point(11, 88)
        Me.MargeY.Name = "MargeY"
        Me.MargeY.Size = New System.Drawing.Size(48, 20)
        Me.MargeY.TabIndex = 303
        Me.MargeY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(56, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 302
        Me.Label2.Text = "Marge X"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeX
        '
        Me.MargeX.Location = New System.Drawing.Point(11, 63)
        Me.MargeX.Name = "MargeX"
        Me.MargeX.Size = New System.Drawing.Size(48, 20)
        Me.MargeX.TabIndex = 301
        Me.MargeX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(265, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 15)
        Me.Label1.TabIndex = 102
        Me.Label1.Text = "Format"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label1.UseMnemonic = False
        '
        'mFormat
        '
        Me.mFormat.BackColor = System.Drawing.Color.White
        Me.mFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mFormat.Lines = New String(-1) {}
        Me.mFormat.Location = New System.Drawing.Point(264, 32)
        Me.mFormat.Multiline = True
        Me.mFormat.Name = "mFormat"
        Me.mFormat.Size = New System.Drawing.Size(84, 24)
        Me.mFormat.TabIndex = 101
        '
        'IsEmpile
        '
        Me.IsEmpile.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsEmpile.Location = New System.Drawing.Point(252, 87)
        Me.IsEmpile.Name = "IsEmpile"
        Me.IsEmpile.Size = New System.Drawing.Size(96, 16)
        Me.IsEmpile.TabIndex = 99
        Me.IsEmpile.Text = "Empilés"
        Me.IsEmpile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsImbrique
        '
        Me.IsImbrique.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsImbrique.Checked = True
        Me.IsImbrique.Location = New System.Drawing.Point(252, 63)
        Me.IsImbrique.Name = "IsImbrique"
        Me.IsImbrique.Size = New System.Drawing.Size(96, 16)
        Me.IsImbrique.TabIndex = 98
        Me.IsImbrique.TabStop = True
        Me.IsImbrique.Text = "Imbriqués"
        Me.IsImbrique.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        'IsMasquer
        '
        Me.IsMasquer.BackColor = System.Drawing.Color.Transparent
        Me.IsMasquer.Location = New System.Drawing.Point(8, 204)
        Me.IsMasquer.Name = "IsMasquer"
        Me.IsMasquer.Size = New System.Drawing.Size(133, 23)
        Me.IsMasquer.TabIndex = 100
        Me.IsMasquer.Text = "Masquer la légende"
        Me.IsMasquer.UseVisualStyleBackColor = False
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(368, 22)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(278, 176)
        Me.PApercu.TabIndex = 228
        Me.PApercu.TabStop = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(368, 5)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(108, 16)
        Me.Label14.TabIndex = 229
        Me.Label14.Text = "Aperçu"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LegendesDiagrammes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 239)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "LegendesDiagrammes"
        Me.Text = "Legendes des diagrammes"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsEmpile As System.Windows.Forms.RadioButton
    Friend WithEvents IsImbrique As System.Windows.Forms.RadioButton
    Friend WithEvents ListeVal As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents IsMasquer As System.Windows.Forms.CheckBox
    Friend WithEvents mFormat As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
