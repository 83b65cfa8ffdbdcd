' Provides a drop-down editor and a value-box symbol for MyOrdonnee properties in the property
' grid. EditValue loads MyOrdonnee's shared names and images into a ListeGraphControl, which also
' receives the current Nom and the editor service. After the drop-down closes, it returns a new
' MyOrdonnee built from the control's text.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyOrdonneeConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' When no editor service exists, value is returned unchanged. Otherwise value must be a
    ''' MyOrdonnee for the cast to succeed.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim mysys As MyOrdonnee = DirectCast(value, MyOrdonnee)

            Dim names As List(Of String) = MyOrdonnee.GetListe(False)
            Dim images As List(Of Bitmap) = MyOrdonnee.GetListeImages()

            Dim uc As New ListeGraphControl(mysys.Nom, names, images, service)
            ' Execution waits here until the drop-down closes.
            service.DropDownControl(uc)

            Return New MyOrdonnee(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Grille"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            ' The symbol is fixed by nomgf and avecIcone, so every MyOrdonnee value shows the same
            ' picture, stretched into e.Bounds.
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            e.Graphics.DrawImage(image, e.Bounds)

    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
