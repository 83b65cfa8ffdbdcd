Namespace Formes.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyOrganControl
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

    Friend WithEvents PDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PPrev As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PSetup As System.Windows.Forms.PageSetupDialog

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyOrganControl))
        Me.PDoc = New System.Drawing.Printing.PrintDocument
        Me.PPrev = New System.Windows.Forms.PrintPreviewDialog
        Me.PSetup = New System.Windows.Forms.PageSetupDialog
        '
        'PPrev
        '
        Me.PPrev.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PPrev.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PPrev.ClientSize = New System.Drawing.Size(400, 300)
        Me.PPrev.Document = Me.PDoc
        Me.PPrev.Enabled = True
        Me.PPrev.Icon = CType(resources.GetObject("PPrev.Icon"), System.Drawing.Icon)
        Me.PPrev.Location = New System.Drawing.Point(154, 203)
        Me.PPrev.MinimumSize = New System.Drawing.Size(375, 250)
        Me.PPrev.Name = "PPrev"
        Me.PPrev.TransparencyKey = System.Drawing.Color.Empty
        Me.PPrev.Visible = False
        '
        'PSetup
        '
        Me.PSetup.Document = Me.PDoc
        '
        'MyOrganControl
        '
        Me.AllowDrop = True
        Me.BackColor = System.Drawing.Color.White
        Me.Name = "MyOrganControl"
        Me.Size = New System.Drawing.Size(424, 448)

    End Sub

End Class
End Namespace
