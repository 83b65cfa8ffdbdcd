Partial Class GraphControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents imgToolBox As System.Windows.Forms.ImageList
    Friend WithEvents imgtbMain As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents PDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PPrev As System.Windows.Forms.PrintPreviewDialog
    Public WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    Friend WithEvents PInvisible_old As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GraphControl))
        Me.imgToolBox = New System.Windows.Forms.ImageList(Me.components)
        Me.imgtbMain = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.PDoc = New System.Drawing.Printing.PrintDocument()
        Me.PPrev = New System.Windows.Forms.PrintPreviewDialog()
        Me.PSetup = New System.Windows.Forms.PageSetupDialog()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.P = New System.Windows.Forms.PictureBox()
        Me.PInvisible_old = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'imgToolBox
        '
        Me.imgToolBox.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgToolBox.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgToolBox.ImageStream = CType(resources.GetObject("imgToolBox.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolBox.TransparentColor = System.Drawing.Color.Maroon
        '
        'imgtbMain
        '
        Me.imgtbMain.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgtbMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgtbMain.ImageStream = CType(resources.GetObject("imgtbMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgtbMain.TransparentColor = System.Drawing.Color.Silver
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Silver
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Maroon
        '
        'PPrev
        '
        Me.PPrev.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PPrev.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PPrev.ClientSize = New System.Drawing.Size(400, 300)
        Me.PPrev.Document = Me.PDoc
        Me.PPrev.Enabled = True
        Me.PPrev.Icon = CType(resources.GetObject("PPrev.Icon"), System.Drawing.Icon)
        Me.PPrev.Location = New System.Drawing.Point(66, 81)
        Me.PPrev.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PPrev.Name = "PPrev"
        Me.PPrev.TransparencyKey = System.Drawing.Color.Empty
        Me.PPrev.Visible = False
        '
        'PSetup
        '
        Me.PSetup.Document = Me.PDoc
        '
        'IL16
        '
        Me.IL16.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        '
        'P
        '
        Me.P.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P.Location = New System.Drawing.Point(192, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(472, 488)
        Me.P.TabIndex = 12
        Me.P.TabStop = False
        '
        'PInvisible_old
        '
        Me.PInvisible_old.Location = New System.Drawing.Point(368, 160)
        Me.PInvisible_old.Name = "PInvisible_old"
        Me.PInvisible_old.Size = New System.Drawing.Size(184, 120)
        Me.PInvisible_old.TabIndex = 13
        Me.PInvisible_old.TabStop = False
        Me.PInvisible_old.Visible = False
        '
        'GraphControl
        '
        Me.Controls.Add(Me.PInvisible_old)
        Me.Controls.Add(Me.P)
        Me.Name = "GraphControl"
        Me.Size = New System.Drawing.Size(664, 488)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
