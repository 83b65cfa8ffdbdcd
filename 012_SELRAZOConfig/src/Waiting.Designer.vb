<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Waiting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.lblMsg = New System.Windows.Forms.Label
        Me.btnInterrupt = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'btnInterrupt
        '
        Me.btnInterrupt.Location = New System.Drawing.Point(10, 235)
        Me.btnInterrupt.Name = "btnInterrupt"
        Me.btnInterrupt.Size = New System.Drawing.Size(30, 30)
        Me.btnInterrupt.TabIndex = 0
        Me.btnInterrupt.Text = ""
        Me.btnInterrupt.BackColor = Color.Transparent
        Me.btnInterrupt.BackgroundImage = Symboles.MySymbole.GetBitmap("Valider", True, New RectangleF(0, 0, 30, 30))
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(40, 235)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(270, 30)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.Text = "Label1"
        Me.lblMsg.BackColor = Color.Transparent
        Me.lblMsg.ForeColor = Color.RoyalBlue
        Me.lblMsg.Font = New Font(Me.Font.FontFamily, 10, FontStyle.Bold)

        barberPole.BackColor = Color.Transparent
        barberPole.Dock = DockStyle.Fill
        barberPole.StylePreset = LoadingCircle.StylePresets.IE7
        barberPole.Color = Color.RoyalBlue

        PanelLeft.BackColor = Color.Transparent
        PanelLeft.Width = 400
        PanelLeft.Height = 300
        PanelLeft.Top = 0
        PanelLeft.Left = 0
        PanelLeft.Controls.Add(lblMsg)
        PanelLeft.Controls.Add(btnInterrupt)

        asyncPanel.BackColor = Color.Transparent
        asyncPanel.Width = 50
        asyncPanel.Height = 300
        asyncPanel.Top = 0
        asyncPanel.Left = 400
        asyncPanel.Controls.Add(barberPole)


        '
        'Waiting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(450, 300)
        Me.ClientSize = New System.Drawing.Size(450, 300)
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
    Friend WithEvents btnInterrupt As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Dim barberPole As New LoadingCircle

#Region "Panel Asynchrone"
    'Control double buffered
    'Disables erasing of background to reduce flickering
    Private WithEvents asyncPanel As New FlickerFreePanel
    Private WithEvents PanelLeft As New Panel
#End Region

End Class
