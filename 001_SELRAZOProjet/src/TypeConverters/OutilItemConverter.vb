' A type converter that lets the designer write an OutilItem into generated code as New
' OutilItem(TypeOutil). CanConvertTo accepts InstanceDescriptor, and ConvertTo builds it from the
' item's tool type. Every other conversion goes to the base TypeConverter. Colours are not
' carried, and the item's Outil must be set.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Windows.Forms

Namespace TypeConverters
    Public Class OutilItemConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertTo(ByVal [context] As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(ByVal [context] As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(InstanceDescriptor) Then
                ' The item is rebuilt from its tool type, the one argument of its constructor.
                Dim ci As ConstructorInfo = GetType(OutilItem).GetConstructor(New Type() {GetType(TypeOutil)})
                Dim item As OutilItem = CType(value, OutilItem)
                ' item.Outil.Outil supplies the single constructor argument.
                Return New InstanceDescriptor(ci, New Object() {item.Outil.Outil})
            Else
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End If
        End Function

    End Class
End Namespace
