' Edits a MyDataSource property in a modal DataSource dialog and keeps the edit only when the
' dialog closes with OK. EditValue gets the Windows Forms editor service from the provider, opens
' the dialog on the current value, and disposes it when done. GetPaintValueSupported returns
' False, so the grid draws no preview box.
Imports System.ComponentModel
Imports System.CodeDom
Imports System.Windows.Forms.Design
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports Selrazo.Utilities.Formes.Proprietes
Namespace TypeConverters
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyDataSourceUITypeEditor
        Inherits UITypeEditor
        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Nothing and any type other than exactly MyDataSource are returned as they came.
            If value Is Nothing OrElse value.GetType IsNot GetType(MyDataSource) Then Return value
            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If frontTypeEditor IsNot Nothing AndAlso TypeOf value Is MyDataSource Then
                Using cont As New DataSource(CType(value, MyDataSource))
                ' OK returns the dialog's mDataSource; any other result returns the value the grid
                ' passed in. Either value is read before Using disposes the dialog.
                If frontTypeEditor.ShowDialog(cont) = DialogResult.OK Then
                    Return cont.mDataSource
                Else
                    Return CType(value, MyDataSource)
                End If
                End Using

            End If
            ' This is reached only when no editor service is available.
            Return value

        End Function
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

    End Class
End Namespace
