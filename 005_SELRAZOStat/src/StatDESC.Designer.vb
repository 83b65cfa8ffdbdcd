<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatDESC
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Forms
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MEAN = New System.Windows.Forms.CheckBox()
        Me.SUM = New System.Windows.Forms.CheckBox()
        Me.N = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LVar = New Selrazo.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LCla = New Selrazo.Windows.Forms.ListView()
        Me.MIN = New System.Windows.Forms.CheckBox()
        Me.V = New System.Windows.Forms.CheckBox()
        Me.ET = New System.Windows.Forms.CheckBox()
        Me.KURT = New System.Windows.Forms.CheckBox()
        Me.SKEW = New System.Windows.Forms.CheckBox()
        Me.MAX = New System.Windows.Forms.CheckBox()
        Me.Q = New System.Windows.Forms.CheckBox()
        Me.LQ = New Selrazo.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TOut = New Selrazo.Windows.Forms.TextBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'MEAN
        '
        Me.MEAN.BackColor = System.Drawing.Color.Transparent
        Me.MEAN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MEAN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MEAN.Location = New System.Drawing.Point(208, 64)
        Me.MEAN.Name = "MEAN"
        Me.MEAN.Size = New System.Drawing.Size(128, 16)
        Me.MEAN.TabIndex = 92
        Me.MEAN.Text = "Moyenne"
        Me.MEAN.UseVisualStyleBackColor = False
        '
        'SUM
        '
        Me.SUM.BackColor = System.Drawing.Color.Transparent
        Me.SUM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SUM.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SUM.Location = New System.Drawing.Point(208, 40)
        Me.SUM.Name = "SUM"
        Me.SUM.Size = New System.Drawing.Size(128, 16)
        Me.SUM.TabIndex = 91
        Me.SUM.Text = "Somme"
        Me.SUM.UseVisualStyleBackColor = False
        '
        'N
        '
        Me.N.BackColor = System.Drawing.Color.Transparent
        Me.N.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.N.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N.Location = New System.Drawing.Point(208, 16)
        Me.N.Name = "N"
        Me.N.Size = New System.Drawing.Size(128, 16)
        Me.N.TabIndex = 90
        Me.N.Text = "N"
        Me.N.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(64, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 87
        Me.Label5.Text = "Variables d'analyse"
        '
        'LVar
        '
        Me.LVar.AllowDrop = True
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVar.Location = New System.Drawing.Point(64, 208)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 96)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = 86
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(64, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 82
        Me.Label2.Text = "Statistiques Descriptives"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 81
        Me.Label3.Text = "Variables de classe"
        '
        'LCla
        '
        Me.LCla.AllowDrop = True
        Me.LCla.BackColor = System.Drawing.Color.White
        Me.LCla.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LCla.Location = New System.Drawing.Point(64, 88)
        Me.LCla.Name = "LCla"
        Me.LCla.Size = New System.Drawing.Size(120, 96)
        Me.LCla.SmallImageList = Nothing
        Me.LCla.TabIndex = 78
        Me.LCla.View = System.Windows.Forms.View.List
        '
        'MIN
        '
        Me.MIN.BackColor = System.Drawing.Color.Transparent
        Me.MIN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MIN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MIN.Location = New System.Drawing.Point(208, 136)
        Me.MIN.Name = "MIN"
        Me.MIN.Size = New System.Drawing.Size(128, 16)
        Me.MIN.TabIndex = 95
        Me.MIN.Text = "Minimum"
        Me.MIN.UseVisualStyleBackColor = False
        '
        'V
        '
        Me.V.BackColor = System.Drawing.Color.Transparent
        Me.V.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.V.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V.Location = New System.Drawing.Point(208, 112)
        Me.V.Name = "V"
        Me.V.Size = New System.Drawing.Size(128, 16)
        Me.V.TabIndex = 94
        Me.V.Text = "Variance"
        Me.V.UseVisualStyleBackColor = False
        '
        'ET
        '
        Me.ET.BackColor = System.Drawing.Color.Transparent
        Me.ET.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ET.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ET.Location = New System.Drawing.Point(208, 88)
        Me.ET.Name = "ET"
        Me.ET.Size = New System.Drawing.Size(128, 16)
        Me.ET.TabIndex = 93
        Me.ET.Text = "Ecart-type"
        Me.ET.UseVisualStyleBackColor = False
        '
        'KURT
        '
        Me.KURT.BackColor = System.Drawing.Color.Transparent
        Me.KURT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.KURT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KURT.Location = New System.Drawing.Point(208, 208)
        Me.KURT.Name = "KURT"
        Me.KURT.Size = New System.Drawing.Size(128, 16)
        Me.KURT.TabIndex = 98
        Me.KURT.Text = "Kurtosis"
        Me.KURT.UseVisualStyleBackColor = False
        '
        'SKEW
        '
        Me.SKEW.BackColor = System.Drawing.Color.Transparent
        Me.SKEW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SKEW.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SKEW.Location = New System.Drawing.Point(208, 184)
        Me.SKEW.Name = "SKEW"
        Me.SKEW.Size = New System.Drawing.Size(128, 16)
        Me.SKEW.TabIndex = 97
        Me.SKEW.Text = "Skewness"
        Me.SKEW.UseVisualStyleBackColor = False
        '
        'MAX
        '
        Me.MAX.BackColor = System.Drawing.Color.Transparent
        Me.MAX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MAX.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MAX.Location = New System.Drawing.Point(208, 160)
        Me.MAX.Name = "MAX"
        Me.MAX.Size = New System.Drawing.Size(128, 16)
        Me.MAX.TabIndex = 96
        Me.MAX.Text = "Maximum"
        Me.MAX.UseVisualStyleBackColor = False
        '
        'Q
        '
        Me.Q.BackColor = System.Drawing.Color.Transparent
        Me.Q.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Q.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q.Location = New System.Drawing.Point(208, 232)
        Me.Q.Name = "Q"
        Me.Q.Size = New System.Drawing.Size(128, 16)
        Me.Q.TabIndex = 99
        Me.Q.Text = "Quantiles"
        Me.Q.UseVisualStyleBackColor = False
        '
        'LQ
        '
        Me.LQ.BackColor = System.Drawing.Color.White
        Me.LQ.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LQ.Lines = New String(-1) {}
        Me.LQ.Location = New System.Drawing.Point(208, 280)
        Me.LQ.Name = "LQ"
        Me.LQ.Size = New System.Drawing.Size(128, 20)
        Me.LQ.TabIndex = 100
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(208, 248)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 32)
        Me.Label1.TabIndex = 101
        Me.Label1.Text = "Listez les quantiles.       Ex: 5,25,95"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Table de sortie"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TOut
        '
        Me.TOut.BackColor = System.Drawing.Color.White
        Me.TOut.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TOut.Lines = New String(-1) {}
        Me.TOut.Location = New System.Drawing.Point(64, 32)
        Me.TOut.Name = "TOut"
        Me.TOut.Size = New System.Drawing.Size(120, 20)
        Me.TOut.TabIndex = 102
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 136)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 125
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 104)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 124
        Me.Button1.Text = ">"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(8, 256)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(40, 24)
        Me.Button5.TabIndex = 127
        Me.Button5.Text = "<"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 224)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(40, 24)
        Me.Button6.TabIndex = 126
        Me.Button6.Text = ">"
        '
        'StatDESC
        '
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TOut)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LQ)
        Me.Controls.Add(Me.Q)
        Me.Controls.Add(Me.KURT)
        Me.Controls.Add(Me.SKEW)
        Me.Controls.Add(Me.MAX)
        Me.Controls.Add(Me.MIN)
        Me.Controls.Add(Me.V)
        Me.Controls.Add(Me.ET)
        Me.Controls.Add(Me.MEAN)
        Me.Controls.Add(Me.SUM)
        Me.Controls.Add(Me.N)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LVar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LCla)
        Me.Name = "StatDESC"
        Me.Size = New System.Drawing.Size(360, 432)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MEAN As System.Windows.Forms.CheckBox
    Friend WithEvents SUM As System.Windows.Forms.CheckBox
    Friend WithEvents N As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LCla As Selrazo.Windows.Forms.ListView
    Friend WithEvents MIN As System.Windows.Forms.CheckBox
    Friend WithEvents V As System.Windows.Forms.CheckBox
    Friend WithEvents ET As System.Windows.Forms.CheckBox
    Friend WithEvents KURT As System.Windows.Forms.CheckBox
    Friend WithEvents SKEW As System.Windows.Forms.CheckBox
    Friend WithEvents MAX As System.Windows.Forms.CheckBox
    Friend WithEvents Q As System.Windows.Forms.CheckBox
    Friend WithEvents LQ As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TOut As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button

End Class
