<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELFeuille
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

    Friend WithEvents HDR As System.Windows.Forms.CheckBox
    Friend WithEvents ListVar As SELRAZO.Windows.Forms.ListView
    Friend WithEvents Liste As SELRAZO.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NomFeuille As System.Windows.Forms.Label
    Friend WithEvents IL1 As System.Windows.Forms.ImageList

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELFeuille))
        Me.HDR = New System.Windows.Forms.CheckBox()
        Me.ListVar = New SELRAZO.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Liste = New SELRAZO.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NomFeuille = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'HDR
        '
        resources.ApplyResources(Me.HDR, "HDR")
        Me.HDR.Checked = True
        Me.HDR.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HDR.Name = "HDR"
        '
        'ListVar
        '
        resources.ApplyResources(Me.ListVar, "ListVar")
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Name = "ListVar"
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        Me.IL1.Images.SetKeyName(0, "")
        Me.IL1.Images.SetKeyName(1, "")
        Me.IL1.Images.SetKeyName(2, "")
        '
        'Liste
        '
        resources.ApplyResources(Me.Liste, "Liste")
        Me.Liste.BackColor = System.Drawing.Color.White
        Me.Liste.Name = "Liste"
        Me.Liste.SmallImageList = Me.IL1
        Me.Liste.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'NomFeuille
        '
        resources.ApplyResources(Me.NomFeuille, "NomFeuille")
        Me.NomFeuille.Name = "NomFeuille"
        '
        'EXCELFeuille
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.NomFeuille)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.HDR)
        Me.Controls.Add(Me.ListVar)
        Me.Controls.Add(Me.Liste)
        Me.Name = "EXCELFeuille"
        Me.ResumeLayout(False)

    End Sub

End Class
