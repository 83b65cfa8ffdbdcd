<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyLegendePersoCtrl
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

    Friend WithEvents Panel1 As Selrazo.Windows.Forms.MyPanel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents T As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New Selrazo.Windows.Forms.MyPanel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.T = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(72, 48)
        Me.Panel1.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(224, 0)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(328, 48)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = ""
        '
        'T
        '
        Me.T.Dock = System.Windows.Forms.DockStyle.Left
        Me.T.Location = New System.Drawing.Point(72, 0)
        Me.T.Name = "T"
        Me.T.Size = New System.Drawing.Size(152, 48)
        Me.T.TabIndex = 2
        Me.T.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MyLegendePersoCtrl
        '
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.T)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MyLegendePersoCtrl"
        Me.Size = New System.Drawing.Size(552, 48)
        Me.ResumeLayout(False)

    End Sub

End Class
