' Opens a modal BackZones dialog to edit a MyInterieur property and draws a small preview of the
' value in the property grid. EditValue gets the Windows Forms editor service from the provider,
' shows the dialog seeded with the current value, and returns the dialog's Interieur. PaintValue
' renders the value into the grid's thumbnail box through the value's own Draw method.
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
    Public Class MyBackUITypeEditor
        Inherits UITypeEditor

        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' The comparison is on the exact type, so Nothing and any subclass of MyInterieur are
            ' returned unchanged and no dialog opens.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyInterieur) Then Return value

            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            ' Without the editor service, no dialog can be shown and the original value reaches
            ' the final Return.
            If frontTypeEditor IsNot Nothing Then

                Using bCont As New BackZones(CType(value, MyInterieur))

                    ' The dialog result is not checked, so the value read next is returned however
                    ' the dialog was closed.
                    frontTypeEditor.ShowDialog(bCont)

                    ' The Return value is read before the Using block disposes the dialog.
                    Return bCont.mBack.Interieur
                End Using

            End If
            Return value

        End Function

        Overloads Overrides Sub PaintValue(ByVal e As Drawing.Design.PaintValueEventArgs)
            Dim wid As Integer = e.Bounds.Width / 2
            Dim hgt As Integer = e.Bounds.Height / 2
            If TypeOf e.Value Is MyInterieur Then
                Dim myi As MyInterieur = CType(e.Value, MyInterieur)

                Dim gp As New Drawing2D.GraphicsPath
                ' Keeps the drawing one pixel in from each edge: bounds at (0,0) sized 20x14 give
                ' a rectangle at (1,1) sized 18x12.
                Dim rect As New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
                gp.AddRectangle(rect)
                myi.Draw(e.Graphics, gp)

                ' A new path is created on every paint call and is released here once drawing is
                ' done.
                gp.Dispose()
            End If

        End Sub
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
