' Shows one variable's name and lets the user edit its value as text, turning the text red when it
' differs from the value the control was given. Load and SetValue fill the box and make it
' multiline at double height when the value holds line breaks, while TextChanged trims character
' values, shrinks the box again once the breaks are gone and sets HasChange. Leaving the box runs
' Valide to normalise numeric input. Dragging the splitter with the left button resizes the name
' label and raises WidthNomChange for the container.
Imports Selrazo.Parseur
Imports Selrazo.Config.Symboles
Imports Selrazo.Windows.Forms
Namespace Formes
Partial Public Class MyVariableValeurCtrl
  Inherits System.Windows.Forms.UserControl
  ''' <summary>
  ''' TextChanged, Valide and KeyDown read its type without a Nothing check, so it must be set
  ''' before the user types.
  ''' </summary>
  Public mVar As MyVariable
  Dim Vars As MyVariables
  Dim IsLock As Boolean = True
  Public HasChange As Boolean = False
  ''' <summary>
  ''' Baseline that edits are compared against and that Escape restores.
  ''' </summary>
  Dim mValueOrigine As String
  ''' <summary>
  ''' When True, DrawIcone draws the identifier symbol whatever the variable type.
  ''' </summary>
  Dim mIsID As Boolean = False
  Dim mToolTip As ToolTip
  Dim SplitterEnCours As Boolean = False

  Public Sub New()
    MyBase.New()

    InitializeComponent()
  End Sub
  Public Sub New(ByVal V As MyVariable, ByVal Value As String, ByVal IsID As Boolean)
    MyBase.New()

    InitializeComponent()
    mVar = V
    mValueOrigine = Value
    mIsID = IsID
  End Sub

  Private Sub MyVariableCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If Not mVar Is Nothing Then
      If mVar.Label <> "" Then
        mToolTip = New ToolTip
        mToolTip.InitialDelay = 50
        mToolTip.AutoPopDelay = 2000
        mToolTip.Active = True
        mToolTip.SetToolTip(VNom, mVar.Label)
      End If
      'DOCK
      If MyVariable.IsTypeNumeric(mVar.mType) Then
        Me.Width = 300
        VValue.Width = 150
      End If
      'DOCK
      VNom.Text = mVar.Nom
      ' Comparing a String to Nothing with = is also true for "", so both end up as "" and the
      ' IndexOf calls below cannot fail.
      If mValueOrigine = Nothing Then mValueOrigine = "" 'Sous mono.net il y a des valeurs nothing
      ' The box is only expanded if it is not multiline already, so the height is doubled once,
      ' for example 25 to 50, and TextChanged halves it later.
      If (mValueOrigine.IndexOf(Chr(10)) > -1 Or mValueOrigine.IndexOf(Chr(13)) > -1) AndAlso Not VValue.Multiline Then
        VValue.Multiline = True
        VValue.ScrollBars = ScrollBars.Both
        Me.Height = 2 * Me.Height
      End If
      ' Setting Text fires TextChanged, which compares against the baseline just stored and leaves
      ' HasChange False.
      VValue.Text = mValueOrigine
    End If
    IsLock = False
  End Sub
  Public Sub SetValue(ByVal V As String)
    ' The baseline is replaced before Text is set, so the TextChanged raised below sees the new
    ' value as unchanged.
    mValueOrigine = V
    If mValueOrigine = Nothing Then mValueOrigine = ""
    HasChange = False
    VValue.ForeColor = Color.Black
    If (mValueOrigine.IndexOf(Chr(10)) > -1 Or mValueOrigine.IndexOf(Chr(13)) > -1) AndAlso Not VValue.Multiline Then
      VValue.Multiline = True
      VValue.ScrollBars = ScrollBars.Both
      Me.Height = 2 * Me.Height
    End If
    VValue.Text = mValueOrigine
  End Sub
  Public Sub SetWidthNom(ByVal W As Integer)
    VNom.Width = W
  End Sub
  Private Sub MyVariableValeurCtrl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    If mToolTip IsNot Nothing Then
      mToolTip.Dispose()
      mToolTip = Nothing
    End If
  End Sub
  Private Sub VValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VValue.TextChanged
    If mVar.mType = MyVariable.TypeDeVariable.C Then
      ' For example, with Longueur 5, "abcdefg" becomes "abcde". Assigning Text runs this handler
      ' again, and that second pass finds the text within the limit.
      If VValue.Text.Length > mVar.Longueur Then
        VValue.Text = VValue.Text.Substring(0, mVar.Longueur)
      End If
    End If
    If VValue.Multiline Then
      ' Empty text keeps the multiline size, so clearing the box does not shrink it.
      If Not VValue.Text = "" Then
        If ((VValue.Text.IndexOf(Chr(10)) = -1) And (VValue.Text.IndexOf(Chr(13)) = -1)) Then
          VValue.Multiline = False
          ' CInt rounds half to even, so a height of 51 becomes 26.
          Me.Height = CInt(Me.Height / 2)
        End If
      End If
    End If
    If VValue.Text <> mValueOrigine Then
      HasChange = True
      VValue.ForeColor = Color.Red
    Else
      HasChange = False
      VValue.ForeColor = Color.Black
    End If
  End Sub
  Private Sub VValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VValue.Leave
    Valide()
  End Sub
  Public Sub Valide()
    If MyVariable.IsTypeNumeric(mVar.mType) Then
      ' A dot is turned into a comma, so "3.5" becomes "3,5". IsNumeric then judges the text by
      ' the current culture.
      VValue.Text = VValue.Text.Replace(".", ",")
      If Not IsNumeric(VValue.Text) Then
        ' Text that is not numeric is replaced by "," and the length check below is skipped.
        VValue.Text = ","
        Exit Sub
      End If
    End If
    If mVar.mType = MyVariable.TypeDeVariable.C Then
      If VValue.Text.Length > mVar.Longueur Then
        VValue.Text = VValue.Text.Substring(0, mVar.Longueur)
      End If
    End If
  End Sub
  Private Sub VValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VValue.KeyDown
    ' Escape restores the baseline through SetValue, which clears HasChange and the red colour.
    If e.KeyCode = Keys.Escape Then SetValue(mValueOrigine)
    If e.KeyCode = Keys.Enter Then
      ' Enter on a single-line character value opens the box to multiline at double height, so a
      ' line break can be typed.
      If mVar.mType = MyVariable.TypeDeVariable.C AndAlso VValue.Multiline = False Then
        VValue.Multiline = True
        VValue.ScrollBars = ScrollBars.Both
        Me.Height = 2 * Me.Height
      End If
    End If
  End Sub

  Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
    If Not mVar Is Nothing Then
      DrawIcone(e.Graphics)
    End If
  End Sub
  Public Sub DrawIcone(ByVal g As Graphics)
    If mIsID Then
      ' The 16-pixel icon is centred vertically. With a height of 25, (25-16)/2 is 4.5, which CInt
      ' rounds to 4.
      MySymbole.DrawMIS(g, "Identifiants", True, New RectangleF(2, CInt((Me.Height - 16) / 2), 16, 16))
    Else
      If mVar.mType = MyVariable.TypeDeVariable.C Then
        MySymbole.DrawMIS(g, "Caractere", True, New RectangleF(2, CInt((Me.Height - 16) / 2), 16, 16))
      Else
        MySymbole.DrawMIS(g, "Numerique", True, New RectangleF(2, CInt((Me.Height - 16) / 2), 16, 16))
      End If
    End If
  End Sub

  Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
    SplitterEnCours = True
  End Sub

  Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
    ' e.X is relative to the splitter, so adding its Location.X gives the pointer position in the
    ' control. Subtracting the icon panel width gives the label width, for example 120+5-20=105.
    VNom.Width = Splitter.Location.X + x - P.Width
    RaiseEvent WidthNomChange(Me, VNom.Width)
  End Sub

  Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
    DeplacementSplitterEnCours(x, y)
    SplitterEnCours = False
    ' The event is raised a second time with the final width after the last move.
    RaiseEvent WidthNomChange(Me, VNom.Width)
  End Sub
  Public Event WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)

  ''' <summary>
  ''' Pressing the button only sets the flag. Resizing happens in MouseMove while the left button is
  ''' held.
  ''' </summary>
  Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
    If e.Button = MouseButtons.Left Then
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
    If e.Button = MouseButtons.Left Then
      DeplacementSplitterEnCours(e.X, e.Y)
    End If
  End Sub

  Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
    If e.Button = MouseButtons.Left Then
      DeplacementSplitterFin(e.X, e.Y)
    End If
  End Sub
End Class
End Namespace
