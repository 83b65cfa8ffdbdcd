Namespace Formes.Variables
Partial Class ChoixXYID
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IsProjection As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AddLong As Selrazo.Windows.Forms.Button
    Public WithEvents TY As Selrazo.Windows.Forms.TextBox
    Public WithEvents TX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents AddLat As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixXYID))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CoordSource = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProjectionSource = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.IsProjection = New System.Windows.Forms.CheckBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.AddLong = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TY = New Selrazo.Windows.Forms.TextBox
        Me.TX = New Selrazo.Windows.Forms.TextBox
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddLat = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.CoordSource)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ProjectionSource)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.IsProjection)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Location = New System.Drawing.Point(248, 96)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 144)
        Me.GroupBox1.TabIndex = 195
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Projection"
        '
        'CoordSource
        '
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoordSource.Location = New System.Drawing.Point(16, 112)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.Size = New System.Drawing.Size(216, 24)
        Me.CoordSource.TabIndex = 192
        Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 191
        Me.Label3.Text = "Type de coordonnées :"
        '
        'ProjectionSource
        '
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectionSource.Location = New System.Drawing.Point(16, 64)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.Size = New System.Drawing.Size(216, 24)
        Me.ProjectionSource.TabIndex = 190
        Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 189
        Me.Label1.Text = "Nom de la projection :"
        '
        'IsProjection
        '
        Me.IsProjection.Location = New System.Drawing.Point(16, 24)
        Me.IsProjection.Name = "IsProjection"
        Me.IsProjection.Size = New System.Drawing.Size(128, 16)
        Me.IsProjection.TabIndex = 188
        Me.IsProjection.Text = "Données projettées"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(144, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 40)
        Me.Button2.TabIndex = 187
        Me.Button2.Text = "Choix de la projection"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(496, 32)
        Me.Label2.TabIndex = 189
        Me.Label2.Text = "Sélectionner les variables X / Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AddLong
        '
        Me.AddLong.Location = New System.Drawing.Point(240, 32)
        Me.AddLong.Name = "AddLong"
        Me.AddLong.Size = New System.Drawing.Size(120, 24)
        Me.AddLong.TabIndex = 192
        Me.AddLong.Text = "X >"
        '
        'TY
        '
        Me.TY.BackColor = System.Drawing.Color.White
        Me.TY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TY.Lines = New String(-1) {}
        Me.TY.Location = New System.Drawing.Point(368, 64)
        Me.TY.Name = "TY"
        Me.TY.Size = New System.Drawing.Size(120, 24)
        Me.TY.TabIndex = 191
        '
        'TX
        '
        Me.TX.BackColor = System.Drawing.Color.White
        Me.TX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TX.Lines = New String(-1) {}
        Me.TX.Location = New System.Drawing.Point(368, 32)
        Me.TX.Name = "TX"
        Me.TX.Size = New System.Drawing.Size(120, 24)
        Me.TX.TabIndex = 190
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 32)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 240)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 188
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(392, 248)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 197
        Me.Button3.Text = "Fermer"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(280, 248)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 24)
        Me.Button4.TabIndex = 196
        Me.Button4.Text = "Appliquer"
        '
        'AddLat
        '
        Me.AddLat.Location = New System.Drawing.Point(240, 64)
        Me.AddLat.Name = "AddLat"
        Me.AddLat.Size = New System.Drawing.Size(120, 24)
        Me.AddLat.TabIndex = 198
        Me.AddLat.Text = "Y >"
        '
        'ChoixXYID
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(496, 280)
        Me.PanelControls.Controls.Add(Me.AddLat)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.AddLong)
        Me.PanelControls.Controls.Add(Me.TY)
        Me.PanelControls.Controls.Add(Me.TX)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ChoixXYID"
        Me.Text = "ChoixXYID"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
