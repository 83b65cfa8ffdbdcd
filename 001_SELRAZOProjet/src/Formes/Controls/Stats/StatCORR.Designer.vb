Namespace Formes.Controls.Stats
Partial Class StatCORR
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TOut As Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LVar As Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Corr As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TOut = New Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LVar = New Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Corr = New System.Windows.Forms.CheckBox()
        Me.Button2 = New Windows.Forms.Button()
        Me.Button1 = New Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 109
        Me.Label4.Text = "Table de sortie"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TOut
        '
        Me.TOut.Location = New System.Drawing.Point(64, 24)
        Me.TOut.Name = "TOut"
        Me.TOut.Size = New System.Drawing.Size(120, 20)
        Me.TOut.TabIndex = 108
        Me.TOut.Text = ""
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 107
        Me.Label3.Text = "Variables"
        '
        'LVar
        '
        Me.LVar.AllowDrop = True
        Me.LVar.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVar.Location = New System.Drawing.Point(64, 80)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 96)
        Me.LVar.TabIndex = 106
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(48, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 110
        Me.Label2.Text = "Table des Covariances"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Corr
        '
        Me.Corr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Corr.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Corr.Location = New System.Drawing.Point(64, 200)
        Me.Corr.Name = "Corr"
        Me.Corr.Size = New System.Drawing.Size(120, 16)
        Me.Corr.TabIndex = 111
        Me.Corr.Text = "Corrélations"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 128)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 129
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 128
        Me.Button1.Text = ">"
        '
        'StatCORR
        '
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Corr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TOut)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LVar)
        Me.Name = "StatCORR"
        Me.Size = New System.Drawing.Size(288, 408)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
