' Lets FontCONFIG be edited in a property grid and persisted by the designer. ConvertTo turns a
' value into a "colour name;style number" string, or into an InstanceDescriptor for the
' two-argument constructor. ConvertFrom parses that string back. GetProperties lists Couleur then
' Style as expandable sub-properties. CreateInstance builds a new FontCONFIG from their edited
' values whenever the grid needs a fresh object.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Collections
Imports System.Reflection
Namespace TypeConverters


Public Class FontCONFIGConverter
    Inherits ExpandableObjectConverter


    Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        ' InstanceDescriptor support lets designer serialization write a constructor call for the
        ' value.
        If destinationType Is GetType(InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function


    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        Dim cf As FontCONFIG
        If destinationType Is GetType(String) And TypeOf value Is FontCONFIG Then
            cf = CType(value, FontCONFIG)

            ' Bold plus Italic is style value 3, so Color.Red with that style becomes "Red;3".
            ' Color.Name writes a colour without a known name as eight hex digits of its ARGB
            ' value.
            Return cf.Couleur().Name + ";" + CInt(cf.Style()).ToString()

        ElseIf destinationType Is GetType(InstanceDescriptor) And TypeOf value Is FontCONFIG Then
            cf = CType(value, FontCONFIG)
            Dim ci As ConstructorInfo = GetType(FontCONFIG).GetConstructor(New Type() {GetType(Color), GetType(FontStyle)})
            Return New InstanceDescriptor(ci, New Object() {cf.Couleur(), cf.Style()})

        Else

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If

    End Function

    Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)

    End Function


    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            ' The string needs at least two parts separated by ';', otherwise values(1) is out of
            ' range.
            Dim values As String() = s.Split(New [Char]() {";"})

            Dim col As Color = Color.FromName(values(0))
            Dim argb As Integer
            ' An unknown name gives a colour that is not a known colour, so hex text such as
            ' ff123456 goes through TryParse and FromArgb and yields the same ARGB value back.
            If Not col.IsKnownColor AndAlso Integer.TryParse(values(0), NumberStyles.HexNumber, CultureInfo.InvariantCulture, argb) Then
                col = Color.FromArgb(argb)
            End If

            ' VB converts numeric text such as "3" into the matching FontStyle value.
            Return New FontCONFIG(col, CType(values(1), FontStyle))
        End If
        ' Non-string input returns Nothing instead of falling back to the base converter.
        Return Nothing

    End Function


    Public Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection

        Dim propertyDescriptorCollection As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(FontCONFIG), attributes)

        ' Sort by the order defined above.
        propertyDescriptorCollection.Sort(New String(1) {"Couleur", "Style"})

        Return propertyDescriptorCollection

    End Function

    Public Overloads Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean

        Return True

    End Function

    Public Overloads Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, ByVal propertyValues As IDictionary) As Object

        ' The dictionary keys must match the property names exactly.
        Dim col As Color = CType(propertyValues("Couleur"), Color)
        Dim stl As FontStyle = CType(propertyValues("Style"), FontStyle)
        Dim fC As New FontCONFIG(col, stl)
        Return fC

    End Function
End Class
End Namespace
