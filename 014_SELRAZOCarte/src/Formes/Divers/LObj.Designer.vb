Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LObj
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LObj))
        Me.propGrid = New System.Windows.Forms.PropertyGrid()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'propGrid
        '
        Me.propGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.propGrid.BackColor = System.Drawing.SystemColors.Control
        Me.propGrid.CommandsBackColor = System.Drawing.Color.White
        Me.propGrid.CommandsVisibleIfAvailable = True
        Me.propGrid.LargeButtons = False
        Me.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propGrid.Location = New System.Drawing.Point(0, 17)
        Me.propGrid.Name = "propGrid"
        Me.propGrid.Size = New System.Drawing.Size(272, 405)
        Me.propGrid.TabIndex = 38
        Me.propGrid.Text = "PropertyGrid"
        Me.propGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'Liste
        '
        Me.Liste.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Liste.Location = New System.Drawing.Point(0, 0)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(272, 21)
        Me.Liste.TabIndex = 39
        '
        'ListeObj
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 398)
        Me.ControlBox = False
        Me.Controls.Add(Me.Liste)
        Me.Controls.Add(Me.propGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LObj"
        Me.ShowInTaskbar = False
        Me.Text = "Changement dynamique des Propriétés"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents propGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
End Class
End Namespace
