''' <summary>
''' StatusBar that hosts a hidden ProgressBar over one of its panels. Setting setProgressBarPanel to
''' a panel index makes that panel owner-drawn, and each DrawItem event then moves and sizes the bar
''' to the drawn bounds and shows it; -1 hides the bar. Position and Maximum are plain fields not
''' connected to the bar here.
''' </summary>
Public Class MyProgressStatus
	Inherits StatusBar
	Public progressBar As New ProgressBar
	Public Position As Integer = 0
	Public Maximum As Integer = 10
	Dim P1, P2 As StatusBarPanel
	Sub New()
		progressBar.Hide()
		Me.Controls.Add(progressBar)
		AddHandler Me.DrawItem, AddressOf Reposition
	End Sub

	Private _progressBarPanel As Integer = -1
	Public Property setProgressBarPanel() As Integer
		Get
			Return _progressBarPanel
		End Get
		Set(ByVal Value As Integer)
			_progressBarPanel = Value
			If Value = -1 Then progressBar.Hide()

			If _progressBarPanel > -1 Then Panels(_progressBarPanel).Style = StatusBarPanelStyle.OwnerDraw
		End Set
	End Property
	'Let the statusbar draw itself and call our reposition method.
	Private Sub Reposition(ByVal sender As Object, _
			ByVal sbdevent As StatusBarDrawItemEventArgs)
		progressBar.Location = New System.Drawing.Point(sbdevent.Bounds.X, sbdevent.Bounds.Y)
		progressBar.Size = New System.Drawing.Size(sbdevent.Bounds.Width, sbdevent.Bounds.Height)
		progressBar.Show()
	End Sub
End Class
