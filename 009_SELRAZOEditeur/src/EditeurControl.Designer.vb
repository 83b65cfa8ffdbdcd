Imports Selrazo.Config
Partial Class EditeurControl
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Num As System.Windows.Forms.PictureBox
    Friend WithEvents RT As Selrazo.Windows.Forms.MyRichT
    Friend WithEvents PSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PPrev As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TTip As System.Windows.Forms.ToolTip
    Friend WithEvents IL As System.Windows.Forms.ImageList
    Friend WithEvents VS As System.Windows.Forms.VScrollBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents T1 As System.Windows.Forms.Timer


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditeurControl))
        Me.Num = New System.Windows.Forms.PictureBox()
        Me.RT = New Selrazo.Windows.Forms.MyRichT()
        Me.PSetup = New System.Windows.Forms.PageSetupDialog()
        Me.PDoc = New System.Drawing.Printing.PrintDocument()
        Me.PPrev = New System.Windows.Forms.PrintPreviewDialog()
        Me.TTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.VS = New System.Windows.Forms.VScrollBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.T1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Num, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Num
        '
        Me.Num.Dock = System.Windows.Forms.DockStyle.Left
        Me.Num.Location = New System.Drawing.Point(0, 0)
        Me.Num.Name = "Num"
        Me.Num.Size = New System.Drawing.Size(40, 512)
        Me.Num.TabIndex = 0
        Me.Num.TabStop = False
        '
        'RT
        '
        Me.RT.AllowDrop = True
        Me.RT.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(40, 0)
        Me.RT.Name = "RT"
        Me.RT.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
        Me.RT.Size = New System.Drawing.Size(576, 512)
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
        Me.PPrev.Name = "PPrev"
        Me.PPrev.Visible = False
        '
        'TTip
        '
        Me.TTip.Active = False
        '
        'IL
        '
        Me.IL.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL.ImageSize = New System.Drawing.Size(48, 16)
        Me.IL.TransparentColor = System.Drawing.Color.Transparent
        '
        'VS
        '
        Me.VS.Dock = System.Windows.Forms.DockStyle.Right
        Me.VS.LargeChange = 1
        Me.VS.Location = New System.Drawing.Point(600, 0)
        Me.VS.Maximum = 1
        Me.VS.Minimum = 1
        Me.VS.Name = "VS"
        Me.VS.Size = New System.Drawing.Size(16, 512)
        Me.VS.TabIndex = 2
        Me.VS.Value = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label1.Location = New System.Drawing.Point(512, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'T1
        '
        Me.T1.Interval = 1
        '
        'EditeurControl
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.VS)
        Me.Controls.Add(Me.RT)
        Me.Controls.Add(Me.Num)
        Me.Name = "EditeurControl"
        Me.Size = New System.Drawing.Size(616, 512)
        CType(Me.Num, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
