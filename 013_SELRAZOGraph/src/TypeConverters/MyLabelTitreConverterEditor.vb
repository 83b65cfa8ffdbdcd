' Edits MyLabelTitre properties in the property grid through a drop-down list and paints a fixed
' symbol in the value box. The list shows MyLabelTitre's shared names and images. Once the
' drop-down closes, the text picked in the control becomes a new MyLabelTitre that replaces the
' old value.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyLabelTitreConverterEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' DropDown tells the grid to show an arrow button that opens EditValue's list under the
    ''' property.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Returns value untouched if the provider offers no editor service. A value of another type
    ''' makes DirectCast throw.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim mylabel As MyLabelTitre = DirectCast(value, MyLabelTitre)

            Dim names As List(Of String) = MyLabelTitre.GetListe(False)
            Dim images As List(Of Bitmap) = MyLabelTitre.GetListeImages()

            Dim uc As New ListeGraphControl(mylabel.Nom, names, images, service)
            service.DropDownControl(uc)

            Return New MyLabelTitre(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Texte"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            ' Drawn at its own size from the top-left corner of e.Bounds.
            e.Graphics.DrawImage(image, e.Bounds.X, e.Bounds.Y)
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
