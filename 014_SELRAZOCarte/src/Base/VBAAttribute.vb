' Declares three attribute classes, each holding one flag set by its constructor and read back
' through a read-only property.
Namespace Base
<VBA(False), AttributeUsage(AttributeTargets.All)> _
  Public Class VBAAttribute
    Inherits System.Attribute
    Private mVisible As Boolean = False
    Public Sub New(ByVal VBAVisible As Boolean)
      mVisible = VBAVisible
    End Sub
    ''' <summary>
    ''' Reports the value given to the constructor; the class carries no other logic.
    ''' </summary>
    Public ReadOnly Property Visible() As Boolean
      Get
        Return mVisible
      End Get
    End Property
  End Class
  <AttributeUsage(AttributeTargets.Method), VBA(False)> _
  Public Class SurchargeAttribute
    Inherits System.Attribute
    Private mSurcharge As Boolean = False
    Public Sub New(ByVal Surcharge As Boolean)
      mSurcharge = Surcharge
    End Sub
    Public ReadOnly Property IsSurcharge() As Boolean
      Get
        Return mSurcharge
      End Get
    End Property
  End Class
  <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Field), VBA(False)> _
 Public Class NonSerialisableAttribute
    Inherits System.Attribute
    Private mNonSerialisable As Boolean = False
    ''' <summary>
    ''' Without an argument, the attribute marks its target as not serialisable.
    ''' </summary>
    Public Sub New()
      mNonSerialisable = True

    End Sub
    Public Sub New(ByVal NonSerialisable As Boolean)
      mNonSerialisable = NonSerialisable
    End Sub
    ''' <summary>
    ''' Returns the inverse of the stored flag, so NonSerialisable(False) reports IsSerialisable
    ''' True.
    ''' </summary>
    Public ReadOnly Property IsSerialisable() As Boolean
      Get
        Return Not mNonSerialisable

      End Get
    End Property
  End Class
End Namespace
