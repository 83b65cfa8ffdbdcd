' Shows a variable's name beside an editable text box holding its length as text, and tracks
' whether the user has changed it. The constructor turns the variable's length into the original
' text, and Load copies the name and that text into the controls, adding a tooltip with the
' variable's label. SetValue accepts only numeric input as a new baseline. Each text change
' compares the box with the baseline to set HasChange and the red or black colour, and the
' splitter drag resizes the name area and raises WidthNomChange.
Imports Selrazo.Parseur

Namespace Formes
Public Class MyVariableLongCtrl
    Inherits System.Windows.Forms.UserControl
    Public mVar As MyVariable
    Private Vars As MyVariables
    Private IsLock As Boolean = True
    Public HasChange As Boolean = False
    ''' <summary>
    ''' Baseline text for the length; edits are compared with it and Escape restores it.
    ''' </summary>
    Private mValueOrigine As String
    Private mToolTip As ToolTip
    Private SplitterEnCours As Boolean = False

#Region "Custom"
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal V As Selrazo.Parseur.MyVariable)
        InitializeComponent()
        mVar = V
        ' V is used at once, so it must not be Nothing.
        mValueOrigine = V.Longueur.ToString
    End Sub

    Private Sub MyVariableFormatCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If mVar Is Nothing = False Then
            If mVar.Label <> "" Then
                mToolTip = New ToolTip
                mToolTip.InitialDelay = 50
                mToolTip.AutoPopDelay = 2000
                mToolTip.Active = True
                mToolTip.SetToolTip(VNom, mVar.Label)
            End If

            VNom.Text = mVar.Nom
            ' Because = treats Nothing and an empty string as equal, an empty length text is also
            ' shown as "2".
            If mValueOrigine = Nothing Then mValueOrigine = "2"
            VLabel.Text = mValueOrigine
        End If
        IsLock = False

    End Sub

    Private Sub MyVariableLongCtrl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mToolTip IsNot Nothing Then
            mToolTip.Dispose()
            mToolTip = Nothing
        End If
    End Sub

    Public Sub SetValue(ByVal V As String)
        ' Input that IsNumeric rejects leaves the previous baseline in place, and the box is still
        ' reset to it: with baseline "8", SetValue("abc") shows "8" in black.
        If IsNumeric(V) Then mValueOrigine = V
        Me.HasChange = False
        VLabel.ForeColor = Color.Black
        VLabel.Text = mValueOrigine
    End Sub

    Public Sub SetWidthNom(ByVal W As Integer)
        VNom.Width = W
    End Sub


#End Region

#Region "Events"
    Private Sub VLabel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLabel.TextChanged
        ' Example: with baseline "8", typing "12" gives red text and HasChange True; typing "8"
        ' again clears both.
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
            ' Restoring the baseline fires TextChanged, which clears HasChange and the red colour.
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
        ' x is the mouse position relative to the splitter, so the new name width is the
        ' splitter's left edge plus that offset: 120 plus 5 gives 125.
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
