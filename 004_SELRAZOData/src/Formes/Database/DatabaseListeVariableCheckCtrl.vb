' Shows a scrollable list of check rows, one for each variable in a MyVariables collection, and
' passes their selection and check events on to the host. Open stores the collection and
' ChargeCtrl rebuilds the rows. Each row's Selected and CheckChanged events come back to
' SelectItem and CheckChangedCtrl, which update the sibling rows before raising this control's own
' event. Rows are looked up by variable name through GetControlByNameVar.
Imports System.ComponentModel
Imports Selrazo.Parseur

Namespace Formes.Database
Public Class DatabaseListeVariableCheckCtrl
  Inherits System.Windows.Forms.UserControl
  ''' <summary>
  ''' Set by Open. The rows are built from it, and the event handlers loop over it to reach every
  ''' row.
  ''' </summary>
  Friend mVars As MyVariables
  Dim mIsSingleCheck As Boolean = False

  Public Event Selected(ByVal Sender As DatabaseVariableCheckCtrl)
  Public Event CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl)
  Dim IsLock As Boolean = True
  Dim mSelectedCtrl As DatabaseVariableCheckCtrl = Nothing
  Public LockEventChargement As Boolean = False

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    IsLock = False
  End Sub

  Public Sub Open(ByVal Vs As MyVariables)
    mVars = Vs
    ChargeCtrl()
  End Sub

  Private Sub ChargeCtrl()
    ' Old rows are disposed before the panel is cleared, since Clear on its own only detaches
    ' them.
    For i As Integer = Panel1.Controls.Count - 1 To 0 Step -1
      If TypeOf Panel1.Controls(i) Is DatabaseVariableCheckCtrl Then Panel1.Controls(i).Dispose()
    Next
    Panel1.Controls.Clear()
    mSelectedCtrl = Nothing

    If mVars IsNot Nothing Then

      Me.SuspendLayout()
      ' Scrolling is off and layout is suspended while rows are added, so the panel lays out once
      ' at the end.
      Panel1.AutoScroll = False

      ' Each row docked to Top that is added later sits above the earlier ones. Adding from the
      ' last item down therefore puts item 0 at the top: with three items, item 2 is added first
      ' and ends up at the bottom.
      For i As Integer = mVars.Count - 1 To 0 Step -1
        Dim v As MyVariable = mVars.Item(i)
        Dim ctrl As DatabaseVariableCheckCtrl = New DatabaseVariableCheckCtrl(v)
        AddHandler ctrl.Selected, AddressOf SelectItem
        AddHandler ctrl.CheckChanged, AddressOf CheckChangedCtrl
        ctrl.Dock = DockStyle.Top
        Panel1.Controls.Add(ctrl)
      Next
      Panel1.AutoScroll = True
      Me.ResumeLayout()

      For i As Integer = 0 To mVars.Count - 1
        Dim v As MyVariable = mVars.Item(i)
        Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(v.Nom)
        ctrl.Invalidate(True)
      Next
    End If

  End Sub

  Private Sub CheckChangedCtrl(ByVal Sender As DatabaseVariableCheckCtrl)
    ' In single-check mode every other checked row is cleared, so at most the sender stays
    ' checked.
    If mIsSingleCheck Then
      For i As Integer = 0 To mVars.Count - 1
        Dim v As MyVariable = mVars.Item(i)
        Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(v.Nom)
        If ctrl IsNot Sender AndAlso ctrl.Checked Then
          ctrl.Checked = False
          ctrl.Invalidate(True)
        End If
      Next
    End If
    Sender.Invalidate(True)
    RaiseEvent CheckChanged(Sender)
  End Sub

  Private Sub SelectItem(ByVal Sender As DatabaseVariableCheckCtrl)

    ' Every other row is told to drop its highlight, so only the sender stays selected.
    For i As Integer = 0 To mVars.Count - 1
      Dim v As MyVariable = mVars.Item(i)
      Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(v.Nom)
      If ctrl IsNot Sender Then
        ctrl.UnSelectItem()
      End If
    Next

    mSelectedCtrl = Sender
    RaiseEvent Selected(Sender)
  End Sub

  ''' <summary>
  ''' Selecting a row this way also checks it. A name that matches no row is ignored.
  ''' </summary>
  Public Sub SetSelectedVariable(ByVal V As MyVariable)
    Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(V.Nom)
    If ctrl IsNot Nothing Then
      ctrl.SelectItem()
      mSelectedCtrl = ctrl
      ctrl.Checked = True
    End If
  End Sub

  Public Sub SetCheckedVariable(ByVal V As MyVariable)
    Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(V.Nom)
    If ctrl IsNot Nothing Then
      ctrl.Checked = True
    End If
  End Sub

  <DefaultValue("False"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
  Public Property IsSingleChecked() As Boolean
    Get
      Return mIsSingleCheck
    End Get
    Set(ByVal Value As Boolean)
      mIsSingleCheck = Value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property SelectedItem() As String
    Get
      ' This returns the Nom of the highlighted row. It returns "" when no row is selected or no
      ' list is open.
      If mVars IsNot Nothing AndAlso mSelectedCtrl IsNot Nothing Then Return mSelectedCtrl.mVar.Nom
      Return ""
    End Get
    Set(ByVal Value As String)
      ' The row is highlighted and then passed to SelectItem, which clears the other rows, records
      ' this one and raises Selected, just as a click would.
      Dim ctrl As DatabaseVariableCheckCtrl = GetControlByNameVar(Value)
      ctrl.SelectItem()
      SelectItem(ctrl)
    End Set
  End Property

#Region "Controls"
  ''' <summary>
  ''' Scans the panel's rows in order and compares each row's Nom. The first match is returned, and
  ''' Nothing comes back when no row has that name.
  ''' </summary>
  Private Function GetControlByNameVar(ByVal Nom As String) As DatabaseVariableCheckCtrl
    For Each ctrl As Control In Panel1.Controls
      If TypeOf ctrl Is DatabaseVariableCheckCtrl AndAlso DirectCast(ctrl, DatabaseVariableCheckCtrl).mVar.Nom = Nom Then
        Return ctrl
      End If
    Next
    Return Nothing
  End Function

  Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
    Dim rect As Rectangle = New Rectangle(0, 0, Panel1.Width, Panel1.Height)
    e.Graphics.FillRectangle(Brushes.White, rect)
  End Sub

#End Region


End Class
End Namespace
