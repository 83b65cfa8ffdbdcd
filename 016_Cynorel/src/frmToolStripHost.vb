' Hosts a given ToolStrip in a topmost form owned by the parent of a FlowLayoutPanel, docking the
' strip at the top on load and titling the window with the strip's name. WndProc keeps the title
' bar looking active by answering each deactivating WM_NCACTIVATE with an activating one while
' ForceActiveBar is true.
Imports System.Runtime.InteropServices

Public Class frmToolStripHost
    Private m_ToolStrip As ToolStrip = Nothing
    Private m_Parent As FlowLayoutPanel = Nothing
    Public Const WM_ACTIVATE As Integer = 6
    Public Const WM_ACTIVATEAPP As Integer = 28
    Public Const WM_NCACTIVATE As Integer = 134
    Public Const WM_EXITSIZEMOVE As Integer = 562
    Private mForceActiveBar As Boolean = True

    Public Sub New(ByVal Ts As System.Windows.Forms.ToolStrip, ByVal Parent As FlowLayoutPanel)

        ' Cet appel est requis par la conception.
        InitializeComponent()

        m_ToolStrip = Ts
        m_Parent = Parent
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.TopMost = True
        ' Parent must not be Nothing, since its own Parent is read here.
        Me.Owner = m_Parent.Parent
    End Sub

    Public ReadOnly Property TS() As ToolStrip
        Get
            Return m_ToolStrip
        End Get
    End Property

    Private Sub frmToolstripHost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A control has one container, so adding the strip here takes it out of wherever it was.
        Me.Controls.Add(m_ToolStrip)

        ' On ajoute le contrôle en haut de la form 
        Me.m_ToolStrip.Dock = System.Windows.Forms.DockStyle.Top

        Me.Text = m_ToolStrip.Name
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Default handling runs first, so the forced repaint below overrides the inactive drawing.
        MyBase.WndProc(m)
        If m.Msg = WM_NCACTIVATE Then
            ' A zero wParam means the title bar is being drawn inactive.
            If ForceActiveBar = True AndAlso m.WParam = IntPtr.Zero Then
                SendMessageW(Me.Handle, WM_NCACTIVATE, New System.IntPtr(1), System.IntPtr.Zero)
            End If
        ElseIf m.Msg = WM_EXITSIZEMOVE Then
        End If
    End Sub

    Public Property ForceActiveBar() As Boolean
        Get
            Return mForceActiveBar
        End Get
        Set(ByVal value As Boolean)
            mForceActiveBar = value
        End Set
    End Property

    Private Declare Auto Function SendMessageW Lib "user32.dll" (ByVal hWnd As IntPtr, _
        ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Auto Function PostMessageW Lib "user32.dll" (ByVal handle As IntPtr, _
    ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
End Class
