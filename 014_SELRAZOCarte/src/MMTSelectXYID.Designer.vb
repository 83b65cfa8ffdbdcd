<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTSelectXYID
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Public WithEvents TX As Selrazo.Windows.Forms.TextBox
    Public WithEvents TY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddLong As Selrazo.Windows.Forms.Button
    Friend WithEvents AddLat As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Public WithEvents ID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsProjection As System.Windows.Forms.CheckBox
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTSelectXYID))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TX = New Selrazo.Windows.Forms.TextBox()
        Me.TY = New Selrazo.Windows.Forms.TextBox()
        Me.AddLong = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddLat = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ID = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CoordSource = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProjectionSource = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IsProjection = New System.Windows.Forms.CheckBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1.SuspendLayout()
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
        Me.Label2.Text = "Sélectionner les variables X / Y"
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
        'TX
        '
        Me.TX.BackColor = System.Drawing.Color.White
        Me.TX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TX.Lines = New String(-1) {}
        Me.TX.Location = New System.Drawing.Point(376, 40)
        Me.TX.Name = "TX"
        Me.TX.Size = New System.Drawing.Size(120, 24)
        Me.TX.TabIndex = 179
        '
        'TY
        '
        Me.TY.BackColor = System.Drawing.Color.White
        Me.TY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TY.Lines = New String(-1) {}
        Me.TY.Location = New System.Drawing.Point(376, 72)
        Me.TY.Name = "TY"
        Me.TY.Size = New System.Drawing.Size(120, 24)
        Me.TY.TabIndex = 180
        '
        'AddLong
        '
        Me.AddLong.Location = New System.Drawing.Point(248, 40)
        Me.AddLong.Name = "AddLong"
        Me.AddLong.Size = New System.Drawing.Size(120, 24)
        Me.AddLong.TabIndex = 181
        Me.AddLong.Text = "X >"
        '
        'AddLat
        '
        Me.AddLat.Location = New System.Drawing.Point(248, 72)
        Me.AddLat.Name = "AddLat"
        Me.AddLat.Size = New System.Drawing.Size(120, 24)
        Me.AddLat.TabIndex = 182
        Me.AddLat.Text = "Y >"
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
        Me.Button1.Location = New System.Drawing.Point(248, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 40)
        Me.Button1.TabIndex = 186
        Me.Button1.Text = "Identifiant (facultatif) >"
        '
        'ID
        '
        Me.ID.BackColor = System.Drawing.Color.White
        Me.ID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ID.Lines = New String(-1) {}
        Me.ID.Location = New System.Drawing.Point(376, 128)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(120, 24)
        Me.ID.TabIndex = 185
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CoordSource)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ProjectionSource)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.IsProjection)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Location = New System.Drawing.Point(256, 176)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 144)
        Me.GroupBox1.TabIndex = 187
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Projection"
        '
        'CoordSource
        '
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordSource.Location = New System.Drawing.Point(16, 112)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.Size = New System.Drawing.Size(216, 24)
        Me.CoordSource.TabIndex = 192
        Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 191
        Me.Label3.Text = "Type de coordonnées :"
        '
        'ProjectionSource
        '
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectionSource.Location = New System.Drawing.Point(16, 64)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.Size = New System.Drawing.Size(216, 24)
        Me.ProjectionSource.TabIndex = 190
        Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 189
        Me.Label1.Text = "Nom de la projection :"
        '
        'IsProjection
        '
        Me.IsProjection.Location = New System.Drawing.Point(16, 24)
        Me.IsProjection.Name = "IsProjection"
        Me.IsProjection.Size = New System.Drawing.Size(128, 16)
        Me.IsProjection.TabIndex = 188
        Me.IsProjection.Text = "Données projettées"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(144, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 40)
        Me.Button2.TabIndex = 187
        Me.Button2.Text = "Choix de la projection"
        '
        'MMTSelectXYID
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ID)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddLat)
        Me.Controls.Add(Me.AddLong)
        Me.Controls.Add(Me.TY)
        Me.Controls.Add(Me.TX)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSelectXYID"
        Me.Size = New System.Drawing.Size(512, 376)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
