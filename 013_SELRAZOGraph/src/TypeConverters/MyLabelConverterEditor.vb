' Lets the property grid edit a MyLabel through a drop-down list. EditValue fills a
' ListeGraphControl with the names and images from MyLabel's shared lists, opens it through the
' editor service, and turns the chosen text into a new MyLabel. PaintValue draws the same symbol
' whatever the value is.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyLabelConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Without an editor service the value comes back unchanged. Otherwise value must be a MyLabel,
    ''' because DirectCast throws for any other type.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim lbl As MyLabel = DirectCast(value, MyLabel)

            Dim names As List(Of String) = MyLabel.GetListe(False)
            Dim images As List(Of Bitmap) = MyLabel.GetListeImages()

            Dim uc As New ListeGraphControl(lbl.Nom, names, images, service)
            ' Blocks until the drop-down closes, so uc.Texte already holds the user's choice on
            ' the next line.
            service.DropDownControl(uc)

            Return New MyLabel(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Etiquettes"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            ' Placed at the top-left of e.Bounds at the bitmap's own size rather than stretched to
            ' the box.
            e.Graphics.DrawImage(image, e.Bounds.X, e.Bounds.Y)
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
