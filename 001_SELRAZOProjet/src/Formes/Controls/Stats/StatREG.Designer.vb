Namespace Formes.Controls.Stats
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

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Ind As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents VReg As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents IsConst As System.Windows.Forms.CheckBox
        Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents LMod As System.Windows.Forms.ListView
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Public WithEvents TOut As Selrazo.Data.EXCELTableMMT

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.Label1 = New System.Windows.Forms.Label
            Me.Ind = New Selrazo.Windows.Forms.TextBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.VReg = New Selrazo.Windows.Forms.TextBox
            Me.Label3 = New System.Windows.Forms.Label
            Me.IsConst = New System.Windows.Forms.CheckBox
            Me.LVar = New Selrazo.Windows.Forms.ListView
            Me.Label5 = New System.Windows.Forms.Label
            Me.LMod = New System.Windows.Forms.ListView
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label2 = New System.Windows.Forms.Label
            Me.TOut = New Selrazo.Data.EXCELTableMMT
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(64, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(120, 16)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Individus"
            '
            'Ind
            '
            Me.Ind.Location = New System.Drawing.Point(64, 16)
            Me.Ind.Name = "Ind"
            Me.Ind.Size = New System.Drawing.Size(184, 23)
            Me.Ind.TabIndex = 1
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(64, 40)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(120, 16)
            Me.Label4.TabIndex = 2
            Me.Label4.Text = "Régressé"
            '
            'VReg
            '
            Me.VReg.Location = New System.Drawing.Point(64, 56)
            Me.VReg.Name = "VReg"
            Me.VReg.Size = New System.Drawing.Size(184, 23)
            Me.VReg.TabIndex = 3
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(64, 80)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(120, 16)
            Me.Label3.TabIndex = 4
            Me.Label3.Text = "Régresseurs"
            '
            'IsConst
            '
            Me.IsConst.Location = New System.Drawing.Point(192, 80)
            Me.IsConst.Name = "IsConst"
            Me.IsConst.Size = New System.Drawing.Size(96, 16)
            Me.IsConst.TabIndex = 5
            Me.IsConst.Text = "Constante"
            '
            'LVar
            '
            Me.LVar.Location = New System.Drawing.Point(64, 96)
            Me.LVar.Name = "LVar"
            Me.LVar.Size = New System.Drawing.Size(184, 96)
            Me.LVar.TabIndex = 6
            Me.LVar.View = System.Windows.Forms.View.List
            '
            'Label5
            '
            Me.Label5.Location = New System.Drawing.Point(64, 192)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(184, 16)
            Me.Label5.TabIndex = 7
            Me.Label5.Text = "Régresseurs modaux"
            '
            'LMod
            '
            Me.LMod.Location = New System.Drawing.Point(64, 208)
            Me.LMod.Name = "LMod"
            Me.LMod.Size = New System.Drawing.Size(184, 72)
            Me.LMod.TabIndex = 8
            Me.LMod.View = System.Windows.Forms.View.List
            '
            'Button3
            '
            Me.Button3.Location = New System.Drawing.Point(8, 16)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(40, 24)
            Me.Button3.TabIndex = 9
            Me.Button3.Text = ">"
            '
            'Button4
            '
            Me.Button4.Location = New System.Drawing.Point(8, 56)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(40, 24)
            Me.Button4.TabIndex = 10
            Me.Button4.Text = ">"
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(8, 112)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(40, 24)
            Me.Button1.TabIndex = 11
            Me.Button1.Text = ">"
            '
            'Button2
            '
            Me.Button2.Location = New System.Drawing.Point(8, 144)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(40, 24)
            Me.Button2.TabIndex = 12
            Me.Button2.Text = "<"
            '
            'Button6
            '
            Me.Button6.Location = New System.Drawing.Point(8, 216)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(40, 24)
            Me.Button6.TabIndex = 13
            Me.Button6.Text = ">"
            '
            'Button5
            '
            Me.Button5.Location = New System.Drawing.Point(8, 248)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(40, 24)
            Me.Button5.TabIndex = 14
            Me.Button5.Text = "<"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(56, 288)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(240, 32)
            Me.Label2.TabIndex = 15
            Me.Label2.Text = "Régression Linéaire"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'TOut
            '
            Me.TOut.BackColor = System.Drawing.Color.Transparent
            Me.TOut.Location = New System.Drawing.Point(8, 328)
            Me.TOut.Name = "TOut"
            Me.TOut.Size = New System.Drawing.Size(304, 96)
            Me.TOut.TabIndex = 16
            '
            'StatREG
            '
            Me.Controls.Add(Me.TOut)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.Ind)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.VReg)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.IsConst)
            Me.Controls.Add(Me.LVar)
            Me.Controls.Add(Me.Label5)
            Me.Controls.Add(Me.LMod)
            Me.Controls.Add(Me.Button3)
            Me.Controls.Add(Me.Button4)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.Button2)
            Me.Controls.Add(Me.Button6)
            Me.Controls.Add(Me.Button5)
            Me.Controls.Add(Me.Label2)
            Me.Name = "StatREG"
            Me.Size = New System.Drawing.Size(320, 448)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
