' A small window kept on top that moves to the top-left screen corner when loaded. Its CTL setter
' attaches the window to the graph control's parent form whenever that form exists.
Imports Selrazo.Windows.Forms
Public Class Mouse

    Public Sub New(ByVal CTL As GraphControl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        Me.CTL = CTL

        Me.TopMost = True
    End Sub
    Private Sub Mouse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For a top-level form, Left and Top are screen coordinates, so this pins it at (0, 0).
        Me.Left = 0
        Me.Top = 0
    End Sub
    Dim mCTL As GraphControl
    ''' <summary>
    ''' The constructor assigns through this property, so ownership is set at construction when
    ''' possible.
    ''' </summary>
    Friend Property CTL() As GraphControl
        Get
            Return mCTL
        End Get
        Set(ByVal Value As GraphControl)
            mCTL = Value
            If Value IsNot Nothing Then
                If Value.ParentForm IsNot Nothing Then
                    Me.Owner = mCTL.ParentForm
                End If
            End If
        End Set
    End Property
End Class
