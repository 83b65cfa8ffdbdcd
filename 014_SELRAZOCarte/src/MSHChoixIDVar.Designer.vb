<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSHChoixIDVar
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents IsOK As System.Windows.Forms.Label
    Friend WithEvents ValTest As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.IsOK = New System.Windows.Forms.Label
        Me.ValTest = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(40, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 24)
        Me.Label2.TabIndex = 169
        Me.Label2.Text = "Sélectionnez une variable identifiant"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IsOK
        '
        Me.IsOK.BackColor = System.Drawing.Color.Transparent
        Me.IsOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOK.Location = New System.Drawing.Point(232, 120)
        Me.IsOK.Name = "IsOK"
        Me.IsOK.Size = New System.Drawing.Size(160, 72)
        Me.IsOK.TabIndex = 185
        Me.IsOK.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ValTest
        '
        Me.ValTest.BackColor = System.Drawing.Color.Transparent
        Me.ValTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValTest.Location = New System.Drawing.Point(232, 96)
        Me.ValTest.Name = "ValTest"
        Me.ValTest.Size = New System.Drawing.Size(168, 16)
        Me.ValTest.TabIndex = 184
        Me.ValTest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(232, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 24)
        Me.Label1.TabIndex = 183
        Me.Label1.Text = "Valeur test de la variable sélectionnée"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 181
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 64)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 179
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'MSHChoixIDVar
        '
        Me.Controls.Add(Me.IsOK)
        Me.Controls.Add(Me.ValTest)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListVar)
        Me.Controls.Add(Me.Label2)
        Me.Name = "MSHChoixIDVar"
        Me.Size = New System.Drawing.Size(400, 344)
        Me.ResumeLayout(False)

    End Sub

End Class
