Partial Class StatAFC
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ind As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ind = New Selrazo.Windows.Forms.TextBox()
        Me.LVar = New Selrazo.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "Variables"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "Individus"
        '
        'Ind
        '
        Me.Ind.AllowDrop = True
        Me.Ind.BackColor = System.Drawing.Color.White
        Me.Ind.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ind.Lines = New String(-1) {}
        Me.Ind.Location = New System.Drawing.Point(64, 24)
        Me.Ind.Name = "Ind"
        Me.Ind.Size = New System.Drawing.Size(120, 23)
        Me.Ind.TabIndex = 47
        '
        'LVar
        '
        Me.LVar.AllowDrop = True
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVar.Location = New System.Drawing.Point(64, 96)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 120)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = 46
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(40, 304)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(272, 48)
        Me.Label2.TabIndex = 54
        Me.Label2.Text = "Analyse Factorielle des Correspondances"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 160)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 133
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 132
        Me.Button1.Text = ">"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 24)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 134
        Me.Button3.Text = ">"
        '
        'StatAFC
        '
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Ind)
        Me.Controls.Add(Me.LVar)
        Me.Name = "StatAFC"
        Me.Size = New System.Drawing.Size(336, 424)
        Me.ResumeLayout(False)

    End Sub
End Class
