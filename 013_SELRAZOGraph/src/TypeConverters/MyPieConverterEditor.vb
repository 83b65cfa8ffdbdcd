' Edits MyPie properties in the property grid with a drop-down list and paints a fixed symbol next
' to the value. EditValue passes the current Nom and MyPie's shared names and images to a
' ListeGraphControl, shows it with the editor service, and makes a new MyPie from the chosen text.
Imports System.Drawing.Design
Imports Selrazo.Config
Imports System.ComponentModel

Namespace TypeConverters
''' <summary>
''' The declarative demand requires full trust of all callers whenever this editor's code runs.
''' </summary>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class MyPieConverterEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' DropDown makes the grid show an arrow button that calls EditValue.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If service IsNot Nothing Then
            Dim pie As MyPie = DirectCast(value, MyPie)

            Dim names As List(Of String) = MyPie.GetListe(False)
            Dim images As List(Of Bitmap) = MyPie.GetListeImages()

            Dim uc As New ListeGraphControl(pie.Nom, names, images, service)
            ' Control returns here only when the drop-down has closed.
            service.DropDownControl(uc)

            ' A new MyPie, not the edited pie, so the grid sees a different value.
            Return New MyPie(uc.Texte)
        End If
        Return value
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim image As Bitmap
        Dim x As Integer = CInt((e.Bounds.Width / 2))
        Dim y As Integer = CInt((e.Bounds.Height / 2))
        Dim nomgf As String = "Camembert"
        Dim avecIcone As Boolean = True

            Dim rect As New RectangleF(0, 0, 16, 16)
            image = Symboles.MySymbole.GetBitmap(nomgf, avecIcone, rect)
            ' Scaled to fill e.Bounds.
            e.Graphics.DrawImage(image, e.Bounds)
    End Sub

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
