' A single-selection list view shown as a non-activating, topmost tool window whose parent window
' is EditeurIntPtr. Callers move the selection one item at a time with SelectNextItem and
' SelectPreviousItem and keep a text index in SelectionStart. affichageFlottant shows the list and
' attaches it to the managed control behind EditeurIntPtr. Hit tests answer HTTRANSPARENT, so
' mouse input goes to the window beneath.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Imaging

''' <summary>
''' Un PictureBox pouvant avec un Handle indépendant des Parents
''' </summary>
''' <remarks></remarks>
Public Class MyListBoxToolTip
    Inherits MyListView

    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8
    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTTRANSPARENT As Integer = (-1)

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    '''  Index dans Me.Text
    ''' </summary>
    ''' <remarks></remarks>
    Private mStart As Integer

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild _
                                               As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, _
                                              ByVal nCmdShow As Integer) As Integer

    '----------------------------------------------
    Sub New()
        '----------------------------------------------
        Me.InitializeComponent()
    End Sub

    '----------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        '----------------------------------------------
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '----------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '----------------------------------------------
        Me.Name = "MyListBoxToolTip"
        Me.View = System.Windows.Forms.View.SmallIcon
        Me.MultiSelect = False
        Me.AllowDrop = True

    End Sub

    ''' <summary>
    ''' Moves focus and selection one item down and scrolls that item into view. Nothing happens
    ''' when no item has focus or at the last item, so with five items a focus on index 4 stays
    ''' there. With MultiSelect off, the old selection is cleared.
    ''' </summary>
    Public Sub SelectNextItem()
        If FocusedItem Is Nothing = False Then
            Dim i As Integer = FocusedItem.Index
            If i + 1 < Items.Count Then
                Items(i + 1).EnsureVisible()
                Items(i + 1).Focused = True
                Items(i + 1).Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves focus and selection one item up. Nothing happens when no item has focus or at index 0.
    ''' </summary>
    Public Sub SelectPreviousItem()
        If FocusedItem Is Nothing = False Then
            Dim i As Integer = FocusedItem.Index
            If i - 1 >= 0 Then
                Items(i - 1).EnsureVisible()
                Items(i - 1).Focused = True
                Items(i - 1).Selected = True
            End If
        End If
    End Sub

    Public Property SelectionStart() As Integer
        Get
            Return mStart
        End Get
        Set(ByVal value As Integer)
            mStart = value
        End Set
    End Property

#Region "Definition des paramètres du control"

    '----------------------------------------------
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' The window is never activated when shown, has no taskbar button, and stays above
            ' non-topmost windows.
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE Or WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            cp.Parent = EditeurIntPtr
            ' With no parent window the tip is a pop-up (WS_POPUP in place of WS_CHILD) placed in screen
            ' coordinates; with one, a child of that window.
            If cp.Parent = IntPtr.Zero Then cp.Style = cp.Style And Not &H40000000 Or &H80000000
            Return cp
        End Get
    End Property

    '----------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '----------------------------------------------
        If m.Msg = WM_NCHITTEST Then
            ' Every hit test answers HTTRANSPARENT, so mouse input goes to the window beneath
            ' within the same thread. All other messages go to the base handler.
            m.Result = New IntPtr(HTTRANSPARENT)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    '----------------------------------------------
    Public Sub affichageFlottant()
        '----------------------------------------------
        If Me.Handle.Equals(IntPtr.Zero) Then
            Me.CreateControl()
        End If
        Show()
        ' Control.FromHandle returns the managed control that wraps EditeurIntPtr, or Nothing when
        ' none does, which leaves the list without a parent. BringToFront then puts the list above
        ' its siblings.
        Parent = Control.FromHandle(EditeurIntPtr) : BringToFront()
    End Sub

#End Region


End Class
