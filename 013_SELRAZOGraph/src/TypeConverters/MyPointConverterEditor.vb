' Supplies MyPoint properties with a drop-down editor in the property grid and a fixed symbol in
' the value box. EditValue lists MyPoint's shared names and images in a ListeGraphControl through
' the editor service and returns a new MyPoint created from the chosen text.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyPointConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Without an editor service the original value is handed back. With one, value must be a
    ''' MyPoint for the DirectCast to succeed.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim pt As MyPoint = DirectCast(value, MyPoint)

            Dim names As List(Of String) = MyPoint.GetListe(False)
            Dim images As List(Of Bitmap) = MyPoint.GetListeImages()

            Dim uc As New ListeGraphControl(pt.Nom, names, images, service)
            ' Waits for the drop-down to close before uc.Texte is read.
            service.DropDownControl(uc)

            Return New MyPoint(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Points"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            ' Drawn from the top-left of e.Bounds at the bitmap's own size rather than scaled into
            ' the box.
            e.Graphics.DrawImage(image, e.Bounds.X, e.Bounds.Y)

    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
