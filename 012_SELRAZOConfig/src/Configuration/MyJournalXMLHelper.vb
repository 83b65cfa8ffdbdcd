' Text container for log window settings: a color per message level, font, line-number margin
' colors and two flags.
Namespace Configuration
Friend Class MyJournalXMLHelper
    Public BackColor As String
    Public ColNOTE As String
    Public ColERREUR As String
    Public ColATTENTION As String
    Public ColNORMALE As String
    Public Font As String
    Public NumBack As String
    Public NumSel As String
    Public NumNormal As String
    Public IsNum As String
    Public IsDock As String
End Class
End Namespace
