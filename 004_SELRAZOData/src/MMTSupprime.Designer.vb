<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTSupprime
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents LSuppr As Selrazo.Windows.Forms.ListView
    Friend WithEvents LabRequise As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents DelSuppr As Selrazo.Windows.Forms.Button
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTSupprime))
        Me.LSuppr = New Selrazo.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.LabRequise = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DelSuppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'LSuppr
        '
        Me.LSuppr.BackColor = System.Drawing.Color.White
        Me.LSuppr.Location = New System.Drawing.Point(288, 80)
        Me.LSuppr.MultiSelect = True
        Me.LSuppr.Name = "LSuppr"
        Me.LSuppr.Size = New System.Drawing.Size(168, 256)
        Me.LSuppr.SmallImageList = Me.IL1
        Me.LSuppr.TabIndex = 180
        Me.LSuppr.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(32, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 24)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "Supprimer des variables"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 80)
        Me.ListVar.MultiSelect = True
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 256)
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = 178
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'LabRequise
        '
        Me.LabRequise.Font = New System.Drawing.Font("Comic Sans MS", 8.25!)
        Me.LabRequise.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabRequise.Location = New System.Drawing.Point(8, 40)
        Me.LabRequise.Name = "LabRequise"
        Me.LabRequise.Size = New System.Drawing.Size(216, 40)
        Me.LabRequise.TabIndex = 181
        Me.LabRequise.Text = "Liste des variables disponibles dans la table"
        Me.LabRequise.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(280, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 40)
        Me.Label1.TabIndex = 182
        Me.Label1.Text = "Liste des variables supprimées"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'AddSuppr
        '
        Me.AddSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.AddSuppr.Location = New System.Drawing.Point(232, 120)
        Me.AddSuppr.Name = "AddSuppr"
        Me.AddSuppr.Size = New System.Drawing.Size(48, 24)
        Me.AddSuppr.TabIndex = 183
        Me.AddSuppr.Text = ">"
        '
        'DelSuppr
        '
        Me.DelSuppr.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DelSuppr.Location = New System.Drawing.Point(232, 160)
        Me.DelSuppr.Name = "DelSuppr"
        Me.DelSuppr.Size = New System.Drawing.Size(48, 24)
        Me.DelSuppr.TabIndex = 184
        Me.DelSuppr.Text = "<"
        '
        'MMTSupprime
        '
        Me.Controls.Add(Me.DelSuppr)
        Me.Controls.Add(Me.AddSuppr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabRequise)
        Me.Controls.Add(Me.LSuppr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "MMTSupprime"
        Me.Size = New System.Drawing.Size(464, 344)
        Me.ResumeLayout(False)

    End Sub

End Class
