Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlageZoomCouche
    Inherits Windows.Forms.MyToolBoxStyle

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ZoomSup As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ZoomInf As Windows.Forms.MyNumericUpDown
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PlageZoomCouche))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ZoomSup = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.ZoomInf = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.ZoomSup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ZoomInf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ZoomSup)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ZoomInf)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(216, 112)
        Me.GroupBox1.TabIndex = 284
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Plage de dessin des couches en fonction de la valeur du zoom"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 281
        Me.Label3.Text = "Limite supérieure"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZoomSup
        '
        Me.ZoomSup.Location = New System.Drawing.Point(112, 64)
        Me.ZoomSup.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.ZoomSup.Name = "ZoomSup"
        Me.ZoomSup.Size = New System.Drawing.Size(88, 20)
        Me.ZoomSup.TabIndex = 280
        Me.ZoomSup.Value = New Decimal(New Integer() {1000000, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 279
        Me.Label1.Text = "Limite inférieure"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZoomInf
        '
        Me.ZoomInf.Location = New System.Drawing.Point(112, 40)
        Me.ZoomInf.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.ZoomInf.Name = "ZoomInf"
        Me.ZoomInf.Size = New System.Drawing.Size(88, 20)
        Me.ZoomInf.TabIndex = 278
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(24, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 283
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(128, 128)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 282
        Me.Fermer.Text = "Fermer"
        '
        'PlageZoomCouche
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 158)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.Name = "PlageZoomCouche"
        Me.Text = "PlageZoomCouche"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ZoomSup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ZoomInf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
