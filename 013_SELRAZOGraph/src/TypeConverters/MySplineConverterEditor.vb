' Lets MySpline properties be edited from a drop-down list. EditValue fills a ListeGraphControl
' with the names and images that MySpline supplies and shows it through the grid's editor service.
' It builds a new MySpline from the chosen text and then disposes the control. PaintValue draws
' the "Spline" symbol beside the value, and GetPaintValueSupported turns that painting on.
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports Selrazo.Config.Symboles
Imports Selrazo.Windows.Forms.Design
Imports System.Security.Permissions
Imports Selrazo.Windows


Namespace TypeConverters
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MySplineConverterEditor
        Inherits UITypeEditor

        Public Sub New()

        End Sub

        ''' <summary>
        '''     This method lets the framework know you plan to show a custom UI when the UI
        '''     editor is invoked.
        ''' </summary>
        Overrides Function GetEditStyle(ByVal context As ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function
        Overrides Function EditValue(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
            Dim ssl As MySpline
            Dim lcli As List(Of String)
            Dim lbmp As List(Of Bitmap)
            Dim lco As ListeGraphControl

            ' Without this service there is no drop-down to show, so the original value is
            ' returned as is.
            editorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If Not editorService Is Nothing Then
                ssl = CType(value, MySpline)
                lcli = MySpline.GetListe(False)
                lbmp = MySpline.GetListeImages

                lco = New ListeGraphControl(ssl.Nom, lcli, lbmp, editorService)

                ' The Return expression is evaluated before Finally runs, so lco.Texte is read
                ' before the control is disposed. The control is also disposed if DropDownControl
                ' throws.
                Try
                    editorService.DropDownControl(lco)

                    Return New MySpline(lco.Texte)
                Finally
                    lco.Dispose()
                End Try
            End If

            Return value
        End Function
        Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
            Dim dw As Int32
            Dim dh As Int32

            dw = CInt(e.Bounds.Width / 2)
            dh = CInt(e.Bounds.Height / 2)
            Dim bmp As Bitmap
            ' A 16x16 symbol is drawn into the bounds given in e.
            bmp = MySymbole.GetBitmap("Spline", True, New RectangleF(0, 0, 16, 16))
            ' DrawImage stretches the 16x16 bitmap to the full e.Bounds.
            e.Graphics.DrawImage(bmp, e.Bounds)
        End Sub
        ''' <summary>
        ''' True tells the grid to call PaintValue.
        ''' </summary>
        Overrides Function GetPaintValueSupported(ByVal context As ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class
End Namespace
