<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProprietesLog
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents propGrid As System.Windows.Forms.PropertyGrid

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.propGrid = New System.Windows.Forms.PropertyGrid
        Me.SuspendLayout()
        '
        'propGrid
        '
        Me.propGrid.BackColor = System.Drawing.SystemColors.Control
        Me.propGrid.CommandsBackColor = System.Drawing.Color.White
        Me.propGrid.CommandsVisibleIfAvailable = True
        Me.propGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.propGrid.LargeButtons = False
        Me.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propGrid.Location = New System.Drawing.Point(0, 0)
        Me.propGrid.Name = "propGrid"
        Me.propGrid.Size = New System.Drawing.Size(354, 424)
        Me.propGrid.TabIndex = 39
        Me.propGrid.Text = "PropertyGrid"
        Me.propGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'ProprietesLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(354, 424)
        Me.Controls.Add(Me.propGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "LObjLog"
        Me.Text = "Paramètres du journal"
        Me.ResumeLayout(False)

    End Sub
End Class
