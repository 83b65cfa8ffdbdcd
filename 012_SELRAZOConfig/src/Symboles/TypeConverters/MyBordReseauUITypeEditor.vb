' Registers a property-grid editor for MyBordReseau that opens no editing UI. EditValue hands the
' value back unchanged, and only the paint-value box is switched on.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Security.Permissions


Namespace Symboles.TypeConverters
    ''' <summary>
    ''' UI type editor for MyBordReseau.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Public Class MyBordReseauUITypeEditor
        Inherits UITypeEditor

 Public Sub New()
            MyBase.New()

 End Sub

        'code from in-process editor:
        ' http://support.microsoft.com/kb/813359?wa=wsignin1.0
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

  ' None means the grid shows neither a drop-down arrow nor an ellipsis button.
  Return UITypeEditorEditStyle.None

 End Function
 Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

  If Not CType(value, Object).GetType Is GetType(MyBordReseau) Then

        Return value
            Else

        Return value

    End If

 End Function
 Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean

  ' True makes the grid reserve a small preview box beside the value text and call PaintValue to
  ' fill it.
  Return True

 End Function

    End Class

End Namespace
