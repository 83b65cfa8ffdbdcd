' Holds a list of GPS traces for a map. It loads and saves them through the MyMGP format handler,
' writes them into and reads them back from a project XML document, and answers hit tests and
' region selections for the map. For the XML round trips, the shared MyMGP.mTraces field is first
' pointed at this list. The data then passes through a temporary .mgp file that is deleted
' afterwards. Added traces get IDs of the form "Trace n" and take this list as their parent, while
' oC holds the map assigned by SetParentCarte.
Imports Selrazo.Carte.Base.MyStandards
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Formats.Externes
Imports System.Drawing.Drawing2D
Imports System.Text
Imports Selrazo.Carte.Commandes
Imports System.Xml.XPath
Imports Selrazo.Parseur.GeoProjections

Namespace Couches.Traces
    Public Class MyTracesGPS
        Inherits List(Of MyTraceGPS)
        Implements ICloneable

        ''' <summary>
        ''' Counts traces whose mFileGPX equals the given file name, ignoring case, and returns zero
        ''' when none match.
        ''' </summary>
        ReadOnly Property CountLap(Fichier As String) As Integer
            Get
                Dim t As Integer = 0
                For j As Integer = 0 To Me.Count - 1
                    If Me(j).mFileGPX.ToLower = Fichier.ToLower Then
                        t = t + 1
                    End If
                Next
                Return t
            End Get
        End Property

        ''' <summary>
        ''' Finds a trace by ID, ignoring case, and returns Nothing if there is no match. The setter
        ''' replaces every entry with a matching ID and does nothing when none matches.
        ''' </summary>
        Public Overloads Property Item(ID As String) As MyTraceGPS
            Get
                For j As Integer = 0 To Me.Count - 1
                    If Me(j).ID.ToLower = ID.ToLower Then Return Me(j)
                Next
                Return Nothing
            End Get
            Set(value As MyTraceGPS)
                For j As Integer = 0 To Me.Count - 1
                    If Me(j).ID.ToLower = ID.ToLower Then Me(j) = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Map assigned by SetParentCarte; Clone passes it on to the copy.
        ''' </summary>
        Public oC As ICarte

        ''' <summary>
        ''' Refuses a path whose mFileGPX is already loaded, or a file that does not exist. Success
        ''' is judged by the list growing: a Count of 2 before and 3 after gives True, while a file
        ''' that parses but adds nothing gives False.
        ''' </summary>
        Shadows Function Open(Path As String, ByVal T As Formats.Externes.MyMGP.TypeFichier) As Boolean
            If Not TraceExists(Path) AndAlso IO.File.Exists(Path) Then
                Dim c As Integer = Me.Count
                Formats.Externes.MyMGP.Open(Me, Path, T)
                If Me.Count > c Then Return True
            End If
            Return False
        End Function

        Shadows Sub SaveAs(File As String, ByVal T As Formats.Externes.MyMGP.TypeFichier)
            Formats.Externes.MyMGP.SaveAs(File, Me, T)
        End Sub

        ''' <summary>
        ''' When IsHeader is set, the result starts with the XML declaration. For a non-empty list,
        ''' it saves the traces to a temporary MGP file, keeps the text from the first
        ''' "&lt;Track&gt;" onward and places "&lt;Tracks&gt;" in front of it. An empty list yields
        ''' only the header, or an empty string.
        ''' </summary>
        Function GetXML(IsHeader As Boolean, niveau As Integer) As String
            Dim t As New StringBuilder
            Dim Enter As String = ""
            Dim Enter1 As String = ""
            For j As Integer = 1 To niveau - 0
                Enter = Enter & vbTab
            Next
            Enter1 = Enter & vbTab
            If IsHeader Then
                t.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
            End If
            If Me.Count > 0 Then
                Formats.Externes.MyMGP.mTraces = Me
                ' GetFreeFile supplies a name in the TEMP folder; the file is deleted once it has
                ' been read back.
                Dim sFileGPS As String = Config.Fonctions.GetFreeFile("TEMP", "_trace", ".mgp")
                SaveAs(sFileGPS, Formats.Externes.MyMGP.TypeFichier.MGP)
                Dim fs As New IO.FileStream(sFileGPS, IO.FileMode.Open)
                Dim sr As New IO.StreamReader(fs)
                Dim sTrace As String = sr.ReadToEnd
                If sTrace.IndexOf("<Track>") > 0 Then
                    sTrace = sTrace.Substring(sTrace.IndexOf("<Track>"))
                    t.Append("<Tracks>" & vbCrLf)
                    t.Append(sTrace)
                    t.Append(vbCrLf)
                End If
                sr.Close()
                fs.Close()
                IO.File.Delete(sFileGPS)
            End If
            Return t.ToString
        End Function

        ''' <summary>
        ''' Clears the list first, so it stays empty when the node has no Tracks child. Otherwise it
        ''' rebuilds an MGP file from the MGP header, the inner XML of Tracks and a closing
        ''' "&lt;/Tracks&gt;" tag, and loads that file into this list.
        ''' </summary>
        Sub SetXML(It As XPathNodeIterator)
            Me.Clear()
            Dim it_Traces As XPathNodeIterator = It.Current.Select("Tracks")
            If it_Traces.MoveNext Then
                Formats.Externes.MyMGP.mTraces = Me
                Dim header As String = Formats.Externes.MyMGP.GetMGPHeader
                Dim sFile As String = Config.Fonctions.GetFreeFile("TEMP", "_trace", ".mgp")
                Dim fs As New IO.FileStream(sFile, IO.FileMode.Create)
                Dim sw As New IO.StreamWriter(fs)
                sw.Write(header)
                sw.Write(it_Traces.Current.InnerXml)
                sw.Write("</Tracks>")
                ' The writer must be closed so the content is flushed before MyMGP.Open reads the
                ' file.
                sw.Close()
                fs.Close()
                Formats.Externes.MyMGP.Open(Me, sFile, Formats.Externes.MyMGP.TypeFichier.MGP)
                IO.File.Delete(sFile)
            End If
        End Sub

        ''' <summary>
        ''' Rejects traces that have no points in mOp and returns False for them. Accepted traces
        ''' get this list as parent and then a fresh ID from GetFreeID, which replaces any ID they
        ''' already had.
        ''' </summary>
        Overloads Function Add(ByVal Tr As MyTraceGPS, ByVal FromClone As Boolean, ByVal IsAttributes As Boolean) As Boolean
            If Tr.mOp.Count > 0 Then
                Tr.SetParent(Me, FromClone, IsAttributes)
                Tr.ID = GetFreeID()
                MyBase.Add(Tr)
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Tries "Trace 0", "Trace 1" and so on until one is unused, so gaps are reused. If "Trace
        ''' 0" and "Trace 2" exist, the result is "Trace 1".
        ''' </summary>
        Function GetFreeID() As String
            Dim t As String = "Trace "
            Dim i As Integer
            Do While TraceExist(t + i.ToString)
                i = i + 1
            Loop
            Return t + i.ToString
        End Function

        ''' <summary>
        ''' Compares IDs without regard to case, the same way as Item, so GetFreeID never produces
        ''' an ID that differs from an existing one only in case.
        ''' </summary>
        Function TraceExist(ID As String) As Boolean
            For j As Integer = 0 To Me.Count - 1
                If Me(j).ID.ToUpper = ID.ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Calls RemoveCalques on the trace before taking it out of the list; an unknown ID is
        ''' ignored.
        ''' </summary>
        Overloads Sub Remove(ID As String)
            Dim t As MyTraceGPS = Item(ID)
            If t IsNot Nothing Then
                t.RemoveCalques()
                MyBase.Remove(t)
            End If
        End Sub

        Function TraceExists(ByVal Path As String) As Boolean
            For j As Integer = 0 To Me.Count - 1
                If Me(j).mFileGPX.ToLower = Path.ToLower Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Stores the map and then makes this list the parent of every trace again.
        ''' </summary>
        Sub SetParentCarte(Cs As ICarte, FromClone As Boolean, IsAttributes As Boolean)
            oC = Cs
            For j As Integer = 0 To Me.Count - 1
                Me(j).SetParent(Me, FromClone, IsAttributes)
            Next
        End Sub


        ''' <summary>
        ''' Passes the ratio on to each trace.
        ''' </summary>
        Sub ChangeRapportObjectsNonMovable(R As Double)
            For j As Integer = 0 To Me.Count - 1
                Me(j).ChangeRapportObjectsNonMovable(R)
            Next
        End Sub

        Friend Sub RedrawLegende()
        End Sub

        ''' <summary>
        ''' The hit tests here and below scan in list order and stop at the first trace that reports
        ''' a hit.
        ''' </summary>
        Function IsOnInfos(x As Integer, y As Integer) As Boolean
            For j As Integer = 0 To Me.Count - 1
                If Me(j).IsOnInfos(x, y) = True Then Return True
            Next
            Return False
        End Function

        Function GetInfos(x As Integer, y As Integer) As MyTraceInfo
            For j As Integer = 0 To Me.Count - 1
                If Me(j).IsOnInfos(x, y) = True Then Return Me(j).GetInfos
            Next
            Return Nothing
        End Function

        Function IsOnGraph(x As Integer, y As Integer) As Boolean
            For j As Integer = 0 To Me.Count - 1
                If Me(j).IsOnGraph(x, y) = True Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Only the trace whose ID matches the graph's owner ID, compared with case, is asked; a
        ''' Nothing graph gives False.
        ''' </summary>
        Function IsOnGraph(g As Couches.Traces.MyTraceGraph, x As Integer, y As Integer) As Boolean
            If g Is Nothing Then Return False
            For j As Integer = 0 To Me.Count - 1
                If Me(j).ID = g.oP.ID AndAlso Me(j).IsOnGraph(g, x, y) = True Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The trace that reports the hit through IsOnGraph is the one asked for its graph at the
        ''' same point.
        ''' </summary>
        Function GetGraph(x As Integer, y As Integer) As MyTraceGraph
            For j As Integer = 0 To Me.Count - 1
                If Me(j).IsOnGraph(x, y) = True Then Return Me(j).GetGraph(x, y)
            Next
            Return Nothing
        End Function

        Function IsOnMark(x As Integer, y As Integer) As Boolean
            For j As Integer = 0 To Me.Count - 1
                If Me(j).mListeMarks.IsOnMark(x, y) = True Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Searches each trace's mListeMarks and returns the mark from the first list that reports
        ''' a hit, or Nothing.
        ''' </summary>
        Function GetMark(x As Integer, y As Integer) As MyAnnotation
            For j As Integer = 0 To Me.Count - 1
                If Me(j).mListeMarks.IsOnMark(x, y) = True Then Return Me(j).mListeMarks.GetMark(x, y)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Tests each trace's map bounds from GetBoundsReelsCarte against the region and collects
        ''' the Row of each match. Centroid mode tests only the centre of the bounds: X 10 with
        ''' Width 20 gives a centre X of 20. A mode not listed returns an empty array.
        ''' </summary>
        Function SelectRegion(R As Region, Inter As Fonctions.TypeIntersection) As MyRowIDArray
            Dim a As New MyRowIDArray
            Dim L As New List(Of Parseur.GeoProjections.IQuadObject)
            For j As Integer = 0 To Me.Count - 1
                L.Add(Me(j))
            Next
            Select Case Inter
                Case Fonctions.TypeIntersection.Centroid
                    Dim B As MyRectangleF
                    For j As Integer = 0 To L.Count - 1
                        Dim T As MyTraceGPS = CType(L(j), MyTraceGPS)
                        B = T.GetBoundsReelsCarte
                        Dim RF As System.Drawing.RectangleF = B.ToRectangleF
                        If Base.MyIntersection.IsCentroid(R, New System.Drawing.PointF(RF.X + RF.Width / 2, RF.Y + RF.Height / 2)) Then
                            a.Add(L(j).Row)
                        End If
                    Next
                Case Fonctions.TypeIntersection.Inclusion
                    Dim B As MyRectangleF
                    For j As Integer = 0 To L.Count - 1
                        Dim T As MyTraceGPS = CType(L(j), MyTraceGPS)
                        B = T.GetBoundsReelsCarte
                        ' Each rectangle path is disposed after its test.
                        Using PH As New GraphicsPath
                            PH.AddRectangle(B.ToRectangleF)
                            If Base.MyIntersection.IsInclus(R, PH) Then
                                a.Add(L(j).Row)
                            End If
                        End Using
                    Next
                Case Fonctions.TypeIntersection.Intersection
                    Dim B As MyRectangleF
                    For j As Integer = 0 To L.Count - 1
                        Dim T As MyTraceGPS = CType(L(j), MyTraceGPS)
                        B = T.GetBoundsReelsCarte
                        Using PH As New GraphicsPath
                            PH.AddRectangle(B.ToRectangleF)
                            If Base.MyIntersection.IsIntersect(R, PH) Then
                                a.Add(L(j).Row)
                            End If
                        End Using
                    Next
            End Select
            Return a
        End Function

        ''' <summary>
        ''' Each trace clone is added with FromClone set and so gets a new ID. Because the copy
        ''' starts empty, IDs become "Trace 0", "Trace 1" and so on in list order, and clones
        ''' without points are dropped. The copy is then attached to the same map.
        ''' </summary>
        Function Clone() As Object Implements ICloneable.Clone
            Dim p As New MyTracesGPS
            For j As Integer = 0 To Me.Count - 1
                Dim t As MyTraceGPS = CType(Me(j).Clone, MyTraceGPS)
                p.Add(t, True, False)
            Next
            p.SetParentCarte(oC, True, False)
            Return p
        End Function

    End Class

End Namespace
