<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PgmEdit
    Inherits Selrazo.Config.AsyncDialog.AsyncBaseDialog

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

    Friend WithEvents RT As Selrazo.Editeur.EditeurControl_old

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ClasseEDITEUR1 As Selrazo.Editeur.ClasseEDITEUR = New Selrazo.Editeur.ClasseEDITEUR
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PgmEdit))
        Me.RT = New Selrazo.Editeur.EditeurControl_old
        Me.SuspendLayout()
        '
        'RT
        '
        Me.RT.AllowDrop = True
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(0, 0)
        Me.RT.Name = "RT"
        Me.RT.Size = New System.Drawing.Size(692, 545)
        Me.RT.TabIndex = 0
        '
        'PgmEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 545)
        Me.Controls.Add(Me.RT)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PgmEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "PgmEdit"
        Me.ResumeLayout(False)

    End Sub

End Class
