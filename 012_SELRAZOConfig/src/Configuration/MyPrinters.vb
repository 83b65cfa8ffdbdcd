' Tracks the installed printers, each with its paper names and resolutions, plus one shared page
' setup: landscape flag, margins, page mode and default printer name. LoadPrinters syncs the
' collection with the printers installed on the machine, and SetDefault copies a PrintDocument's
' current settings in. GetXElement and Load write and read the same XML shape, so a saved setup
' can be restored. Entries are keyed by upper-cased printer name, so lookups go through the
' ContainsKey overload that upper-cases its argument.
Imports System.Drawing.Printing
Imports System.Xml.Linq

Namespace Configuration
    Public Class MyPrinters
        Inherits SortedDictionary(Of String, MyPrinter)
        Public Orientation As String = "Paysage"
        ''' <summary>
        ''' Margins are kept as text. SetDefault stores the PrintDocument margin values converted to
        ''' strings, and Load copies the XML text unchanged.
        ''' </summary>
        Public MarginLeft As String = "0"
        Public MarginTop As String = "0"
        Public MarginRight As String = "0"
        Public MarginBottom As String = "0"
        Public DefaultPrinter As String = ""
        Public IsLandscape As Boolean = True
        Public IsPage As Boolean = True

        ''' <summary>
        ''' PDoc is borrowed: GetPrinter switches its printer to read each one's capabilities, so
        ''' the original printer name is saved here and put back after the scan. Printers already
        ''' known keep their stored defaults; only new ones are queried.
        ''' </summary>
        Public Sub LoadPrinters(ByVal PDoc As Printing.PrintDocument)
            Dim CurrentPrinter As String = PDoc.PrinterSettings.PrinterName
            'Ajout de nouveaux lecteurs
            For Each sPrinter As String In PrinterSettings.InstalledPrinters
                If Not Me.ContainsKey(sPrinter) Then
                    Me.Add(Me.GetPrinter(sPrinter, PDoc))
                End If
            Next
            PDoc.PrinterSettings.PrinterName = CurrentPrinter
            'Supprimer les lecteurs qui ne sont plus disponibles
            Dim LstClear As New List(Of String)
            For Each kvp As Generic.KeyValuePair(Of String, MyPrinter) In Me
                Dim FoundIt As Boolean = False
                For Each sPrinter As String In PrinterSettings.InstalledPrinters
                    If kvp.Value.PrinterName = sPrinter Then FoundIt = True
                Next
                If FoundIt = False Then
                    LstClear.Add(kvp.Value.PrinterName)
                End If
            Next
            For i As Integer = 0 To LstClear.Count - 1
                Me.Remove(LstClear.Item(i))
            Next
            ' An unknown or empty default falls back to the printer PDoc had on entry, which was
            ' restored above.
            If Not Me.ContainsKey(Me.DefaultPrinter) Then
                Me.DefaultPrinter = PDoc.PrinterSettings.PrinterName
            End If
        End Sub

        ''' <summary>
        ''' Leaves PDoc pointing at this printer. Resolutions are stored by their X value only, as
        ''' text.
        ''' </summary>
        Private Function GetPrinter(ByVal nom As String, ByVal PDoc As Printing.PrintDocument) As MyPrinter
            PDoc.PrinterSettings.PrinterName = nom
            Dim Printer As New MyPrinter
            Printer.PrinterName = PDoc.PrinterSettings.PrinterName
            For i As Integer = 0 To PDoc.PrinterSettings.PaperSizes.Count - 1
                Dim pp As PaperSize = PDoc.PrinterSettings.PaperSizes.Item(i)
                Printer.PaperNames.Add(pp.PaperName)
            Next
            For i As Integer = 0 To PDoc.PrinterSettings.PrinterResolutions.Count - 1
                Printer.Resolutions.Add(PDoc.PrinterSettings.PrinterResolutions.Item(i).X.ToString)
            Next
            Printer.DefaultPaperName = PDoc.DefaultPageSettings.PaperSize.PaperName
            Printer.DefaultResolution = PDoc.DefaultPageSettings.PrinterResolution.X.ToString
            Return Printer
        End Function
        ''' <summary>
        ''' Returns the entry with the alphabetically first upper-cased key, not the first one
        ''' added.
        ''' </summary>
        Public ReadOnly Property FirstOrNothing() As MyPrinter
            Get
                If Me.Count > 0 Then
                    For Each kvp As Generic.KeyValuePair(Of String, MyPrinter) In Me
                        Return kvp.Value
                    Next
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The setter only replaces an existing entry and ignores unknown names.
        ''' </summary>
        Default Public Overloads Property Item(ByVal key As String) As MyPrinter
            Get
                If Me.ContainsKey(key) Then
                    Return MyBase.Item(key.ToUpper)
                End If
                Return Nothing
            End Get
            Set(value As MyPrinter)
                If Me.ContainsKey(key) Then
                    MyBase.Item(key.ToUpper) = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Falls back to FirstOrNothing when DefaultPrinter is not a known printer, so the result
        ''' is Nothing only for an empty collection.
        ''' </summary>
        Public ReadOnly Property GetDefaultPrinter() As MyPrinter
            Get
                If Me.ContainsKey(Me.DefaultPrinter) Then
                    Return Me(Me.DefaultPrinter)
                End If
                Return FirstOrNothing
            End Get
        End Property
        Public Overloads Function ContainsKey(ByVal key As String) As Boolean
            Return MyBase.ContainsKey(key.ToUpper)
        End Function
        Public Sub Remove(ByVal p As String)
            If Me.ContainsKey(p) Then
                MyBase.Remove(p.ToUpper)
            End If
        End Sub
        ''' <summary>
        ''' A printer whose name is already known, in any case, replaces the stored object under the
        ''' same upper-cased key.
        ''' </summary>
        Public Overloads Sub Add(ByVal Printer As MyPrinter)
            If Me.ContainsKey(Printer.PrinterName) Then
                Me(Printer.PrinterName) = Printer
            Else
                Me.Add(Printer.PrinterName.ToUpper, Printer)
            End If
        End Sub
        ''' <summary>
        ''' Margins, orientation and page flag are copied in every case. Only a printer already in
        ''' the collection becomes the default and gets its paper and resolution defaults updated.
        ''' </summary>
        Public Sub SetDefault(ByVal PDoc As PrintDocument, ByVal IsPage As Boolean)
            Me.IsPage = IsPage
            Me.IsLandscape = PDoc.DefaultPageSettings.Landscape
            Me.MarginLeft = PDoc.DefaultPageSettings.Margins.Left
            Me.MarginRight = PDoc.DefaultPageSettings.Margins.Right
            Me.MarginTop = PDoc.DefaultPageSettings.Margins.Top
            Me.MarginBottom = PDoc.DefaultPageSettings.Margins.Bottom
            Dim Printer As MyPrinter = Me(PDoc.PrinterSettings.PrinterName)
            If Printer IsNot Nothing Then
                Me.DefaultPrinter = PDoc.PrinterSettings.PrinterName
                Printer.DefaultPaperName = PDoc.DefaultPageSettings.PaperSize.PaperName
                Printer.DefaultResolution = PDoc.DefaultPageSettings.PrinterResolution.X
            End If
        End Sub
        Public Function ToList() As List(Of MyPrinter)
            Dim gpxList As New List(Of MyPrinter)
            For Each kvp As Generic.KeyValuePair(Of String, MyPrinter) In Me
                gpxList.Add(kvp.Value)
            Next
            Return gpxList
        End Function
        ''' <summary>
        ''' Booleans are written by ToString as True or False, which Boolean.TryParse in Load reads
        ''' back. Each printer appears once, in key order.
        ''' </summary>
        Public Function GetXElement(ByVal ns As XNamespace) As XElement
            Return New XElement(ns + "Printers", _
                                New XElement(ns + "PrinterName", Me.DefaultPrinter), _
                                New XElement(ns + "IsLandscape", Me.IsLandscape.ToString), _
                                New XElement(ns + "IsPage", Me.IsPage.ToString), _
                                New XElement(ns + "MarginLeft", Me.MarginLeft.ToString), _
                                New XElement(ns + "MarginTop", Me.MarginTop.ToString), _
                                New XElement(ns + "MarginRight", Me.MarginRight.ToString), _
                                New XElement(ns + "MarginBottom", Me.MarginBottom.ToString), _
                                From xlist In Me.ToList _
                                Select New XElement(ns + "Printer", _
                                New XAttribute("PrinterName", xlist.PrinterName), _
                                New XElement(ns + "DefaultPaperName", xlist.DefaultPaperName), _
                                New XElement(ns + "DefaultResolution", xlist.DefaultResolution), _
                                New XElement(ns + "PaperNames", From xPaperNames In xlist.PaperNames Select New XElement(ns + "PaperName", xPaperNames)), _
                                New XElement(ns + "PaperResolutions", From xDPI In xlist.Resolutions Select New XElement(ns + "PaperResolution", xDPI))))
        End Function
        ''' <summary>
        ''' The query is deferred, so it runs inside the loop after Clear. A Printers or Printer
        ''' element lacking any child element read here makes .Value fail on Nothing, leaving the
        ''' collection empty or partly filled.
        ''' </summary>
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            Dim gpxRef = From gpx In gpxDoc.Descendants(fTcx + "Printers") _
            Select New MyPrintersXMLHelper With _
            {
                .DefaultPrinter = gpx.Element(fTcx + "PrinterName").Value, _
                .IsLandscape = gpx.Element(fTcx + "IsLandscape").Value, _
                .IsPage = gpx.Element(fTcx + "IsPage").Value, _
                .MarginLeft = gpx.Element(fTcx + "MarginLeft").Value, _
                .MarginTop = gpx.Element(fTcx + "MarginTop").Value, _
                .MarginRight = gpx.Element(fTcx + "MarginRight").Value, _
                .MarginBottom = gpx.Element(fTcx + "MarginBottom").Value, _
                .Printer = (From Prt In gpx.Descendants(fTcx + "Printer") _
                Select New MyPrinterXMLHelper With _
                {
                    .PrinterName = Prt.Attribute("PrinterName").Value, _
                    .DefaultPaperName = Prt.Element(fTcx + "DefaultPaperName").Value, _
                    .DefaultResolution = Prt.Element(fTcx + "DefaultResolution").Value, _
                    .PaperNames = (From pp In Prt.Descendants(fTcx + "PaperNames").Descendants(fTcx + "PaperName") Select pp.Value), _
                    .Resolutions = (From pp2 In Prt.Descendants(fTcx + "PaperResolutions").Descendants(fTcx + "PaperResolution") Select pp2.Value) _
                })
            }

            Me.Clear()
            For Each gpx As MyPrintersXMLHelper In gpxRef
                ' With several Printers elements, the scalar settings come from the last one,
                ' while the printers from all of them accumulate.
                Me.DefaultPrinter = gpx.DefaultPrinter
                ' A value TryParse cannot read sets the flag to False rather than keeping its
                ' previous value.
                Boolean.TryParse(gpx.IsLandscape, Me.IsLandscape)
                Boolean.TryParse(gpx.IsPage, Me.IsPage)
                Me.MarginTop = gpx.MarginTop
                Me.MarginRight = gpx.MarginRight
                Me.MarginLeft = gpx.MarginLeft
                Me.MarginBottom = gpx.MarginBottom

                For i As Integer = 0 To gpx.Printer.Count - 1
                    Dim prn As MyPrinterXMLHelper = gpx.Printer.ElementAtOrDefault(i)
                    ' Add replaces a printer seen earlier under the same name, so for duplicates
                    ' the last one read is kept.
                    Me.Add(prn.ToPrinter)
                Next
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Plain record for one printer. Both lists start empty so that GetPrinter can append to them.
    ''' </summary>
    Public Class MyPrinter
        Public PrinterName As String
        Public DefaultPaperName As String
        Public DefaultResolution As String
        Public PaperNames As New List(Of String)
        Public Resolutions As New List(Of String)
    End Class
End Namespace
