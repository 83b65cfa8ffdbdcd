Namespace Formes.Transformations
Partial Class MyDouglasPeuker
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Fond As System.Windows.Forms.Label
    Friend WithEvents Tolerance As System.Windows.Forms.TextBox
    Friend WithEvents IsSuperpose As System.Windows.Forms.CheckBox
    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents IsFerme As System.Windows.Forms.CheckBox
    Friend WithEvents IsOuvre As System.Windows.Forms.CheckBox
    Friend WithEvents Unite As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyDouglasPeuker))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fond = New System.Windows.Forms.Label()
        Me.Tolerance = New System.Windows.Forms.TextBox()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Message = New System.Windows.Forms.Label()
        Me.IsSuperpose = New System.Windows.Forms.CheckBox()
        Me.IsOuvre = New System.Windows.Forms.CheckBox()
        Me.IsFerme = New System.Windows.Forms.CheckBox()
        Me.Unite = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Unite)
        Me.PanelControls.Controls.Add(Me.IsFerme)
        Me.PanelControls.Controls.Add(Me.IsOuvre)
        Me.PanelControls.Controls.Add(Me.IsSuperpose)
        Me.PanelControls.Controls.Add(Me.Message)
        Me.PanelControls.Controls.Add(Me.ProgressBar)
        Me.PanelControls.Controls.Add(Me.Tolerance)
        Me.PanelControls.Controls.Add(Me.Fond)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(372, 142)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(289, 161)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(201, 161)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(217, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 19)
        Me.Label3.TabIndex = 98
        Me.Label3.Text = "Tolérance"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "FondCarteAdd"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(3, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(109, 24)
        Me.Button3.TabIndex = 102
        Me.Button3.Text = "Fond de carte"
        Me.Button3.Texte = Nothing
        '
        'Fond
        '
        Me.Fond.AutoSize = True
        Me.Fond.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fond.Location = New System.Drawing.Point(3, 30)
        Me.Fond.Name = "Fond"
        Me.Fond.Size = New System.Drawing.Size(82, 14)
        Me.Fond.TabIndex = 103
        Me.Fond.Text = "Fond de carte"
        '
        'Tolerance
        '
        Me.Tolerance.Location = New System.Drawing.Point(220, 66)
        Me.Tolerance.Name = "Tolerance"
        Me.Tolerance.Size = New System.Drawing.Size(75, 20)
        Me.Tolerance.TabIndex = 104
        '
        'ProgressBar
        '
        Me.ProgressBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProgressBar.Location = New System.Drawing.Point(0, 136)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(369, 21)
        Me.ProgressBar.TabIndex = 105
        '
        'Message
        '
        Me.Message.AutoSize = True
        Me.Message.Location = New System.Drawing.Point(0, 121)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(39, 14)
        Me.Message.TabIndex = 106
        Me.Message.Text = "Label1"
        '
        'IsSuperpose
        '
        Me.IsSuperpose.AutoSize = True
        Me.IsSuperpose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsSuperpose.Location = New System.Drawing.Point(7, 50)
        Me.IsSuperpose.Name = "IsSuperpose"
        Me.IsSuperpose.Size = New System.Drawing.Size(195, 19)
        Me.IsSuperpose.TabIndex = 107
        Me.IsSuperpose.Text = "Ouvrir le résultat en superposition"
        Me.IsSuperpose.UseVisualStyleBackColor = True
        '
        'IsOuvre
        '
        Me.IsOuvre.AutoSize = True
        Me.IsOuvre.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsOuvre.Location = New System.Drawing.Point(7, 68)
        Me.IsOuvre.Name = "IsOuvre"
        Me.IsOuvre.Size = New System.Drawing.Size(195, 19)
        Me.IsOuvre.TabIndex = 108
        Me.IsOuvre.Text = "Ouvrir le résultat en fond de carte"
        Me.IsOuvre.UseVisualStyleBackColor = True
        '
        'IsFerme
        '
        Me.IsFerme.AutoSize = True
        Me.IsFerme.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsFerme.Location = New System.Drawing.Point(7, 86)
        Me.IsFerme.Name = "IsFerme"
        Me.IsFerme.Size = New System.Drawing.Size(207, 19)
        Me.IsFerme.TabIndex = 109
        Me.IsFerme.Text = "Fermer la fenêtre après le traitement"
        Me.IsFerme.UseVisualStyleBackColor = True
        '
        'Unite
        '
        Me.Unite.BackColor = System.Drawing.Color.Transparent
        Me.Unite.Location = New System.Drawing.Point(294, 50)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(78, 19)
        Me.Unite.TabIndex = 110
        Me.Unite.Text = "Tolérance"
        Me.Unite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyDouglasPeuker
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(372, 192)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyDouglasPeuker"
        Me.Text = "Réduction des polygônes"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
