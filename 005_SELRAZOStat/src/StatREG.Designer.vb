<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatREG
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ind As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents VReg As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LMod As System.Windows.Forms.ListView
    Friend WithEvents IsConst As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    'REMARQUE : la déclaration suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.VReg = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ind = New Selrazo.Windows.Forms.TextBox()
        Me.LVar = New Selrazo.Windows.Forms.ListView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LMod = New System.Windows.Forms.ListView()
        Me.IsConst = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "Régressé"
        '
        'VReg
        '
        Me.VReg.AllowDrop = True
        Me.VReg.BackColor = System.Drawing.Color.White
        Me.VReg.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VReg.Lines = New String(-1) {}
        Me.VReg.Location = New System.Drawing.Point(64, 72)
        Me.VReg.Name = "VReg"
        Me.VReg.Size = New System.Drawing.Size(120, 23)
        Me.VReg.TabIndex = 66
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(56, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Régression Linéaire"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = "Régresseurs"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "Individus"
        '
        'Ind
        '
        Me.Ind.AllowDrop = True
        Me.Ind.BackColor = System.Drawing.Color.White
        Me.Ind.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ind.Lines = New String(-1) {}
        Me.Ind.Location = New System.Drawing.Point(64, 24)
        Me.Ind.Name = "Ind"
        Me.Ind.Size = New System.Drawing.Size(120, 23)
        Me.Ind.TabIndex = 61
        '
        'LVar
        '
        Me.LVar.AllowDrop = True
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVar.Location = New System.Drawing.Point(64, 120)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 96)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = 60
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(64, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 69
        Me.Label5.Text = "Régresseurs modaux"
        '
        'LMod
        '
        Me.LMod.AllowDrop = True
        Me.LMod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LMod.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LMod.Location = New System.Drawing.Point(64, 240)
        Me.LMod.Name = "LMod"
        Me.LMod.Size = New System.Drawing.Size(120, 72)
        Me.LMod.TabIndex = 68
        Me.LMod.UseCompatibleStateImageBehavior = False
        Me.LMod.View = System.Windows.Forms.View.List
        '
        'IsConst
        '
        Me.IsConst.BackColor = System.Drawing.Color.Transparent
        Me.IsConst.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsConst.Location = New System.Drawing.Point(208, 120)
        Me.IsConst.Name = "IsConst"
        Me.IsConst.Size = New System.Drawing.Size(128, 16)
        Me.IsConst.TabIndex = 72
        Me.IsConst.Text = "Constante"
        Me.IsConst.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 24)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 94
        Me.Button3.Text = ">"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 72)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 24)
        Me.Button4.TabIndex = 95
        Me.Button4.Text = ">"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 136)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 96
        Me.Button1.Text = ">"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 248)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(40, 24)
        Me.Button6.TabIndex = 97
        Me.Button6.Text = ">"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(8, 280)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 24)
        Me.Button5.TabIndex = 98
        Me.Button5.Text = "<"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 168)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 99
        Me.Button2.Text = "<"
        '
        'StatREG
        '
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.IsConst)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LMod)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.VReg)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Ind)
        Me.Controls.Add(Me.LVar)
        Me.Name = "StatREG"
        Me.Size = New System.Drawing.Size(432, 496)
        Me.ResumeLayout(False)

    End Sub

End Class
