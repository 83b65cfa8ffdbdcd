Namespace Formes
Partial Class MyListeVariableCheckCtrl
	Inherits System.Windows.Forms.UserControl

	Private components As System.ComponentModel.IContainer

	''' <summary> 
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
		Me.Panel1 = New Selrazo.Windows.Forms.MyPanel()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.AutoScroll = true
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(1, 1)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(278, 446)
		Me.Panel1.TabIndex = 184
		'
		'MyListeVariableCheckCtrl
		'
		Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
		Me.Controls.Add(Me.Panel1)
		Me.DockPadding.All = 1
		Me.Font = New System.Drawing.Font("Arial", 8!)
		Me.ForeColor = System.Drawing.Color.Black
		Me.Name = "MyListeVariableCheckCtrl"
		Me.Size = New System.Drawing.Size(280, 448)
		Me.ResumeLayout(false)

End Sub
    Friend WithEvents Panel1 As Selrazo.Windows.Forms.MyPanel

End Class
End Namespace
