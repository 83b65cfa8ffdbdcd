<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTSelectLongLat
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Public WithEvents TLONG As Selrazo.Windows.Forms.TextBox
    Public WithEvents TLAT As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddLong As Selrazo.Windows.Forms.Button
    Friend WithEvents AddLat As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Public WithEvents ID As Selrazo.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTSelectLongLat))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TLONG = New Selrazo.Windows.Forms.TextBox()
        Me.TLAT = New Selrazo.Windows.Forms.TextBox()
        Me.AddLong = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddLat = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ID = New Selrazo.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(512, 32)
        Me.Label2.TabIndex = 172
        Me.Label2.Text = "Sélectionner les variables Longitude / Latitude"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(16, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 280)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 169
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TLONG
        '
        Me.TLONG.BackColor = System.Drawing.Color.White
        Me.TLONG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TLONG.Lines = New String(-1) {}
        Me.TLONG.Location = New System.Drawing.Point(376, 200)
        Me.TLONG.Name = "TLONG"
        Me.TLONG.Size = New System.Drawing.Size(120, 24)
        Me.TLONG.TabIndex = 179
        '
        'TLAT
        '
        Me.TLAT.BackColor = System.Drawing.Color.White
        Me.TLAT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TLAT.Lines = New String(-1) {}
        Me.TLAT.Location = New System.Drawing.Point(376, 232)
        Me.TLAT.Name = "TLAT"
        Me.TLAT.Size = New System.Drawing.Size(120, 24)
        Me.TLAT.TabIndex = 180
        '
        'AddLong
        '
        Me.AddLong.Location = New System.Drawing.Point(248, 200)
        Me.AddLong.Name = "AddLong"
        Me.AddLong.Size = New System.Drawing.Size(120, 24)
        Me.AddLong.TabIndex = 181
        Me.AddLong.Text = "Longitude >"
        '
        'AddLat
        '
        Me.AddLat.Location = New System.Drawing.Point(248, 232)
        Me.AddLat.Name = "AddLat"
        Me.AddLat.Size = New System.Drawing.Size(120, 24)
        Me.AddLat.TabIndex = 182
        Me.AddLat.Text = "Latitude >"
        '
        'Info
        '
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 336)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(512, 40)
        Me.Info.TabIndex = 184
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Identifiants"
        Me.Button1.Location = New System.Drawing.Point(248, 264)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 48)
        Me.Button1.TabIndex = 186
        Me.Button1.Text = "Identifiant pour les chemins (facultatif) >"
        '
        'ID
        '
        Me.ID.BackColor = System.Drawing.Color.White
        Me.ID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ID.Lines = New String(-1) {}
        Me.ID.Location = New System.Drawing.Point(376, 288)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(120, 24)
        Me.ID.TabIndex = 185
        '
        'MMTSelectLongLat
        '
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddLat)
        Me.Controls.Add(Me.AddLong)
        Me.Controls.Add(Me.TLAT)
        Me.Controls.Add(Me.TLONG)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSelectLongLat"
        Me.Size = New System.Drawing.Size(512, 376)
        Me.ResumeLayout(False)

    End Sub

End Class
