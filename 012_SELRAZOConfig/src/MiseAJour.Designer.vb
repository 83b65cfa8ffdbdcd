<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiseAJour
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Chem As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Ecoule As System.Windows.Forms.Label
    Friend WithEvents Poids As System.Windows.Forms.Label
    Friend WithEvents Restant As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Chem = New System.Windows.Forms.Label()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.Ecoule = New System.Windows.Forms.Label()
        Me.Restant = New System.Windows.Forms.Label()
        Me.Poids = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Pct = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Chem
        '
        Me.Chem.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Chem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chem.Location = New System.Drawing.Point(12, 63)
        Me.Chem.Name = "Chem"
        Me.Chem.Size = New System.Drawing.Size(544, 16)
        Me.Chem.TabIndex = 1
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(11, 114)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(544, 35)
        Me.PBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar.TabIndex = 2
        '
        'Ecoule
        '
        Me.Ecoule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Ecoule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ecoule.Location = New System.Drawing.Point(12, 79)
        Me.Ecoule.Name = "Ecoule"
        Me.Ecoule.Size = New System.Drawing.Size(544, 16)
        Me.Ecoule.TabIndex = 3
        '
        'Restant
        '
        Me.Restant.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Restant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Restant.Location = New System.Drawing.Point(12, 95)
        Me.Restant.Name = "Restant"
        Me.Restant.Size = New System.Drawing.Size(447, 16)
        Me.Restant.TabIndex = 4
        '
        'Poids
        '
        Me.Poids.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Poids.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Poids.Location = New System.Drawing.Point(12, 152)
        Me.Poids.Name = "Poids"
        Me.Poids.Size = New System.Drawing.Size(360, 16)
        Me.Poids.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(434, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(121, 32)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Interrompre"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Pct
        '
        Me.Pct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Pct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pct.Location = New System.Drawing.Point(481, 95)
        Me.Pct.Name = "Pct"
        Me.Pct.Size = New System.Drawing.Size(74, 16)
        Me.Pct.TabIndex = 7
        Me.Pct.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(567, 50)
        Me.Panel1.TabIndex = 8
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(164, 155)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(208, 32)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Télécharger la mise à jour"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'MiseAJour
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(567, 197)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Pct)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Poids)
        Me.Controls.Add(Me.Restant)
        Me.Controls.Add(Me.Ecoule)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.Chem)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MiseAJour"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mise à jour automatique"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Pct As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button

End Class
