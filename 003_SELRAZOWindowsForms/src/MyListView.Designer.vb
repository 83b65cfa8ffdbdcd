<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyListView
    Inherits System.Windows.Forms.Panel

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

    Public WithEvents T As System.Windows.Forms.ListView

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.T = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'T
        '
        Me.T.AllowDrop = True
        Me.T.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.T.HideSelection = False
        Me.T.LabelWrap = False
        Me.T.Location = New System.Drawing.Point(0, 0)
        Me.T.MultiSelect = False
        Me.T.Name = "T"
        Me.T.Size = New System.Drawing.Size(272, 312)
        Me.T.TabIndex = 10
        Me.T.View = System.Windows.Forms.View.SmallIcon
        '
        'MyListView
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.T)
        Me.Name = "MyListView"
        Me.Size = New System.Drawing.Size(272, 312)
        Me.ResumeLayout(False)

    End Sub

End Class
