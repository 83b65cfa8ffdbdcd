<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyListFormToolTip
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

    Private WithEvents P As System.Windows.Forms.PictureBox


    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.P = New System.Windows.Forms.PictureBox
        Me.Controls.Add(Me.P)
    End Sub

End Class
