Partial Public Class MyRichToolTip
    ' Conteneur des composant 
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' fenêtre 
    Public WithEvents RT As System.Windows.Forms.RichTextBox
    '
    ' Requis pour le Concepteur Windows Forms
    ' Ne pas enlever ni bouger les lignes de code qui suivent.
    '

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container

        Me.RT = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'RT
        '
        RT.Name = "RT"
        RT.Size = New System.Drawing.Size(272, 312)
        RT.TabIndex = 1
        RT.BorderStyle = BorderStyle.None
        RT.BackColor = SystemColors.Info
        RT.ForeColor = SystemColors.InfoText
        RT.ScrollBars = RichTextBoxScrollBars.None

        Me.BackColor = Color.Black
        Me.Controls.Add(RT)
        Me.Name = "MyRichToolTip"
        Me.Size = New System.Drawing.Size(272, 312)
        Me.ResumeLayout(False)
    End Sub

End Class
