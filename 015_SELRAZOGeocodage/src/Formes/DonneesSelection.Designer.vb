Imports Selrazo.Data
Imports System.ComponentModel
Namespace Formes
Partial Public Class Donnees
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents DC As Selrazo.Data.DonneeControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DC = New Selrazo.Data.DonneeControl
        Me.SuspendLayout()
        '
        'DC
        '
        Me.DC.AllowDrop = True
        Me.DC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DC.Location = New System.Drawing.Point(0, 0)
        Me.DC.Name = "DC"
        Me.DC.Size = New System.Drawing.Size(626, 200)
        Me.DC.TabIndex = 1
        '
        'Donnees
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(626, 200)
        Me.PanelControls.Controls.Add(Me.DC)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "Donnees"
        Me.Text = "Donnees des zones sélectionnées"
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
