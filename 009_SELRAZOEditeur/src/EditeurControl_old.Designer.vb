Partial Class EditeurControl_old
    Inherits System.Windows.Forms.UserControl

#Region " Code généré par le Concepteur de composants "

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de composants
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants
    'Elle peut être modifiée à l'aide du Concepteur de composants.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditeurControl_old))
        Me.Num = New System.Windows.Forms.PictureBox
        Me.RT = New Selrazo.Windows.Forms.MyRichT
        Me.PSetup = New System.Windows.Forms.PageSetupDialog
        Me.PDoc = New System.Drawing.Printing.PrintDocument
        Me.PPrev = New System.Windows.Forms.PrintPreviewDialog
        Me.TTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Num
        '
        Me.Num.Dock = System.Windows.Forms.DockStyle.Left
        Me.Num.Location = New System.Drawing.Point(0, 0)
        Me.Num.Name = "Num"
        Me.Num.Size = New System.Drawing.Size(32, 512)
        Me.Num.TabIndex = 0
        Me.Num.TabStop = False
        '
        'RT
        '
        Me.RT.AllowDrop = True
        Me.RT.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(32, 0)
        Me.RT.Name = "RT"
        Me.RT.Size = New System.Drawing.Size(584, 512)
        Me.RT.TabIndex = 1
        Me.RT.TabStop = False
        Me.RT.Text = ""
        Me.RT.WordWrap = False
        '
        'PSetup
        '
        Me.PSetup.Document = Me.PDoc
        '
        'PPrev
        '
        Me.PPrev.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PPrev.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PPrev.ClientSize = New System.Drawing.Size(400, 300)
        Me.PPrev.Document = Me.PDoc
        Me.PPrev.Enabled = True
        Me.PPrev.Icon = CType(resources.GetObject("PPrev.Icon"), System.Drawing.Icon)
        Me.PPrev.Location = New System.Drawing.Point(132, 174)
        Me.PPrev.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PPrev.Name = "PPrev"
        Me.PPrev.TransparencyKey = System.Drawing.Color.Empty
        Me.PPrev.Visible = False
        '
        'TTip
        '
        Me.TTip.Active = False
        '
        'IL
        '
        Me.IL.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL.ImageStream = CType(resources.GetObject("IL.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL.TransparentColor = System.Drawing.Color.Transparent
        '
        'EditeurControl
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.RT)
        Me.Controls.Add(Me.Num)
        Me.Name = "EditeurControl"
        Me.Size = New System.Drawing.Size(616, 512)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents Num As System.Windows.Forms.PictureBox
    Friend WithEvents RT As Selrazo.Windows.Forms.MyRichT
    Friend WithEvents PSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PPrev As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TTip As System.Windows.Forms.ToolTip
    Friend WithEvents IL As System.Windows.Forms.ImageList

End Class
