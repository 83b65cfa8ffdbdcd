' Gives MyRadar properties a drop-down editor in the property grid and a fixed symbol in the value
' box. EditValue fills a ListeGraphControl with the current Nom and MyRadar's shared names and
' images, opens it through the editor service, and returns a new MyRadar built from the text left
' in the control.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyRadarConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Returns value as received when no editor service is offered. Otherwise a value that is not a
    ''' MyRadar makes DirectCast throw.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim radar As MyRadar = DirectCast(value, MyRadar)

            Dim names As List(Of String) = MyRadar.GetListe(False)
            Dim images As List(Of Bitmap) = MyRadar.GetListeImages()

            Dim uc As New ListeGraphControl(radar.Nom, names, images, service)
            ' Blocks until the user closes the drop-down.
            service.DropDownControl(uc)

            ' Constructing a new MyRadar gives the grid a new reference to assign to the property.
            Return New MyRadar(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Radar"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            ' The icon is requested at 16 by 16 pixels and drawn scaled into e.Bounds.
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            e.Graphics.DrawImage(image, e.Bounds)
    End Sub

    ''' <summary>
    ''' True asks the grid to call PaintValue for the small box beside the value.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
