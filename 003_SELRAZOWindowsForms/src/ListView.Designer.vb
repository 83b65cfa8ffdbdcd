Partial Public Class ListView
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

    Public WithEvents T As MyListViewDoubleBuffer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.T = New MyListViewDoubleBuffer
        Me.SuspendLayout()
        '
        'T
        '
        Me.T.AllowDrop = True
        Me.T.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.T.HideSelection = False
        Me.T.LabelWrap = False
        Me.T.Location = New System.Drawing.Point(40, 16)
        Me.T.MultiSelect = False
        Me.T.Name = "T"
        Me.T.Size = New System.Drawing.Size(184, 272)
        Me.T.TabIndex = 10
        Me.T.View = System.Windows.Forms.View.Details
        '
        'ListView
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.T)
        Me.Name = "ListView"
        Me.Size = New System.Drawing.Size(272, 312)
        Me.ResumeLayout(False)

    End Sub

End Class
