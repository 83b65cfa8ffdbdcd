Namespace Formes.Proprietes
    Partial Class GraphEditeur
        Inherits Selrazo.Windows.Forms.MyForme

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GraphEditeur))
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.GR = New GraphControl
            Me.PG = New System.Windows.Forms.PropertyGrid
            Me.PanelProperties = New Selrazo.Windows.Forms.MyDockFormPanelNew
            Me.PanelOutils = New Selrazo.Windows.Forms.MyDockFormPanelNew
            Me.TabControl3 = New System.Windows.Forms.TabControl
            Me.TabPage24 = New System.Windows.Forms.TabPage
            Me.TabPage25 = New System.Windows.Forms.TabPage
            Me.GraphToolControl = New GraphToolControl
            Me.GraphCalqueControl = New GraphCalqueControl
            Me.SuspendLayout()
            Me.TabControl3.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Panel1.Location = New System.Drawing.Point(0, 400)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(600, 50)
            Me.Panel1.TabIndex = 1
            Me.Panel1.Controls.Add(Me.Button1)
            Me.Panel1.Controls.Add(Me.Button2)
            '
            'Button2
            '
            Me.Button2.ImageString = "Valider"
            Me.Button2.Location = New System.Drawing.Point(100, 10)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(96, 24)
            Me.Button2.TabIndex = 8
            Me.Button2.Text = "Fermer"
            '
            'Button1
            '
            Me.Button1.ImageString = "ValiderVert"
            Me.Button1.Location = New System.Drawing.Point(200, 10)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(96, 24)
            Me.Button1.TabIndex = 7
            Me.Button1.Text = "Appliquer"
            '
            'GR
            '
            Me.GR.AllowDrop = True
            Me.GR.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GR.Location = New System.Drawing.Point(200, 0)
            Me.GR.Name = "GR"
            Me.GR.Size = New System.Drawing.Size(720, 392)
            Me.GR.TabIndex = 1
            '
            'PanelOutils
            '
            Me.PanelOutils.DimensionMax = 200
            Me.PanelOutils.Dock = System.Windows.Forms.DockStyle.Left
            Me.PanelOutils.Epingle = True
            Me.PanelOutils.Flottant = True
            Me.PanelOutils.ImageString = "Librairies"
            Me.PanelOutils.Location = New System.Drawing.Point(0, 0)
            Me.PanelOutils.Name = "PanelOutils"
            Me.PanelOutils.Size = New System.Drawing.Size(200, 638)
            Me.PanelOutils.TabIndex = 10
            Me.PanelOutils.Text = "Outils"
            '
            'PanelProperties
            '
            Me.PanelProperties.DimensionMax = 200
            Me.PanelProperties.Dock = System.Windows.Forms.DockStyle.Left
            Me.PanelProperties.Epingle = True
            Me.PanelProperties.Flottant = True
            Me.PanelProperties.ImageString = "Histogramme"
            Me.PanelProperties.Location = New System.Drawing.Point(0, 0)
            Me.PanelProperties.Name = "PanelProperties"
            Me.PanelProperties.Size = New System.Drawing.Size(200, 638)
            Me.PanelProperties.TabIndex = 10
            Me.PanelProperties.Text = "Propriétés graphiques"
            '
            'PG
            '
            Me.PG.BackColor = System.Drawing.SystemColors.Control
            Me.PG.CommandsBackColor = System.Drawing.Color.White
            Me.PG.CommandsVisibleIfAvailable = True
            Me.PG.Cursor = System.Windows.Forms.Cursors.HSplit
            Me.PG.Dock = System.Windows.Forms.DockStyle.Fill
            Me.PG.LargeButtons = False
            Me.PG.LineColor = System.Drawing.SystemColors.ScrollBar
            Me.PG.Location = New System.Drawing.Point(0, 0)
            Me.PG.Name = "PG"
            Me.PG.Size = New System.Drawing.Size(330, 416)
            Me.PG.TabIndex = 38
            Me.PG.Text = "Propriétés"
            Me.PG.ViewBackColor = System.Drawing.SystemColors.Window
            Me.PG.ViewForeColor = System.Drawing.SystemColors.WindowText
            '
            'TabControl3
            '
            Me.TabControl3.Controls.Add(Me.TabPage24)
            Me.TabControl3.Controls.Add(Me.TabPage25)
            Me.TabControl3.Location = New System.Drawing.Point(0, 20)
            Me.TabControl3.Multiline = True
            Me.TabControl3.Name = "TabControl3"
            Me.TabControl3.SelectedIndex = 0
            Me.TabControl3.Size = New System.Drawing.Size(196, 616)
            Me.TabControl3.TabIndex = 13
            '
            'TabPage24
            '
            Me.TabPage24.AutoScroll = True
            Me.TabPage24.Controls.Add(Me.GraphToolControl)
            Me.TabPage24.Location = New System.Drawing.Point(4, 22)
            Me.TabPage24.Name = "TabPage24"
            Me.TabPage24.Size = New System.Drawing.Size(188, 590)
            Me.TabPage24.TabIndex = 0
            Me.TabPage24.Text = "Graphique"
            '
            'GraphToolControl
            '
            Me.GraphToolControl.AutoScroll = True
            Me.GraphToolControl.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GraphToolControl.Location = New System.Drawing.Point(0, 20)
            Me.GraphToolControl.Name = "GraphToolControl"
            Me.GraphToolControl.Size = New System.Drawing.Size(196, 300)
            Me.GraphToolControl.TabIndex = 8
            Me.GraphToolControl.IsXPFile = True
            Me.GraphToolControl.IsXPCree = True
            Me.GraphToolControl.IsXPObj = True
            Me.GraphToolControl.IsXPGraph = False
            Me.GraphToolControl.IsCollection = False
            '
            'TabPage25
            '
            Me.TabPage25.AutoScroll = True
            Me.TabPage25.Controls.Add(Me.GraphCalqueControl)
            Me.TabPage25.Location = New System.Drawing.Point(4, 22)
            Me.TabPage25.Name = "TabPage25"
            Me.TabPage25.Size = New System.Drawing.Size(188, 590)
            Me.TabPage25.TabIndex = 0
            Me.TabPage25.Text = "Calques"
            '
            'GraphCalqueControl
            '
            Me.GraphCalqueControl.AutoScroll = True
            Me.GraphCalqueControl.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GraphCalqueControl.Location = New System.Drawing.Point(0, 20)
            Me.GraphCalqueControl.Name = "GraphCalqueControl"
            Me.GraphCalqueControl.Size = New System.Drawing.Size(196, 300)
            Me.GraphCalqueControl.TabIndex = 8
            '
            'Graphique
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(800, 600)
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.Controls.Add(Me.GR)
            Me.Controls.Add(Me.Panel1)
            Me.Controls.Add(Me.PanelOutils)
            Me.Controls.Add(Me.PanelProperties)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "Graphique"
            Me.Text = "Graphique"
            Me.ResumeLayout(False)
            Me.TabControl3.ResumeLayout(False)

        End Sub
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Public WithEvents GR As GraphControl
        Friend WithEvents PanelProperties As Selrazo.Windows.Forms.MyDockFormPanelNew
        Friend WithEvents PanelOutils As Selrazo.Windows.Forms.MyDockFormPanelNew
        Friend WithEvents PG As System.Windows.Forms.PropertyGrid
        Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
        Friend WithEvents TabPage24 As System.Windows.Forms.TabPage
        Friend WithEvents TabPage25 As System.Windows.Forms.TabPage
        Friend WithEvents GraphToolControl As GraphToolControl
        Friend WithEvents GraphCalqueControl As GraphCalqueControl
    End Class
End Namespace
