' Type converters that show chart items in the property grid by their Nom. A generic base class
' does the work, and each one-line class fixes it to a single item type. CanConvertFrom answers
' False for strings, so text typed in the grid is refused. InstanceDescriptor is reported as a
' conversion target.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization

Namespace TypeConverters
    ''' <summary>
    ''' Shows a chart style in the property grid by its Nom, as MySliceConverter does for slices.
    ''' Text is refused, so a style is only chosen through the item's drop-down editor.
    ''' </summary>
    Public Class MyNomConverter(Of T)
        Inherits TypeConverter

        ''' <summary>
        ''' Only the answer of CanConvertTo changes here; any other target gets the base class
        ''' answer.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return False
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' The TypeOf test sends Nothing and values of any other type to the base conversion.
            If destinationType Is GetType(String) AndAlso TypeOf value Is T Then
                ' T has no constraint, so Nom is found on the object at run time through late
                ' binding.
                Return value.Nom
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

    ''' <summary>
    ''' Each class below fixes T to one item type; MyLegendeConverter uses MyLegend.
    ''' </summary>
    Public Class MyAbscisseConverter : Inherits MyNomConverter(Of MyAbscisse) : End Class
    Public Class MyBarreConverter : Inherits MyNomConverter(Of MyBarre) : End Class
    Public Class MyCadreConverter : Inherits MyNomConverter(Of MyCadre) : End Class
    Public Class MyCercleConverter : Inherits MyNomConverter(Of MyCercle) : End Class
    Public Class MyLabelConverter : Inherits MyNomConverter(Of MyLabel) : End Class
    Public Class MyLabelAbscisseConverter : Inherits MyNomConverter(Of MyLabelAbscisse) : End Class
    Public Class MyLabelOrdonneeConverter : Inherits MyNomConverter(Of MyLabelOrdonnee) : End Class
    Public Class MyLabelTitreConverter : Inherits MyNomConverter(Of MyLabelTitre) : End Class
    Public Class MyLegendeConverter : Inherits MyNomConverter(Of MyLegend) : End Class
    Public Class MyLigneConverter : Inherits MyNomConverter(Of MyLigne) : End Class
    Public Class MyOrdonneeConverter : Inherits MyNomConverter(Of MyOrdonnee) : End Class
    Public Class MyPieConverter : Inherits MyNomConverter(Of MyPie) : End Class
    Public Class MyPointConverter : Inherits MyNomConverter(Of MyPoint) : End Class
    Public Class MyRadarConverter : Inherits MyNomConverter(Of MyRadar) : End Class
End Namespace
