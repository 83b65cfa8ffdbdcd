Namespace Formes.Controls.Stats
    Partial Class StatACP
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Norm As System.Windows.Forms.CheckBox
        Friend WithEvents Classif As System.Windows.Forms.CheckBox
        Friend WithEvents Ind As Selrazo.Windows.Forms.TextBox
        Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
        Friend WithEvents Label10 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Public WithEvents TOut As Selrazo.Data.EXCELTableMMT

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.Ind = New Selrazo.Windows.Forms.TextBox
            Me.LVar = New Selrazo.Windows.Forms.ListView
            Me.Norm = New System.Windows.Forms.CheckBox
            Me.Classif = New System.Windows.Forms.CheckBox
            Me.Label10 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.TOut = New Selrazo.Data.EXCELTableMMT
            Me.SuspendLayout()
            '
            'Label3
            '
            Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(64, 40)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(112, 16)
            Me.Label3.TabIndex = 39
            Me.Label3.Text = "Variables"
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(64, 0)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(120, 16)
            Me.Label1.TabIndex = 38
            Me.Label1.Text = "Individus"
            '
            'Ind
            '
            Me.Ind.AllowDrop = True
            Me.Ind.BackColor = System.Drawing.Color.White
            Me.Ind.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Ind.ForeColor = System.Drawing.SystemColors.WindowText
            Me.Ind.Lines = New String(-1) {}
            Me.Ind.Location = New System.Drawing.Point(64, 16)
            Me.Ind.Name = "Ind"
            Me.Ind.Size = New System.Drawing.Size(184, 23)
            Me.Ind.TabIndex = 37
            '
            'LVar
            '
            Me.LVar.AllowDrop = True
            Me.LVar.BackColor = System.Drawing.Color.White
            Me.LVar.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LVar.Location = New System.Drawing.Point(64, 56)
            Me.LVar.Name = "LVar"
            Me.LVar.Size = New System.Drawing.Size(184, 120)
            Me.LVar.SmallImageList = Nothing
            Me.LVar.TabIndex = 36
            Me.LVar.TabStop = False
            Me.LVar.View = System.Windows.Forms.View.List
            '
            'Norm
            '
            Me.Norm.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Norm.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Norm.Location = New System.Drawing.Point(16, 184)
            Me.Norm.Name = "Norm"
            Me.Norm.Size = New System.Drawing.Size(160, 16)
            Me.Norm.TabIndex = 40
            Me.Norm.Text = "ACP Normée"
            '
            'Classif
            '
            Me.Classif.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Classif.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Classif.Location = New System.Drawing.Point(16, 208)
            Me.Classif.Name = "Classif"
            Me.Classif.Size = New System.Drawing.Size(248, 16)
            Me.Classif.TabIndex = 41
            Me.Classif.Text = "Classification sur composantes principales"
            '
            'Label10
            '
            Me.Label10.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label10.Location = New System.Drawing.Point(16, 240)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(240, 48)
            Me.Label10.TabIndex = 42
            Me.Label10.Text = "Attention : si vous lancez une classification, les temps de calculs deviennent im" & _
                "portants pour n>100 individus"
            '
            'Label2
            '
            Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(64, 320)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(240, 48)
            Me.Label2.TabIndex = 54
            Me.Label2.Text = "Analyse en Composantes Principales"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Button3
            '
            Me.Button3.Location = New System.Drawing.Point(8, 16)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(40, 24)
            Me.Button3.TabIndex = 137
            Me.Button3.Text = ">"
            '
            'Button2
            '
            Me.Button2.Location = New System.Drawing.Point(8, 120)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(40, 24)
            Me.Button2.TabIndex = 136
            Me.Button2.Text = "<"
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(8, 88)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(40, 24)
            Me.Button1.TabIndex = 135
            Me.Button1.Text = ">"
            '
            'TOut
            '
            Me.TOut.BackColor = System.Drawing.Color.Transparent
            Me.TOut.Location = New System.Drawing.Point(8, 288)
            Me.TOut.Name = "TOut"
            Me.TOut.Size = New System.Drawing.Size(304, 96)
            Me.TOut.TabIndex = 138
            '
            'StatACP
            '
            Me.Controls.Add(Me.TOut)
            Me.Controls.Add(Me.Button3)
            Me.Controls.Add(Me.Button2)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.Label10)
            Me.Controls.Add(Me.Classif)
            Me.Controls.Add(Me.Norm)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.Ind)
            Me.Controls.Add(Me.LVar)
            Me.Name = "StatACP"
            Me.Size = New System.Drawing.Size(320, 392)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
