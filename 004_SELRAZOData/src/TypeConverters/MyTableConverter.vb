Imports System.ComponentModel

Namespace TypeConverters
''' <summary>
''' Property-grid converter for MyTable values (chart data sources): the table shows as its file
''' name, or "(Aucune)" with no table; the text is not editable, the table is chosen through
''' MyTableUITypeEditor.
''' </summary>
Public Class MyTableConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then Return False
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            If TypeOf value Is MyTable AndAlso CType(value, MyTable).Fichier <> "" Then Return IO.Path.GetFileName(CType(value, MyTable).Fichier)
            Return "(Aucune)"
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
End Namespace
