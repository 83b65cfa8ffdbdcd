' Contract for a labelled control with text, tag, name, multiline flag, size, location and a
' GetSyntaxe string.
Imports System.Drawing

Public Interface IControlDialog
    Property LabelText As String
    Property ControlText As String
    Property ControlTag As String
    Property ControlName As String
    Property IsMultiLigne As Boolean
    Function GetSyntaxe() As String
    Property Size As Size
    Property Location As Point
End Interface
