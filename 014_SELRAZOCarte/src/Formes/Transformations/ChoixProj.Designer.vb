Namespace Formes.Transformations
    Partial Public Class ChoixProj

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Angle As System.Windows.Forms.ComboBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents ProjectionDestination As System.Windows.Forms.ComboBox
        Friend WithEvents Label9 As System.Windows.Forms.Label
        Friend WithEvents Unite As System.Windows.Forms.ComboBox
        Friend WithEvents CoordDestination As System.Windows.Forms.ComboBox
        Friend WithEvents Label13 As System.Windows.Forms.Label
        Friend WithEvents Pays As System.Windows.Forms.ComboBox
        Friend WithEvents Label16 As System.Windows.Forms.Label
        Friend WithEvents Transfo As System.Windows.Forms.ComboBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents ProjID As System.Windows.Forms.Label

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChoixProj))
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Angle = New System.Windows.Forms.ComboBox
            Me.Label2 = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.CoordDestination = New System.Windows.Forms.ComboBox
            Me.Label5 = New System.Windows.Forms.Label
            Me.ProjectionDestination = New System.Windows.Forms.ComboBox
            Me.Label9 = New System.Windows.Forms.Label
            Me.Unite = New System.Windows.Forms.ComboBox
            Me.Label13 = New System.Windows.Forms.Label
            Me.Pays = New System.Windows.Forms.ComboBox
            Me.Label16 = New System.Windows.Forms.Label
            Me.Transfo = New System.Windows.Forms.ComboBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.ProjID = New System.Windows.Forms.Label
            Me.PanelControls.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.ProjID)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Controls.Add(Me.Label16)
            Me.PanelControls.Controls.Add(Me.Transfo)
            Me.PanelControls.Controls.Add(Me.Label13)
            Me.PanelControls.Controls.Add(Me.Pays)
            Me.PanelControls.Controls.Add(Me.Label9)
            Me.PanelControls.Controls.Add(Me.Unite)
            Me.PanelControls.Controls.Add(Me.Label5)
            Me.PanelControls.Controls.Add(Me.ProjectionDestination)
            Me.PanelControls.Controls.Add(Me.Label4)
            Me.PanelControls.Controls.Add(Me.CoordDestination)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.Angle)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Size = New System.Drawing.Size(450, 174)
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
            Me.Button1.Location = New System.Drawing.Point(264, 192)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(80, 24)
            Me.Button1.TabIndex = 3
            Me.Button1.Text = "Appliquer"
            Me.Button1.Texte = Nothing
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
            Me.Button2.Location = New System.Drawing.Point(352, 192)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(80, 24)
            Me.Button2.TabIndex = 5
            Me.Button2.Text = "Fermer"
            Me.Button2.Texte = Nothing
            '
            'Angle
            '
            Me.Angle.Location = New System.Drawing.Point(8, 120)
            Me.Angle.Name = "Angle"
            Me.Angle.Size = New System.Drawing.Size(160, 22)
            Me.Angle.TabIndex = 6
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Transparent
            Me.Label2.Location = New System.Drawing.Point(8, 104)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(120, 16)
            Me.Label2.TabIndex = 8
            Me.Label2.Text = "Unité angulaire"
            '
            'Label4
            '
            Me.Label4.BackColor = System.Drawing.Color.Transparent
            Me.Label4.Location = New System.Drawing.Point(8, 56)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(224, 16)
            Me.Label4.TabIndex = 34
            Me.Label4.Text = "Type de coordonnées de destination"
            '
            'CoordDestination
            '
            Me.CoordDestination.Location = New System.Drawing.Point(8, 72)
            Me.CoordDestination.Name = "CoordDestination"
            Me.CoordDestination.Size = New System.Drawing.Size(264, 22)
            Me.CoordDestination.TabIndex = 33
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.Transparent
            Me.Label5.Location = New System.Drawing.Point(8, 8)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(200, 16)
            Me.Label5.TabIndex = 39
            Me.Label5.Text = "Projection de destination"
            '
            'ProjectionDestination
            '
            Me.ProjectionDestination.Location = New System.Drawing.Point(8, 24)
            Me.ProjectionDestination.Name = "ProjectionDestination"
            Me.ProjectionDestination.Size = New System.Drawing.Size(264, 22)
            Me.ProjectionDestination.TabIndex = 38
            '
            'Label9
            '
            Me.Label9.BackColor = System.Drawing.Color.Transparent
            Me.Label9.Location = New System.Drawing.Point(8, 144)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(120, 16)
            Me.Label9.TabIndex = 41
            Me.Label9.Text = "Unité de longueur"
            '
            'Unite
            '
            Me.Unite.Location = New System.Drawing.Point(8, 160)
            Me.Unite.Name = "Unite"
            Me.Unite.Size = New System.Drawing.Size(160, 22)
            Me.Unite.TabIndex = 40
            '
            'Label13
            '
            Me.Label13.BackColor = System.Drawing.Color.Transparent
            Me.Label13.Location = New System.Drawing.Point(304, 56)
            Me.Label13.Name = "Label13"
            Me.Label13.Size = New System.Drawing.Size(135, 16)
            Me.Label13.TabIndex = 46
            Me.Label13.Text = "Par pays"
            '
            'Pays
            '
            Me.Pays.Location = New System.Drawing.Point(304, 72)
            Me.Pays.Name = "Pays"
            Me.Pays.Size = New System.Drawing.Size(135, 22)
            Me.Pays.TabIndex = 45
            '
            'Label16
            '
            Me.Label16.BackColor = System.Drawing.Color.Transparent
            Me.Label16.Location = New System.Drawing.Point(304, 8)
            Me.Label16.Name = "Label16"
            Me.Label16.Size = New System.Drawing.Size(135, 16)
            Me.Label16.TabIndex = 48
            Me.Label16.Text = "Par transformation"
            '
            'Transfo
            '
            Me.Transfo.Location = New System.Drawing.Point(304, 24)
            Me.Transfo.Name = "Transfo"
            Me.Transfo.Size = New System.Drawing.Size(135, 22)
            Me.Transfo.TabIndex = 47
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.Transparent
            Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(216, 120)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(160, 16)
            Me.Label1.TabIndex = 49
            Me.Label1.Text = "Identifiant de la projection :"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'ProjID
            '
            Me.ProjID.BackColor = System.Drawing.Color.Transparent
            Me.ProjID.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ProjID.Location = New System.Drawing.Point(384, 120)
            Me.ProjID.Name = "ProjID"
            Me.ProjID.Size = New System.Drawing.Size(56, 16)
            Me.ProjID.TabIndex = 50
            Me.ProjID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'ChoixProj
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(450, 224)
            Me.ControlBox = False
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "ChoixProj"
            Me.Text = "Choix de la projection"
            Me.PanelControls.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
