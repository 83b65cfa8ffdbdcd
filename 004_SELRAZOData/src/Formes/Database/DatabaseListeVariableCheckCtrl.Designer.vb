Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseListeVariableCheckCtrl
  Inherits System.Windows.Forms.UserControl

  'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents Panel1 As Selrazo.Windows.Forms.MyPanel

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.Panel1 = New Selrazo.Windows.Forms.MyPanel
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.AutoScroll = True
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
    Me.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.ForeColor = System.Drawing.Color.Black
    Me.Name = "MyListeVariableCheckCtrl"
    Me.Size = New System.Drawing.Size(280, 448)
    Me.ResumeLayout(False)

  End Sub
End Class
End Namespace
