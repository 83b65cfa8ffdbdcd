Partial Class StatECH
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StatECH))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Histo = New System.Windows.Forms.CheckBox()
        Me.Repart = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ind = New System.Windows.Forms.TextBox()
        Me.nClasses = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Densite = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.IsLoi = New System.Windows.Forms.CheckBox()
        Me.ParamLoi2 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ParamLoi1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.IsBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Moy = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Et = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Var = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.N = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Max = New System.Windows.Forms.Label()
        Me.Min = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Noyau = New System.Windows.Forms.CheckBox()
        CType(Me.nClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(76, 324)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Echantillonnage"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Histo
        '
        Me.Histo.BackColor = System.Drawing.Color.Transparent
        Me.Histo.Checked = True
        Me.Histo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Histo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Histo.Location = New System.Drawing.Point(36, 48)
        Me.Histo.Name = "Histo"
        Me.Histo.Size = New System.Drawing.Size(94, 17)
        Me.Histo.TabIndex = 120
        Me.Histo.Text = "Histogramme"
        Me.Histo.UseVisualStyleBackColor = False
        '
        'Repart
        '
        Me.Repart.BackColor = System.Drawing.Color.Transparent
        Me.Repart.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Repart.Location = New System.Drawing.Point(37, 94)
        Me.Repart.Name = "Repart"
        Me.Repart.Size = New System.Drawing.Size(112, 33)
        Me.Repart.TabIndex = 121
        Me.Repart.Text = "Fonction de répartition"
        Me.Repart.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(4, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 140
        Me.Button3.Text = ">"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(60, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 139
        Me.Label1.Text = "Echantillon"
        '
        'Ind
        '
        Me.Ind.AllowDrop = True
        Me.Ind.BackColor = System.Drawing.Color.White
        Me.Ind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ind.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ind.Location = New System.Drawing.Point(60, 16)
        Me.Ind.Name = "Ind"
        Me.Ind.Size = New System.Drawing.Size(112, 20)
        Me.Ind.TabIndex = 138
        '
        'nClasses
        '
        Me.nClasses.Location = New System.Drawing.Point(129, 48)
        Me.nClasses.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nClasses.Name = "nClasses"
        Me.nClasses.Size = New System.Drawing.Size(40, 20)
        Me.nClasses.TabIndex = 142
        Me.nClasses.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Densite
        '
        Me.Densite.Location = New System.Drawing.Point(194, 65)
        Me.Densite.Name = "Densite"
        Me.Densite.Size = New System.Drawing.Size(149, 21)
        Me.Densite.TabIndex = 266
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(220, 32)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(123, 30)
        Me.Label14.TabIndex = 265
        Me.Label14.Text = "Loi de probabilité à afficher"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsLoi
        '
        Me.IsLoi.BackColor = System.Drawing.Color.Transparent
        Me.IsLoi.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsLoi.Location = New System.Drawing.Point(194, 45)
        Me.IsLoi.Name = "IsLoi"
        Me.IsLoi.Size = New System.Drawing.Size(21, 17)
        Me.IsLoi.TabIndex = 267
        Me.IsLoi.UseVisualStyleBackColor = False
        '
        'ParamLoi2
        '
        Me.ParamLoi2.BackColor = System.Drawing.Color.White
        Me.ParamLoi2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ParamLoi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ParamLoi2.Location = New System.Drawing.Point(301, 98)
        Me.ParamLoi2.Name = "ParamLoi2"
        Me.ParamLoi2.Size = New System.Drawing.Size(42, 20)
        Me.ParamLoi2.TabIndex = 273
        Me.ParamLoi2.Text = "1"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(271, 98)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(25, 16)
        Me.Label16.TabIndex = 272
        Me.Label16.Text = "P2"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParamLoi1
        '
        Me.ParamLoi1.BackColor = System.Drawing.Color.White
        Me.ParamLoi1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ParamLoi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ParamLoi1.Location = New System.Drawing.Point(223, 98)
        Me.ParamLoi1.Name = "ParamLoi1"
        Me.ParamLoi1.Size = New System.Drawing.Size(42, 20)
        Me.ParamLoi1.TabIndex = 271
        Me.ParamLoi1.Text = "0"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(200, 98)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(31, 16)
        Me.Label15.TabIndex = 270
        Me.Label15.Text = "P1"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsBox
        '
        Me.IsBox.BackColor = System.Drawing.Color.Transparent
        Me.IsBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsBox.Location = New System.Drawing.Point(7, 130)
        Me.IsBox.Name = "IsBox"
        Me.IsBox.Size = New System.Drawing.Size(133, 25)
        Me.IsBox.TabIndex = 274
        Me.IsBox.Text = "Boîte à moustaches"
        Me.IsBox.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Moy)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Et)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Var)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.N)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Max)
        Me.GroupBox2.Controls.Add(Me.Min)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(4, 161)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(154, 172)
        Me.GroupBox2.TabIndex = 275
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Statistiques de l'échantillon"
        '
        'Moy
        '
        Me.Moy.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Moy.Location = New System.Drawing.Point(72, 123)
        Me.Moy.Name = "Moy"
        Me.Moy.Size = New System.Drawing.Size(64, 16)
        Me.Moy.TabIndex = 60
        Me.Moy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "Moyenne"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Et
        '
        Me.Et.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Et.Location = New System.Drawing.Point(72, 147)
        Me.Et.Name = "Et"
        Me.Et.Size = New System.Drawing.Size(64, 16)
        Me.Et.TabIndex = 58
        Me.Et.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(0, 147)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.TabIndex = 57
        Me.Label12.Text = "Ecart-type"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Var
        '
        Me.Var.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Var.Location = New System.Drawing.Point(72, 99)
        Me.Var.Name = "Var"
        Me.Var.Size = New System.Drawing.Size(64, 16)
        Me.Var.TabIndex = 56
        Me.Var.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 55
        Me.Label6.Text = "Variance"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'N
        '
        Me.N.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N.Location = New System.Drawing.Point(72, 72)
        Me.N.Name = "N"
        Me.N.Size = New System.Drawing.Size(64, 16)
        Me.N.TabIndex = 54
        Me.N.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "N"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Max
        '
        Me.Max.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Max.Location = New System.Drawing.Point(72, 48)
        Me.Max.Name = "Max"
        Me.Max.Size = New System.Drawing.Size(64, 16)
        Me.Max.TabIndex = 50
        Me.Max.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Min
        '
        Me.Min.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Min.Location = New System.Drawing.Point(72, 24)
        Me.Min.Name = "Min"
        Me.Min.Size = New System.Drawing.Size(64, 16)
        Me.Min.TabIndex = 49
        Me.Min.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "Maximum"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "Minimum"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Pic1
        '
        Me.Pic1.Location = New System.Drawing.Point(165, 124)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(178, 209)
        Me.Pic1.TabIndex = 276
        Me.Pic1.TabStop = False
        '
        'Button8
        '
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Polygone"
        Me.Button8.Location = New System.Drawing.Point(165, 94)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(29, 25)
        Me.Button8.TabIndex = 293
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Polygone"
        Me.Button1.Location = New System.Drawing.Point(4, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(27, 25)
        Me.Button1.TabIndex = 294
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Polygone"
        Me.Button2.Location = New System.Drawing.Point(7, 99)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(27, 25)
        Me.Button2.TabIndex = 295
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Polygone"
        Me.Button4.Location = New System.Drawing.Point(4, 68)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(27, 25)
        Me.Button4.TabIndex = 297
        '
        'Noyau
        '
        Me.Noyau.BackColor = System.Drawing.Color.Transparent
        Me.Noyau.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Noyau.Location = New System.Drawing.Point(36, 72)
        Me.Noyau.Name = "Noyau"
        Me.Noyau.Size = New System.Drawing.Size(94, 17)
        Me.Noyau.TabIndex = 296
        Me.Noyau.Text = "Noyau"
        Me.Noyau.UseVisualStyleBackColor = False
        '
        'StatECH
        '
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Noyau)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Pic1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.IsBox)
        Me.Controls.Add(Me.ParamLoi2)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.ParamLoi1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.IsLoi)
        Me.Controls.Add(Me.Densite)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.nClasses)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Ind)
        Me.Controls.Add(Me.Repart)
        Me.Controls.Add(Me.Histo)
        Me.Controls.Add(Me.Label2)
        Me.Name = "StatECH"
        Me.Size = New System.Drawing.Size(359, 432)
        CType(Me.nClasses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ind As System.Windows.Forms.TextBox
    Friend WithEvents nClasses As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Densite As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents IsLoi As System.Windows.Forms.CheckBox
    Friend WithEvents ParamLoi2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ParamLoi1 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents IsBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Moy As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Et As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Var As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents N As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Max As System.Windows.Forms.Label
    Friend WithEvents Min As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Noyau As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Histo As System.Windows.Forms.CheckBox
    Friend WithEvents Repart As System.Windows.Forms.CheckBox

End Class
