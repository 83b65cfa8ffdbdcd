Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTChoixCOMMCP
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

    Friend WithEvents MmtSelectCOMMCP As Selrazo.Geocodage.MMTSelectCOMMCP
    Public WithEvents TOut As Selrazo.Data.EXCELTableMMT
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents LPays As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTChoixCOMMCP))
        Me.MmtSelectCOMMCP = New Selrazo.Geocodage.MMTSelectCOMMCP()
        Me.TOut = New Selrazo.Data.EXCELTableMMT()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LPays = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'MmtSelectCOMMCP
        '
        Me.MmtSelectCOMMCP.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtSelectCOMMCP.BackColor = System.Drawing.Color.Transparent
        Me.MmtSelectCOMMCP.Location = New System.Drawing.Point(0, 0)
        Me.MmtSelectCOMMCP.Name = "MmtSelectCOMMCP"
        Me.MmtSelectCOMMCP.Size = New System.Drawing.Size(504, 368)
        Me.MmtSelectCOMMCP.TabIndex = 2
        Me.MmtSelectCOMMCP.Variables = Nothing
        '
        'TOut
        '
        Me.TOut.BackColor = System.Drawing.Color.Transparent
        Me.TOut.Location = New System.Drawing.Point(0, 368)
        Me.TOut.Name = "TOut"
        Me.TOut.Size = New System.Drawing.Size(304, 96)
        Me.TOut.TabIndex = 194
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(400, 432)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 196
        Me.Button1.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(312, 432)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 195
        Me.Button3.Text = "Appliquer"
        '
        'LPays
        '
        Me.LPays.Location = New System.Drawing.Point(320, 392)
        Me.LPays.Name = "LPays"
        Me.LPays.Size = New System.Drawing.Size(120, 22)
        Me.LPays.TabIndex = 198
        Me.LPays.Text = "FRANCE"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(320, 376)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 197
        Me.Label7.Text = "Pays"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MMTChoixCOMMCP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 464)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.LPays)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.TOut)
        Me.PanelControls.Controls.Add(Me.MmtSelectCOMMCP)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MMTChoixCOMMCP"
        Me.Text = "Géocodage: Choix des variables commune et code postal"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
