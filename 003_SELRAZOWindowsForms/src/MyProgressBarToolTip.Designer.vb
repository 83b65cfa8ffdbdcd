Partial Public Class MyProgressBarToolTip
    ' Conteneur des composant 
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' fenêtre 
    Public WithEvents PB As System.Windows.Forms.ProgressBar
    Public WithEvents Lab As System.Windows.Forms.PictureBox
    '
    ' Requis pour le Concepteur Windows Forms
    ' Ne pas enlever ni bouger les lignes de code qui suivent.
    '

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container

        Me.PB = New System.Windows.Forms.ProgressBar
        Me.Lab = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        ' 
        'Lab
        ' 
        Me.Lab.Location = New System.Drawing.Point(1, 1)
        Me.Lab.Name = "PBox"
        Me.Lab.Size = New System.Drawing.Size(400, 20)
        Me.Lab.TabIndex = 1
        Me.Lab.Text = "Texte"
        Me.Lab.BackColor = SystemColors.Control
        Me.Lab.ForeColor = SystemColors.ControlText
        Me.PB.Name = "PB"
        Me.PB.Location = New System.Drawing.Point(1, 21)
        Me.PB.Size = New System.Drawing.Size(400, 30)
        Me.PB.TabIndex = 2
        Me.PB.BackColor = Color.White
        Me.PB.ForeColor = Color.OrangeRed
        Me.PB.Maximum = 10
        Me.PB.Minimum = 0

        Me.BackColor = SystemColors.Control
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.Lab)
        Me.Name = "MyProgressBarToolTip"
        Me.Location = New System.Drawing.Point((Selrazo.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Width - 400) / 2, (Selrazo.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Height - 100) / 2)
        Me.Size = New System.Drawing.Size(402, 52)
        Me.ResumeLayout(False)
    End Sub

End Class
