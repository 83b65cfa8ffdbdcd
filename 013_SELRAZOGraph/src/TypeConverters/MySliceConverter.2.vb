' Lets a property grid edit MySlice and MySpline values through a drop-down list, and show them as
' text. Each editor builds the list of known names from GetListe(False) and ImageListeImages,
' hosts a ListeGraphControl in the editor service's drop-down, and turns the chosen text into a
' new value object. The paired converters render a value as its Nom string and refuse to be built
' from a string, so the drop-down editor is the way a new value gets chosen.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Security.Permissions
Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports SELRAZO.Config.Symboles.mySymbole

Namespace TypeConverters

    ''' <summary>
    ''' Drop-down editor for MySlice properties. It also draws a small symbol in front of the value
    ''' in the grid.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
  Public Class MySliceConverterEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        ''' <summary>
        ''' Without an editor service, the value comes back unchanged. Otherwise the drop-down
        ''' blocks until closed, with the current Nom preselected. A new MySlice is then built from
        ''' the control's Texte, even when the same entry was kept.
        ''' </summary>
        Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If (Not editorService Is Nothing) Then
                Dim P As MySlice = CType(value, MySlice)
                Dim Slices As ArrayList = MySlice.GetListe(False)
                Dim Images As ArrayList = MySlice.ImageListeImages
                Dim kf As New ListeGraphControl(P.Nom, Slices, Images, editorService)
                editorService.DropDownControl(kf)
                Return New MySlice(kf.Texte)
            End If

            Return value

        End Function

        ''' <summary>
        ''' Draws the 16x16 Extrusion symbol at the cell's top-left corner without scaling it to
        ''' e.Bounds.
        ''' </summary>
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim l As Integer = e.Bounds.Width / 2
            Dim t As Integer = e.Bounds.Height / 2
            Dim B As Bitmap = SELRAZO.Config.Symboles.MySymbole.GetBitmap("Extrusion", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(B, 0, 0)

        End Sub

        ''' <summary>
        ''' Returning True makes the grid call PaintValue for each cell.
        ''' </summary>
        Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Shows a MySlice as its Nom in the grid. A string source is refused, so the text cannot be
    ''' typed in.
    ''' </summary>
    Public Class MySliceConverter
        Inherits TypeConverter


        Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            ' Refusing string input leaves the text box read-only, so the value can only be
            ' changed through the drop-down editor.
            If sourceType Is GetType(String) Then
                Return False
            End If

            Return MyBase.CanConvertFrom(context, sourceType)


        End Function

        ''' <summary>
        ''' Only the MySlice-to-string case is handled here. Every other conversion goes to the base
        ''' TypeConverter.
        ''' </summary>
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySlice Then
                Dim Lg As MySlice = CType(value, MySlice)
                Return Lg.Nom
            End If

            If destinationType Is GetType(InstanceDescriptor) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function

    End Class


    ''' <summary>
    ''' Drop-down editor for MySpline properties. It works the same way as the MySlice editor but
    ''' uses the spline list and symbol.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MySplineConverterEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        ''' <summary>
        ''' Returns the value unchanged when no editor service exists. Otherwise it shows the spline
        ''' list with the current Nom and builds a new MySpline from the selected text.
        ''' </summary>
        Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If (Not editorService Is Nothing) Then
                Dim P As MySpline = CType(value, MySpline)
                Dim Splines As ArrayList = MySpline.GetListe(False)
                Dim Images As ArrayList = MySpline.ImageListeImages
                Dim kf As New ListeGraphControl(P.Nom, Splines, Images, editorService)
                editorService.DropDownControl(kf)
                Return New MySpline(kf.Texte)
            End If

            Return value

        End Function

        ''' <summary>
        ''' Unlike the slice editor, this stretches the 16x16 Spline symbol to fill e.Bounds.
        ''' </summary>
        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim l As Integer = e.Bounds.Width / 2
            Dim t As Integer = e.Bounds.Height / 2
            Dim B As Bitmap = SELRAZO.Config.Symboles.MySymbole.GetBitmap("Spline", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(B, e.Bounds)
        End Sub

        Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Shows a MySpline as its Nom. String input is refused, so edits must go through the drop-down
    ''' editor.
    ''' </summary>
    Public Class MySplineConverter
        Inherits TypeConverter

        Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            If sourceType Is GetType(String) Then
                Return False
            End If

            Return MyBase.CanConvertFrom(context, sourceType)

        End Function

        ''' <summary>
        ''' Handles only MySpline to string by returning Nom. All other cases go to the base
        ''' converter.
        ''' </summary>
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MySpline Then
                Dim Lg As MySpline = CType(value, MySpline)
                Return Lg.Nom
            End If

            If destinationType Is GetType(InstanceDescriptor) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        End Function
    End Class

End Namespace
