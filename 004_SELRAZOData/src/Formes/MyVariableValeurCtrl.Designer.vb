Namespace Formes
Partial Public Class MyVariableValeurCtrl
  Inherits System.Windows.Forms.UserControl

  'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requis par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  Friend WithEvents VValue As System.Windows.Forms.TextBox
  Friend WithEvents VNom As System.Windows.Forms.Label
  Friend WithEvents P As System.Windows.Forms.PictureBox
  Friend WithEvents Splitter As System.Windows.Forms.Panel
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.VNom = New System.Windows.Forms.Label()
    Me.VValue = New System.Windows.Forms.TextBox()
    Me.P = New System.Windows.Forms.PictureBox()
    Me.Splitter = New System.Windows.Forms.Panel()
    CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'VNom
    '
    Me.VNom.Dock = System.Windows.Forms.DockStyle.Left
    Me.VNom.Location = New System.Drawing.Point(0, 0)
    Me.VNom.Name = "VNom"
    Me.VNom.Size = New System.Drawing.Size(150, 24)
    Me.VNom.TabIndex = 193
    Me.VNom.Text = "Label1"
    Me.VNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'VValue
    '
    Me.VValue.BackColor = System.Drawing.Color.White
    Me.VValue.Dock = System.Windows.Forms.DockStyle.Fill
    Me.VValue.ForeColor = System.Drawing.SystemColors.WindowText
    Me.VValue.Location = New System.Drawing.Point(172, 0)
    Me.VValue.Name = "VValue"
    Me.VValue.Size = New System.Drawing.Size(278, 20)
    Me.VValue.TabIndex = 194
    '
    'P
    '
    Me.P.Dock = System.Windows.Forms.DockStyle.Left
    Me.P.Location = New System.Drawing.Point(150, 0)
    Me.P.Name = "P"
    Me.P.Size = New System.Drawing.Size(20, 24)
    Me.P.TabIndex = 195
    Me.P.TabStop = False
    '
    'Splitter
    '
    Me.Splitter.Dock = System.Windows.Forms.DockStyle.Left
    Me.Splitter.Location = New System.Drawing.Point(170, 0)
    Me.Splitter.Name = "Splitter"
    Me.Splitter.Size = New System.Drawing.Size(2, 24)
    Me.Splitter.TabIndex = 1
    '
    'MyVariableValeurCtrl
    '
    Me.Controls.Add(Me.VValue)
    Me.Controls.Add(Me.Splitter)
    Me.Controls.Add(Me.P)
    Me.Controls.Add(Me.VNom)
    Me.Name = "MyVariableValeurCtrl"
    Me.Size = New System.Drawing.Size(450, 24)
    CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
End Namespace
