Imports System.Drawing.Design
Imports System.ComponentModel
Imports Selrazo.Utilities
Imports Selrazo.Config.Symboles
Imports System.ComponentModel.Design.Serialization
Imports System.Security.Permissions
Imports System.CodeDom
Imports Selrazo.Config.Symboles.MySymbole

Namespace TypeConverters

#Region "UITYPEEditor"

    ''' <summary>
    ''' Drop-down editor for picking an axis style by name from a list with preview images. The
    ''' property grid also draws a fixed 16x16 "Grille" symbol beside the value.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyAbscisseConverterEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle( _
          ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overloads Overrides Function EditValue( _
          ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

            ' IWindowsFromsEditorService is supplied by the .Net framework, so you don't need to write your own implementation.
            Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService
            Dim AbscisseValue As MyAbscisse

            service = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
              System.Windows.Forms.Design.IWindowsFormsEditorService)

            ' Without the editor service there is nowhere to host the drop-down, so the value
            ' comes back unchanged.
            If Not (service Is Nothing) Then

                'Cast Value to the type you expect to use when it is called.
                AbscisseValue = CType(value, MyAbscisse)

                ' Create an instance of the UserControl that will be displayed in the dropdown editor
                Dim valueSelector As ListeGraphControl
                Dim Liste As List(Of String) = MyAbscisse.GetListe(False)

                Dim Images As List(Of Bitmap) = MyAbscisse.GetListeImages

                ' The current Nom is passed so the list opens with it selected. Texte falls back
                ' to that name when nothing is selected, so closing without a pick rebuilds the
                ' same style.
                valueSelector = New ListeGraphControl(AbscisseValue.Nom, Liste, Images, service)

                ' Display the dropdown editor 
                service.DropDownControl(valueSelector)

                ' After the dropdown editor closes, create a structure corresponding to the value in dropdown and return it. 
                Dim Resultat As New MyAbscisse(valueSelector.Texte)
                valueSelector.Dispose()
                Return Resultat
            End If

            Return value
        End Function

        Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            Dim width As Integer = CInt(e.Bounds.Width / 2)
            Dim height As Integer = CInt(e.Bounds.Height / 2)

            Dim Symb As Bitmap = MySymbole.GetBitmap("Grille", True, New RectangleF(0, 0, 16, 16))
            ' The symbol is drawn at the top-left corner of the paint area.
            e.Graphics.DrawImage(Symb, e.Bounds.X, e.Bounds.Y)

        End Sub

        Public Overloads Overrides Function GetPaintValueSupported( _
               ByVal context As ITypeDescriptorContext) As Boolean
            ' Return true if you implement PaintValue.
            Return True
        End Function
    End Class

#End Region

End Namespace
