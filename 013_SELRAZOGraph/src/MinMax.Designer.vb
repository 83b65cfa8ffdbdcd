Partial Class MinMax
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MinX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents MaxX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents MinY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents MaxY As Selrazo.Windows.Forms.TextBoxNumber
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.MinX = New Selrazo.Windows.Forms.TextBoxNumber
        Me.MaxX = New Selrazo.Windows.Forms.TextBoxNumber
        Me.MinY = New Selrazo.Windows.Forms.TextBoxNumber
        Me.MaxY = New Selrazo.Windows.Forms.TextBoxNumber
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(48, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Min"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(96, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Max"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'MinX
        '
        Me.MinX.BackColor = System.Drawing.Color.White
        Me.MinX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinX.Location = New System.Drawing.Point(48, 32)
        Me.MinX.Name = "MinX"
        Me.MinX.Size = New System.Drawing.Size(40, 23)
        Me.MinX.TabIndex = 4
        '
        'MaxX
        '
        Me.MaxX.BackColor = System.Drawing.Color.White
        Me.MaxX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxX.Location = New System.Drawing.Point(88, 32)
        Me.MaxX.Name = "MaxX"
        Me.MaxX.Size = New System.Drawing.Size(40, 23)
        Me.MaxX.TabIndex = 5
        '
        'MinY
        '
        Me.MinY.BackColor = System.Drawing.Color.White
        Me.MinY.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinY.Location = New System.Drawing.Point(48, 56)
        Me.MinY.Name = "MinY"
        Me.MinY.Size = New System.Drawing.Size(40, 24)
        Me.MinY.TabIndex = 6
        '
        'MaxY
        '
        Me.MaxY.BackColor = System.Drawing.Color.White
        Me.MaxY.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxY.Location = New System.Drawing.Point(88, 56)
        Me.MaxY.Name = "MaxY"
        Me.MaxY.Size = New System.Drawing.Size(40, 23)
        Me.MaxY.TabIndex = 7
        '
        'MinMax
        '
        Me.Controls.Add(Me.MaxY)
        Me.Controls.Add(Me.MinY)
        Me.Controls.Add(Me.MaxX)
        Me.Controls.Add(Me.MinX)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "MinMax"
        Me.Size = New System.Drawing.Size(136, 88)
        Me.ResumeLayout(False)

    End Sub

End Class
