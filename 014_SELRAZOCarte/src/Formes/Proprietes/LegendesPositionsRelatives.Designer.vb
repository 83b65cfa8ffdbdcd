Namespace Formes.Proprietes
Partial Class LegendesPositionsRelatives
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LegendesPositionsRelatives))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Aide = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FontDialog
        Me.P = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(752, 568)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 27
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(640, 568)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 26
        Me.Button3.Text = "Appliquer"
        '
        'Aide
        '
        Me.Aide.BackColor = System.Drawing.Color.Transparent
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Aide.Location = New System.Drawing.Point(0, 568)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(360, 32)
        Me.Aide.TabIndex = 33
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Aide.UseMnemonic = False
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Transparent
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(832, 560)
        Me.P.TabIndex = 35
        Me.P.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(392, 568)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.TabIndex = 36
        Me.Button1.Text = "Réinitialiser les position"
        '
        'LegendesPositionsRelatives
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(826, 600)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "LegendesPositionsRelatives"
        Me.Text = "Définition des positions des items"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
End Class
End Namespace
