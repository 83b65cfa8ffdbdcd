' Shows a variable's name beside an editable text box holding its format string, and tracks
' whether the user has changed that text. The constructor stores the variable and its format as
' the original value, and Load copies both into the controls. Every text change compares the box
' with that original to set HasChange and colour the text red or black; Escape and SetValue bring
' a baseline back. Dragging the splitter with the left button resizes the name area and raises
' WidthNomChange with each new width.
Imports Selrazo.Parseur

Namespace Formes
Public Class MyVariableFormatCtrl
    Inherits System.Windows.Forms.UserControl
    Public mVar As MyVariable
    Private Vars As MyVariables
    Private IsLock As Boolean = True
    Public HasChange As Boolean = False
    ''' <summary>
    ''' Baseline for change detection: each edit is compared with it, Escape restores it, and
    ''' SetValue replaces it.
    ''' </summary>
    Private mValueOrigine As String
    Private mToolTip As ToolTip
    Private SplitterEnCours As Boolean = False

#Region "Custom"
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' V is used at once, so it must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal V As Selrazo.Parseur.MyVariable)
        InitializeComponent()
        mVar = V
        mValueOrigine = V.mFormat
    End Sub

    Private Sub MyVariableFormatCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If mVar Is Nothing = False Then
            If mVar.Label <> "" Then
                ' The tooltip shows the variable's label on the name after 50 ms and hides it
                ' after 2000 ms; it is disposed with the control.
                mToolTip = New ToolTip
                mToolTip.InitialDelay = 50
                mToolTip.AutoPopDelay = 2000
                mToolTip.Active = True
                mToolTip.SetToolTip(VNom, mVar.Label)
            End If

            VNom.Text = mVar.Nom
            ' In Visual Basic, = treats Nothing and an empty string as equal, so an empty format
            ' also takes this branch and both end up as an empty string.
            If mValueOrigine = Nothing Then mValueOrigine = ""
            VLabel.Text = mValueOrigine
        End If
        IsLock = False

    End Sub

    ''' <summary>
    ''' Setting the text fires TextChanged, which compares it with the new baseline, so the box
    ''' stays black and HasChange False.
    ''' </summary>
    Public Sub SetValue(ByVal V As String)
        mValueOrigine = V
        Me.HasChange = False
        VLabel.ForeColor = Color.Black
        VLabel.Text = mValueOrigine
    End Sub

    Public Sub SetWidthNom(ByVal W As Integer)
        VNom.Width = W
    End Sub

    Private Sub MyVariableFormatCtrl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mToolTip IsNot Nothing Then
            mToolTip.Dispose()
            mToolTip = Nothing
        End If
    End Sub

#End Region

#Region "Events"
    Private Sub VLabel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLabel.TextChanged
        ' Example: with original "0.00", typing "0.000" turns the text red with HasChange True,
        ' and deleting back to "0.00" turns it black again.
        If VLabel.Text <> mValueOrigine Then
            Me.HasChange = True
            VLabel.ForeColor = Color.Red
        Else
            Me.HasChange = False
            VLabel.ForeColor = Color.Black
        End If
    End Sub

    Private Sub VLabel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VLabel.KeyDown
        If e.KeyCode = Keys.Escape Then
            VLabel.Text = mValueOrigine
        ElseIf e.KeyCode = Keys.Enter Then
        End If
    End Sub
#End Region

#Region "Splitter Redimensionnement"
    Public Event WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)

    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
        SplitterEnCours = True
    End Sub

    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' x is the mouse position relative to the splitter, so adding the splitter's left edge
        ' gives a width in this control's coordinates: a splitter at 120 and a mouse 5 pixels
        ' inside give 125.
        VNom.Width = Splitter.Location.X + x
        RaiseEvent WidthNomChange(Me, VNom.Width)
    End Sub

    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        DeplacementSplitterEnCours(x, y)
        SplitterEnCours = False
        RaiseEvent WidthNomChange(Me, VNom.Width)
    End Sub

    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        Me.Cursor = Cursors.SizeWE
    End Sub

    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub
#End Region

End Class
End Namespace
