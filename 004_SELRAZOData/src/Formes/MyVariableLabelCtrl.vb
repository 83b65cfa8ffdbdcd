' Shows a variable's name beside an editable text box holding its label, and grows the box for
' labels that span several lines. A label containing CR or LF switches the box to multi-line with
' scroll bars and doubles the control's height. Text changes halve the height again once no line
' break remains, and they set HasChange and the red or black colour by comparing the text with the
' original label. Escape restores the original and its layout, Enter expands a single-line box,
' and the splitter drag resizes the name area and raises WidthNomChange.
Imports Selrazo.Parseur

Namespace Formes
Public Class MyVariableLabelCtrl
    Inherits System.Windows.Forms.UserControl
    Public mVar As MyVariable
    Private Vars As MyVariables
    Private IsLock As Boolean = True
    Public HasChange As Boolean = False
    ''' <summary>
    ''' Original label, used to detect edits and restored on Escape; Load and SetValue set it.
    ''' </summary>
    Private mValueOrigine As String
    Private SplitterEnCours As Boolean = False

#Region "Custom"
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal V As Selrazo.Parseur.MyVariable)
        InitializeComponent()
        mVar = V
        mValueOrigine = V.Label
    End Sub

    Private Sub MyVariableCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If mVar Is Nothing = False Then
            VNom.Text = mVar.Nom
            If mValueOrigine = Nothing Then mValueOrigine = ""
            ' Either line-break character is enough. Example: a control 24 pixels high holding "a"
            ' & vbCrLf & "b" becomes multi-line and 48 pixels high.
            If mValueOrigine.IndexOf(Chr(10)) > -1 Or mValueOrigine.IndexOf(Chr(13)) > -1 Then
                VLabel.Multiline = True
                VLabel.ScrollBars = ScrollBars.Both
                Me.Height = 2 * Me.Height
            End If
            VLabel.Text = mValueOrigine
        End If
        IsLock = False

    End Sub

    ''' <summary>
    ''' V must not be Nothing, because IndexOf on it would throw. A multi-line value doubles the
    ''' height only when the box is still single-line.
    ''' </summary>
    Public Sub SetValue(ByVal V As String)
        mValueOrigine = V
        Me.HasChange = False
        VLabel.ForeColor = Color.Black
        If mValueOrigine.IndexOf(Chr(10)) > -1 Or mValueOrigine.IndexOf(Chr(13)) > -1 Then
            If VLabel.Multiline = False Then Me.Height = 2 * Me.Height
            VLabel.Multiline = True
            VLabel.ScrollBars = ScrollBars.Both
        End If
        VLabel.Text = mValueOrigine
    End Sub

    Public Sub SetWidthNom(ByVal W As Integer)
        VNom.Width = W
    End Sub


#End Region

#Region "Events"
    Private Sub VLabel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLabel.TextChanged
        ' Collapses only when the box is multi-line, not empty and free of CR and LF, so clearing
        ' the box keeps it expanded. CInt rounds the half to the nearest even integer, so 48 gives
        ' back 24 and 25 gives 12; ScrollBars keeps its setting.
        If VLabel.Multiline = True AndAlso VLabel.Text <> "" AndAlso (VLabel.Text.IndexOf(Chr(10)) = -1 And VLabel.Text.IndexOf(Chr(13)) = -1) Then
            VLabel.Multiline = False
            Me.Height = CInt(Me.Height / 2)
        End If
        ' The comparison runs after the layout check, so the colour and HasChange reflect the text
        ' whatever the box's shape.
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
            ' Re-expands before restoring the text when the original has line breaks, so the
            ' restored label gets the doubled height and multi-line layout again; TextChanged then
            ' sees line breaks and leaves it expanded.
            If VLabel.Multiline = False AndAlso mValueOrigine <> "" AndAlso (mValueOrigine.IndexOf(Chr(10)) > -1 Or mValueOrigine.IndexOf(Chr(13)) > -1) Then
                VLabel.Multiline = True
                VLabel.ScrollBars = ScrollBars.Both
                Me.Height = 2 * Me.Height
            End If
            VLabel.Text = mValueOrigine
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter expands a single-line box to multi-line with scroll bars and doubles the
            ' height; a box that is already multi-line is left unchanged.
            If VLabel.Multiline = False Then
                VLabel.Multiline = True
                VLabel.ScrollBars = ScrollBars.Both
                Me.Height = 2 * Me.Height
            End If
        End If
    End Sub
#End Region

#Region "Splitter Redimensionnement"
    Public Event WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)

    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
        SplitterEnCours = True
    End Sub

    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' x is relative to the splitter, so a splitter at 120 and a mouse 5 pixels inside give a
        ' name width of 125.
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
