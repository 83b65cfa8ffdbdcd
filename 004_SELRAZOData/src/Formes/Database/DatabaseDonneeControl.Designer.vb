Namespace Formes.Database
Partial Class DatabaseDonneeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VS As System.Windows.Forms.VScrollBar
    Friend WithEvents HS As System.Windows.Forms.HScrollBar
    Public WithEvents Pold As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents T1 As System.Windows.Forms.Timer
    Friend WithEvents TEdit As System.Windows.Forms.TextBox
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseDonneeControl))
        Me.VS = New System.Windows.Forms.VScrollBar
        Me.HS = New System.Windows.Forms.HScrollBar
        Me.Pold = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.T1 = New System.Windows.Forms.Timer(Me.components)
        Me.TEdit = New System.Windows.Forms.TextBox
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'VS
        '
        Me.VS.LargeChange = 1
        Me.VS.Location = New System.Drawing.Point(552, 0)
        Me.VS.Maximum = 1
        Me.VS.Minimum = 1
        Me.VS.Name = "VS"
        Me.VS.Size = New System.Drawing.Size(16, 488)
        Me.VS.TabIndex = 0
        Me.VS.Value = 1
        '
        'HS
        '
        Me.HS.LargeChange = 1
        Me.HS.Location = New System.Drawing.Point(0, 488)
        Me.HS.Maximum = 1
        Me.HS.Minimum = 1
        Me.HS.Name = "HS"
        Me.HS.Size = New System.Drawing.Size(544, 16)
        Me.HS.TabIndex = 4
        Me.HS.Value = 1
        '
        'Pold
        '
        Me.Pold.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Pold.Location = New System.Drawing.Point(8, 8)
        Me.Pold.Name = "Pold"
        Me.Pold.Size = New System.Drawing.Size(448, 400)
        Me.Pold.TabIndex = 5
        Me.Pold.TabStop = False
        Me.Pold.Visible = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label1.Location = New System.Drawing.Point(464, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'T1
        '
        Me.T1.Interval = 1
        '
        'TEdit
        '
        Me.TEdit.BackColor = System.Drawing.Color.White
        Me.TEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TEdit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TEdit.Location = New System.Drawing.Point(168, 408)
        Me.TEdit.Name = "TEdit"
        Me.TEdit.Size = New System.Drawing.Size(104, 20)
        Me.TEdit.TabIndex = 7
        Me.TEdit.Text = ""
        Me.TEdit.Multiline = True
        Me.TEdit.Visible = False
        '
        'IL16
        '
        Me.IL16.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        '
        'DatabaseDonneeControl
        '
        Me.AllowDrop = True
        Me.Controls.Add(Me.TEdit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Pold)
        Me.Controls.Add(Me.HS)
        Me.Controls.Add(Me.VS)
        Me.Name = "DatabaseDonneeControl"
        Me.Size = New System.Drawing.Size(568, 504)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
