' Edits a MyBord property through a modal BordReseau dialog opened by the property grid. EditValue
' gets the Windows Forms editor service, seeds the dialog with the current border, and hands back
' whatever border the dialog holds when it closes.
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
    Public Class MyBordReseauUITypeEditor
        Inherits UITypeEditor

        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Only an object whose exact type is MyBord is edited. Nothing and subclasses pass
            ' straight through.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyBord) Then Return value

            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If frontTypeEditor IsNot Nothing Then

                ' The dialog receives the current MyBord. After ShowDialog returns, its mBord
                ' field is returned whatever the dialog result was.
                Dim bCont As New BordReseau(CType(value, MyBord))

                frontTypeEditor.ShowDialog(bCont)

                Return bCont.mBord

            End If

            ' This is reached when no editor service is available, and the grid keeps the original
            ' border.
            Return value

        End Function
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
