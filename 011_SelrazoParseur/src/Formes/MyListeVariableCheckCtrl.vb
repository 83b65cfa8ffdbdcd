' Shows a MyVariables collection as a stack of MyVariableCheckCtrl children inside Panel1, and
' coordinates their selection and check state. Open stores the collection and rebuilds the
' children. Every later lookup finds a child by matching its variable's Nom, so the collection and
' the panel must stay in step. Each child's Selected and CheckChanged events are routed back here.
' Before the event is raised again to the host, the other children are unselected or, in
' single-check mode, unchecked.
Imports Selrazo.Parseur.Formes
Imports Selrazo.Library
Imports System.ComponentModel

Namespace Formes
Public Class MyListeVariableCheckCtrl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Open assigns this collection; the handlers below loop over it and expect each entry to have
    ''' a matching child in Panel1.
    ''' </summary>
    Friend mVars As MyVariables
    ''' <summary>
    ''' When True, checking one child unchecks every other child in CheckChangedCtrl.
    ''' </summary>
    Private mIsSingleCheck As Boolean = False


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Evènements"

    Public Event Selected(ByVal Sender As MyVariableCheckCtrl)
    Public Event CheckChanged(ByVal Sender As MyVariableCheckCtrl)

#End Region

#Region "Déclaration des propriétés"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("False")> _
    Public Property IsSingleChecked() As Boolean
        Get
            Return mIsSingleCheck
        End Get
        Set(ByVal value As Boolean)
            mIsSingleCheck = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public Property SelectedItem() As String
        Get
            ' Walks the variables in collection order and returns the Nom of the first one whose
            ' child has IsSupplementaire set; an empty string comes back when nothing is loaded or
            ' none is flagged.
            If Not mVars Is Nothing Then
                For i As Integer = 0 To mVars.Count - 1
                    Dim v As MyVariable = mVars.Item(i)
                    Dim ctrl As MyVariableCheckCtrl = Me.GetControlByNameVar(v.Nom)
                    If ctrl.mVar.IsSupplementaire Then
                        Return ctrl.mVar.Nom
                    End If
                Next
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            ' A name that is not loaded does nothing. Selecting it unselects all the others and raises
            ' Selected.
            Dim ctrl As MyVariableCheckCtrl = GetControlByNameVar(Value)
            If ctrl Is Nothing Then Return
            ctrl.SelectItem()
            Me.SelectItem(ctrl)
        End Set
    End Property

#End Region

#Region "Evènements Form"

    Private IsLock As Boolean = True

    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        IsLock = False

    End Sub

#End Region

    Public Sub Open(ByVal Vs As MyVariables)

        mVars = Vs
        ChargeCtrl()

    End Sub

    Public LockEventChargement As Boolean = False

#Region "Fonctions manipulation du contenu"

    Private Sub ChargeCtrl()
        Dim v As MyVariable
        Dim ctrl As MyVariableCheckCtrl
        ' Old children are disposed, back to front, before the panel is emptied, so their window
        ' handles are released before the list is rebuilt.
        For i As Integer = Panel1.Controls.Count - 1 To 0 Step -1
            Panel1.Controls(i).Dispose()
        Next
        Panel1.Controls.Clear()

        If Not mVars Is Nothing Then
            Me.SuspendLayout()
            ' Scrolling is off while adding, so the panel does not recompute its scroll range for
            ' each new child.
            Panel1.AutoScroll = False
            ' Children are added from last to first because with Dock Top the control added last
            ' is docked at the top, so the first variable ends up first on screen;
            ' IsSupplementaire is cleared on each variable as it is loaded.
            For i As Integer = Me.mVars.Count - 1 To 0 Step -1
                v = mVars.Item(i)
                v.IsSupplementaire = False
                ctrl = New MyVariableCheckCtrl(v)
                AddHandler ctrl.Selected, AddressOf Me.SelectItem
                AddHandler ctrl.CheckChanged, AddressOf Me.CheckChangedCtrl
                ctrl.Dock = System.Windows.Forms.DockStyle.Top
                Panel1.Controls.Add(ctrl)
            Next
            Panel1.AutoScroll = True
            Me.ResumeLayout()

            ' Each child is repainted once layout has resumed.
            For i As Integer = 0 To Me.mVars.Count - 1
                v = mVars.Item(i)
                ctrl = Me.GetControlByNameVar(v.Nom)
                ctrl.Invalidate(True)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Handles a child's CheckChanged; in single-check mode every other checked child is cleared
    ''' and repainted before the event is passed on with the original sender.
    ''' </summary>
    Private Sub CheckChangedCtrl(ByVal Sender As MyVariableCheckCtrl)
        If mIsSingleCheck Then
            For i As Integer = 0 To mVars.Count - 1
                Dim V As MyVariable = mVars(i)
                Dim ctrl As MyVariableCheckCtrl = GetControlByNameVar(V.Nom)
                If ctrl IsNot Sender Then
                    If ctrl.Checked Then
                        ctrl.Checked = False
                        ctrl.Invalidate(True)
                    End If
                End If
            Next
        End If

        Sender.Invalidate(True)
        RaiseEvent CheckChanged(Sender)
    End Sub

    ''' <summary>
    ''' Runs for a child's Selected event and from the SelectedItem setter: every child except
    ''' Sender is unselected, then Selected is raised.
    ''' </summary>
    Private Sub SelectItem(ByVal Sender As MyVariableCheckCtrl)
        For i As Integer = 0 To mVars.Count - 1
            Dim V As MyVariable = mVars(i)
            Dim ctrl As MyVariableCheckCtrl = GetControlByNameVar(V.Nom)
            If ctrl IsNot Sender Then
                ctrl.UnSelectItem()
            End If
        Next

        RaiseEvent Selected(Sender)
    End Sub

    ''' <summary>
    ''' Selects and checks the child for V by name, without unselecting the others or raising
    ''' Selected; an unknown name is ignored.
    ''' </summary>
    Public Sub SetSelectedVariable(ByVal V As MyVariable)
        Dim ctrl As MyVariableCheckCtrl = GetControlByNameVar(V.Nom)
        If ctrl IsNot Nothing Then
            ctrl.SelectItem()
            ctrl.Checked = True
        End If
    End Sub

    Public Sub SetCheckedVariable(ByVal V As MyVariable)
        Dim ctrl As MyVariableCheckCtrl = GetControlByNameVar(V.Nom)
        If ctrl IsNot Nothing Then
            ctrl.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Linear search of Panel1: with duplicate names the first child found wins, and Nothing comes
    ''' back when no child matches.
    ''' </summary>
    Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableCheckCtrl
        For Each C As Control In Panel1.Controls
            If TypeOf C Is MyVariableCheckCtrl Then
                If CType(C, MyVariableCheckCtrl).mVar.Nom = Nom Then
                    Return CType(C, MyVariableCheckCtrl)
                End If
            End If
        Next
        Return Nothing
    End Function

#End Region


    ''' <summary>
    ''' Paints the whole panel area white.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim r As New Rectangle(0, 0, Me.Panel1.Width, Me.Panel1.Height)
        e.Graphics.FillRectangle(Brushes.White, r)
    End Sub
End Class
End Namespace
