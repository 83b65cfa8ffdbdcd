' Cycles a label through the texts in its Links collection, one step per timer tick, and opens the
' entry on show in IExplore.exe when clicked. The timer starts disabled, so nothing cycles until
' Actif is set True; Interval sets the time per step. Hovering pauses cycling and leaving resumes
' it, but _bArrete keeps it stopped once Actif has been set False.
Imports System.ComponentModel

<System.Drawing.ToolboxBitmap(GetType(Chenillard), "chenillard.bmp")> Public Class Chenillard
    Inherits Label

    Private oTimer As Timer

    ''' <summary>
    ''' True once Actif has been set to False, so leaving the control does not restart cycling.
    ''' </summary>
    Private _bArrete As Boolean

#Region "Properties"

    Private _Links As New Links
    Public ReadOnly Property Links() As Links
        Get
            Return _Links
        End Get
    End Property

    Public Property Actif() As Boolean
        Get
            Return oTimer.Enabled
        End Get
        Set(ByVal Value As Boolean)
            _bArrete = Not Value
            oTimer.Enabled = Value
        End Set
    End Property
    Public Property Interval() As Integer
        Get
            Return oTimer.Interval
        End Get
        Set(ByVal Value As Integer)
            oTimer.Interval = Value
        End Set
    End Property


#End Region

#Region "Member"

    Private _iPosition As Integer
#End Region

#Region ""

    Public Sub New()
        oTimer = New Timer
        AddHandler oTimer.Tick, AddressOf Timer_Tick

        AddHandler MyBase.Click, AddressOf Label_Click
        MyBase.Cursor = Cursors.Hand

    End Sub

#End Region

    Private Sub Timer_Tick(ByVal o As Object, ByVal e As EventArgs)

        If _Links.Count = 0 Then Exit Sub
        ' The position moves before the text is set and wraps to 0 past the end: with 3 links the
        ' ticks show items 1, 2, 0, 1 and so on; with no links a tick does nothing.
        _iPosition += 1
        If _iPosition > _Links.Count - 1 Then _iPosition = 0
        MyBase.Text = _Links.Item(_iPosition).Text

    End Sub

    Private Sub Label_Click(ByVal o As Object, ByVal e As EventArgs)
        ' Guards against an empty collection, or one that has shrunk below the current position.
        If _iPosition >= Me.Links.Count Then Exit Sub
        System.Diagnostics.Process.Start("IExplore.exe", Me.Links.Item(_iPosition).URL)
    End Sub

    Private Sub Chenillard_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        ' Pausing leaves _bArrete untouched, so MouseLeave can resume cycling.
        oTimer.Enabled = False
    End Sub


    Private Sub Chenillard_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' This restarts cycling unless Actif was set to False.
        If Not _bArrete Then oTimer.Enabled = True
    End Sub

End Class
