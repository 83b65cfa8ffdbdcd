<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistREQ
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabSQL1 As Selrazo.Data.TabSQL
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistREQ))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabSQL1 = New Selrazo.Data.TabSQL()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        resources.ApplyResources(Me.PanelControls, "PanelControls")
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.CheckBox2)
        Me.PanelControls.Controls.Add(Me.Panel1)
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.TabSQL1)
        Me.Panel1.Name = "Panel1"
        '
        'TabSQL1
        '
        resources.ApplyResources(Me.TabSQL1, "TabSQL1")
        Me.TabSQL1.BackColor = System.Drawing.Color.Transparent
        Me.TabSQL1.Name = "TabSQL1"
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Name = "Button3"
        Me.Button3.Texte = Nothing
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.ImageString = "Lecture"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Name = "Button2"
        Me.Button2.Texte = Nothing
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.ImageString = "Mat"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Name = "Button1"
        Me.Button1.Texte = Nothing
        '
        'AssistREQ
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "AssistREQ"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
