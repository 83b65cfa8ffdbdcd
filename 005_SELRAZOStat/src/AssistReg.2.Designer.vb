<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistReg
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.StatREG1 = New SELRAZO.Stat.StatREG
        Me.TableDrop1 = New SELRAZO.Data.TableDrop
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GrReg1 = New SELRAZO.Stat.GRReg
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GrReg1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.TableDrop1)
        Me.PanelControls.Controls.Add(Me.StatREG1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(770, 680)
        '
        'StatREG1
        '
        Me.StatREG1.BackColor = System.Drawing.Color.Transparent
        Me.StatREG1.Location = New System.Drawing.Point(472, 8)
        Me.StatREG1.Name = "StatREG1"
        Me.StatREG1.Size = New System.Drawing.Size(296, 352)
        Me.StatREG1.TabIndex = 0
        '
        'TableDrop1
        '
        Me.TableDrop1.BackColor = System.Drawing.Color.Transparent
        Me.TableDrop1.Location = New System.Drawing.Point(8, 8)
        Me.TableDrop1.Name = "TableDrop1"
        Me.TableDrop1.Size = New System.Drawing.Size(464, 520)
        Me.TableDrop1.TabIndex = 1
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(24, 544)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 55
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(136, 544)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 54
        Me.Button1.Text = "Appliquer"
        '
        'GrReg1
        '
        Me.GrReg1.BackColor = System.Drawing.Color.Transparent
        Me.GrReg1.Location = New System.Drawing.Point(256, 368)
        Me.GrReg1.Name = "GrReg1"
        Me.GrReg1.Size = New System.Drawing.Size(512, 304)
        Me.GrReg1.TabIndex = 56
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(136, 576)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 57
        Me.Button3.Text = "Réinitialiser"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(112, 624)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 32)
        Me.Button4.TabIndex = 58
        Me.Button4.Text = "Envoyer les résidus sur la carte"
        '
        'AssistReg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(770, 680)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "AssistReg"
        Me.Text = "Assistant régression"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
