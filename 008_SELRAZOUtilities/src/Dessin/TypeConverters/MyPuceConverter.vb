' Lets a property grid show a MyPuce value as the text of its Puce member, and refuses typed
' input, so changes go through the editor. CanConvertFrom rejects strings before deferring to the
' base converter. ConvertTo returns Puce's own ToString for string requests and leaves every other
' destination type to the base class.
Imports System
Imports System.Globalization
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports Microsoft.VisualBasic

Namespace Dessin.TypeConverters
    Public Class MyPuceConverter
        Inherits TypeConverter
        Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            ' Rejecting String makes the grid cell read-only as text; the value can only be
            ' replaced through the editor.
            If sourceType Is GetType(String) Then Return False

            Return MyBase.CanConvertFrom(context, sourceType)

        End Function

        Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyPuce Then
                ' The text is whatever Puce's ToString returns, with no culture applied. A Puce
                ' that is Nothing would fail here.
                Return CType(value, MyPuce).Puce.ToString
            End If

            If (destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor)) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

    End Class
End Namespace
