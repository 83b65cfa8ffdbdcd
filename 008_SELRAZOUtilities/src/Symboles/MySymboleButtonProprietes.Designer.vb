Namespace Symboles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MySymboleButtonProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButtonType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents ActionUnChecked As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents PGMActionUnChecked As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PApercuUnChecked As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySymboleButtonProprietes))
        Me.Action = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ButtonDessinSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ButtonSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.Tip = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PGMAction = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButtonType = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ActionUnChecked = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PGMActionUnChecked = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PApercuUnChecked = New System.Windows.Forms.PictureBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PApercuUnChecked, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.ButtonType)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.PGMAction)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Tip)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.ButtonDessinSymbole)
        Me.PanelControls.Controls.Add(Me.ButtonSymbole)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Action)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Size = New System.Drawing.Size(653, 297)
        '
        'Action
        '
        Me.Action.Location = New System.Drawing.Point(8, 232)
        Me.Action.Multiline = True
        Me.Action.Name = "Action"
        Me.Action.Size = New System.Drawing.Size(312, 88)
        Me.Action.TabIndex = 64
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 63
        Me.Label5.Text = "Action personnalisé"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Mat"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(168, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(152, 24)
        Me.Button2.TabIndex = 65
        Me.Button2.Text = "Editeur"
        Me.Button2.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(545, 326)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 66
        Me.Button1.Text = "Fermer"
        Me.Button1.Texte = Nothing
        '
        'ButtonDessinSymbole
        '
        Me.ButtonDessinSymbole.Back = Nothing
        Me.ButtonDessinSymbole.Bord = Nothing
        Me.ButtonDessinSymbole.Image = CType(resources.GetObject("ButtonDessinSymbole.Image"), System.Drawing.Image)
        Me.ButtonDessinSymbole.ImageString = "Points"
        Me.ButtonDessinSymbole.IsBack = False
        Me.ButtonDessinSymbole.IsBord = False
        Me.ButtonDessinSymbole.IsTexte = False
        Me.ButtonDessinSymbole.Location = New System.Drawing.Point(168, 120)
        Me.ButtonDessinSymbole.Name = "ButtonDessinSymbole"
        Me.ButtonDessinSymbole.Size = New System.Drawing.Size(152, 24)
        Me.ButtonDessinSymbole.TabIndex = 103
        Me.ButtonDessinSymbole.Text = "Dessiner un symbole"
        Me.ButtonDessinSymbole.Texte = Nothing
        '
        'ButtonSymbole
        '
        Me.ButtonSymbole.Back = Nothing
        Me.ButtonSymbole.Bord = Nothing
        Me.ButtonSymbole.Image = CType(resources.GetObject("ButtonSymbole.Image"), System.Drawing.Image)
        Me.ButtonSymbole.ImageString = "Points"
        Me.ButtonSymbole.IsBack = False
        Me.ButtonSymbole.IsBord = False
        Me.ButtonSymbole.IsTexte = False
        Me.ButtonSymbole.Location = New System.Drawing.Point(168, 88)
        Me.ButtonSymbole.Name = "ButtonSymbole"
        Me.ButtonSymbole.Size = New System.Drawing.Size(152, 24)
        Me.ButtonSymbole.TabIndex = 102
        Me.ButtonSymbole.Text = "Charger un symbole"
        Me.ButtonSymbole.Texte = Nothing
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 105
        Me.Label4.Text = "Aperçu"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(8, 88)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(152, 56)
        Me.PApercu.TabIndex = 104
        Me.PApercu.TabStop = False
        '
        'Tip
        '
        Me.Tip.Location = New System.Drawing.Point(8, 16)
        Me.Tip.Multiline = True
        Me.Tip.Name = "Tip"
        Me.Tip.Size = New System.Drawing.Size(312, 56)
        Me.Tip.TabIndex = 107
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "Info bulles"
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
        Me.Button3.Location = New System.Drawing.Point(433, 326)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 108
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'PGMAction
        '
        Me.PGMAction.Location = New System.Drawing.Point(8, 176)
        Me.PGMAction.Name = "PGMAction"
        Me.PGMAction.Size = New System.Drawing.Size(312, 20)
        Me.PGMAction.TabIndex = 110
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 109
        Me.Label2.Text = "Programme Cynorel (.mat)"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Mat"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(272, 152)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(48, 24)
        Me.Button4.TabIndex = 111
        Me.Button4.Text = "..."
        Me.Button4.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(326, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.TabIndex = 113
        Me.Label6.Text = "Type de bouton"
        '
        'ButtonType
        '
        Me.ButtonType.AccessibleDescription = ""
        Me.ButtonType.Location = New System.Drawing.Point(326, 16)
        Me.ButtonType.Name = "ButtonType"
        Me.ButtonType.Size = New System.Drawing.Size(136, 22)
        Me.ButtonType.TabIndex = 112
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.ActionUnChecked)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.PGMActionUnChecked)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.PApercuUnChecked)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Location = New System.Drawing.Point(326, 58)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(323, 262)
        Me.GroupBox2.TabIndex = 120
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Propriétés du bouton décoché"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Mat"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(166, 146)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(152, 24)
        Me.Button7.TabIndex = 128
        Me.Button7.Text = "Editeur"
        Me.Button7.Texte = Nothing
        '
        'ActionUnChecked
        '
        Me.ActionUnChecked.Location = New System.Drawing.Point(6, 170)
        Me.ActionUnChecked.Multiline = True
        Me.ActionUnChecked.Name = "ActionUnChecked"
        Me.ActionUnChecked.Size = New System.Drawing.Size(312, 88)
        Me.ActionUnChecked.TabIndex = 127
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(6, 154)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 16)
        Me.Label8.TabIndex = 126
        Me.Label8.Text = "Action personnalisé"
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Mat"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(270, 96)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(48, 24)
        Me.Button5.TabIndex = 125
        Me.Button5.Text = "..."
        Me.Button5.Texte = Nothing
        '
        'PGMActionUnChecked
        '
        Me.PGMActionUnChecked.Location = New System.Drawing.Point(6, 120)
        Me.PGMActionUnChecked.Name = "PGMActionUnChecked"
        Me.PGMActionUnChecked.Size = New System.Drawing.Size(312, 20)
        Me.PGMActionUnChecked.TabIndex = 124
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(6, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 123
        Me.Label3.Text = "Programme Cynorel (.mat)"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 122
        Me.Label7.Text = "Aperçu"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercuUnChecked
        '
        Me.PApercuUnChecked.BackColor = System.Drawing.Color.White
        Me.PApercuUnChecked.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercuUnChecked.Location = New System.Drawing.Point(6, 32)
        Me.PApercuUnChecked.Name = "PApercuUnChecked"
        Me.PApercuUnChecked.Size = New System.Drawing.Size(152, 56)
        Me.PApercuUnChecked.TabIndex = 121
        Me.PApercuUnChecked.TabStop = False
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Points"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(166, 32)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(152, 24)
        Me.Button6.TabIndex = 120
        Me.Button6.Text = "Charger un symbole"
        Me.Button6.Texte = Nothing
        '
        'MySymboleButtonProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(653, 347)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MySymboleButtonProprietes"
        Me.Text = "Proprietes des boutons"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PApercuUnChecked, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents ButtonDessinSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents ButtonSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Action As System.Windows.Forms.TextBox
    Friend WithEvents Tip As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents PGMAction As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
End Class
End Namespace
