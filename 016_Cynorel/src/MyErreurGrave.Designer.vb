<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyErreurGrave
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

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents LMSG As System.Windows.Forms.Label
    Friend WithEvents IsEnvoie As System.Windows.Forms.CheckBox
    Friend WithEvents Titre As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LMSG = New System.Windows.Forms.Label()
        Me.IsEnvoie = New System.Windows.Forms.CheckBox()
        Me.Titre = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(472, 408)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(128, 32)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Fermer"
        '
        'LMSG
        '
        Me.LMSG.BackColor = System.Drawing.Color.Transparent
        Me.LMSG.Location = New System.Drawing.Point(0, 104)
        Me.LMSG.Name = "LMSG"
        Me.LMSG.Size = New System.Drawing.Size(618, 304)
        Me.LMSG.TabIndex = 62
        Me.LMSG.Text = "Nom d'utilisateur"
        '
        'IsEnvoie
        '
        Me.IsEnvoie.BackColor = System.Drawing.Color.Transparent
        Me.IsEnvoie.Checked = True
        Me.IsEnvoie.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsEnvoie.Location = New System.Drawing.Point(8, 416)
        Me.IsEnvoie.Name = "IsEnvoie"
        Me.IsEnvoie.Size = New System.Drawing.Size(224, 24)
        Me.IsEnvoie.TabIndex = 72
        Me.IsEnvoie.Text = "Envoyer cette erreur à Cynorel.fr afin d'améliorer la qualité du logiciel"
        '
        'Titre
        '
        Me.Titre.BackColor = System.Drawing.Color.Transparent
        Me.Titre.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titre.ForeColor = System.Drawing.Color.OrangeRed
        Me.Titre.Location = New System.Drawing.Point(0, 48)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(618, 48)
        Me.Titre.TabIndex = 73
        Me.Titre.Text = "Nom d'utilisateur"
        '
        'MyErreurGrave
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 456)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Titre)
        Me.PanelControls.Controls.Add(Me.IsEnvoie)
        Me.PanelControls.Controls.Add(Me.LMSG)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.SteelBlue
        Me.Name = "MyErreurGrave"
        Me.ShowInTaskbar = True
        Me.Text = "Une erreur mal gérée s'est produite, le logiciel va se fermer"
        Me.ResumeLayout(False)

    End Sub

End Class
