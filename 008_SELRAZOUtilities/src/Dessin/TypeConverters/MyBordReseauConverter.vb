' Lets a property grid show a MyBord value as text built from its Color1 and DWidth1 members, and
' refuses typed text, so the value can only change through an editor. CanConvertFrom rejects
' strings before deferring to the base converter. ConvertTo produces the string form itself and
' leaves other destination types to the base class.
Imports System
Imports System.Globalization
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports Microsoft.VisualBasic

Namespace Dessin.TypeConverters
    Public Class MyBordReseauConverter
        Inherits System.ComponentModel.TypeConverter
        Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            ' Returning False for String stops the grid from accepting typed input, because
            ' nothing here parses the summary text back into a MyBord.
            If sourceType Is GetType(String) Then Return False

            Return MyBase.CanConvertFrom(context, sourceType)

        End Function

        Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyBord Then
                With CType(value, MyBord)
                    ' The colour comes first, then the width, joined by a bare comma: "C" and "2"
                    ' become "C,2". The culture argument is not applied to either value.
                    Return .Color1.ToString + "," + .DWidth1.ToString
                End With
            End If

            If (destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor)) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

    End Class
End Namespace
