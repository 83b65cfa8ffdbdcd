Imports Selrazo.Windows.Forms

Namespace Formes.Divers
Partial Class MyProgressGeocodage
    Inherits MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PKO As System.Windows.Forms.PictureBox
    Friend WithEvents POK As System.Windows.Forms.PictureBox
    Friend WithEvents PCT_TRAITE As System.Windows.Forms.Label
    Friend WithEvents PBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCT As System.Windows.Forms.Label
    Friend WithEvents NbKO As System.Windows.Forms.Label
    Friend WithEvents NbOK As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PKO = New System.Windows.Forms.PictureBox
        Me.POK = New System.Windows.Forms.PictureBox
        Me.PCT_TRAITE = New System.Windows.Forms.Label
        Me.PBox = New System.Windows.Forms.PictureBox
        Me.PCT = New System.Windows.Forms.Label
        Me.NbKO = New System.Windows.Forms.Label
        Me.NbOK = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.PKO)
        Me.GroupBox1.Controls.Add(Me.POK)
        Me.GroupBox1.Controls.Add(Me.PCT_TRAITE)
        Me.GroupBox1.Controls.Add(Me.PBox)
        Me.GroupBox1.Controls.Add(Me.PCT)
        Me.GroupBox1.Controls.Add(Me.NbKO)
        Me.GroupBox1.Controls.Add(Me.NbOK)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 168)
        Me.GroupBox1.TabIndex = 126
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Statistiques et infos"
        '
        'PKO
        '
        Me.PKO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PKO.Location = New System.Drawing.Point(8, 88)
        Me.PKO.Name = "PKO"
        Me.PKO.Size = New System.Drawing.Size(488, 16)
        Me.PKO.TabIndex = 105
        Me.PKO.TabStop = False
        '
        'POK
        '
        Me.POK.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.POK.Location = New System.Drawing.Point(8, 40)
        Me.POK.Name = "POK"
        Me.POK.Size = New System.Drawing.Size(488, 16)
        Me.POK.TabIndex = 104
        Me.POK.TabStop = False
        '
        'PCT_TRAITE
        '
        Me.PCT_TRAITE.BackColor = System.Drawing.Color.Transparent
        Me.PCT_TRAITE.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PCT_TRAITE.Location = New System.Drawing.Point(8, 112)
        Me.PCT_TRAITE.Name = "PCT_TRAITE"
        Me.PCT_TRAITE.Size = New System.Drawing.Size(120, 16)
        Me.PCT_TRAITE.TabIndex = 103
        Me.PCT_TRAITE.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PBox
        '
        Me.PBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PBox.Location = New System.Drawing.Point(8, 136)
        Me.PBox.Name = "PBox"
        Me.PBox.Size = New System.Drawing.Size(488, 24)
        Me.PBox.TabIndex = 102
        Me.PBox.TabStop = False
        '
        'PCT
        '
        Me.PCT.BackColor = System.Drawing.Color.Transparent
        Me.PCT.Location = New System.Drawing.Point(336, 112)
        Me.PCT.Name = "PCT"
        Me.PCT.Size = New System.Drawing.Size(160, 16)
        Me.PCT.TabIndex = 99
        Me.PCT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NbKO
        '
        Me.NbKO.BackColor = System.Drawing.Color.Transparent
        Me.NbKO.Location = New System.Drawing.Point(160, 64)
        Me.NbKO.Name = "NbKO"
        Me.NbKO.Size = New System.Drawing.Size(160, 16)
        Me.NbKO.TabIndex = 98
        Me.NbKO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NbOK
        '
        Me.NbOK.BackColor = System.Drawing.Color.Transparent
        Me.NbOK.Location = New System.Drawing.Point(160, 16)
        Me.NbOK.Name = "NbOK"
        Me.NbOK.Size = New System.Drawing.Size(160, 16)
        Me.NbOK.TabIndex = 97
        Me.NbOK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(184, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 16)
        Me.Label6.TabIndex = 96
        Me.Label6.Text = "Pourcentage de succès"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 95
        Me.Label5.Text = "Nombre de points rejets"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "Nombre de points géocodés"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MyProgressGeocodage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(522, 184)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MyProgressGeocodage"
        Me.Text = "Progression"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
