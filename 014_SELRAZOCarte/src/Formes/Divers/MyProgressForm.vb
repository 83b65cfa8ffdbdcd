' Wraps a progress bar named PB in a topmost, double-buffered form so other code can set its
' range, position and step and then advance it. Property setters write straight to PB and discard
' any exception. PerformStep and Incremente call themselves again through PB.Invoke when run off
' the thread that owns the bar. IsLoad turns true once the Load event has run.
Imports Selrazo.Windows.Forms

Namespace Formes.Divers
Public Class MyProgressForm
    Inherits MyToolBoxStyleProg

    Private mMinimum As Integer = 0
    Private mMaximum As Integer = 100
    Private mValue As Integer = 1
    Public IsLoad As Boolean = False
    ''' <summary>
    ''' The paint style flags are set before InitializeComponent builds the child controls.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        InitializeComponent()
        TopMost = True
    End Sub

    Public Property Maximum() As Integer
        Get
            Return PB.Maximum
        End Get
        Set(ByVal value As Integer)
            Try
                If PB.InvokeRequired Then
                    PB.Maximum = value
                Else
                    PB.Maximum = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Property Minimum() As Integer
        Get
            Return PB.Minimum
        End Get
        Set(ByVal value As Integer)
            Try
                If PB.InvokeRequired Then
                    PB.Minimum = value
                Else
                    PB.Minimum = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public Property Value() As Integer
        Get
            Return PB.Value
        End Get
        Set(ByVal value As Integer)
            ' A value outside Minimum..Maximum makes PB throw; the catch leaves the bar where it
            ' was.
            Try
                If PB.InvokeRequired Then
                    PB.Value = value
                Else
                    PB.Value = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property PBStep() As Integer
        Get
            Return PB.Step
        End Get
        Set(ByVal value As Integer)
            Try
                If PB.InvokeRequired Then
                    PB.Step = value
                Else
                    PB.Step = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Sub PerformStep()
        If PB.InvokeRequired Then
            PB.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf PerformStep))
        Else
            PB.PerformStep()
        End If
    End Sub


    Public Sub Incremente(ByVal Value As Integer)
        If PB.InvokeRequired Then
            ' Invoke carries Value to the owning thread, where InvokeRequired is false and
            ' Increment runs, clamped to the bar's range.
            PB.Invoke(New System.Action(Of Integer)(AddressOf Incremente), Value)
        Else
            PB.Increment(Value)
        End If
    End Sub

    ''' <summary>
    ''' Resets the bar to a 0..max range that moves by 1 on each PerformStep, so max 50 fills after
    ''' 50 steps. Exceptions here are not caught, unlike in the property setters.
    ''' </summary>
    Public Sub InitialiseProgressBar(ByVal max As Integer)
        PB.Maximum = max
        PB.Minimum = 0
        PB.Value = 0
        PB.Step = 1
    End Sub
    Private Sub MyProgressForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        IsLoad = True
    End Sub
End Class
End Namespace
