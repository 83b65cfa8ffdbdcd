' Turns a MySpline into its Nom for display and refuses conversion from a string, so text cannot
' be parsed back into a MySpline here. All other requests are left to the base TypeConverter.
Imports System.ComponentModel
Imports Selrazo.Config
Imports System.ComponentModel.Design.Serialization
Imports Selrazo.Config.Symboles
Namespace TypeConverters
    Public Class MySplineConverter
        Inherits TypeConverter
        Public Sub New()
        End Sub
        ''' <summary>
        ''' InstanceDescriptor is accepted explicitly. Any other target is decided by the base
        ''' class.
        ''' </summary>
        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function
        ''' <summary>
        ''' Strings are always refused, and the base class is asked only about other source types.
        ''' </summary>
        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return False
            End If

            Return MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' The display text of a MySpline is just its Nom.
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySpline Then
                Dim utsl As MySpline = CType(value, MySpline)
                Return utsl.Nom
            Else
                If destinationType Is GetType(InstanceDescriptor) Then
                End If
            End If
            ' Other target types, or values that are not a MySpline, get the base behaviour.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function


    End Class
End Namespace
