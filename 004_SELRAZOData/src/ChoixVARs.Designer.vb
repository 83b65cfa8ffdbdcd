Partial Class ChoixVars
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Public WithEvents TableDrop1 As TableDrop
    Public WithEvents LVar As Selrazo.Windows.Forms.ListView

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixVars))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TableDrop1 = New TableDrop()
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ID = New Selrazo.Windows.Forms.TextBox
        Me.LVar = New Selrazo.Windows.Forms.ListView
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(680, 496)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(592, 496)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        '
        'TableDrop1
        '
        Me.TableDrop1.Location = New System.Drawing.Point(8, 8)
        Me.TableDrop1.Name = "TableDrop1"
        Me.TableDrop1.Size = New System.Drawing.Size(472, 520)
        Me.TableDrop1.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(552, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Variables à analyser"

        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(552, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Identifiant"
        '
        'ID
        '
        Me.ID.AllowDrop = True
        Me.ID.BackColor = System.Drawing.Color.White
        Me.ID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ID.Lines = New String(-1) {}
        Me.ID.Location = New System.Drawing.Point(552, 32)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(208, 20)
        Me.ID.TabIndex = 11
        '
        'LVar
        '
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.Location = New System.Drawing.Point(552, 80)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(208, 400)
        Me.LVar.SmallImageList = Me.IL1
        Me.LVar.TabIndex = 10
        Me.LVar.View = System.Windows.Forms.View.Details
        '
        'IL1
        '
        Me.IL1.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(504, 32)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = ">"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(504, 152)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 24)
        Me.Button4.TabIndex = 17
        Me.Button4.Text = ">"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(504, 184)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 24)
        Me.Button5.TabIndex = 18
        Me.Button5.Text = "<"
        '
        'ChoixVars
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(770, 528)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.TableDrop1)
        Me.PanelControls.Controls.Add(Me.ID)
        Me.PanelControls.Controls.Add(Me.LVar)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "ChoixVars"
        Me.Text = "Choix des variables"
        Me.ResumeLayout(False)

    End Sub
End Class
