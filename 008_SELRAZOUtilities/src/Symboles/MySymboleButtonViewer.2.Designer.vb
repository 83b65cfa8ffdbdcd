Namespace Symboles
Partial Class MySymboleButtonViewer
  Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

  'Form remplace la méthode Dispose pour nettoyer la liste des composants.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requise par le Concepteur Windows Form

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySymboleButtonViewer))
    Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
    Me.PApercu = New System.Windows.Forms.PictureBox
    Me.PanelControls.SuspendLayout()
    CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'PanelControls
    '
    Me.PanelControls.Controls.Add(Me.PApercu)
    Me.PanelControls.Controls.Add(Me.Button1)
    Me.PanelControls.Size = New System.Drawing.Size(491, 357)
    '
    'Button1
    '
    Me.Button1.Back = Nothing
    Me.Button1.Bord = Nothing
    Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
    Me.Button1.ImageString = "Valider"
    Me.Button1.IsBack = False
    Me.Button1.IsBord = False
    Me.Button1.IsTexte = False
    Me.Button1.Location = New System.Drawing.Point(384, 328)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(104, 24)
    Me.Button1.TabIndex = 66
    Me.Button1.Text = "Fermer"
    Me.Button1.Texte = Nothing
    '
    'PApercu
    '
    Me.PApercu.BackColor = System.Drawing.Color.White
    Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PApercu.Location = New System.Drawing.Point(0, 0)
    Me.PApercu.Name = "PApercu"
    Me.PApercu.Size = New System.Drawing.Size(491, 322)
    Me.PApercu.TabIndex = 104
    Me.PApercu.TabStop = False
    '
    'MySymboleButtonViewer
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(491, 407)
    Me.Font = New System.Drawing.Font("Arial", 8.0!)
    Me.ForeColor = System.Drawing.Color.Black
    Me.IsHeader = True
    Me.Name = "MySymboleButtonViewer"
    Me.Text = "Barre de boutons"
    Me.PanelControls.ResumeLayout(False)
    CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
End Namespace
