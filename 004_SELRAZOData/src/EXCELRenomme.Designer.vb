<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELRenomme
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As SELRAZO.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Friend WithEvents LabRequise As System.Windows.Forms.Label
    Friend WithEvents LOld As SELRAZO.Windows.Forms.ListView
    Public WithEvents TOld As SELRAZO.Windows.Forms.TextBox
    Public WithEvents TNew As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents AddModif As SELRAZO.Windows.Forms.Button
    Friend WithEvents Suppr As SELRAZO.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELRenomme))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New SELRAZO.Windows.Forms.ListView()
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabRequise = New System.Windows.Forms.Label()
        Me.LOld = New SELRAZO.Windows.Forms.ListView()
        Me.TOld = New SELRAZO.Windows.Forms.TextBox()
        Me.TNew = New SELRAZO.Windows.Forms.TextBox()
        Me.AddModif = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Suppr = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        'LabRequise
        '
        resources.ApplyResources(Me.LabRequise, "LabRequise")
        Me.LabRequise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabRequise.Name = "LabRequise"
        '
        'LOld
        '
        resources.ApplyResources(Me.LOld, "LOld")
        Me.LOld.BackColor = System.Drawing.Color.White
        Me.LOld.Name = "LOld"
        Me.LOld.SmallImageList = Me.IL1
        Me.LOld.View = System.Windows.Forms.View.Details
        '
        'TOld
        '
        resources.ApplyResources(Me.TOld, "TOld")
        Me.TOld.BackColor = System.Drawing.Color.White
        Me.TOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TOld.Lines = New String(-1) {}
        Me.TOld.Name = "TOld"
        '
        'TNew
        '
        resources.ApplyResources(Me.TNew, "TNew")
        Me.TNew.BackColor = System.Drawing.Color.White
        Me.TNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TNew.Lines = New String(-1) {}
        Me.TNew.Name = "TNew"
        '
        'AddModif
        '
        resources.ApplyResources(Me.AddModif, "AddModif")
        Me.AddModif.Back = Nothing
        Me.AddModif.Bord = Nothing
        Me.AddModif.ImageString = "ValiderVert"
        Me.AddModif.IsBack = False
        Me.AddModif.IsBord = False
        Me.AddModif.IsTexte = False
        Me.AddModif.Name = "AddModif"
        Me.AddModif.Texte = Nothing
        '
        'Suppr
        '
        resources.ApplyResources(Me.Suppr, "Suppr")
        Me.Suppr.Back = Nothing
        Me.Suppr.Bord = Nothing
        Me.Suppr.ImageString = "Supprimer"
        Me.Suppr.IsBack = False
        Me.Suppr.IsBord = False
        Me.Suppr.IsTexte = False
        Me.Suppr.Name = "Suppr"
        Me.Suppr.Texte = Nothing
        '
        'Info
        '
        resources.ApplyResources(Me.Info, "Info")
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Name = "Info"
        '
        'EXCELRenomme
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Suppr)
        Me.Controls.Add(Me.AddModif)
        Me.Controls.Add(Me.TNew)
        Me.Controls.Add(Me.TOld)
        Me.Controls.Add(Me.LOld)
        Me.Controls.Add(Me.LabRequise)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Name = "EXCELRenomme"
        Me.ResumeLayout(False)

    End Sub


End Class
