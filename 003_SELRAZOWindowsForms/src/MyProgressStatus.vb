' A StatusBar that hosts a ProgressBar inside one of its panels. Setting setProgressBarPanel makes
' that panel owner-drawn. Each DrawItem event for it then moves the progress bar to the panel's
' bounds and shows it, so the bar follows the panel through resizes.
Imports Microsoft.VisualBasic

Public Class MyProgressStatus
    Inherits StatusBar
    ''' <summary>
    ''' -1 means no panel hosts the bar.
    ''' </summary>
    Private _progressBarPanel As Integer = -1
    Public progressBar As New ProgressBar
    Public Position As Integer = 0
    Public Maximum As Integer = 10
    Private P1 As StatusBarPanel
    Private P2 As StatusBarPanel

    Public Sub New()
        progressBar.Hide()
        Me.Controls.Add(progressBar)
        AddHandler DrawItem, AddressOf Me.Reposition
    End Sub

    Public Property setProgressBarPanel() As Integer
        Get
            Return _progressBarPanel
        End Get
        Set(ByVal Value As Integer)
            ' The previous host panel goes back to plain text, with a range check in case panels
            ' were removed since.
            If _progressBarPanel > -1 AndAlso _progressBarPanel < Panels.Count Then Panels(_progressBarPanel).Style = StatusBarPanelStyle.Text
            _progressBarPanel = Value
            ' Hidden until the next DrawItem for the new panel positions it.
            progressBar.Hide()
            ' Any value above -1 must be a valid index into Panels.
            If (_progressBarPanel > -1) Then
                Panels(_progressBarPanel).Style = StatusBarPanelStyle.OwnerDraw
            End If
        End Set
    End Property

    Private Sub Reposition(ByVal sender As Object, ByVal sbdevent As StatusBarDrawItemEventArgs)
        ' Draws of other panels are ignored.
        If sbdevent.Index <> _progressBarPanel Then Return
        progressBar.Location = New Point(sbdevent.Bounds.X, sbdevent.Bounds.Y)
        progressBar.Size = New Size(sbdevent.Bounds.Width, sbdevent.Bounds.Height)
        progressBar.Show()
    End Sub

End Class
