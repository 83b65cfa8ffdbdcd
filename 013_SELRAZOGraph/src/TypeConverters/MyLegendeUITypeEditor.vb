' Provides the property-grid editor for MyLegend values: a drop-down list to choose a legend by
' name, and a preview painted from the legend itself. EditValue takes the names and images from
' MyLegend's shared lists, shows them in a ListeGraphControl through the editor service, and
' returns a new MyLegend built from the chosen text.
Imports System.Drawing.Design
Imports Selrazo.Config.Symboles
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyLegendeUITypeEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim mylegende As MyLegend = DirectCast(value, MyLegend)

            Dim names As List(Of String) = MyLegend.GetListe(False)
            Dim images As List(Of Bitmap) = MyLegend.GetListeImages()

            Dim uc As New ListeGraphControl(mylegende.Nom, names, images, service)
            ' Returns only after the drop-down is closed, which is why uc.Texte can be read
            ' straight after.
            service.DropDownControl(uc)

            Return New MyLegend(uc.Texte)
        End If
        Return value

    End Function


    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))

        Dim ms As MyLegend

        ' Any other value, including Nothing, leaves the preview box blank.
        If TypeOf e.Value Is MyLegend Then
            ms = DirectCast(DirectCast(e.Value, MyLegend).Clone, MyLegend)

            ' Fills e.Bounds using the background interior of the cloned legend, so the preview
            ' follows the current value.
            ms.Back.Interieur.DrawRectangle(e.Graphics, e.Bounds)

        End If
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
