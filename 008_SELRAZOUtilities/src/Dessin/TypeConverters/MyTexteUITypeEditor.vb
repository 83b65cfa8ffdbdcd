' Opens a modal TexteSimple dialog from a property grid to edit a MyTexte, and draws the text's
' background as the grid's preview swatch. EditValue asks the provider for the Windows Forms
' editor service; without that service the value comes back unchanged.
#Region "Imports"

Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms

Imports Selrazo.Utilities.Formes.Proprietes

#End Region

Namespace Dessin.TypeConverters

    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class MyTexteUITypeEditor : Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            ' A null value, or anything whose exact type is not MyTexte, is returned
            ' unchanged.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyTexte) Then
                Return value
            End If

            'Charge l'éditeur pour l' UITypeEditor
            Dim edSvc As IWindowsFormsEditorService = CType _
                    (provider.GetService _
                    (GetType(IWindowsFormsEditorService)), _
                     IWindowsFormsEditorService)

            If Not edSvc Is Nothing Then

                Using dca As New TexteSimple(CType(value, MyTexte), True, False)
                    edSvc.ShowDialog(dca)
                    ' The form's mTexte is returned whatever the dialog was closed with; it is
                    ' read before the Using block disposes the form.
                    Return dca.mTexte
                End Using

            End If

            Return value

        End Function

        Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

            Dim w As Integer = e.Bounds.Width / 2
            Dim h As Integer = e.Bounds.Height / 2

            'Si de type MyTexte
            If TypeOf e.Value Is MyTexte Then

                ' The swatch is drawn from a clone rather than from the value the grid holds,
                ' filling the bounds with the Back interior.
                Dim t As MyTexte = CType(CType(e.Value, MyTexte).Clone(), MyTexte)
                t.Back.Interieur.DrawRectangle(e.Graphics, CType(e.Bounds, RectangleF))

            End If

        End Sub

        ''' <summary>
        ''' Returning True makes the grid call PaintValue for the small preview box.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

End Namespace
