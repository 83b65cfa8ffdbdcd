Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes

Namespace Formes.Calques
	Partial Class MyLink
		Inherits System.Windows.Forms.UserControl

		''' <summary> 
		''' Required designer variable.
		''' </summary>
		Private components As System.ComponentModel.IContainer = Nothing

		''' <summary> 
		''' Clean up any resources being used.
		''' </summary>
		''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		Protected Overrides Sub Dispose(disposing As Boolean)
			If disposing AndAlso (components IsNot Nothing) Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		#Region "Composants Windows Form"

		''' <summary> 
		''' Required method for Designer support - do not modify 
		''' the contents of this method with the code editor.
		''' </summary>
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Me.Name = "MyLink"
			Me.Size = New System.Drawing.Size(232, 32)
	
		End Sub

		#End Region

	End Class
End Namespace
