<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyComboListe
    Inherits Global.System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Liste = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Liste
        '
        Me.Liste.Location = New System.Drawing.Point(120, 0)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(100, 25)
        Me.Liste.TabIndex = 1
        '
        'Label
        '
        Me.Label.BackColor = System.Drawing.Color.Transparent
        Me.Label.Location = New System.Drawing.Point(0, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(120, 25)
        Me.Label.TabIndex = 0
        Me.Label.Text = "Zones"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MyComboListe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(0.0!, 0.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Liste)
        Me.Controls.Add(Me.Label)
        Me.Name = "MyComboListe"
        Me.Size = New System.Drawing.Size(220, 25)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Liste As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label As System.Windows.Forms.Label

End Class
