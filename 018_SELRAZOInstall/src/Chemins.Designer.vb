<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Chemins
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Chemins))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Ecoule = New System.Windows.Forms.Label()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.Chem = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BarreTitre = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.DataPath = New System.Windows.Forms.Label()
        Me.PGMPath = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Pct = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.IsLaunch = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.BarreTitre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(347, 279)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(121, 32)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "Interrompre"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Ecoule
        '
        Me.Ecoule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Ecoule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ecoule.Location = New System.Drawing.Point(5, 219)
        Me.Ecoule.Name = "Ecoule"
        Me.Ecoule.Size = New System.Drawing.Size(714, 16)
        Me.Ecoule.TabIndex = 9
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(8, 238)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(713, 35)
        Me.PBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar.TabIndex = 8
        '
        'Chem
        '
        Me.Chem.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Chem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chem.Location = New System.Drawing.Point(7, 194)
        Me.Chem.Name = "Chem"
        Me.Chem.Size = New System.Drawing.Size(613, 16)
        Me.Chem.TabIndex = 7
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(474, 279)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(121, 32)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "Installer"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BarreTitre)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(726, 78)
        Me.Panel1.TabIndex = 13
        '
        'BarreTitre
        '
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BarreTitre.Location = New System.Drawing.Point(0, 0)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(726, 78)
        Me.BarreTitre.TabIndex = 0
        Me.BarreTitre.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Controls.Add(Me.DataPath)
        Me.Panel2.Controls.Add(Me.PGMPath)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 78)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(726, 113)
        Me.Panel2.TabIndex = 14
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(606, 62)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(113, 32)
        Me.Button4.TabIndex = 14
        Me.Button4.Text = "Modifier ..."
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(606, 13)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(113, 32)
        Me.Button3.TabIndex = 13
        Me.Button3.Text = "Modifier ..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'DataPath
        '
        Me.DataPath.AutoSize = True
        Me.DataPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataPath.Location = New System.Drawing.Point(12, 81)
        Me.DataPath.Name = "DataPath"
        Me.DataPath.Size = New System.Drawing.Size(71, 13)
        Me.DataPath.TabIndex = 3
        Me.DataPath.Text = "D:\Cynorel"
        '
        'PGMPath
        '
        Me.PGMPath.AutoSize = True
        Me.PGMPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PGMPath.Location = New System.Drawing.Point(12, 31)
        Me.PGMPath.Name = "PGMPath"
        Me.PGMPath.Size = New System.Drawing.Size(149, 13)
        Me.PGMPath.TabIndex = 2
        Me.PGMPath.Text = "C:\Program files\Cynorel"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(146, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Dossier des données Cynorel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Dossier d'installation"
        '
        'Pct
        '
        Me.Pct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Pct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pct.Location = New System.Drawing.Point(626, 194)
        Me.Pct.Name = "Pct"
        Me.Pct.Size = New System.Drawing.Size(95, 16)
        Me.Pct.TabIndex = 15
        Me.Pct.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(601, 279)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(121, 32)
        Me.Button5.TabIndex = 16
        Me.Button5.Text = "Quitter"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'IsLaunch
        '
        Me.IsLaunch.AutoSize = True
        Me.IsLaunch.Checked = True
        Me.IsLaunch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsLaunch.Enabled = False
        Me.IsLaunch.Location = New System.Drawing.Point(8, 288)
        Me.IsLaunch.Name = "IsLaunch"
        Me.IsLaunch.Size = New System.Drawing.Size(99, 17)
        Me.IsLaunch.TabIndex = 17
        Me.IsLaunch.Text = "Lancer Cynorel"
        Me.IsLaunch.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(113, 279)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(228, 32)
        Me.Button6.TabIndex = 18
        Me.Button6.Text = "Demande de licence"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Chemins
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(726, 316)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.IsLaunch)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Pct)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Ecoule)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.Chem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Chemins"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Installation de Cynorel"
        Me.Panel1.ResumeLayout(False)
        CType(Me.BarreTitre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Ecoule As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Chem As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents DataPath As System.Windows.Forms.Label
    Friend WithEvents PGMPath As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Pct As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents IsLaunch As System.Windows.Forms.CheckBox
    Friend WithEvents BarreTitre As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As System.Windows.Forms.Button

End Class
