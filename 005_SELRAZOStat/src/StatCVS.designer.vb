<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatCVS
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TCS = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.LVar = New Selrazo.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.TCVS = New Selrazo.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.DAT = New Selrazo.Windows.Forms.TextBox
        Me.Periode = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        CType(Me.Periode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(48, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Correction des Variations Saisonnières"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 117
        Me.Label4.Text = "Table de sortie des CS"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TCS
        '
        Me.TCS.BackColor = System.Drawing.Color.White
        Me.TCS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TCS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TCS.Lines = New String() {}
        Me.TCS.Location = New System.Drawing.Point(64, 24)
        Me.TCS.Name = "TCS"
        Me.TCS.Size = New System.Drawing.Size(120, 20)
        Me.TCS.TabIndex = 116
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 115
        Me.Label3.Text = "Variables"
        '
        'LVar
        '
        Me.LVar.AllowDrop = True
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVar.Location = New System.Drawing.Point(64, 176)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 96)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = 114
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 120
        Me.Label1.Text = "Table de sortie des CVS"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TCVS
        '
        Me.TCVS.BackColor = System.Drawing.Color.White
        Me.TCVS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TCVS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TCVS.Lines = New String() {}
        Me.TCVS.Location = New System.Drawing.Point(64, 72)
        Me.TCVS.Name = "TCVS"
        Me.TCVS.Size = New System.Drawing.Size(120, 20)
        Me.TCVS.TabIndex = 119
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(64, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 123
        Me.Label5.Text = "Variable de date"
        '
        'DAT
        '
        Me.DAT.AllowDrop = True
        Me.DAT.BackColor = System.Drawing.Color.White
        Me.DAT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DAT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DAT.Lines = New String() {}
        Me.DAT.Location = New System.Drawing.Point(64, 128)
        Me.DAT.Name = "DAT"
        Me.DAT.Size = New System.Drawing.Size(120, 23)
        Me.DAT.TabIndex = 122
        '
        'Periode
        '
        Me.Periode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Periode.Location = New System.Drawing.Point(136, 288)
        Me.Periode.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Periode.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Periode.Name = "Periode"
        Me.Periode.Size = New System.Drawing.Size(48, 20)
        Me.Periode.TabIndex = 124
        Me.Periode.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(64, 288)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 125
        Me.Label6.Text = "Période"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 232)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 127
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 200)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 126
        Me.Button1.Text = ">"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 128)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 24)
        Me.Button4.TabIndex = 128
        Me.Button4.Text = ">"
        '
        'StatCVS
        '
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Periode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.DAT)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TCVS)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TCS)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LVar)
        Me.Name = "StatCVS"
        Me.Size = New System.Drawing.Size(360, 480)
        CType(Me.Periode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TCS As Global.Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LVar As Global.Selrazo.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TCVS As Global.Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DAT As Global.Selrazo.Windows.Forms.TextBox
    Friend WithEvents Periode As Global.Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Global.Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Global.Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Global.Selrazo.Windows.Forms.Button
End Class
