Imports System.ComponentModel
Imports System.Globalization

Namespace Dessin.TypeConverters
    ''' <summary>
    ''' Shows a MyTexte in the grid by its font, as MyPuceConverter shows a bullet. Text is refused,
    ''' so the text style is changed only through MyTexteUITypeEditor.
    ''' </summary>
    Public Class MyTexteConverter
        Inherits TypeConverter
        Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then Return False
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyTexte Then
                Dim T As MyTexte = CType(value, MyTexte)
                Return T.F.Name & "; " & T.F.Size.ToString & "pt"
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
End Namespace
