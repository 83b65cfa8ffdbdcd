' Edits a MyBackground property in a modal BackZones dialog and paints a preview of it in the
' property grid. EditValue gets the editor service, builds the dialog from the whole background,
' and returns the dialog's mBack object. PaintValue draws the background into the thumbnail box
' along a rectangular path.
Imports System.Drawing
Imports Selrazo.Utilities.Formes.Proprietes
Imports Selrazo.Editeur.Draw.TypeUtil
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports System.Windows.Forms.Design
Imports System.Security.Permissions
Imports System.Drawing.Design

Namespace Dessin.TypeConverters
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyPathBackUITypeEditor
        Inherits UITypeEditor

        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' The check is on the exact type, so Nothing and subclasses of MyBackground are
            ' returned as they came.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyBackground) Then Return value

            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If frontTypeEditor IsNot Nothing Then

                ' Unlike the MyInterieur editor, this one passes the whole MyBackground to
                ' BackZones and returns mBack itself rather than only its Interieur.
                Dim bCont As New BackZones(CType(value, MyBackground))

                ' The dialog result is ignored, and mBack is returned after any kind of close.
                frontTypeEditor.ShowDialog(bCont)

                Return bCont.mBack

            End If
            ' This is reached only when the provider offers no editor service.
            Return value

        End Function

        Overloads Overrides Sub PaintValue(ByVal e As Drawing.Design.PaintValueEventArgs)
            Dim wid As Integer = e.Bounds.Width / 2
            Dim hgt As Integer = e.Bounds.Height / 2
            If TypeOf e.Value Is MyBackground Then
                Dim myi As MyBackground = CType(e.Value, MyBackground)

                Dim gp As New Drawing2D.GraphicsPath
                ' One pixel is trimmed from each side: bounds at (2,3) sized 16x12 give a path
                ' rectangle at (3,4) sized 14x10.
                Dim rect As New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
                gp.AddRectangle(rect)
                ' This call passes True as a third argument, which the MyInterieur preview does
                ' not pass.
                myi.Draw(e.Graphics, gp, True)

                gp.Dispose()
            End If

        End Sub
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
