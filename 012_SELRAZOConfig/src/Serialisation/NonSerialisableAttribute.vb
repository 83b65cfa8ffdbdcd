' Marks a class or field that the reflection serialiser skips, because it keeps a field only while
' IsSerialisable is True.
Namespace Serialisation
<AttributeUsage(AttributeTargets.Class Or _
AttributeTargets.Field)> _
Public Class NonSerialisableAttribute
    Inherits Attribute

    Private mNonSerialisable As Boolean = False

    Public Sub New()
        MyBase.New()
        mNonSerialisable = True
    End Sub

    Public Sub New(ByVal NonSerialisable As Boolean)
        MyBase.New()
        mNonSerialisable = NonSerialisable
    End Sub

    ''' <summary>
    ''' The parameterless constructor yields False, and New(False) yields True.
    ''' </summary>
    Public ReadOnly Property IsSerialisable() As Boolean
        Get
            Return Not mNonSerialisable
        End Get
    End Property

End Class
End Namespace
