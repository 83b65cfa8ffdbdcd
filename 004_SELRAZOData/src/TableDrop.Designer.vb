Partial Class TableDrop
    Inherits System.Windows.Forms.UserControl

    'TableDrop remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Public WithEvents NomTab As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents NomLib As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Explo1 As Selrazo.Data.Formes.ExploTableDrop
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IL1 As System.Windows.Forms.ImageList

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TableDrop))
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.NomTab = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.NomLib = New Selrazo.Windows.Forms.TextBox
        Me.Explo1 = New Selrazo.Data.Formes.ExploTableDrop
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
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
        Me.IL1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.IL1, "IL1")
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'NomTab
        '
        resources.ApplyResources(Me.NomTab, "NomTab")
        Me.NomTab.AllowDrop = True
        Me.NomTab.BackColor = System.Drawing.Color.White
        Me.NomTab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomTab.Lines = New String(-1) {}
        Me.NomTab.Name = "NomTab"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'NomLib
        '
        resources.ApplyResources(Me.NomLib, "NomLib")
        Me.NomLib.BackColor = System.Drawing.Color.White
        Me.NomLib.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomLib.Lines = New String(-1) {}
        Me.NomLib.Name = "NomLib"
        '
        'Explo1
        '
        resources.ApplyResources(Me.Explo1, "Explo1")
        Me.Explo1.AllowDrop = True
        Me.Explo1.Databases = Nothing
        Me.Explo1.Name = "Explo1"
        Me.Explo1.TypeExplo = Selrazo.Data.Formes.ExploTableDrop.ExploType.Librairies
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TableDrop
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Explo1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NomLib)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NomTab)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "TableDrop"
        Me.ResumeLayout(False)

    End Sub
End Class
