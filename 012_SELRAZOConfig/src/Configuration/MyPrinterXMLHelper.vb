' Holds one printer's settings as read from XML and turns them into a MyPrinter through ToPrinter.
Namespace Configuration
Public Class MyPrinterXMLHelper
    Public PrinterName As String
    Public DefaultPaperName As String
    Public DefaultResolution As String
    Public PaperNames As IEnumerable(Of String)
    Public Resolutions As IEnumerable(Of String)
    ''' <summary>
    ''' Transforme MyPrinter depuis l'helper
    ''' </summary>
    ''' <returns></returns>
    Public Function ToPrinter() As MyPrinter
        Dim Ms As New MyPrinter
        Ms.PrinterName = PrinterName
        Ms.DefaultPaperName = DefaultPaperName
        Ms.DefaultResolution = DefaultResolution
        ' Paper names and then resolutions are copied one by one, in order, into the new
        ' MyPrinter; both sequences must not be Nothing, since Count is read on them.
        For i As Integer = 0 To PaperNames.Count - 1
            Ms.PaperNames.Add(PaperNames(i))
        Next
        For i As Integer = 0 To Resolutions.Count - 1
            Ms.Resolutions.Add(Resolutions(i))
        Next
        Return Ms
    End Function
End Class
End Namespace
