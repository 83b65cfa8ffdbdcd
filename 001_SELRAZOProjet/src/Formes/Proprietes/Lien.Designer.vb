Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lien
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents TLibelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents LPasH As System.Windows.Forms.Label
    Friend WithEvents Back As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Lien))
        Me.TLibelle = New Selrazo.Windows.Forms.TextBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LPasH = New System.Windows.Forms.Label()
        Me.Back = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        resources.ApplyResources(Me.PanelControls, "PanelControls")
        Me.PanelControls.Controls.Add(Me.Back)
        Me.PanelControls.Controls.Add(Me.LPasH)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.TLibelle)
        '
        'TLibelle
        '
        resources.ApplyResources(Me.TLibelle, "TLibelle")
        Me.TLibelle.BackColor = System.Drawing.Color.White
        Me.TLibelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TLibelle.Lines = New String(-1) {}
        Me.TLibelle.Name = "TLibelle"
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Name = "Button3"
        Me.Button3.Texte = Nothing
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Name = "Button1"
        Me.Button1.Texte = Nothing
        '
        'LPasH
        '
        resources.ApplyResources(Me.LPasH, "LPasH")
        Me.LPasH.Name = "LPasH"
        '
        'Back
        '
        resources.ApplyResources(Me.Back, "Back")
        Me.Back.Back = Nothing
        Me.Back.Bord = Nothing
        Me.Back.IsBack = True
        Me.Back.IsBord = False
        Me.Back.IsTexte = False
        Me.Back.Name = "Back"
        Me.Back.Texte = Nothing
        '
        'Lien
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Lien"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
