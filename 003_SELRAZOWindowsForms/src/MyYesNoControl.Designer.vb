<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyYesNoControl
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

    Friend WithEvents Label1 As System.Windows.Forms.GroupBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.GroupBox()
        Me.Oui = New System.Windows.Forms.RadioButton()
        Me.Non = New System.Windows.Forms.RadioButton()
        Me.Label1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Controls.Add(Me.Oui)
        Me.Label1.Controls.Add(Me.Non)
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 40)
        Me.Label1.TabIndex = 3
        Me.Label1.TabStop = False
        Me.Label1.Text = "GroupBox1"
        '
        'Oui
        '
        Me.Oui.Checked = True
        Me.Oui.Location = New System.Drawing.Point(16, 16)
        Me.Oui.Name = "Oui"
        Me.Oui.Size = New System.Drawing.Size(64, 16)
        Me.Oui.TabIndex = 3
        Me.Oui.TabStop = True
        Me.Oui.Text = "Oui"
        '
        'Non
        '
        Me.Non.Location = New System.Drawing.Point(80, 16)
        Me.Non.Name = "Non"
        Me.Non.Size = New System.Drawing.Size(64, 16)
        Me.Non.TabIndex = 4
        Me.Non.Text = "Non"
        '
        'MyYesNoControl
        '
        Me.Controls.Add(Me.Label1)
        Me.Name = "MyYesNoControl"
        Me.Size = New System.Drawing.Size(360, 40)
        Me.Label1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Oui As System.Windows.Forms.RadioButton
    Friend WithEvents Non As System.Windows.Forms.RadioButton

End Class
