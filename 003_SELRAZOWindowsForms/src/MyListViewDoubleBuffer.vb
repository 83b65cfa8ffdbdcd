''' <summary>
''' Turns on double buffering for this control to reduce flicker when it repaints: the constructor
''' sets the DoubleBuffer control style, and each time the window handle is created OnHandleCreated
''' sets DoubleBuffered through SetDoubleBuffered.
''' </summary>
Public Class MyListViewDoubleBuffer
    Public Const LVM_FIRST As Integer = &H1000
    Public Const LVM_SETEXTENDEDLISTVIEWSTYLE As Integer = LVM_FIRST + 54
    Public Const LVS_EX_DOUBLEBUFFER As Integer = &H10000

    Private Declare Function SendMessage _
        Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, _
        ByVal msg As Integer, _
        ByVal wParam As Integer, _
        ByVal lParam As Integer) As Integer


    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    ' Code added to support control. Not part of the generated code for the control: 
    '-------------------------------------------------------------------------------
    '
    Public Sub SetDoubleBuffered()
        DoubleBuffered = True
    End Sub
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        ' Runs on every handle creation, including when the window is recreated.
        SetDoubleBuffered()
    End Sub
End Class
