' Supplies the Properties-window editing for two kinds of values: a bar style chosen by name from
' a drop-down picture list, and a graph-series set edited in a modal dialog and shown as an
' expandable entry. The bar editor hands the current name, the name list and matching images to
' ListeGraphControl, waits for the drop-down to close, then builds a new value from the chosen
' text. The series editor changes the existing object in place, while its converter gives the
' one-line summary, the sub-property order and the rebuild from sub-property values.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports Selrazo.Utilities
Imports Selrazo.Config.Symboles
Imports System.ComponentModel.Design.Serialization
Imports System.Security.Permissions
Imports System.CodeDom
Imports Selrazo.Config.Symboles.MySymbole

Namespace TypeConverters

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
         Public Class MyBarreConverterEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle( _
            ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overloads Overrides Function EditValue( _
            ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

            ' IWindowsFromsEditorService is supplied by the .Net framework, so you don't need to write your own implementation.
            Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService

            ' GetService yields Nothing when the editor runs outside a host that offers
            ' drop-downs; the value then comes back unchanged.
            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
              System.Windows.Forms.Design.IWindowsFormsEditorService)

            If Not (service Is Nothing) Then

                Dim BarreValue As MyBarre = CType(value, MyBarre)

                ' Create an instance of the UserControl that will be displayed in the dropdown editor
                Dim valueSelector As ListeGraphControl
                ' Names and images are paired by index inside ListeGraphControl, so both lists
                ' must keep the same order.
                Dim Liste As List(Of String) = MyBarre.GetListe(False)

                Dim Images As List(Of Bitmap) = MyBarre.GetListeImages

                ' Passing the current name makes the control preselect that row and return it when
                ' the user closes the list without picking.
                valueSelector = New ListeGraphControl(BarreValue.Nom, Liste, Images, service)

                ' Display the dropdown editor 
                service.DropDownControl(valueSelector)

                ' After the dropdown editor closes, create a structure corresponding to the value in dropdown and return it. 
                Return New MyBarre(valueSelector.Texte)

            End If

            Return value
        End Function

        Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            Dim width As Integer = CInt(e.Bounds.Width / 2)
            Dim height As Integer = CInt(e.Bounds.Height / 2)

            ' The symbol is made at 16x16 and then stretched to fill the whole value box.
            Dim Symb As Bitmap = MySymbole.GetBitmap("Barres3D", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(Symb, e.Bounds)

        End Sub

        Public Overloads Overrides Function GetPaintValueSupported( _
               ByVal context As ITypeDescriptorContext) As Boolean
            ' Return true if you implement PaintValue.
            Return True
        End Function
    End Class

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
      Public Class MyGraphSerieUITypeEditor
        Inherits UITypeEditor

        ' Indicates whether the UI type editor provides a 
        ' drop-down UI or a modal dialog box when the Properties 
        ' window calls the UITypeEditor.EditValue method.
        Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ' Displays the UI for value selection.
        Public Overloads Overrides Function EditValue( _
            ByVal context As ITypeDescriptorContext, _
            ByVal provider As IServiceProvider, _
            ByVal value As Object) As Object

            ' The exact-type test sends subclasses of MyGraphSerie, as well as Nothing, back
            ' unchanged without a dialog.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyGraphSerie) Then
                Return value
            End If

            ' Uses the IServiceProvider to get the IWindowsFormsEditorService.
            Dim svc As System.Windows.Forms.Design.IWindowsFormsEditorService = CType( _
                provider.GetService( _
                    GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
                        System.Windows.Forms.Design.IWindowsFormsEditorService)

            If Not (svc Is Nothing) Then
                'Use a Windows Forms modal dialog box for the UI.
                If TypeOf value Is MyGraphSerie Then
                    ' Using disposes the dialog after its result has been read, including on the
                    ' early Return inside the block.
                    Using editForm As New Selrazo.Utilities.Formes.Proprietes.DataSerie(CType(value, MyGraphSerie).Series)

                    If (svc.ShowDialog(editForm) = DialogResult.OK) Then
                        ' The new series are written into the existing object, so the same
                        ' reference is returned and the change is made by mutation, not
                        ' replacement.
                        CType(value, MyGraphSerie).Series = editForm.mSeries
                    End If

                    Return CType(value, MyGraphSerie)
                    End Using

                End If

            End If

            Return value
        End Function


        Public Overloads Overrides Function GetPaintValueSupported( _
               ByVal context As ITypeDescriptorContext) As Boolean
            ' Return True if you implement PaintValue.
            Return False
        End Function

    End Class

    Public Class MyGraphSerieConverter
        Inherits ExpandableObjectConverter

        Public Overloads Overrides Function CanConvertTo(ByVal context As _
            ITypeDescriptorContext, ByVal destinationType As System.Type) _
            As Boolean

            If destinationType Is _
            GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overloads Overrides Function CanConvertFrom(ByVal context As _
        ITypeDescriptorContext, ByVal sourceType As System.Type) _
        As Boolean

            ' Refusing strings keeps the grid from offering free-text entry, so the value can only
            ' be changed through its sub-properties or the dialog.
            If (sourceType Is GetType(String)) Then
                Return False
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function


        Public Overloads Overrides Function ConvertTo(ByVal context As _
                ITypeDescriptorContext, ByVal culture As _
                System.Globalization.CultureInfo, ByVal value As Object, _
                ByVal destinationType As System.Type) As Object

            ' The summary shown in the grid lists every series name in the order the collection
            ' enumerates them, e.g. series A, B and C give "A, B, C".
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyGraphSerie Then
                Dim mesSeries As MySeries = CType(value, MyGraphSerie).Series

                If mesSeries.Count > 0 Then
                    ' The upper bound is Count - 1, so the array holds exactly one slot per entry.
                    Dim liste(mesSeries.Count - 1) As MySerie
                    Dim i As Integer = 0
                    ' MySeries enumerates as DictionaryEntry pairs, and each series is the entry's
                    ' Value.
                    For Each o As DictionaryEntry In mesSeries
                        liste(i) = CType(o.Value, MySerie)
                        i += 1
                    Next

                    Dim s As String = liste(0).Nom
                    For j As Integer = 1 To liste.Length - 1
                        Dim serie As MySerie = liste(j)
                        s &= ", " & serie.Nom
                    Next

                    Return s
                Else
                    ' An empty series set is shown as "(Vide)" instead of an empty string.
                    Return "(Vide)"
                End If

            End If

            If destinationType Is GetType(InstanceDescriptor) Then
                'Implement this only if you need to generate code in the Visual Studio designer 
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function GetProperties(ByVal context As _
        ITypeDescriptorContext, ByVal value As Object, _
        ByVal attributes As Attribute()) As _
        PropertyDescriptorCollection

            Dim pdc As PropertyDescriptorCollection = _
              TypeDescriptor.GetProperties( _
              GetType(MyGraphSerie), attributes)
            ' These five names come first, in this order, and any other properties follow
            ' alphabetically.
            Dim sortOrder() As String = _
                New String() {"X", "Series", "Group", "Labels", "Bounds"}
            pdc.Sort(sortOrder)
            Return pdc

        End Function
        Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Returning True makes the grid rebuild the whole value through CreateInstance whenever
        ''' one sub-property is edited.
        ''' </summary>
        Public Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, _
              ByVal propertyValues As System.Collections.IDictionary) As Object
            ' The dictionary keys are the property names, so they must match the names of the
            ' MyGraphSerie properties exactly.
            Dim X As MySerie = CType(propertyValues.Item("X"), MySerie)
            Dim Series As MySeries = CType(propertyValues.Item("Series"), MySeries)
            Dim Group As MySerie = CType(propertyValues.Item("Group"), MySerie)
            Dim Labels As MySerie = CType(propertyValues.Item("Labels"), MySerie)
            Dim Bounds As MySerie = CType(propertyValues.Item("Bounds"), MySerie)
            Return New MyGraphSerie(X, Series, Group, Labels, Bounds)
        End Function
    End Class

End Namespace
