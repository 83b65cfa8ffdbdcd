' Copies every way from an OpenStreetMap XML file whose first highway tag has the value secondary,
' line by line, into a file beside it named after the source with _secondary.xml appended. Each
' way is buffered from its opening line to its closing </way> line and written only once its tag
' has decided. MyListeNodes and MyNode hold nodes parsed from node lines and look them up by
' linear scans over the list.
Imports System.IO
Imports System.Text

Namespace Formats.Externes
Public Class MyOSM
    Public mListeNodes As MyListeNodes


    Sub New(ByVal Path As String)
        Dim filtre As String = "secondary"
        Dim Pathto As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Path), System.IO.Path.GetFileNameWithoutExtension(Path) & "_" & filtre & ".xml")
        ' The input is opened before the output; if the output cannot be created, the input is
        ' closed and the error rethrown.
        Dim fs As New FileStream(Path, FileMode.Open)
        Dim fsto As FileStream
        Try
            fsto = New FileStream(Pathto, FileMode.Create)
        Catch
            fs.Close()
            Throw
        End Try

        fs.Seek(0, SeekOrigin.Begin)

        Dim rt As New StreamReader(fs)
        Dim rtto As New StreamWriter(fsto)
        Dim i As Integer = 0
        Dim listeways As New List(Of String)
        Me.mListeNodes = New MyListeNodes

        Try
            Dim sb As New StringBuilder
            Dim s As String = ""

            While i >= 0
                s = rt.ReadLine
                i += 1
                ' In VB a string equals Nothing when it is Nothing or empty, so a blank line ends
                ' the read just as end of file does.
                If s = Nothing Then
                    Exit While
                End If

                ' Ways are detected by trimmed line prefix, so each way is expected to open and
                ' close on lines of its own.
                If s.Trim.StartsWith("<way") Then
                    Dim val As String = ""
                    Dim sts As New StringBuilder

                    sts.AppendLine(s)
                    While Not s.Trim.StartsWith("</way>")
                        s = rt.ReadLine
                        i += 1
                        sts.AppendLine(s)
                        ' The first tag that GetTagValue turns into a non-empty value decides the
                        ' way; tags without a highway key give an empty value and keep the search
                        ' going, and listeways gathers each distinct value once.
                        If s.Trim.StartsWith("<tag ") AndAlso val = "" Then
                            val = GetTagValue(s)
                            If val <> "" AndAlso listeways.Contains(val) = False Then
                                listeways.Add(val)
                                If val = filtre Then
                                    Dim ee As String = ""
                                End If
                            End If
                        End If
                    End While

                    If val = filtre Then
                        rtto.Write(sts.ToString)
                    End If
                End If

            End While

        Catch ex As Exception

        End Try

        ' An exception in the loop, such as end of file inside an unclosed way leaving s as
        ' Nothing, ends reading silently; both files are still closed here.
        rt.Close()
        fs.Close()

        rtto.Close()
        fsto.Close()

        Me.ReadSecondTime(Path, filtre)
    End Sub

    Private Function ReadSecondTime(ByVal Path As String, ByVal filtre As String)

    End Function

    Private Function GetTagValue(ByVal s As String) As String
        ' Needs "highway" in quotes after the first character, then takes the text between v=" and
        ' the next quote. Example: <tag k="highway" v="secondary"/> gives secondary.
        If s.IndexOf("""highway""") > 0 Then
            Dim pos As Integer = s.IndexOf("v=")
            Dim endpos As Integer = s.IndexOf("""", pos + 3)

            Return s.Substring(pos + 3, endpos - pos - 3)
        End If

        Return ""
    End Function

End Class

Public Class MyListeNodes
    Inherits List(Of MyNode)

    Private mIndex As Config.Index.MyIndex


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Searches linearly on the Id string: the getter returns the first match or Nothing, and the
    ''' setter replaces every match and adds nothing when none exists.
    ''' </summary>
    Default Public Overloads Property Item(ByVal id As String) As MyNode
        Get
            Dim i As Integer = 0

            For i = 0 To Me.Count - 1
                If MyBase.Item(i).Id = id Then
                    Return MyBase.Item(i)
                End If
            Next i

            Return Nothing
        End Get
        Set(ByVal value As MyNode)
            Dim i As Integer = 0

            For i = 0 To Me.Count - 1
                If MyBase.Item(i).Id = id Then
                    MyBase.Item(i) = value
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' The integer is compared with each node's parsed GetID, not used as a list position, so this
    ''' overload hides List's positional indexer for callers of this type.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Integer) As MyNode
        Get
            Dim i As Integer = 0

            For i = 0 To Me.Count - 1
                If MyBase.Item(i).GetID = index Then
                    Return MyBase.Item(i)
                End If
            Next i

            Return Nothing
        End Get
        Set(ByVal value As MyNode)
            Dim i As Integer = 0

            For i = 0 To Me.Count - 1
                If MyBase.Item(i).GetID = index Then
                    MyBase.Item(i) = value
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds mIndex from scratch with one entry per node, each entry recording the node's list
    ''' position as Row.
    ''' </summary>
    Public Sub ConstruitIDIndex()
        Me.mIndex = New Config.Index.MyIndex(New Config.Index.MyIndexValueComparerFactory, New Config.Index.MyIndexValueArray, True)

        Dim i As Integer

        For i = 0 To Me.Count - 1
            Dim N As MyNode = MyBase.Item(i)
            Dim MIV As New Config.Index.MyStringIndexValue

            MIV.Row = i

            Me.mIndex.Add(MIV, False)
        Next i

        Me.mIndex.ConstruitIndex(False)
    End Sub

End Class

Public Class MyNode
    Public Id As String
    Public Lat As String
    Public Lon As String

    Sub New(ByVal s As String)
        'id
        Dim pos As Integer = s.IndexOf("id=")
        Dim endpos As Integer = s.IndexOf("""", pos + 5)
        Dim pos2 As Integer = s.IndexOf("lat=")
        Dim endpos2 As Integer = s.IndexOf("""", pos2 + 6)
        Dim pos3 As Integer = s.IndexOf("lon=")
        Dim endpos3 As Integer = s.IndexOf("""", pos3 + 6)

        Me.Id = s.Substring(pos + 4, endpos - pos - 4)
        Me.Lat = s.Substring(pos2 + 5, endpos2 - pos2 - 5)
        Me.Lon = s.Substring(pos3 + 5, endpos3 - pos3 - 5)
    End Sub

    Public ReadOnly Property GetID() As Integer
        Get
            Dim i As Integer = -1

            ' TryParse sets i to 0 when Id is not an integer, so such a node reports 0.
            Integer.TryParse(Id, i)

            Return i
        End Get
    End Property

    Public ReadOnly Property GetLat() As Double
        Get
            Dim i As Double = -1

            ' Dots become commas before parsing with the current culture, so 48.85 is parsed as
            ' 48,85; a failed parse yields 0.
            Double.TryParse(Lat.Replace(".", ","), i)

            Return i
        End Get
    End Property

    Public ReadOnly Property GetLon() As Double
        Get
            Dim i As Double = -1

            Double.TryParse(Lon.Replace(".", ","), i)

            Return i
        End Get
    End Property
End Class
End Namespace
