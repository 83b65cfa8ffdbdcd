Imports System.ComponentModel

''' <summary>
''' Text box of the program's forms: a UserControl around a standard TextBox T that fills it, so
''' forms set AutoScroll and the like as on any container while Text, Lines, Multiline and the
''' selection are those of T. T's TextChanged, KeyPress and drag events are raised by this control.
''' </summary>
<DefaultEvent("TextChanged"), DefaultProperty("Text")> _
Public Class TextBox
    Inherits UserControl

    Protected WithEvents T As New System.Windows.Forms.TextBox

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        T.Dock = DockStyle.Fill
        T.BorderStyle = BorderStyle.FixedSingle
        Controls.Add(T)
        Size = New Size(100, T.PreferredHeight)
    End Sub

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text As String
        Get
            Return T.Text
        End Get
        Set(ByVal value As String)
            T.Text = value
        End Set
    End Property
    Public Property Lines As String()
        Get
            Return T.Lines
        End Get
        Set(ByVal value As String())
            T.Lines = value
        End Set
    End Property
    Public Property Multiline As Boolean
        Get
            Return T.Multiline
        End Get
        Set(ByVal value As Boolean)
            T.Multiline = value
        End Set
    End Property
    Public Property SelectionStart As Integer
        Get
            Return T.SelectionStart
        End Get
        Set(ByVal value As Integer)
            T.SelectionStart = value
        End Set
    End Property
    <Browsable(False)> Public Property SelectedText As String
        Get
            Return T.SelectedText
        End Get
        Set(ByVal value As String)
            T.SelectedText = value
        End Set
    End Property
    Public Overrides Property AllowDrop As Boolean
        Get
            Return T.AllowDrop
        End Get
        Set(ByVal value As Boolean)
            T.AllowDrop = value
        End Set
    End Property

    ''' <summary>
    ''' A transparent colour (this control's own, or its parent's) stays on this control: T cannot take one.
    ''' </summary>
    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        If BackColor.A = 255 Then T.BackColor = BackColor
    End Sub
    Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
        MyBase.OnForeColorChanged(e)
        T.ForeColor = ForeColor
    End Sub

    Private Sub T_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles T.TextChanged
        OnTextChanged(e)
    End Sub
    ''' <summary>
    ''' The same KeyPressEventArgs goes back to T, so a handler or an override that sets Handled
    ''' keeps the key out of the text.
    ''' </summary>
    Private Sub T_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles T.KeyPress
        OnKeyPress(e)
    End Sub
    Private Sub T_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles T.DragEnter
        OnDragEnter(e)
    End Sub
    Private Sub T_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles T.DragDrop
        OnDragDrop(e)
    End Sub
End Class
