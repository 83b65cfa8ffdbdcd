<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Waiting
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.btnInterrupt = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'btnInterrupt
        '
        Me.btnInterrupt.Location = New System.Drawing.Point(10, 20)
        Me.btnInterrupt.Name = "btnInterrupt"
        Me.btnInterrupt.Size = New System.Drawing.Size(30, 30)
        Me.btnInterrupt.TabIndex = 0
        Me.btnInterrupt.Text = ""
        Me.btnInterrupt.BackColor = Color.Transparent
        Me.btnInterrupt.BackgroundImage = SELRAZO.Config.Symboles.MySymbole.GetBitmap("Valider", True, New RectangleF(0, 0, 30, 30))
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(40, 25)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(39, 13)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.Text = "Label1"
        Me.lblMsg.BackColor = Color.Transparent
        Me.lblMsg.ForeColor = Color.Black
        Me.lblMsg.Font = New Font(Me.Font.FontFamily, 10, FontStyle.Bold)
        '
        'Waiting
        '
        barberPole.BackColor = Color.Transparent
        barberPole.Dock = DockStyle.Fill
        barberPole.StylePreset = LoadingCircle.StylePresets.IE7
        barberPole.Color = Color.RoyalBlue

        PanelLeft.BackColor = Color.Transparent
        PanelLeft.Width = 400
        PanelLeft.Height = 70
        PanelLeft.Top = 0
        PanelLeft.Left = 0
        PanelLeft.Controls.Add(lblMsg)
        PanelLeft.Controls.Add(btnInterrupt)

        asyncPanel.BackColor = Color.Transparent
        asyncPanel.Width = 50
        asyncPanel.Height = 70
        asyncPanel.Top = 0
        asyncPanel.Left = 400
        asyncPanel.Controls.Add(barberPole)

        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 70)
        Me.ControlBox = False
        Me.Controls.Add(PanelLeft)
        Me.Controls.Add(asyncPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Waiting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Opacity = 0.5
        Me.Text = "Waiting"
        Me.TopMost = True
        Me.UseWaitCursor = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents PanelLeft As New System.Windows.Forms.Panel
End Class
