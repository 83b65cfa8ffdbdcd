' Supplies property-grid editing for series. A modal editor opens a DataSerie dialog on a single
' MySerie or on a MySeries collection, and converters display both types by name. Both converters
' refuse text, so the values change only through the dialog, and its result replaces the property
' only when the dialog closes with OK. A collection is shown as the names of its entries joined
' with commas, or "(Vide)" when it holds none.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Formes.Proprietes
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Security.Permissions

Imports System.Drawing
Imports System.Drawing.Drawing2D

#End Region


Namespace TypeConverters

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class MySerieUITypeEditor : Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            ' Only the exact types MySerie and MySeries open the dialog; null or any other type,
            ' subclasses included, is returned as it came.
            If value Is Nothing OrElse (value.GetType IsNot GetType(MySerie) And value.GetType IsNot GetType(MySeries)) Then
                Return value
            End If

            'Charge l'éditeur pour l' UITypeEditor
            Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService _
              (GetType(IWindowsFormsEditorService)), _
            IWindowsFormsEditorService)

            ' Without the editor service, or when the dialog ends with anything but OK, execution
            ' falls through to the final Return value.
            If Not edSvc Is Nothing Then

                ' The same DataSerie form serves both cases through separate constructors, and the
                ' result is read from mSerie or mSeries to match what was passed in.
                If TypeOf value Is MySerie Then


                    Dim dca As DataSerie = New DataSerie(CType(value, MySerie))

                    'Instancie la forme et affiche en réponse OK (Dialog)
                    If edSvc.ShowDialog(dca) = DialogResult.OK Then

                        'En cas de réponse positive
                        'retourner la nouvelle valeur
                        Return dca.mSerie

                    End If

                Else

                    Dim dca As DataSerie = New DataSerie(CType(value, MySeries))

                    'Instancie la forme et affiche en réponse OK (Dialog)
                    If edSvc.ShowDialog(dca) = DialogResult.OK Then

                        'En cas de réponse positive
                        'retourner la nouvelle valeur
                        Return dca.mSeries

                    End If

                End If

            End If

            'Si aucun choix n'est fait, retourner l'ancienne valeur
            Return value

        End Function

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' False means the grid draws no preview swatch for series.
            Return False
        End Function

    End Class




#Region "Convertors"

    Public Class MySeriesConverter : Inherits TypeConverter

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

            If sourceType Is GetType(String) Then
                ' Refusing strings means the displayed names cannot be typed back into a
                ' collection.
                CanConvertFrom = False
            Else
                CanConvertFrom = MyBase.CanConvertFrom(context, sourceType)
            End If

        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object

            If destinationType Is GetType(String) AndAlso TypeOf value Is MySeries Then

                Dim mS As MySeries = CType(value, MySeries)
                Dim i As Integer = 0
                Dim newCollectionValues() As MySerie


                ' Entries are copied into an array in the collection's enumeration order, and each
                ' must be a DictionaryEntry holding a MySerie. The first name starts the string
                ' and the rest are appended after ", ", so series A, B and C show as "A, B, C".
                If mS.Count > 0 Then

                    ReDim newCollectionValues(mS.Count - 1)

                    For Each obj As DictionaryEntry In mS
                        newCollectionValues(i) = CType(obj.Value, MySerie)
                        i += 1
                    Next

                    Dim Str As String = newCollectionValues(0).Nom

                    For i = 1 To newCollectionValues.Length - 1

                        Dim mV As MySerie = CType(newCollectionValues(i), MySerie)
                        Str &= ", " & mV.Nom

                    Next

                    Return Str

                End If

                ' An empty collection shows as "(Vide)" rather than as an empty string.
                Return "(Vide)"

            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then



            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

    End Class

    ''' <summary>
    ''' Shows one MySerie by its name, as MySeriesConverter shows a collection. Text is refused, so
    ''' the values are changed only through MySerieUITypeEditor.
    ''' </summary>
    Public Class MySerieConverter : Inherits TypeConverter

        Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then Return False
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySerie Then
                ' Reads the mNom field directly, while the collection text uses Nom.
                Return CType(value, MySerie).mNom
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

    End Class
#End Region


End Namespace
