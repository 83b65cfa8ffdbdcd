<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyVoronoiForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso (Not components Is Nothing) Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	#Region "Windows Form Designer generated code"
	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
           Me.components = New System.ComponentModel.Container
           Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
           Me.Text = "MyVoronoiForm"
       End Sub
	#End Region
End Class

Namespace GeoProjections.Voronoi.Forms
    Partial Class MyVoronoiForm

#Region " Forms Elements "
        Private Sub InitializeComponent()
            Me.grpDiagram = New System.Windows.Forms.GroupBox()
            Me.rbtDelaunay = New System.Windows.Forms.RadioButton()
            Me.rbtVoronoi = New System.Windows.Forms.RadioButton()
            Me.btnRebuild = New System.Windows.Forms.Button()
            Me.pbxVisialization = New System.Windows.Forms.PictureBox()
            Me.grpDiagram.SuspendLayout()
            CType(Me.pbxVisialization, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'grpDiagram
            '
            Me.grpDiagram.Controls.Add(Me.rbtDelaunay)
            Me.grpDiagram.Controls.Add(Me.rbtVoronoi)
            Me.grpDiagram.Location = New System.Drawing.Point(108, 1)
            Me.grpDiagram.Name = "grpDiagram"
            Me.grpDiagram.Size = New System.Drawing.Size(541, 39)
            Me.grpDiagram.TabIndex = 5
            Me.grpDiagram.TabStop = False
            '
            'rbtDelaunay
            '
            Me.rbtDelaunay.AutoSize = True
            Me.rbtDelaunay.Location = New System.Drawing.Point(200, 16)
            Me.rbtDelaunay.Name = "rbtDelaunay"
            Me.rbtDelaunay.Size = New System.Drawing.Size(70, 17)
            Me.rbtDelaunay.TabIndex = 1
            Me.rbtDelaunay.Text = "Delaunay"
            Me.rbtDelaunay.UseVisualStyleBackColor = True
            '
            'rbtVoronoi
            '
            Me.rbtVoronoi.AutoSize = True
            Me.rbtVoronoi.Checked = True
            Me.rbtVoronoi.Location = New System.Drawing.Point(6, 16)
            Me.rbtVoronoi.Name = "rbtVoronoi"
            Me.rbtVoronoi.Size = New System.Drawing.Size(61, 17)
            Me.rbtVoronoi.TabIndex = 0
            Me.rbtVoronoi.TabStop = True
            Me.rbtVoronoi.Text = "Voronoi"
            Me.rbtVoronoi.UseVisualStyleBackColor = True
            '
            'btnRebuild
            '
            Me.btnRebuild.Location = New System.Drawing.Point(9, 10)
            Me.btnRebuild.Name = "btnRebuild"
            Me.btnRebuild.Size = New System.Drawing.Size(83, 24)
            Me.btnRebuild.TabIndex = 4
            Me.btnRebuild.Text = "Regenerate"
            Me.btnRebuild.UseVisualStyleBackColor = True
            '
            'pbxVisialization
            '
            Me.pbxVisialization.Location = New System.Drawing.Point(9, 46)
            Me.pbxVisialization.Name = "pbxVisialization"
            Me.pbxVisialization.Size = New System.Drawing.Size(640, 480)
            Me.pbxVisialization.TabIndex = 3
            Me.pbxVisialization.TabStop = False
            '
            'MyVoronoiForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(655, 538)
            Me.Controls.Add(Me.grpDiagram)
            Me.Controls.Add(Me.btnRebuild)
            Me.Controls.Add(Me.pbxVisialization)
            Me.Name = "MyVoronoiForm"
            Me.Text = "MyVoronoiForm"
            Me.grpDiagram.ResumeLayout(False)
            Me.grpDiagram.PerformLayout()
            CType(Me.pbxVisialization, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Private WithEvents grpDiagram As System.Windows.Forms.GroupBox
        Private WithEvents rbtDelaunay As System.Windows.Forms.RadioButton
        Private WithEvents rbtVoronoi As System.Windows.Forms.RadioButton
        Private WithEvents btnRebuild As System.Windows.Forms.Button
        Private WithEvents pbxVisialization As System.Windows.Forms.PictureBox
#End Region
    End Class
End Namespace
