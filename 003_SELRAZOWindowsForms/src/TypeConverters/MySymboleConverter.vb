' Converts MySymboleChoice values for display in a property grid. Converting to a string yields
' the wrapped Nom. Converting from a string is refused, so a name cannot be typed in as text.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports Selrazo.Config.Symboles

Namespace TypeConverters
Public Class MySymboleConverter
    Inherits TypeConverter

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        ' InstanceDescriptor is reported as a target, on top of whatever the base converter
        ' supports.
        If destinationType Is GetType(InstanceDescriptor) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        ' Answering False for String blocks text entry. Other source types are left to the base
        ' converter.
        If sourceType Is GetType(String) Then Return False
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(String) Then
            ' Only a MySymboleChoice going to String is handled here; every other pair goes to the
            ' base converter.
            If TypeOf (value) Is MySymboleChoice Then
                Return DirectCast(value, MySymboleChoice).Nom
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
End Namespace
