Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyVariableValeurCheckCtrl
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

   Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
   Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
   Public WithEvents VNom As System.Windows.Forms.ToolStripLabel
   Friend WithEvents ImgVarType As Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
   Public WithEvents VValue As System.Windows.Forms.ToolStripTextBox
   Public WithEvents btnCheck As Selrazo.Windows.Forms.ToolStrip.MyToolStripButton

   'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
   'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
   'Ne la modifiez pas à l'aide de l'éditeur de code.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyVariableValeurCheckCtrl))
      Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
      Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
      Me.VNom = New System.Windows.Forms.ToolStripLabel
      Me.ImgVarType = New Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
      Me.VValue = New System.Windows.Forms.ToolStripTextBox
      Me.btnCheck = New Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
      Me.FlowLayoutPanel1.SuspendLayout()
      Me.ToolStrip1.SuspendLayout()
      Me.SuspendLayout()
      '
      'FlowLayoutPanel1
      '
      Me.FlowLayoutPanel1.Controls.Add(Me.ToolStrip1)
      Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
      Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
      Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
      Me.FlowLayoutPanel1.Size = New System.Drawing.Size(624, 29)
      Me.FlowLayoutPanel1.TabIndex = 0
      '
      'ToolStrip1
      '
      Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VNom, Me.ImgVarType, Me.VValue, Me.btnCheck})
      Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
      Me.ToolStrip1.Name = "ToolStrip1"
      Me.ToolStrip1.Size = New System.Drawing.Size(624, 27)
      Me.ToolStrip1.TabIndex = 0
      Me.ToolStrip1.Text = "ToolStrip1"
      Me.ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
      '
      'VNom
      '
      Me.VNom.AutoSize = False
      Me.VNom.Name = "VNom"
      Me.VNom.Size = New System.Drawing.Size(150, 24)
      Me.VNom.Text = "VNom"
      '
      'ImgVarType
      '
      Me.ImgVarType.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.ImgVarType.Image = CType(resources.GetObject("ImgVarType.Image"), System.Drawing.Image)
      Me.ImgVarType.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.ImgVarType.Name = "ImgVarType"
      Me.ImgVarType.Size = New System.Drawing.Size(23, 24)
      Me.ImgVarType.Text = "ToolStripButton1"
      '
      'VValue
      '
      Me.VValue.AutoSize = False
      Me.VValue.Name = "VValue"
      Me.VValue.Size = New System.Drawing.Size(400, 25)
      '
      'btnCheck
      '
      Me.btnCheck.ButtonType = Selrazo.Windows.Forms.ToolStrip.ButtonType.Check
      Me.btnCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.btnCheck.Image = CType(resources.GetObject("btnCheck.Image"), System.Drawing.Image)
      Me.btnCheck.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.btnCheck.Name = "btnCheck"
      Me.btnCheck.Size = New System.Drawing.Size(23, 20)
      Me.btnCheck.Text = "MyToolStripButton1"
      '
      'MyVariableValeurCheckCtrl
      '
      Me.Controls.Add(Me.FlowLayoutPanel1)
      Me.Name = "MyVariableValeurCheckCtrl"
      Me.Size = New System.Drawing.Size(624, 29)
      Me.FlowLayoutPanel1.ResumeLayout(False)
      Me.FlowLayoutPanel1.PerformLayout()
      Me.ToolStrip1.ResumeLayout(False)
      Me.ToolStrip1.PerformLayout()
      Me.ResumeLayout(False)

   End Sub

End Class
End Namespace
