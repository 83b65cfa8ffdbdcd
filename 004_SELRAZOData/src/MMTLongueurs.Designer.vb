Partial Public Class MMTLongueurs
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents AddModif As Selrazo.Windows.Forms.Button
    Public WithEvents TNew As Selrazo.Windows.Forms.TextBox
    Public WithEvents TOld As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTLongueurs))
        Me.Info = New System.Windows.Forms.Label()
        Me.AddModif = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TNew = New Selrazo.Windows.Forms.TextBox()
        Me.TOld = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Info
        '
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!)
        Me.Info.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Info.Location = New System.Drawing.Point(8, 344)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(296, 40)
        Me.Info.TabIndex = 189
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AddModif
        '
        Me.AddModif.Image = CType(resources.GetObject("AddModif.Image"), System.Drawing.Image)
        Me.AddModif.ImageString = "ValiderVert"
        Me.AddModif.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AddModif.Location = New System.Drawing.Point(168, 312)
        Me.AddModif.Name = "AddModif"
        Me.AddModif.Size = New System.Drawing.Size(120, 24)
        Me.AddModif.TabIndex = 188
        Me.AddModif.Text = "Ajouter / Modifier"
        '
        'TNew
        '
        Me.TNew.BackColor = System.Drawing.Color.White
        Me.TNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TNew.Lines = New String(-1) {}
        Me.TNew.Location = New System.Drawing.Point(168, 280)
        Me.TNew.Name = "TNew"
        Me.TNew.Size = New System.Drawing.Size(128, 24)
        Me.TNew.TabIndex = 187
        '
        'TOld
        '
        Me.TOld.BackColor = System.Drawing.Color.White
        Me.TOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TOld.Lines = New String(-1) {}
        Me.TOld.Location = New System.Drawing.Point(16, 280)
        Me.TOld.Name = "TOld"
        Me.TOld.Size = New System.Drawing.Size(120, 24)
        Me.TOld.TabIndex = 186
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(296, 24)
        Me.Label2.TabIndex = 185
        Me.Label2.Text = "Redéfinir les longueurs (facultatif)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(296, 232)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 184
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MMTLongueurs
        '
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.AddModif)
        Me.Controls.Add(Me.TNew)
        Me.Controls.Add(Me.TOld)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTLongueurs"
        Me.Size = New System.Drawing.Size(312, 392)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
