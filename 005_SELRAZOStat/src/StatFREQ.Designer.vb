Imports Selrazo.Graph
Partial Class StatFREQ
    Inherits System.Windows.Forms.UserControl

    'UserControl plus particularisé remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TOut As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents FreqL As System.Windows.Forms.CheckBox
    Friend WithEvents FreqC As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    'Requise par le concepteur de UserControl plus particularisé
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur UserControl plus particularisé
    'Elle peut être modifiée à l'aide du Concepteur UserControl plus particularisé.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TOut = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LVar = New Selrazo.Windows.Forms.ListView()
        Me.FreqL = New System.Windows.Forms.CheckBox()
        Me.FreqC = New System.Windows.Forms.CheckBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(48, 328)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 48)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Tableau de Fréquences"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 117
        Me.Label4.Text = "Table de sortie"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TOut
        '
        Me.TOut.BackColor = System.Drawing.Color.White
        Me.TOut.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TOut.Lines = New String(-1) {}
        Me.TOut.Location = New System.Drawing.Point(64, 24)
        Me.TOut.Name = "TOut"
        Me.TOut.Size = New System.Drawing.Size(120, 20)
        Me.TOut.TabIndex = 116
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 64)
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
        Me.LVar.Location = New System.Drawing.Point(64, 80)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(120, 96)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = 114
        Me.LVar.View = System.Windows.Forms.View.List
        '
        'FreqL
        '
        Me.FreqL.BackColor = System.Drawing.Color.Transparent
        Me.FreqL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FreqL.Location = New System.Drawing.Point(64, 200)
        Me.FreqL.Name = "FreqL"
        Me.FreqL.Size = New System.Drawing.Size(144, 16)
        Me.FreqL.TabIndex = 120
        Me.FreqL.Text = "Fréquences Lignes"
        Me.FreqL.UseVisualStyleBackColor = False
        '
        'FreqC
        '
        Me.FreqC.BackColor = System.Drawing.Color.Transparent
        Me.FreqC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FreqC.Location = New System.Drawing.Point(64, 224)
        Me.FreqC.Name = "FreqC"
        Me.FreqC.Size = New System.Drawing.Size(144, 16)
        Me.FreqC.TabIndex = 121
        Me.FreqC.Text = "Fréquences Colonnes"
        Me.FreqC.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(8, 128)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 123
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 122
        Me.Button1.Text = ">"
        '
        'StatFREQ
        '
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.FreqC)
        Me.Controls.Add(Me.FreqL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TOut)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LVar)
        Me.Name = "StatFREQ"
        Me.Size = New System.Drawing.Size(344, 432)
        Me.ResumeLayout(False)

    End Sub

End Class
