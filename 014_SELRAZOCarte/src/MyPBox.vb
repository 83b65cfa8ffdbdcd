Imports System.Runtime.InteropServices

Public Class MyPBox
    Inherits PictureBox


    Private Structure SCROLL_PT
        Public x As Integer
        Public y As Integer
    End Structure

    Private Const WM_USER As Integer = 1024                                                             'Autres messages utilisateur
    Private Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)                      ' Récupère la valeur de déplacement d'un TextBox
    Private Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)                      ' Définit la valeur de déplacement d'un TextBox

    'Déclarations pour le mise à jour d'un TextBox
    Private Const WM_SETREDRAW As Integer = 11
    Private Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
    Private Const EM_SETEVENTMASK As Integer = (WM_USER + 69)

    ''' <summary>
    ''' Public field that the caller switches on to let a drag on the image move the window.
    ''' </summary>
    Public IsModeDefilement As Boolean = False

    Private Const WM_NCHITTEST As Integer = 132
    Private Const HTCLIENT As Integer = 1
    Private Const HTCAPTION As Integer = 2

    'Déclaration pour atteindre la fonction SendMessage,
    'représente la valeur de "x" et de "y" de déplacement d'un TextBox
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendScrollPosMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As SCROLL_PT) As Integer
    End Function

    'Déclaration pour atteindre la fonction SendMessage,
    'utilisé pour la mise à jour d'un TextBox incluant le paramètre "wParam" en "integer",
    'Read-Only, représente l'ancien "EventMask" entrant ou retournant
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr
    End Function

    Public Sub New()
        Me.ResumeLayout()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first so m.Result already holds the default hit-test value.
        MyBase.WndProc(m)
        If m.Msg = WM_NCHITTEST And IsModeDefilement Then
            ' Only hits in the client area are reported as the caption, so a drag there is handled
            ' like a title-bar drag. Border hits keep their normal value.
            If m.Result = CType(HTCLIENT, IntPtr) Then
                m.Result = CType(HTCAPTION, IntPtr)
            End If
        End If
    End Sub
End Class
