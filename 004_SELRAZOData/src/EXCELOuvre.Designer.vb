<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELOuvre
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELOuvre))
        Me.Base = New SELRAZO.Windows.Forms.TextBox()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Base
        '
        resources.ApplyResources(Me.Base, "Base")
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Name = "Base"
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.ImageString = "Excel"
        Me.Button4.IsBack = True
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Name = "Button4"
        Me.Button4.Texte = Nothing
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'EXCELOuvre
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Base)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label6)
        Me.Name = "EXCELOuvre"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Base As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
