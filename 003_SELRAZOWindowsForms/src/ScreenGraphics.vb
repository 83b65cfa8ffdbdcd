' Copies screen pixels into new bitmaps with GDI BitBlt, reading from the desktop window's device
' context. ShotScreen and ShotActiveWin only work out a region, either the screen containing point
' 0,0 or the foreground window's bounds, and hand it to ShotScreenPart, which does the copy. Those
' two wrappers report an exception through LANGMESSAGES.GetAvertissement and then return Nothing.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports Selrazo.Config.Déclarations

Public Class ScreenGraphics

    Private Declare Function BitBlt Lib "GDI32" (ByVal hDestDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal SrcX As Integer, ByVal SrcY As Integer, ByVal Rop As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Private Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpRect As Rectangle) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As IntPtr

    Public Shared Function ShotScreen() As Bitmap
        Try
            Dim PtScreen As New Point(0, 0)
            Dim RctScreen As Rectangle = Screen.GetBounds(PtScreen)
            Return ShotScreenPart(RctScreen.Width, RctScreen.Height, 0, 0)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Function

    Public Shared Function ShotActiveWin() As Bitmap
        Try
            Dim rect As Rectangle
            If GetWindowRect(GetForegroundWindow, rect) Then
                ' The Win32 rectangle is left, top, right, bottom, so Width and Height here hold
                ' right and bottom; a window from 100,50 to 900,650 gives an 800 x 600 capture
                ' taken from 100,50.
                Return ShotScreenPart(rect.Size.Width - rect.Left, rect.Size.Height - rect.Top, rect.Left, rect.Top)
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Function
    Public Shared Function ShotScreenPart(ByVal nwidth As Integer, ByVal nheight As Integer, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As Bitmap
        ' declare bitmap
        Dim bmp As New Bitmap(nwidth, nheight)

        ' get graphic format of the desktop sreen
        Dim screeng As Graphics = Graphics.FromHwnd(GetDesktopWindow)

        ' next get image of the screen as bitmap
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim sourceDC As IntPtr = gr.GetHdc()
        Dim destDC As IntPtr = screeng.GetHdc()

        ' BitBlt writes into its first handle, so the bitmap's DC (named sourceDC) receives the
        ' pixels read from the desktop DC (destDC), starting at x, y.
        BitBlt(sourceDC, 0, 0, nwidth, nheight, destDC, x, y, 13369376)

        screeng.ReleaseHdc(destDC)
        gr.ReleaseHdc(sourceDC)
        screeng.Dispose()
        gr.Dispose()

        ' return the bitmap
        Return bmp
    End Function

    ''' <summary>
    ''' The caller owns the returned Graphics and has to dispose it.
    ''' </summary>
    Public Shared Function GetDeskTopGraphics() As Graphics
        Return Graphics.FromHwnd(GetDesktopWindow)
    End Function
End Class
