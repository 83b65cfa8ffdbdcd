Partial Class ProprietesDonnees
    Inherits Windows.Forms.MyToolBoxStyle

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents propGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents Fermer As Windows.Forms.Button
    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProprietesDonnees))
        Me.propGrid = New System.Windows.Forms.PropertyGrid()
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'propGrid
        '
        Me.propGrid.BackColor = System.Drawing.SystemColors.Control
        Me.propGrid.CommandsBackColor = System.Drawing.Color.White
        Me.propGrid.CommandsForeColor = System.Drawing.Color.Black
        Me.propGrid.CommandsVisibleIfAvailable = True
        Me.propGrid.LargeButtons = False
        Me.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propGrid.Location = New System.Drawing.Point(0, 0)
        Me.propGrid.Name = "propGrid"
        Me.propGrid.Size = New System.Drawing.Size(354, 424)
        Me.propGrid.TabIndex = 38
        Me.propGrid.Text = "PropertyGrid"
        Me.propGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(120, 432)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 40
        Me.Fermer.Text = "Fermer"
        '
        'ProprietesDonnees
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(354, 462)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.propGrid)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "ProprietesDonnees"
        Me.Text = "Couleurs et police de la grille"
        Me.ResumeLayout(False)

    End Sub

End Class
