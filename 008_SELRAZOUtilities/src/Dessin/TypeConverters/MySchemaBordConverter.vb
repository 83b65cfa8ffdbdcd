' Lets a property grid show a MySchemaBord as its name and set it by typing a name. ConvertTo
' reduces the schema to Nom. ConvertFrom looks the text up in the MySchemaBords.Instance registry
' and returns the registry's entry, so only names already present there are accepted.
#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports Selrazo.Utilities.Schemas

#End Region

Namespace Dessin.TypeConverters

    Public Class MySchemaBordConverter : Inherits TypeConverter

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

                CanConvertTo = True

            Else
                CanConvertTo = MyBase.CanConvertTo(context, destinationType)
            End If

        End Function

        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

            ' Accepting strings is what lets the grid edit the value as text and pass it through
            ' ConvertFrom.
            If sourceType Is GetType(String) Then

                CanConvertFrom = True

            Else
                CanConvertFrom = MyBase.CanConvertFrom(context, sourceType)
            End If

        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

            ' Only the name is shown, so two schemas with the same Nom display identically.
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySchemaBord Then

                Dim Schema As MySchemaBord = value

                'Se limiter au nom du Schema et non à ses valeurs
                'donc à ses composants
                Return Schema.Nom.ToString()

            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

            If TypeOf value Is String Then

                Dim Schema As String = CStr(value)

                ' A name absent from the registry is rejected with the ArgumentException below; no
                ' new schema is created.
                If (MySchemaBords.Instance.ContainsKey(Schema)) Then

                    Dim mSchemaBord As MySchemaBord = CType(MySchemaBords.Instance(Schema), MySchemaBord)
                    ' The result is set through the function name, and Exit Function skips the
                    ' throw that follows.
                    ConvertFrom = mSchemaBord

                    Exit Function

                End If

                Throw New ArgumentException("Le schéma de bordures '" & Schema & "' n'est pas valide !")

            Else

                Return MyBase.ConvertFrom(context, culture, value)

            End If

        End Function

    End Class

End Namespace
