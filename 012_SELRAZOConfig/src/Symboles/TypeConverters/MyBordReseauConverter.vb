' Converts a MyBordReseau for the property grid and for designer code generation. It shows as an
' expandable entry with a one-line summary, and it can become an InstanceDescriptor that names the
' four-argument constructor and the values to pass it. Any other conversion falls through to
' ExpandableObjectConverter.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing

Namespace Symboles.TypeConverters
    Public Class MyBordReseauConverter
        Inherits ExpandableObjectConverter

 Public Sub New()
            MyBase.New()

        End Sub
 Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            ' Declaring InstanceDescriptor support lets the designer serializer ask ConvertTo for
            ' constructor-based code instead of setting properties one by one.
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)


        End Function
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then

                Return True
            End If

            Return MyBase.CanConvertFrom(context, sourceType)

        End Function
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' The summary shows only Color1 and DWidth1; the other properties appear when the
            ' entry is expanded.
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyBordReseau Then
                Dim BorderV As MyBordReseau = CType(value, MyBordReseau)
                Return "Color: " + BorderV.Color1.ToString & ", épaisseur: " &
               BorderV.DWidth1.ToString
            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Dim Ctor As System.Reflection.ConstructorInfo

                ' These types must match a public MyBordReseau constructor exactly and in this
                ' order, two Short widths then two Colors, or GetConstructor finds none.
                Dim aTypes() As Type = New Type(3) {}
                aTypes(0) = GetType(Short)
                aTypes(1) = GetType(Short)
                aTypes(2) = GetType(Color)
                aTypes(3) = GetType(Color)


                Ctor = GetType(MyBordReseau).GetConstructor(aTypes)
                Dim AValues() As Object = New Object(3) {}
                Dim aMgb As MyBordReseau
                aMgb = CType(value, MyBordReseau)
                ' Values follow the order of aTypes, so Largeur1 fills the first Short parameter
                ' and Couleur2 the last Color parameter.
                AValues(0) = aMgb.Largeur1
                AValues(1) = aMgb.Largeur2
                AValues(2) = aMgb.Couleur1
                AValues(3) = aMgb.Couleur2

                Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(Ctor, AValues)
            End If

            ' return base if we werent passed our type
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function 'ConvertTo

    End Class

End Namespace
