Partial Class MyCalque
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

        If mBMPCalque IsNot Nothing Then
            If mBMPCalque.Handled Then
                RemoveHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
            End If
        End If

    End Sub

#Region " Code généré par le Concepteur de composants Windows Forms "

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.VisibleCheck2 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'VisibleCheck2
        '
        Me.VisibleCheck2.Checked = True
        Me.VisibleCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VisibleCheck2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VisibleCheck2.Location = New System.Drawing.Point(64, 8)
        Me.VisibleCheck2.Name = "VisibleCheck2"
        Me.VisibleCheck2.Size = New System.Drawing.Size(16, 16)
        Me.VisibleCheck2.TabIndex = 0
        Me.Controls.Add(Me.VisibleCheck2)
        '
        'MyCalque
        '
        Me.Name = "MyCalque"
        Me.Size = New System.Drawing.Size(208, 32)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
