<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELSauve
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

    Friend WithEvents IsHeader As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Base As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELSauve))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.IsHeader = New System.Windows.Forms.CheckBox()
        Me.Base = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(225, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 24)
        Me.Label2.TabIndex = 173
        Me.Label2.Text = "Sélectionnez un fichier"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(16, 38)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(208, 16)
        Me.Label6.TabIndex = 170
        Me.Label6.Text = "Classeur Excel"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsHeader
        '
        Me.IsHeader.AutoSize = True
        Me.IsHeader.Checked = True
        Me.IsHeader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.IsHeader.Location = New System.Drawing.Point(19, 84)
        Me.IsHeader.Name = "IsHeader"
        Me.IsHeader.Size = New System.Drawing.Size(179, 17)
        Me.IsHeader.TabIndex = 174
        Me.IsHeader.Text = "Conserver les noms de colonnes"
        Me.IsHeader.UseVisualStyleBackColor = True
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = New System.Drawing.Point(17, 59)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(527, 24)
        Me.Base.TabIndex = 172
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Excel"
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(560, 52)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 31)
        Me.Button4.TabIndex = 171
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'EXCELSauve
        '
        Me.Controls.Add(Me.IsHeader)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Base)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label6)
        Me.Name = "EXCELSauve"
        Me.Size = New System.Drawing.Size(670, 109)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
