Imports System.Drawing.Design
Imports System.ComponentModel
Imports Selrazo.Config.Symboles

Namespace TypeConverters

#Region "UITYPEEditor"

    ''' <summary>
    ''' Drop-down editor for picking an axis-label style by name from a list with preview images,
    ''' with the "LabelsAxe" symbol drawn beside the value.
    ''' </summary>
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyLabelAbscisseConverterEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle( _
          ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overloads Overrides Function EditValue( _
          ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

            ' IWindowsFromsEditorService is supplied by the .Net framework, so you don't need to write your own implementation.
            Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService

            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
              System.Windows.Forms.Design.IWindowsFormsEditorService)

            ' Without the editor service the value is returned unchanged.
            If Not (service Is Nothing) Then

                Dim LabelAbscisseValue As MyLabelAbscisse = CType(value, MyLabelAbscisse)

                ' Create an instance of the UserControl that will be displayed in the dropdown editor
                Dim valueSelector As ListeGraphControl
                Dim Liste As List(Of String) = MyLabelAbscisse.GetListe(False)

                Dim Images As List(Of Bitmap) = MyLabelAbscisse.GetListeImages

                ' The current Nom preselects its row. Texte returns that name when nothing is
                ' selected, so closing without a pick keeps the same style.
                valueSelector = New ListeGraphControl(LabelAbscisseValue.Nom, Liste, Images, service)

                ' Display the dropdown editor 
                service.DropDownControl(valueSelector)

                ' After the dropdown editor closes, create a structure corresponding to the value in dropdown and return it. 
                Return New MyLabelAbscisse(valueSelector.Texte)
            End If

            Return value
        End Function

        Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            Dim width As Integer = CInt(e.Bounds.Width / 2)
            Dim height As Integer = CInt(e.Bounds.Height / 2)

            ' The symbol is drawn at 16x16, then scaled into the value box.
            Dim Symb As Bitmap = MySymbole.GetBitmap("LabelsAxe", True, New RectangleF(0, 0, 16, 16))
            e.Graphics.DrawImage(Symb, e.Bounds)

        End Sub

        Public Overloads Overrides Function GetPaintValueSupported( _
               ByVal context As ITypeDescriptorContext) As Boolean
            ' Return true if you implement PaintValue.
            Return True
        End Function

    End Class


#End Region

End Namespace
