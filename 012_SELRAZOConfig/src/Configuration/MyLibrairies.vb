' Maps library names to folder paths and converts between dotted names like LIB.FILE and file
' system paths. Every public lookup upper-cases the name before it reaches the sorted base
' dictionary, and Add stores names upper-cased while raising RemoveLib and AddLib around each
' change. GetFullPath turns a dotted name into a full path, and GetValideNomTablePGM turns a full
' path back into a dotted name.
Imports Selrazo.Config.Configuration
Imports System.Xml.Linq

Namespace Configuration
    ''' <summary>
    ''' Library name to folder map; names are stored upper-cased and paths as given, and both are
    ''' compared ignoring case.
    ''' </summary>
    Public Class MyLibrairies
        Inherits SortedDictionary(Of String, String)
        ''' <summary>
        ''' The setter only replaces the path of an existing name. An unknown name is ignored, and
        ''' no event is raised either way.
        ''' </summary>
        Default Public Overloads Property Item(ByVal key As String) As String
            Get
                If Me.ContainsKey(key) Then
                    Return MyBase.Item(key.ToUpper)
                End If
                Return Nothing
            End Get
            Set(value As String)
                If Me.ContainsKey(key) Then
                    MyBase.Item(key.ToUpper) = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Reverse lookup by path, ignoring case. Returns the first matching name in key order, or
        ''' an empty string.
        ''' </summary>
        Public ReadOnly Property Nom(ByVal Path As String) As String
            Get
                For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                    If kvp.Value.ToUpper = Path.ToUpper Then
                        Return kvp.Key
                    End If
                Next
                Return ""
            End Get
        End Property
        Public Overloads Function ContainsKey(ByVal key As String) As Boolean
            Return MyBase.ContainsKey(key.ToUpper)
        End Function
        Public Function GetXList() As List(Of MyXMLLib)
            Dim gpxList As New List(Of MyXMLLib)
            For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                Dim gpxItem As New MyXMLLib()
                gpxItem.Nom = kvp.Key
                gpxItem.Path = kvp.Value
                gpxList.Add(gpxItem)
            Next
            Return gpxList
        End Function
        Public Event AddLib(ByVal Name As String, ByVal Path As String)
        ''' <summary>
        ''' Replacing an existing name raises RemoveLib once, before AddLib.
        ''' </summary>
        Public Overloads Sub Add(ByVal Name As String, ByVal Path As String)
            If Me.ContainsKey(Name) Then
                MyBase.Remove(Name.ToUpper)
                RaiseEvent RemoveLib(Name.ToUpper)
            End If
            MyBase.Add(Name.ToUpper, Path)
            RaiseEvent AddLib(Name.ToUpper, Path)
        End Sub
        ''' <summary>
        ''' Goes through Remove and Add, so listeners see RemoveLib for the old name and then AddLib
        ''' for the new one. If NewName already exists, its entry is replaced and an extra RemoveLib
        ''' is raised for it.
        ''' </summary>
        Public Sub Rename(ByVal OldName As String, ByVal NewName As String)
            If Me.ContainsKey(OldName) Then
                Dim Path As String = Me(OldName)
                Me.Remove(OldName)
                Me.Add(NewName, Path)
            End If
        End Sub
        Public Event RemoveLib(ByVal Name As String)
        Public Overloads Sub Remove(ByVal Name As String)
            If Me.ContainsKey(Name) Then
                MyBase.Remove(Name.ToUpper)
                RaiseEvent RemoveLib(Name.ToUpper)
            End If
        End Sub
        Public Overloads Function NomExist(ByVal Name As String) As Boolean
            Return Me.ContainsKey(Name)
        End Function
        Public Function PathExist(ByVal Path As String) As Boolean
            If Not String.IsNullOrEmpty(Path) Then
                For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                    If kvp.Value.ToUpper = Path.ToUpper Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Function
        ''' <summary>
        ''' Same search as Nom, except that a Nothing or empty path returns an empty string without
        ''' scanning.
        ''' </summary>
        Public Function GetNomLibrairieFromPath(ByVal Path As String) As String
            If Not String.IsNullOrEmpty(Path) Then
                For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                    If kvp.Value.ToUpper = Path.ToUpper Then
                        Return kvp.Key
                    End If
                Next
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Example: with SRC mapped to C:\src, Fic src.prog and Ext txt give C:\src\prog.txt, while
        ''' SRC.prog.TXT keeps its own extension and gives C:\src\prog.TXT. The first key in sorted
        ''' order whose name plus a dot prefixes Fic wins. With no match, Fic is returned unchanged.
        ''' </summary>
        Public Function GetFullPath(ByVal Fic As String, ByVal Ext As String) As String
            For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                If Fic.ToUpper.StartsWith(kvp.Key.ToUpper & ".") Then
                    If Not Fic.ToUpper.EndsWith("." & Ext.ToUpper) Then
                        Return IO.Path.Combine(kvp.Value, Fic.Substring(kvp.Key.Length + 1) & "." & Ext)
                    Else
                        Return IO.Path.Combine(kvp.Value, Fic.Substring(kvp.Key.Length + 1))
                    End If
                End If
            Next
            Return Fic
        End Function
        ''' <summary>
        ''' Example: C:\src\prog.txt gives SRC.prog when C:\src is a library folder, and an empty
        ''' string otherwise. A folder stored with a trailing backslash never matches. A path
        ''' without a backslash makes the first Substring throw, as does a matched file name without
        ''' a dot.
        ''' </summary>
        Public Function GetValideNomTablePGM(ByVal FullPath As String) As String
            Dim Path As String = FullPath.Substring(0, FullPath.LastIndexOf("\"))
            Dim NomFic As String = FullPath.Substring(FullPath.LastIndexOf("\") + 1)
            For Each kvp As Generic.KeyValuePair(Of String, String) In Me
                If Path.ToUpper = kvp.Value.ToUpper Then
                    Return kvp.Key & "." & NomFic.Substring(0, NomFic.LastIndexOf("."))
                End If
            Next
            Return ""
        End Function
    End Class
End Namespace
