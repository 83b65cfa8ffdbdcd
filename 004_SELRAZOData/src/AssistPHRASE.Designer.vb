Partial Class AssistPHRASE

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents FStat As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FParm As System.Windows.Forms.Label
    Friend WithEvents FDef As System.Windows.Forms.Label
    Friend WithEvents FSel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FStr As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FDat As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextCmd As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FNum As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Vars As System.Windows.Forms.ComboBox
    Friend WithEvents Typ As System.Windows.Forms.Label
    Friend WithEvents TypV As System.Windows.Forms.Label
    Friend WithEvents FOp As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FOpLogi As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistPHRASE))
        Me.FStat = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FParm = New System.Windows.Forms.Label
        Me.FDef = New System.Windows.Forms.Label
        Me.FSel = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.FStr = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.FDat = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextCmd = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FNum = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Vars = New System.Windows.Forms.ComboBox
        Me.Typ = New System.Windows.Forms.Label
        Me.TypV = New System.Windows.Forms.Label
        Me.FOp = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FOpLogi = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.FOpLogi)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.FOp)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.TypV)
        Me.PanelControls.Controls.Add(Me.Typ)
        Me.PanelControls.Controls.Add(Me.Vars)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.FStat)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.FParm)
        Me.PanelControls.Controls.Add(Me.FDef)
        Me.PanelControls.Controls.Add(Me.FSel)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.FStr)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.FDat)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.TextCmd)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.FNum)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(410, 422)
        '
        'FStat
        '
        Me.FStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FStat.Location = New System.Drawing.Point(120, 176)
        Me.FStat.Name = "FStat"
        Me.FStat.Size = New System.Drawing.Size(88, 21)
        Me.FStat.TabIndex = 144
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(120, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 143
        Me.Label3.Text = "Statistiques"
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.IconFile = ""
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(304, 232)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 142
        Me.Button1.Text = "Insérer"
        Me.Button1.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IconFile = ""
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(16, 56)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 141
        Me.Button3.Text = ">"
        Me.Button3.Texte = Nothing
        '
        'FParm
        '
        Me.FParm.BackColor = System.Drawing.Color.Transparent
        Me.FParm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FParm.Location = New System.Drawing.Point(16, 264)
        Me.FParm.Name = "FParm"
        Me.FParm.Size = New System.Drawing.Size(368, 16)
        Me.FParm.TabIndex = 140
        '
        'FDef
        '
        Me.FDef.BackColor = System.Drawing.Color.Transparent
        Me.FDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FDef.Location = New System.Drawing.Point(16, 280)
        Me.FDef.Name = "FDef"
        Me.FDef.Size = New System.Drawing.Size(368, 32)
        Me.FDef.TabIndex = 139
        '
        'FSel
        '
        Me.FSel.BackColor = System.Drawing.Color.Transparent
        Me.FSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FSel.Location = New System.Drawing.Point(8, 240)
        Me.FSel.Name = "FSel"
        Me.FSel.Size = New System.Drawing.Size(232, 16)
        Me.FSel.TabIndex = 138
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(24, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(376, 48)
        Me.Label10.TabIndex = 137
        Me.Label10.Text = "Pour insérer une fonction dans la ligne de commande, sélectionnez un élément d'un" & _
            "e des liste déroulantes ci-dessous, puis cliquez sur le bouton Insérer"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(64, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(272, 24)
        Me.Label9.TabIndex = 136
        Me.Label9.Text = "Insérez une variable dans la ligne de commande"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 312)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(192, 16)
        Me.Label7.TabIndex = 133
        Me.Label7.Text = "Texte de la ligne de commande"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(112, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 16)
        Me.Label6.TabIndex = 132
        Me.Label6.Text = "Fonctions et opérateurs"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FStr
        '
        Me.FStr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FStr.Location = New System.Drawing.Point(312, 176)
        Me.FStr.Name = "FStr"
        Me.FStr.Size = New System.Drawing.Size(88, 21)
        Me.FStr.TabIndex = 131
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(312, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 130
        Me.Label5.Text = "Caractères"
        '
        'FDat
        '
        Me.FDat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FDat.Location = New System.Drawing.Point(216, 176)
        Me.FDat.Name = "FDat"
        Me.FDat.Size = New System.Drawing.Size(88, 21)
        Me.FDat.TabIndex = 129
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(216, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 128
        Me.Label4.Text = "Dates"
        '
        'TextCmd
        '
        Me.TextCmd.AllowDrop = True
        Me.TextCmd.BackColor = System.Drawing.Color.White
        Me.TextCmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextCmd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCmd.Lines = New String(-1) {}
        Me.TextCmd.Location = New System.Drawing.Point(16, 328)
        Me.TextCmd.Multiline = True
        Me.TextCmd.Name = "TextCmd"
        Me.TextCmd.Size = New System.Drawing.Size(376, 56)
        Me.TextCmd.TabIndex = 122
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "Nom de la variable"
        '
        'FNum
        '
        Me.FNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FNum.Location = New System.Drawing.Point(24, 176)
        Me.FNum.Name = "FNum"
        Me.FNum.Size = New System.Drawing.Size(88, 21)
        Me.FNum.TabIndex = 127
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(24, 160)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 126
        Me.Label11.Text = "Numériques"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(304, 392)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 145
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(208, 392)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 146
        Me.Button4.Text = "Appliquer"
        Me.Button4.Texte = Nothing
        '
        'Vars
        '
        Me.Vars.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Vars.Location = New System.Drawing.Point(16, 24)
        Me.Vars.Name = "Vars"
        Me.Vars.Size = New System.Drawing.Size(184, 21)
        Me.Vars.TabIndex = 147
        '
        'Typ
        '
        Me.Typ.BackColor = System.Drawing.Color.Transparent
        Me.Typ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Typ.Location = New System.Drawing.Point(208, 8)
        Me.Typ.Name = "Typ"
        Me.Typ.Size = New System.Drawing.Size(184, 16)
        Me.Typ.TabIndex = 148
        Me.Typ.Text = "Type de la variable"
        '
        'TypV
        '
        Me.TypV.BackColor = System.Drawing.Color.Transparent
        Me.TypV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypV.Location = New System.Drawing.Point(208, 24)
        Me.TypV.Name = "TypV"
        Me.TypV.Size = New System.Drawing.Size(184, 16)
        Me.TypV.TabIndex = 149
        Me.TypV.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FOp
        '
        Me.FOp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FOp.Location = New System.Drawing.Point(120, 208)
        Me.FOp.Name = "FOp"
        Me.FOp.Size = New System.Drawing.Size(64, 21)
        Me.FOp.TabIndex = 151
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 150
        Me.Label2.Text = "Opérateur"
        '
        'FOpLogi
        '
        Me.FOpLogi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FOpLogi.Location = New System.Drawing.Point(328, 208)
        Me.FOpLogi.Name = "FOpLogi"
        Me.FOpLogi.Size = New System.Drawing.Size(64, 21)
        Me.FOpLogi.TabIndex = 153
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(208, 208)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 152
        Me.Label8.Text = "Opérateur logique"
        '
        'AssistPHRASE
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 422)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "AssistPHRASE"
        Me.Text = "Assistant à la syntaxe"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
