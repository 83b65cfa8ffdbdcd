Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetOrderLegende
    Inherits Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetOrderLegende))
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(426, 320)
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 8)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(408, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 171
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(320, 288)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(216, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 173
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Up"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(8, 288)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 174
        Me.Button2.Text = "Monter"
        Me.Button2.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Down"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(112, 288)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 175
        Me.Button3.Text = "Descendre"
        Me.Button3.Texte = Nothing
        '
        'SetOrderLegende
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 320)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "SetOrderLegende"
        Me.Text = "SetOrder"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
End Class
End Namespace
