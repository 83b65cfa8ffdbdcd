''' <summary>
''' Contract for a labelled dialog control: its text, tag, name, multi-line flag, syntax string,
''' size and location.
''' </summary>
Public Interface IControlDialog
    Property LabelText() As String
    Property ControlText() As String
    Property ControlTag() As String
    Property ControlName() As String
    Property IsMultiLigne() As Boolean
    Function GetSyntaxe() As String
    Property Size() As Size
    Property Location() As Point
End Interface
