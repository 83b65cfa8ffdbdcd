' Edits a MyPuce property in a modal Puces dialog and draws a preview of it in the property grid.
' EditValue gets the editor service, opens the dialog on the current value, and returns the
' dialog's mPuce. PaintValue draws a copy made with Clone after giving it the thumbnail's bounds.
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms.Design
Imports Selrazo.Editeur.Draw.TypeUtil
Imports Selrazo.Utilities.Formes.Proprietes
Namespace Dessin.TypeConverters
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyPuceUITypeEditor
        Inherits UITypeEditor

        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Only an object whose exact type is MyPuce opens the dialog. Nothing and subclasses
            ' are returned unchanged.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyPuce) Then Return value

            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If frontTypeEditor IsNot Nothing Then
                Dim bCont As New Puces(CType(value, MyPuce))

                ' Whatever result the dialog returns, mPuce is what is handed back next.
                frontTypeEditor.ShowDialog(bCont)

                Return bCont.mPuce
            End If

            Return value
        End Function

        Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
            Dim wid As Integer = e.Bounds.Width / 2
            Dim hgt As Integer = e.Bounds.Height / 2
            If TypeOf e.Value Is MyPuce Then
                ' The Bounds assignment below is made on the object returned by Clone, not on
                ' e.Value itself.
                Dim mypt As MyPuce = CType(CType(e.Value, MyPuce).Clone, MyPuce)

                ' One pixel is trimmed from each side, so 20x14 bounds at (0,0) become 18x12 at
                ' (1,1).
                mypt.Bounds = New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
                ' The preview is placed through Bounds; zero is passed for the last two arguments.
                mypt.Draw(e.Graphics, 0, 0)
            End If

        End Sub
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
