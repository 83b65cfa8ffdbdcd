Namespace MyControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MySchemaCouleurControl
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

    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.P = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SchCoul
        '
        Me.SchCoul.Dock = System.Windows.Forms.DockStyle.Top
        Me.SchCoul.Location = New System.Drawing.Point(0, 0)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ItemHeight = 24
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 75
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.P)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 158)
        Me.Panel1.TabIndex = 76
        '
        'P
        '
        Me.P.Dock = System.Windows.Forms.DockStyle.Top
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(168, 96)
        Me.P.TabIndex = 1
        Me.P.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 179)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(168, 24)
        Me.Panel2.TabIndex = 76
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(0, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(168, 24)
        Me.Button1.TabIndex = 73
        Me.Button1.Text = "Créer ..."
        '
        'MySchemaCouleurControl
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.SchCoul)
        Me.Name = "MySchemaCouleurControl"
        Me.Size = New System.Drawing.Size(168, 203)
        Me.Panel1.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
