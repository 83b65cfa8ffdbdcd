' Edits a MySchemaBord property with a drop-down control hosted under the property grid cell,
' instead of a modal dialog. EditValue builds a MySchemaBordControl from the current value's Nom,
' turns off its opacity option, waits while the grid shows it, and returns the control's mS.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom
Imports System.Windows.Forms.Design
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.MyControl
Namespace Dessin.TypeConverters
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MySchemaBordUITypeEditor
        Inherits UITypeEditor

        Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' An unset property gets a fresh MySchemaBord straight away, and no drop-down opens.
            If value Is Nothing Then Return New MySchemaBord
            ' The exact-type check lets subclasses and other types through untouched.
            If value.GetType IsNot GetType(MySchemaBord) Then Return value

            Dim frontTypeEditor As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If frontTypeEditor IsNot Nothing Then
                ' Only Nom is passed in, so the control starts from the name of the current
                ' border, not from the object.
                Dim ctrl As New MySchemaBordControl(CType(value, MySchemaBord).Nom)
                ctrl.IsOpacite = False
                ' DropDownControl blocks until the drop-down closes, so mS already holds the
                ' user's choice when it is read next.
                frontTypeEditor.DropDownControl(ctrl)
                Return ctrl.mS


            End If
            Return value

        End Function
        Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class
End Namespace
