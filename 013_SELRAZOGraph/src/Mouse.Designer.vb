Imports Selrazo.Windows.Forms
Partial Class Mouse
    Inherits MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Pipette As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Mouse))
        Me.Pipette = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.Label
        Me.SuspendLayout()

        Me.Pipette.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pipette.Location = New System.Drawing.Point(8, 64)
        Me.Pipette.Name = "Pipette"
        Me.Pipette.Size = New System.Drawing.Size(24, 24)
        Me.Pipette.TabIndex = 0
        Me.Pipette.TabStop = False

        Me.Label1.Location = New System.Drawing.Point(40, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pipette"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Y ="
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 24)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "X ="
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.X.Location = New System.Drawing.Point(32, 8)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(112, 24)
        Me.X.TabIndex = 4
        Me.X.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.Y.Location = New System.Drawing.Point(32, 32)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(112, 24)
        Me.Y.TabIndex = 5
        Me.Y.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(154, 112)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Pipette)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Mouse"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Curseur"
        Me.ResumeLayout(False)

    End Sub
End Class
