' Text container for editor settings: sequences of subroutines and name/path entries, a color for
' each token category, line-number margin colors, a line-number flag and a font, all kept as
' strings.
Namespace Configuration
Friend Class MyEditeurXMLHelper
    Public Subroutines As IEnumerable(Of MyXMLSubroutine)
    Public Abbreviations As IEnumerable(Of MyXMLLib)
    Public BackColor As String
    Public ColCode As String
    Public ColLogique As String
    Public ColMath As String
    Public ColOp As String
    Public ColOper As String
    Public ColTabProc As String
    Public ColProcédure As String
    Public ColNORMALE As String
    Public ColChaine As String
    Public ColCommentaires As String
    Public ColMacro As String
    Public ColMacroFonc As String

    Public NumBack As String
    Public NumSel As String
    Public NumNormal As String
    Public IsNum As String
    Public Font As String

End Class
End Namespace
