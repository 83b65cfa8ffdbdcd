Partial Public Class MyChoixVariable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents LSuppr As Selrazo.Windows.Forms.ListView
    Friend WithEvents LabRequise As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents DelSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyChoixVariable))
        Me.LSuppr = New Selrazo.Windows.Forms.ListView
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.LabRequise = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.AddSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DelSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LSuppr
        '
        Me.LSuppr.BackColor = System.Drawing.Color.White
        Me.LSuppr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LSuppr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSuppr.Location = New System.Drawing.Point(0, 18)
        Me.LSuppr.MultiSelect = True
        Me.LSuppr.Name = "LSuppr"
        Me.LSuppr.Size = New System.Drawing.Size(227, 270)
        Me.LSuppr.SmallImageList = Me.IL1
        Me.LSuppr.TabIndex = 180
        Me.LSuppr.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        Me.IL1.Images.SetKeyName(0, "")
        Me.IL1.Images.SetKeyName(1, "")
        Me.IL1.Images.SetKeyName(2, "")
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListVar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListVar.Location = New System.Drawing.Point(0, 18)
        Me.ListVar.MultiSelect = True
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(220, 270)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 178
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'LabRequise
        '
        Me.LabRequise.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabRequise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabRequise.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabRequise.Location = New System.Drawing.Point(0, 0)
        Me.LabRequise.Name = "LabRequise"
        Me.LabRequise.Size = New System.Drawing.Size(220, 18)
        Me.LabRequise.TabIndex = 181
        Me.LabRequise.Text = "Variables disponibles"
        Me.LabRequise.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(227, 18)
        Me.Label1.TabIndex = 182
        Me.Label1.Text = "Variables sélectionnées"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'AddSuppr
        '
        Me.AddSuppr.Back = Nothing
        Me.AddSuppr.Bord = Nothing
        Me.AddSuppr.IconFile = ""
        Me.AddSuppr.ImageString = ""
        Me.AddSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AddSuppr.IsBack = False
        Me.AddSuppr.IsBord = False
        Me.AddSuppr.IsTexte = False
        Me.AddSuppr.Location = New System.Drawing.Point(6, 18)
        Me.AddSuppr.Name = "AddSuppr"
        Me.AddSuppr.Size = New System.Drawing.Size(48, 24)
        Me.AddSuppr.TabIndex = 183
        Me.AddSuppr.Text = ">"
        Me.AddSuppr.Texte = Nothing
        '
        'DelSuppr
        '
        Me.DelSuppr.Back = Nothing
        Me.DelSuppr.Bord = Nothing
        Me.DelSuppr.IconFile = ""
        Me.DelSuppr.ImageString = ""
        Me.DelSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DelSuppr.IsBack = False
        Me.DelSuppr.IsBord = False
        Me.DelSuppr.IsTexte = False
        Me.DelSuppr.Location = New System.Drawing.Point(6, 58)
        Me.DelSuppr.Name = "DelSuppr"
        Me.DelSuppr.Size = New System.Drawing.Size(48, 24)
        Me.DelSuppr.TabIndex = 184
        Me.DelSuppr.Text = "<"
        Me.DelSuppr.Texte = Nothing
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListVar)
        Me.Panel1.Controls.Add(Me.LabRequise)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(220, 288)
        Me.Panel1.TabIndex = 185
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AddSuppr)
        Me.Panel2.Controls.Add(Me.DelSuppr)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(220, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(62, 288)
        Me.Panel2.TabIndex = 186
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.LSuppr)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(282, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(227, 288)
        Me.Panel3.TabIndex = 187
        '
        'MyChoixVariable
        '
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MyChoixVariable"
        Me.Size = New System.Drawing.Size(509, 288)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
