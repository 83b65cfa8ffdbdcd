' Attaches a drop-down editor to MyLigne properties in the property grid and a fixed symbol to
' their value box. EditValue shows MyLigne's shared names and images in a ListeGraphControl
' through the editor service and turns the chosen text into a new MyLigne.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyLigneConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' If the provider returns no editor service, nothing is shown and value is returned as it was.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim ligne As MyLigne = DirectCast(value, MyLigne)

            Dim names As List(Of String) = MyLigne.GetListe(False)
            Dim images As List(Of Bitmap) = MyLigne.GetListeImages()

            Dim uc As New ListeGraphControl(ligne.Nom, names, images, service)
            service.DropDownControl(uc)

            ' Returning a new object instead of altering ligne lets the grid detect the change and
            ' set the property.
            Return New MyLigne(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Courbe"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            ' The bitmap is scaled to fill e.Bounds.
            e.Graphics.DrawImage(image, e.Bounds)
    End Sub

    ''' <summary>
    ''' True makes the grid reserve a small box left of the value text and call PaintValue for it.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
