' Gives MyLabelOrdonnee properties a drop-down editor in the property grid and a symbol in the
' value box. EditValue lists the names and images from MyLabelOrdonnee's shared lists in a
' ListeGraphControl, shows it through the editor service, and builds a new MyLabelOrdonnee from
' the chosen text.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
''' <summary>
''' Every use of this class demands full trust from all callers on the stack under code access
''' security.
''' </summary>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyLabelOrdonneeConverterEditor
    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim mylabel As MyLabelOrdonnee = DirectCast(value, MyLabelOrdonnee)

            Dim names As List(Of String) = MyLabelOrdonnee.GetListe(False)
            Dim images As List(Of Bitmap) = MyLabelOrdonnee.GetListeImages()

            Dim uc As New ListeGraphControl(mylabel.Nom, names, images, service)
            service.DropDownControl(uc)

            ' A fresh instance rather than a change to mylabel, so the grid sees a new value to
            ' assign to the property.
            Return New MyLabelOrdonnee(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "LabelsAxe"
        Dim avecIcone As Boolean = True
        Dim rect As New RectangleF(0, 0, 16, 16)
        image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
        ' Stretched into the whole of e.Bounds, whatever size that box has.
        e.Graphics.DrawImage(image, e.Bounds)
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
