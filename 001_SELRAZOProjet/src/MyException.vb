''' <summary>
''' Defines two exception types that carry the object involved in a failure, alongside the message
''' and an optional inner exception. One holds a MyLien for link errors, the other an IOutil for
''' tool errors, and each exposes it read-only through Lien or Outil. The parameterless constructors
''' leave that object as Nothing.
''' </summary>
Friend Class MyLienException
    Inherits Exception

    Private mL As Outils.MyLien
    Public ReadOnly Property Lien() As Outils.MyLien
        Get
            Return mL
        End Get
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal message As String, ByVal L As Outils.MyLien)
        MyBase.New(message)
        mL = L
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception, ByVal L As Outils.MyLien)
        MyBase.New(message, inner)
        mL = L
    End Sub
End Class

Friend Class MyTransformerException
    Inherits Exception

    Private mIO As Interfaces.IOutil
    Public ReadOnly Property Outil() As Interfaces.IOutil
        Get
            Return mIO
        End Get
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal message As String, ByVal IO As Interfaces.IOutil)
        MyBase.New(message)
        mIO = IO
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As Exception, ByVal IO As Interfaces.IOutil)
        MyBase.New(message, inner)
        mIO = IO
    End Sub


End Class
