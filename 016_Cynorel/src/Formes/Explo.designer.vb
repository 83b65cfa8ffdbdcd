Namespace Formes
Partial Class Explo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Explo))
        Me.ListView1 = New Selrazo.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New Selrazo.Windows.Forms.MySplitterHorizontal()
        Me.TreeView1 = New Selrazo.Windows.Forms.MyTreeViewDoubleBuffer()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.Location = New System.Drawing.Point(0, 264)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(280, 304)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 9
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter1
        '
        Me.Splitter1.ColorItem = System.Drawing.Color.Black
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 256)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Orientation = Selrazo.Windows.Forms.MySplitterHorizontal.Oriente.Haut
        Me.Splitter1.Size = New System.Drawing.Size(280, 8)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.IsLockDoubleClickExpand = True
        Me.TreeView1.SelectedNode = Nothing
        Me.TreeView1.Size = New System.Drawing.Size(280, 256)
        Me.TreeView1.TabIndex = 7
        '
        'IL16
        '
        Me.IL16.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        '
        'Explo
        '
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeView1)
        Me.Name = "Explo"
        Me.Size = New System.Drawing.Size(280, 568)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As Selrazo.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Splitter1 As Selrazo.Windows.Forms.MySplitterHorizontal
    Friend WithEvents TreeView1 As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer
    Friend WithEvents IL16 As System.Windows.Forms.ImageList

End Class
End Namespace
