' Printing defaults kept as text: four margins, the default printer name, orientation and page
' flags, plus the sequence of known printers.
Namespace Configuration
Friend Class MyPrintersXMLHelper
    Public MarginLeft As String
    Public MarginTop As String
    Public MarginRight As String
    Public MarginBottom As String
    Public DefaultPrinter As String
    Public IsLandscape As String
    Public IsPage As String

    Public Printer As IEnumerable(Of MyPrinterXMLHelper)

End Class
End Namespace
