' A property-grid editor for MySymboleChoice values. EditValue opens a MyListeSymbolesControl as a
' drop-down, preselected on the current name, and wraps whatever name the combo shows when the
' drop-down closes. PaintValue draws the named symbol as a thumbnail; the grid asks for it because
' GetPaintValueSupported returns True.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Security.Permissions
Imports Selrazo.Windows.Forms.MyControl
Imports Selrazo.Config.Symboles


Namespace TypeConverters
<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
Public Class MySymboleUITypeEditor
    Inherits UITypeEditor

    Public Sub New()
        MyBase.New()
    End Sub
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function
    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        If value Is Nothing Then Return Nothing
        ' Only the exact MySymboleChoice type is edited. Any other value, subclasses included,
        ' comes back unchanged.
        If value.GetType IsNot GetType(MySymboleChoice) Then Return value

        ' Access the Property Browser's UI display service.
        Dim editorService As IWindowsFormsEditorService = CType(provider.GetService( _
            GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If editorService IsNot Nothing Then
            ' Show the symbol list, preselecting the current symbol name.
            Using eChoice As New Selrazo.Windows.Forms.MyControl.MyListeSymbolesControl(DirectCast(value, MySymboleChoice).Nom)
            ' DropDownControl blocks until the drop-down closes, so the text read next is the
            ' final choice. A new MySymboleChoice is returned even when the name did not change.
            editorService.DropDownControl(eChoice)

            Return New MySymboleChoice(eChoice.SchCoul.Text)
            End Using
        End If
        ' Without the editor service, the value stays as it was.
        Return value
    End Function

    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Dim X As Integer = CInt(e.Bounds.Width / 2)
        Dim Y As Integer = CInt(e.Bounds.Height / 2)
        Dim S As MySymbole
        Dim R As RectangleF

        If TypeOf (e.Value) Is MySymboleChoice Then

            S = Selrazo.Config.Symboles.MySymbole.Open(DirectCast(e.Value, MySymboleChoice).Nom, True)

            ' The symbol is drawn 1 pixel inside the swatch. Bounds at (0,0) of 20 by 13 give a
            ' rectangle at (1,1) of 18 by 11.
            R = New RectangleF(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
            S.Draw(e.Graphics, R)
        End If
    End Sub
    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
End Namespace
