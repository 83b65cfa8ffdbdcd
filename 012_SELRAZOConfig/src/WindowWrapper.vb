' implements IWin32Window
Public Class WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Window handle set only by the constructor and returned unchanged by Handle, so the wrapper
    ''' always reports that one window.
    ''' </summary>
    Private _hwnd As IntPtr

    Public Sub New(hwnd As IntPtr)
        _hwnd = hwnd
    End Sub

    ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
End Class
