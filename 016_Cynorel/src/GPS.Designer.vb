<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GPS
    Inherits Selrazo.Windows.Forms.MyForme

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

    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents CartesControl1 As Selrazo.Carte.Couches.Traces.GPSControl
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Pour la modifier, utilisez le Concepteur Windows Form.  Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GPS))
        Me.FD = New System.Windows.Forms.FolderBrowserDialog()
        Me.CartesControl1 = New Selrazo.Carte.Couches.Traces.GPSControl()
        Me.SuspendLayout()
        '
        'CartesControl1
        '
        Me.CartesControl1.Location = New System.Drawing.Point(0, 0)
        Me.CartesControl1.Name = "CartesControl1"
        Me.CartesControl1.Size = New System.Drawing.Size(680, 557)
        Me.CartesControl1.TabIndex = 0
        Me.CartesControl1.AllowDrop = True
        '
        'GPS
        '
        Me.CausesValidation = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(680, 557)
        Me.Controls.Add(Me.CartesControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "GPS"
        Me.Text = "GPS"
        Me.ResumeLayout(False)

    End Sub
End Class
