Partial Class ListeObj
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents propGrid As System.Windows.Forms.PropertyGrid

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ListeObj))
        Me.propGrid = New System.Windows.Forms.PropertyGrid
        Me.SuspendLayout()

        Me.propGrid.BackColor = System.Drawing.SystemColors.Control
        Me.propGrid.CommandsBackColor = System.Drawing.Color.White
        Me.propGrid.CommandsVisibleIfAvailable = True
        Me.propGrid.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.propGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propGrid.LargeButtons = False
        Me.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propGrid.Location = New System.Drawing.Point(0, 0)
        Me.propGrid.Name = "propGrid"
        Me.propGrid.Size = New System.Drawing.Size(330, 416)
        Me.propGrid.TabIndex = 38
        Me.propGrid.Text = "PropertyGrid"
        Me.propGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(330, 416)
        Me.ControlBox = False
        Me.Controls.Add(Me.propGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ListeObj"
        Me.Text = "Changement dynamique des Propriétés"
        Me.ResumeLayout(False)

    End Sub
End Class
