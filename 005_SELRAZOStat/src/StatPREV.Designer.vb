Partial Class StatPREV
    Inherits System.Windows.Forms.UserControl

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TPREVI As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TLISS As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Horizon As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Interval As System.Windows.Forms.ComboBox
    Friend WithEvents TypePrev As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TCS = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LVar = New Selrazo.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TCVS = New Selrazo.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DAT = New Selrazo.Windows.Forms.TextBox()
        Me.Periode = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TPREVI = New Selrazo.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TLISS = New Selrazo.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Horizon = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Interval = New System.Windows.Forms.ComboBox()
        Me.TypePrev = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        CType(Me.Periode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Horizon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(48, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Prévisions"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(206, 56)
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
        Me.TCS.Lines = New String(-1) {}
        Me.TCS.Location = New System.Drawing.Point(206, 72)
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
        Me.TCVS.Lines = New String(-1) {}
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
        Me.DAT.Lines = New String(-1) {}
        Me.DAT.Location = New System.Drawing.Point(64, 128)
        Me.DAT.Name = "DAT"
        Me.DAT.Size = New System.Drawing.Size(120, 23)
        Me.DAT.TabIndex = 122
        '
        'Periode
        '
        Me.Periode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Periode.Location = New System.Drawing.Point(275, 128)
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
        Me.Label6.Location = New System.Drawing.Point(203, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 125
        Me.Label6.Text = "Période"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(8, 232)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 127
        Me.Button2.Text = "<"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 200)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 126
        Me.Button1.Text = ">"
        Me.Button1.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(8, 128)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 24)
        Me.Button4.TabIndex = 128
        Me.Button4.Text = ">"
        Me.Button4.Texte = Nothing
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(64, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.TabIndex = 132
        Me.Label7.Text = "Table des prévisions"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TPREVI
        '
        Me.TPREVI.BackColor = System.Drawing.Color.White
        Me.TPREVI.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPREVI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TPREVI.Lines = New String(-1) {}
        Me.TPREVI.Location = New System.Drawing.Point(64, 27)
        Me.TPREVI.Name = "TPREVI"
        Me.TPREVI.Size = New System.Drawing.Size(120, 20)
        Me.TPREVI.TabIndex = 131
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(206, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 16)
        Me.Label8.TabIndex = 130
        Me.Label8.Text = "Table de sortie Lissée"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TLISS
        '
        Me.TLISS.BackColor = System.Drawing.Color.White
        Me.TLISS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TLISS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TLISS.Lines = New String(-1) {}
        Me.TLISS.Location = New System.Drawing.Point(206, 27)
        Me.TLISS.Name = "TLISS"
        Me.TLISS.Size = New System.Drawing.Size(120, 20)
        Me.TLISS.TabIndex = 129
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(216, 189)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 133
        Me.Label9.Text = "Intervalle"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(203, 156)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 135
        Me.Label10.Text = "Horizon"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Horizon
        '
        Me.Horizon.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Horizon.Location = New System.Drawing.Point(275, 156)
        Me.Horizon.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Horizon.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Horizon.Name = "Horizon"
        Me.Horizon.Size = New System.Drawing.Size(48, 20)
        Me.Horizon.TabIndex = 134
        Me.Horizon.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Interval
        '
        Me.Interval.DisplayMember = "Day"
        Me.Interval.FormattingEnabled = True
        Me.Interval.Items.AddRange(New Object() {"Hour", "Day", "Month", "Year"})
        Me.Interval.Location = New System.Drawing.Point(215, 208)
        Me.Interval.Name = "Interval"
        Me.Interval.Size = New System.Drawing.Size(108, 21)
        Me.Interval.TabIndex = 136
        Me.Interval.Text = "Month"
        '
        'TypePrev
        '
        Me.TypePrev.DisplayMember = "Day"
        Me.TypePrev.FormattingEnabled = True
        Me.TypePrev.Items.AddRange(New Object() {"RegressionLineaire", "RegressionParabolique", "Arima", "HoltWinters"})
        Me.TypePrev.Location = New System.Drawing.Point(215, 251)
        Me.TypePrev.Name = "TypePrev"
        Me.TypePrev.Size = New System.Drawing.Size(108, 21)
        Me.TypePrev.TabIndex = 138
        Me.TypePrev.Text = "RegressionLineaire"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(213, 232)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 137
        Me.Label11.Text = "Type"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'StatPREV
        '
        Me.Controls.Add(Me.TypePrev)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Interval)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Horizon)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TPREVI)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TLISS)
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
        Me.Name = "StatPREV"
        Me.Size = New System.Drawing.Size(360, 480)
        CType(Me.Periode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Horizon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TCS As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TCVS As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DAT As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Periode As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button

End Class
