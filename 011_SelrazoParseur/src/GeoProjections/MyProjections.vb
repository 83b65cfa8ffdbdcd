' Builds and holds the program's catalogue of map projections. The list is read from an embedded
' CSV resource and from an optional CustomProjections.prj file, and each line becomes a concrete
' projection object chosen by its type ID. MyTypeDeProjections reads the projection types from a
' semicolon-separated resource, and every catalogue line must name one of those types to be
' accepted. MyProjectionFactory is the abstract base that stores the shared data: IDs, name,
' datum, type, parameters and units. It also writes the two text forms that this file reads back.
' The type list (ListeTypeProjections) must be filled before the catalogue is loaded, because each
' catalogue line is checked against it.
Imports System.Runtime.Serialization
Imports Selrazo.Config
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections

    ''' <summary>
    ''' Ordered collection of IProjection entries. Entries are stored in load order, and every
    ''' lookup by name or ID is a linear scan that returns the first match.
    ''' </summary>
    Public Class MyProjections
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Built-in entries are loaded before custom ones, so if a custom entry repeats a built-in
        ''' name, Item(Key) and CleExiste still find the built-in entry first. Passing False gives
        ''' an empty collection, which GetCustomProjections relies on.
        ''' </summary>
        Public Sub New(ByVal Init As Boolean)
            If Init = True Then
                SetProjections()
                SetCustomProjections()
            End If
        End Sub

        ''' <summary>
        ''' Scans from index 0 and returns the first entry whose Nom equals Key, or Nothing when no
        ''' entry matches. Each element is read through the integer indexer, which casts it to
        ''' MyProjectionFactory.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Key As String) As MyProjectionFactory
            Get
                Dim loopI As Integer
                Dim SupV As IProjection
                For loopI = 0 To List.Count - 1
                    SupV = Item(loopI)
                    If SupV.Nom = Key Then
                        Return CType(SupV, MyProjectionFactory)
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The cast requires every stored element to derive from MyProjectionFactory. An index
        ''' outside 0 to Count-1 throws from the underlying list instead of returning Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As MyProjectionFactory
            Get
                Return CType(MyBase.List.Item(Index), MyProjectionFactory)
            End Get
        End Property

        ''' <summary>
        ''' Same scan as Item(Key), but it matches on ProjID. GetProjectionFromString uses it,
        ''' through the shared Projections instance, to turn a stored ID back into an entry.
        ''' </summary>
        Public ReadOnly Property ProjByID(ByVal Index As Integer) As MyProjectionFactory
            Get
                Dim loopI As Integer
                Dim SupV As IProjection
                For loopI = 0 To List.Count - 1
                    SupV = CType(List(loopI), MyProjectionFactory)
                    If SupV.ProjID = Index Then
                        Return CType(SupV, MyProjectionFactory)
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Loads the built-in catalogue. Any line that fails to parse, names an unknown type or
        ''' yields no projection is dropped without notice, so a bad line shortens the list instead
        ''' of stopping the load.
        ''' </summary>
        Public Sub SetProjections()
            ' The resource is decoded as ISO-8859-1, so accented names keep their characters; the
            ' file must be saved in that encoding.
            Dim sr As New System.IO.StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.Projections.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Datas As String = sr.ReadToEnd
            sr.Close()
            ' Lines are separated on CR only, and any LF is then deleted. CRLF and CR endings
            ' work, but text that uses bare LF breaks would be joined into a single line.
            Dim Lignes() As String = Datas.Split(New Char() {ControlChars.Cr})
            Dim loopI As Integer
            For loopI = 0 To Lignes.Length - 1
                Dim Ligne As String = Lignes(loopI).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
                ' Blank lines and lines that begin with a double quote followed by two dashes are
                ' treated as comments.
                If (Ligne <> "") AndAlso (Not Ligne.StartsWith("""--")) Then
                    ' Field layout is 0 ProjID, 1 country ID, 2 name, 3 type ID, 4 datum ID, 5 not
                    ' read, and 6 onward numeric parameters. For example, "12,33,Proj
                    ' A,3,D1,7,600000,2200000" gives ID 12, country 33, type "3", datum "D1" and
                    ' parameters [600000, 2200000].
                    Dim Parms() As String = Ligne.Split(New Char() {","c})
                    Try
                        ' Converting the type field first means that a non-numeric type field, or
                        ' a line with fewer than four fields, throws here and is dropped by the
                        ' catch below.
                        Dim TypeID As Integer = CInt(Parms(3).Trim)
                        ' The trimmed type field must equal a key in ListeTypeProjections exactly;
                        ' a line whose type is not listed there is skipped silently.
                        If ListeTypeProjections.CleExiste(Parms(3).Trim) Then
                            Dim TypeProj As MyTypeDeProjection = ListeTypeProjections.Item(Parms(3).Trim)
                            ' Short.Parse throws for an ID outside -32768 to 32767 or a
                            ' non-numeric ID, and that discards the whole line.
                            Dim PID As Short = Short.Parse(Parms(0).Trim)
                            Dim PAID As Short = Short.Parse(Parms(1).Trim)
                            Dim NomP As String = Parms(2).Trim
                            Dim DID As String = Parms(4).Trim
                            Dim P As New ArrayList
                            Dim BoucleJ As Integer
                            ' Parameter reading starts at field 6, so a line with six or fewer
                            ' fields produces an empty parameter list and still becomes an entry.
                            For BoucleJ = 6 To Parms.Length - 1
                                Try
                                    ' Values are read with the invariant culture, matching ToString,
                                    ' which writes commas as points. A field that does not convert
                                    ' is skipped, so every later value moves down one index in P.
                                    Dim Vald As Double = Double.Parse(Parms(BoucleJ).Trim, System.Globalization.CultureInfo.InvariantCulture)
                                    P.Add(Vald)
                                Catch ex As Exception
                                End Try
                            Next
                            ' Goes through GetProjection, so a type ID with no matching class in
                            ' its Select adds nothing.
                            Add(PID, PAID, NomP, TypeProj, DID, P)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same line format and parsing as SetProjections, read from CustomProjections.prj in
        ''' Déclarations.AppRacine. When the file does not exist, nothing is loaded and no error is
        ''' raised.
        ''' </summary>
        Public Sub SetCustomProjections()
            If System.IO.File.Exists(System.IO.Path.Combine(Déclarations.AppRacine, "CustomProjections.prj")) Then
                Dim sr As New System.IO.StreamReader(System.IO.Path.Combine(Déclarations.AppRacine, "CustomProjections.prj"), System.Text.Encoding.GetEncoding("iso-8859-1"))
                Dim Datas As String = sr.ReadToEnd
                sr.Close()
                Dim Lignes() As String = Datas.Split(New Char() {ControlChars.Cr})
                Dim loopI As Integer
                For loopI = 0 To Lignes.Length - 1
                    Dim Ligne As String = Lignes(loopI).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
                    If (Ligne <> "") AndAlso (Not Ligne.StartsWith("""--")) Then
                        Dim Parms() As String = Ligne.Split(New Char() {","c})
                        Try
                            Dim TypeID As Integer = CInt(Parms(3).Trim)
                            If ListeTypeProjections.CleExiste(Parms(3).Trim) Then
                                Dim TypeProj As MyTypeDeProjection = ListeTypeProjections.Item(Parms(3).Trim)
                                Dim PID As Short = Short.Parse(Parms(0).Trim)
                                Dim PAID As Short = Short.Parse(Parms(1).Trim)
                                Dim NomP As String = Parms(2).Trim
                                Dim DID As String = Parms(4).Trim
                                Dim P As New ArrayList
                                Dim BoucleJ As Integer
                                For BoucleJ = 6 To Parms.Length - 1
                                    Try
                                        Dim Vald As Double = Double.Parse(Parms(BoucleJ).Trim, System.Globalization.CultureInfo.InvariantCulture)
                                        P.Add(Vald)
                                    Catch ex As Exception
                                    End Try
                                Next
                                ' The flag is set on the entry built here, whatever its name.
                                ' When GetProjection fails, nothing is added.
                                Dim PRR As IProjection = GetProjection(PID, PAID, NomP, TypeProj, DID, P)
                                ' Unlike SetProjections, this builds the entry directly so it can
                                ' be marked before it is added. GetCustomProjections later selects
                                ' entries by that mark.
                                If PRR IsNot Nothing Then
                                    PRR.IsCustom = True
                                    Add(PRR)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Convenience path that builds the concrete object and adds it only when construction and
        ''' parameter loading both succeed.
        ''' </summary>
        Public Sub Add(ByVal ID As Short, ByVal IDPays As Short, ByVal Nom As String, ByVal Pr As MyTypeDeProjection, ByVal DatumID As String, ByVal Parms As ArrayList)
            Dim oPRJ As IProjection = GetProjection(ID, IDPays, Nom, Pr, DatumID, Parms)
            If oPRJ IsNot Nothing Then
                Add(oPRJ)
            End If
        End Sub

        ''' <summary>
        ''' Chooses the concrete class from the numeric value of the type's ID, passes the raw
        ''' parameter list to AddParams, and returns Nothing when any step throws.
        ''' </summary>
        Public Function GetProjection(ByVal ID As Short, ByVal IDPays As Short, ByVal Nom As String, ByVal Pr As MyTypeDeProjection, ByVal DatumID As String, ByVal Parms As ArrayList) As IProjection
            Dim oPR As IProjection = Nothing
            Try
                ' A Pr of Nothing, or a type ID that is not numeric, throws here and the function
                ' returns Nothing.
                Dim TypeID As Integer = CInt(Pr.ID)
                Select Case TypeID
                    Case 0
                        oPR = New MyWGS84(ID, IDPays, Nom, Pr, DatumID)
                    Case 3
                        oPR = New MyLambertConformalConic(ID, IDPays, Nom, Pr, DatumID)
                    Case 4
                        oPR = New MyTransverseMercator(ID, IDPays, Nom, Pr, DatumID)
                    Case 5
                        oPR = New MyAlbers(ID, IDPays, Nom, Pr, DatumID)
                    Case 8
                        oPR = New MyUTM(ID, IDPays, Nom, Pr, DatumID)
                    Case 9
                        oPR = New MyObliqueMercator(ID, IDPays, Nom, Pr, DatumID)
                    Case 10
                        oPR = New MyVanDerGrinten(ID, IDPays, Nom, Pr, DatumID)
                    Case 11
                        oPR = New MyBonne(ID, IDPays, Nom, Pr, DatumID)
                    Case 12
                        oPR = New MySinusoidal(ID, IDPays, Nom, Pr, DatumID)
                    Case 13
                        oPR = New MyEckert4(ID, IDPays, Nom, Pr, DatumID)
                    Case 14
                        oPR = New MyEckert6(ID, IDPays, Nom, Pr, DatumID)
                    Case 15
                        oPR = New MyCylindricEqualArea(ID, IDPays, Nom, Pr, DatumID)
                    Case 16
                        oPR = New MyEquidistantCylindric(ID, IDPays, Nom, Pr, DatumID)
                    Case 17
                        oPR = New MyLambertAzimuthalEquidistant(ID, IDPays, Nom, Pr, DatumID)
                    Case 18
                        oPR = New MyGnomonic(ID, IDPays, Nom, Pr, DatumID)
                    Case 19
                        oPR = New MyMollweid(ID, IDPays, Nom, Pr, DatumID)
                    Case 20
                        oPR = New MyMiller(ID, IDPays, Nom, Pr, DatumID)
                    Case 21
                        oPR = New MyOrthoGraphic(ID, IDPays, Nom, Pr, DatumID)
                    Case 22
                        oPR = New MyPolyconic(ID, IDPays, Nom, Pr, DatumID)
                    Case 23
                        oPR = New MyTransverseCylindricEqualArea(ID, IDPays, Nom, Pr, DatumID)
                    Case 24
                        oPR = New MyMercator(ID, IDPays, Nom, Pr, DatumID)
                    Case 25
                        oPR = New MyCassini(ID, IDPays, Nom, Pr, DatumID)
                    Case 26
                        oPR = New MyStereographic(ID, IDPays, Nom, Pr, DatumID)
                    Case 1903
                        oPR = New MyCH1903(ID, IDPays, Nom, Pr, DatumID)
                    Case 1936
                        oPR = New MyTransverseMercatorUK(ID, IDPays, Nom, Pr, DatumID)
                End Select
                ' When the type ID matches no Case, for example 7, oPR is still Nothing, so this
                ' call throws and the catch returns Nothing. An exception from a constructor or
                ' from AddParams ends the same way.
                oPR.AddParams(Parms)
                Return oPR
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Appends without checking names or IDs, so duplicates are possible. Lookups then return
        ''' only the earliest entry.
        ''' </summary>
        Public Sub Add(ByVal V As IProjection)
            List.Add(V)
        End Sub

        ''' <summary>
        ''' Returns True on the first entry with a matching name. When the loop ends with no match,
        ''' the function falls through and returns False, the Boolean default.
        ''' </summary>
        Public Function CleExiste(ByVal Cle As String) As Boolean
            Dim loopI As Integer
            Dim SupV As IProjection
            For loopI = 0 To List.Count - 1
                SupV = Item(loopI)
                If SupV.Nom = Cle Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Same fall-through to False as the name version; GetFreeProjID depends on this when it
        ''' probes IDs.
        ''' </summary>
        Public Function CleExiste(ByVal ID As Short) As Boolean
            Dim loopI As Integer
            Dim SupV As IProjection
            For loopI = 0 To List.Count - 1
                SupV = Item(loopI)
                If SupV.ProjID = ID Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Array.Sort uses each string's default comparison, so the order follows the current
        ''' culture. Duplicate names appear once per entry.
        ''' </summary>
        Public Function GetSortedArray() As Object()
            ' Créer une liste triée avec les noms des enregistrements
            Dim LS As New ArrayList
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Dim V As IProjection = CType(Me.List(I), IProjection)
                LS.Add(V.Nom)
            Next
            Dim SList() As Object = LS.ToArray
            Array.Sort(SList)
            Return SList
        End Function
        Public Function GetSortedArray(ByVal IDPays As Short) As Object()
            ' Créer une liste triée avec les noms des enregistrements
            Dim LS As New ArrayList
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Dim V As IProjection = CType(Me.List(I), IProjection)
                ' A country ID of -1 acts as a wildcard and lists every entry.
                If (V.PaysID = IDPays) Or (IDPays = -1) Then
                    LS.Add(V.Nom)
                End If
            Next
            Dim SList() As Object = LS.ToArray
            Array.Sort(SList)
            Return SList
        End Function
        Public Function GetSortedArray(ByVal IDPays As Short, ByVal TypeProjID As String) As Object()
            ' Créer une liste triée avec les noms des enregistrements
            Dim LS As New ArrayList
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Dim V As IProjection = CType(Me.List(I), IProjection)
                ' Both filters must pass: -1 matches any country and an empty TypeProjID matches
                ' any type. For example, (33, "") lists all types for country 33.
                If ((V.PaysID = IDPays) Or (IDPays = -1)) And ((V.TypeDeProjection.ID = TypeProjID) Or (TypeProjID = "")) Then
                    LS.Add(V.Nom)
                End If
            Next
            ' Unlike the other two overloads, this one never returns an empty array.
            If LS.Count > 0 Then
                Dim SList() As Object = LS.ToArray
                Array.Sort(SList)
                Return SList
            End If
            ' With no match the result is a single empty string, so callers always get at least
            ' one element.
            Dim SSList(0) As Object
            SSList(0) = ""
            Return SSList
        End Function

        ''' <summary>
        ''' Removes only the first entry whose Nom matches and returns True. It returns at once
        ''' after RemoveAt, so the shifted indices are never visited. With no match it falls through
        ''' to False.
        ''' </summary>
        Public Function Remove(ByVal Cle As String) As Boolean
            Dim loopI As Integer
            Dim SupV As IProjection
            For loopI = 0 To List.Count - 1
                SupV = Item(loopI)
                If SupV.Nom = Cle Then
                    RemoveAt(loopI)
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Probes upward from 9000 and returns the first ID no entry uses. For example, with 9000
        ''' and 9001 taken it returns 9002. If every ID from 9000 to 32767 were taken, CShort(32768)
        ''' would throw OverflowException.
        ''' </summary>
        Public Function GetFreeProjID() As Short
            Dim ID As Short = CShort(9000)
            While CleExiste(ID) = True
                ID = CShort(ID + 1)
            End While
            Return ID
        End Function

        ''' <summary>
        ''' Returns a separate collection that holds the Clone result of each entry marked IsCustom.
        ''' Built with Init False, it starts empty and does not reload any file.
        ''' </summary>
        Public Function GetCustomProjections() As MyProjections
            Dim R As New MyProjections(False)
            Dim loopI As Integer
            For loopI = 0 To List.Count - 1
                Dim SupV As IProjection = Item(loopI)
                If SupV.IsCustom = True Then
                    R.Add(CType(SupV.Clone, IProjection))
                End If
            Next
            Return R
        End Function

        ''' <summary>
        ''' Reads DefaultProj.prj from the application folder when it exists and otherwise the
        ''' embedded resource of the same name. The text is then parsed by GetProjectionFromString,
        ''' so the result is Nothing when the content does not parse.
        ''' </summary>
        Public Shared Function GetDefautProjection() As IProjection
            Dim PathDefaultProj As String = System.IO.Path.Combine(Déclarations.AppRacine, "DefaultProj.prj")
            Dim sr As System.IO.StreamReader
            If System.IO.File.Exists(PathDefaultProj) Then
                sr = New System.IO.StreamReader(PathDefaultProj, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Else
                Dim AXX As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                ' No encoding is passed for the resource, so the reader falls back to its default
                ' detection instead of ISO-8859-1. This is harmless for the ID and enum-name text
                ' that GetString writes.
                sr = New System.IO.StreamReader(AXX.GetManifestResourceStream("Selrazo.Parseur.DefaultProj.prj"))
            End If
            Dim St As String = sr.ReadToEnd
            sr.Close()
            Return GetProjectionFromString(St)
        End Function

        ''' <summary>
        ''' Writes the single GetString line that GetDefautProjection reads back. FileMode.Create
        ''' replaces any earlier file, and a Nothing argument leaves the file untouched.
        ''' </summary>
        Public Shared Sub SaveAsDefautProjection(ByVal PR As IProjection)
            If PR IsNot Nothing Then
                Dim PathDefaultProj As String = System.IO.Path.Combine(Déclarations.AppRacine, "DefaultProj.prj")
                Dim FS As New System.IO.FileStream(PathDefaultProj, System.IO.FileMode.Create)
                Dim sW As New System.IO.StreamWriter(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
                sW.WriteLine(PR.GetString)
                sW.Close()
                FS.Close()
            End If
        End Sub

        ''' <summary>
        ''' Reverses GetString. The text must be exactly four comma-separated fields: ProjID, angle
        ''' unit, length unit and coordinate type. For example,
        ''' "24,&lt;angle&gt;,METRES,&lt;type&gt;" gives entry 24 with metres as its length unit.
        ''' </summary>
        Public Shared Function GetProjectionFromString(ByVal St As String) As IProjection
            Dim St1 As String = St
            Dim SP() As String = St1.Split(New Char() {","c})
            ' Any other field count, such as a string with a name in it, returns Nothing without
            ' trying to parse.
            If SP.Length = 4 Then
                Try
                    Dim PRID As Short = CShort(SP(0))
                    ' Enum.Parse ignores case and accepts either a member name or its number. The
                    ' Byte round trip requires each underlying value to be between 0 and 255, and
                    ' otherwise CByte throws and Nothing is returned.
                    Dim pau As Byte = CByte([Enum].Parse(GetType(IProjection.UniteAngle), SP(1), True))
                    Dim pu As Byte = CByte([Enum].Parse(GetType(IProjection.UniteLongueur), SP(2), True))
                    Dim pt As Byte = CByte([Enum].Parse(GetType(IProjection.TypeCoordonnees), SP(3), True))
                    ' Looks the ID up in the shared Projections catalogue, so that catalogue must
                    ' be loaded first. An unknown ID returns Nothing.
                    Dim PR As IProjection = Projections.ProjByID(PRID)
                    If PR IsNot Nothing Then
                        ' The units are set on a clone, so the shared catalogue entry keeps its
                        ' own settings.
                        PR = CType(PR.Clone, IProjection)
                        PR.AngleUnite = CType(pau, IProjection.UniteAngle)
                        PR.Unite = CType(pu, IProjection.UniteLongueur)
                        PR.TypeCoord = CType(pt, IProjection.TypeCoordonnees)
                        Return PR
                    End If
                Catch ex As Exception
                End Try
            End If
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' One projection type: an ID string, a label and an expected parameter count. Serialization is
    ''' handed to MySerialiseur in both directions.
    ''' </summary>
    <Serializable()> _
    Public Class MyTypeDeProjection
        Implements ISerializable

        Public Sub New()
        End Sub

        Public Sub New(ByVal ID As String, ByVal Libelle As String, ByVal NbParams As Integer)
            Me.ID = ID
            Me.Libelle = Libelle
            Me.NbParams = NbParams
        End Sub

        ''' <summary>
        ''' ID is the dictionary key in MyTypeDeProjections, and GetProjection also reads it as a
        ''' whole number to choose the concrete class.
        ''' </summary>
        Public ID As String
        Public Libelle As String
        Public NbParams As Integer

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

    End Class

    ''' <summary>
    ''' Projection types keyed by their ID string. Creating an instance loads the embedded type list
    ''' at once.
    ''' </summary>
    Public Class MyTypeDeProjections
        Inherits System.Collections.DictionaryBase

        Public Sub New()
            SetTypeDeProjections()
        End Sub

        ''' <summary>
        ''' Returns Nothing for an unknown key instead of throwing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Key As String) As MyTypeDeProjection
            Get
                If Dictionary.Contains(Key) Then
                    Return CType(Dictionary(Key), MyTypeDeProjection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Walks the dictionary to the entry at the given position and returns Nothing when the
        ''' index is past the end or negative. Position follows the underlying Hashtable
        ''' enumeration, not the order of the file.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As MyTypeDeProjection
            Get
                Dim loopI As Integer = 0
                Dim DE As DictionaryEntry
                Dim EN As IDictionaryEnumerator = Me.Dictionary.GetEnumerator
                While EN.MoveNext
                    DE = CType(EN.Current, DictionaryEntry)
                    If loopI = Index Then
                        Return CType(DE.Value, MyTypeDeProjection)
                    End If
                    loopI += 1
                End While
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Each non-comment line is trimmed and read as ID;Libelle;NbParams, for example
        ''' "3;Label;4". There is no try block, so a short line, a non-integer count or a repeated
        ''' ID throws out of the constructor.
        ''' </summary>
        Public Sub SetTypeDeProjections()
            Dim sr As New System.IO.StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.ListeProjections.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Datas As String = sr.ReadToEnd
            sr.Close()
            Dim Lignes() As String = Datas.Split(New Char() {ControlChars.Cr})
            Dim loopI As Integer
            For loopI = 0 To Lignes.Length - 1
                Dim Ligne As String = Lignes(loopI).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "").Trim()
                If (Ligne <> "") AndAlso (Not Ligne.StartsWith("""--")) Then
                    Dim Parms() As String = Ligne.Split(New Char() {";"c})
                    Add(New MyTypeDeProjection(Parms(0), Parms(1), CInt(Parms(2))))
                End If
            Next
        End Sub

        Public Sub Add(ByVal V As MyTypeDeProjection)
            ' Dictionary.Add throws ArgumentException when the ID is already present, so duplicate
            ' type IDs are refused.
            Dictionary.Add(V.ID, V)
        End Sub

        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(Cle)
        End Function

        ''' <summary>
        ''' Returns the labels, not the IDs, sorted with the default comparison. GetProjID maps a
        ''' chosen label back to its ID.
        ''' </summary>
        Public Function GetSortedArray() As Object()
            ' Créer une liste triée avec les noms des enregistrements
            Dim LS As New ArrayList
            Dim DE As DictionaryEntry
            Dim EN As IDictionaryEnumerator = Me.Dictionary.GetEnumerator
            While EN.MoveNext
                DE = CType(EN.Current, DictionaryEntry)
                Dim V As MyTypeDeProjection = CType(DE.Value, MyTypeDeProjection)
                LS.Add(V.Libelle)
            End While
            Dim SList() As Object = LS.ToArray
            Array.Sort(SList)
            Return SList
        End Function

        ''' <summary>
        ''' Reverse lookup from a label to its ID. It returns the first match in enumeration order,
        ''' or an empty string when no label matches.
        ''' </summary>
        Public Function GetProjID(ByVal St As String) As String
            Dim DE As DictionaryEntry
            Dim EN As IDictionaryEnumerator = Dictionary.GetEnumerator
            While EN.MoveNext
                DE = CType(EN.Current, DictionaryEntry)
                Dim V As MyTypeDeProjection = CType(DE.Value, MyTypeDeProjection)
                If V.Libelle = St Then
                    Return V.ID
                End If
            End While
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' Abstract base for every concrete projection. It holds the shared data, implements equality,
    ''' and writes the catalogue line (ToString) and the short settings line (GetString). Subclasses
    ''' supply parameter handling, both coordinate conversions and cloning.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class MyProjectionFactory
        Implements IProjection, IEquatable(Of MyProjectionFactory)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Nom and DatumID are trimmed, so Nothing for either throws NullReferenceException. The
        ''' datum is resolved through the shared Datums lookup by its trimmed ID.
        ''' </summary>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
            Me.ProjID = ProjID
            Me.PaysID = PaysID
            Me.Nom = Nom.Trim
            Me.Datum = Datums(DatumID.Trim)
            Me.TypeDeProjection = TypeDeProjection
        End Sub
        ''' <summary>
        ''' Takes an already resolved datum instead of looking one up by ID.
        ''' </summary>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            Me.ProjID = ProjID
            Me.PaysID = PaysID
            Me.Nom = Nom.Trim
            Me.Datum = Datum
            Me.TypeDeProjection = TypeDeProjection
        End Sub

        ''' <summary>
        ''' The angle unit, length unit and coordinate type start at enum value 0 until
        ''' GetProjectionFromString or a caller sets them.
        ''' </summary>
        Private mProjID As Short
        Private mPaysID As Short
        Private mNom As String
        ''' <summary>
        ''' mLibelle is kept apart from TypeDeProjection.Libelle, and nothing in this file sets it.
        ''' </summary>
        Private mLibelle As String
        Private mDatum As IDatum
        Private mTypeDeProjection As MyTypeDeProjection
        Private mParms As ArrayList
        Private mAngleUnite As IProjection.UniteAngle
        Private mUnite As IProjection.UniteLongueur
        Private mTypeCoord As IProjection.TypeCoordonnees
        ''' <summary>
        ''' Only SetCustomProjections sets this to True within this file.
        ''' </summary>
        Private mIsCustom As Boolean = False

        Public Overridable Property Parms() As ArrayList Implements IProjection.Parms
            Get
                Return Me.mParms
            End Get
            Set(ByVal value As ArrayList)
                mParms = value
            End Set
        End Property

        Public Property Libelle As String Implements IProjection.Libelle
            Get
                Return Me.mLibelle
            End Get
            Set(value As String)
                mLibelle = value
            End Set
        End Property

        Public Property AngleUnite() As IProjection.UniteAngle Implements IProjection.AngleUnite
            Get
                Return Me.mAngleUnite
            End Get
            Set(ByVal value As IProjection.UniteAngle)
                Me.mAngleUnite = value
            End Set
        End Property

        Public Property Datum() As IDatum Implements IProjection.Datum
            Get
                Return Me.mDatum
            End Get
            Set(ByVal value As IDatum)
                Me.mDatum = value
            End Set
        End Property

        Public Property Nom() As String Implements IProjection.Nom
            Get
                Return mNom
            End Get
            Set(ByVal Value As String)
                mNom = Value
            End Set
        End Property

        Public Property ProjID() As Short Implements IProjection.ProjID
            Get
                Return mProjID
            End Get
            Set(ByVal Value As Short)
                mProjID = Value
            End Set
        End Property

        Public Property PaysID() As Short Implements IProjection.PaysID
            Get
                Return mPaysID
            End Get
            Set(ByVal Value As Short)
                mPaysID = Value
            End Set
        End Property

        Public Property TypeCoord() As IProjection.TypeCoordonnees Implements IProjection.TypeCoord
            Get
                Return Me.mTypeCoord
            End Get
            Set(ByVal value As IProjection.TypeCoordonnees)
                Me.mTypeCoord = value
            End Set
        End Property

        Public Property TypeDeProjection() As MyTypeDeProjection Implements IProjection.TypeDeProjection
            Get
                Return mTypeDeProjection
            End Get
            Set(ByVal Value As MyTypeDeProjection)
                Me.mTypeDeProjection = Value
            End Set
        End Property

        Public Property Unite() As IProjection.UniteLongueur Implements IProjection.Unite
            Get
                Return mUnite
            End Get
            Set(ByVal Value As IProjection.UniteLongueur)
                Me.mUnite = Value
            End Set
        End Property

        Public Property IsCustom() As Boolean Implements IProjection.IsCustom
            Get
                Return Me.mIsCustom
            End Get
            Set(ByVal value As Boolean)
                Me.mIsCustom = value
            End Set
        End Property

        ''' <summary>
        ''' Keeps a shallow copy of the list, so later changes to the caller's ArrayList do not
        ''' change Parms. Each value is then passed to the subclass by position, index 0 being the
        ''' first value taken from field 6 of the catalogue line.
        ''' </summary>
        Public Overridable Sub AddParams(ByVal Value As System.Collections.ArrayList) Implements IProjection.AddParams
            Parms = CType(Value.Clone, ArrayList)
            Dim loopI As Integer
            For loopI = 0 To Parms.Count - 1
                AddParam(loopI, Parms(loopI))
            Next
        End Sub

        ''' <summary>
        ''' Only ProjID, coordinate type and length unit are compared. Two entries that differ in
        ''' angle unit, datum, name or parameters still count as equal.
        ''' </summary>
        Public Function Egale(ByVal P As IProjection) As Boolean Implements IProjection.Egale
            If (ProjID <> P.ProjID) Or (TypeCoord <> P.TypeCoord) Or (Unite <> P.Unite) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Short abbreviation for a length unit. A value not listed gives an empty string.
        ''' </summary>
        Public Shared Function ToStringUnite(ByVal Unite As IProjection.UniteLongueur) As String
            Dim RVAL As String = ""
            Select Case Unite
                Case IProjection.UniteLongueur.KILOMETRES
                    RVAL = "Km"
                Case IProjection.UniteLongueur.HECTOMETRES
                    RVAL = "Hm"
                Case IProjection.UniteLongueur.DECAMETRES
                    RVAL = "Dm"
                Case IProjection.UniteLongueur.METRES
                    RVAL = "m"
                Case IProjection.UniteLongueur.DECIMETRES
                    RVAL = "dm"
                Case IProjection.UniteLongueur.CENTIMETRES
                    RVAL = "cm"
                Case IProjection.UniteLongueur.MILLIMETRES
                    RVAL = "mm"
                Case IProjection.UniteLongueur.FURLONGS
                    RVAL = "Fur"
                Case IProjection.UniteLongueur.MILES
                    RVAL = "Mi"
                Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                    RVAL = "Milles"
                Case IProjection.UniteLongueur.PIEDS
                    RVAL = "Ft"
                Case IProjection.UniteLongueur.POUCES
                    RVAL = "In"
                Case IProjection.UniteLongueur.YARDS
                    RVAL = "Yd"
            End Select
            Return RVAL
        End Function

        ''' <summary>
        ''' Long French label for a length unit. A value not listed gives an empty string.
        ''' </summary>
        Public Shared Function ToStringUniteLong(ByVal Unite As IProjection.UniteLongueur) As String
            Dim RVAL As String = ""
            Select Case Unite
                Case IProjection.UniteLongueur.KILOMETRES
                    RVAL = "Kilomètres"
                Case IProjection.UniteLongueur.HECTOMETRES
                    RVAL = "Hectomètres"
                Case IProjection.UniteLongueur.DECAMETRES
                    RVAL = "Décamètres"
                Case IProjection.UniteLongueur.METRES
                    RVAL = "mètres"
                Case IProjection.UniteLongueur.DECIMETRES
                    RVAL = "décimètres"
                Case IProjection.UniteLongueur.CENTIMETRES
                    RVAL = "centimètres"
                Case IProjection.UniteLongueur.MILLIMETRES
                    RVAL = "millimètres"
                Case IProjection.UniteLongueur.FURLONGS
                    RVAL = "Furlongs"
                Case IProjection.UniteLongueur.MILES
                    RVAL = "Miles"
                Case IProjection.UniteLongueur.MILLES_NAUTIQUES
                    RVAL = "Milles"
                Case IProjection.UniteLongueur.PIEDS
                    RVAL = "Feets"
                Case IProjection.UniteLongueur.POUCES
                    RVAL = "Inches"
                Case IProjection.UniteLongueur.YARDS
                    RVAL = "Yards"
            End Select
            Return RVAL
        End Function

        ''' <summary>
        ''' Writes a line in the layout that SetProjections and SetCustomProjections read. Field 5
        ''' is the fixed 7, which the parsers skip. Parms must have been set, for example by
        ''' AddParams.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim RVAL As String = ProjID.ToString & "," & PaysID.ToString & "," & Nom & "," & TypeDeProjection.ID & "," & Datum.Nom & ",7"
            Dim loopI As Integer
            For loopI = 0 To Parms.Count - 1
                ' CStr follows the current culture, so a culture with a decimal comma turns 2.5
                ' into "2,5". Replacing the comma gives "2.5", which the invariant-culture parse
                ' reads back and which cannot split the field.
                RVAL &= "," & CStr(Parms(loopI)).Replace(",", ".")
            Next
            Return RVAL
        End Function

        ''' <summary>
        ''' Saves the ID and unit settings as enum member names, for example
        ''' "24,&lt;angle&gt;,METRES,&lt;type&gt;", which GetProjectionFromString parses back.
        ''' </summary>
        Public Function GetString() As String Implements IProjection.GetString
            Dim St As String = ProjID.ToString & "," & AngleUnite.ToString & "," & Unite.ToString & "," & TypeCoord.ToString
            Return St
        End Function

        ''' <summary>
        ''' Two Nothing values are equal, Nothing and an instance are not, and otherwise the
        ''' comparison uses Egale through Equals.
        ''' </summary>
        Public Shared Operator =(ByVal left As MyProjectionFactory, ByVal right As MyProjectionFactory) As Boolean
            If Object.ReferenceEquals(left, right) Then
                Return True
            End If
            If left Is Nothing OrElse right Is Nothing Then
                Return False
            End If
            Return left.Equals(right)
        End Operator

        Public Shared Operator <>(ByVal left As MyProjectionFactory, ByVal right As MyProjectionFactory) As Boolean
            Return Not (left = right)
        End Operator

        ''' <summary>
        ''' Accepts any IProjection, not only MyProjectionFactory, and compares only the fields that
        ''' Egale checks.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim pro As IProjection = TryCast(obj, IProjection)
            If pro Is Nothing OrElse Not Egale(pro) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' The typed IEquatable version: Nothing gives False, and otherwise Egale decides.
        ''' </summary>
        Public Overloads Function Equals(other As MyProjectionFactory) As Boolean Implements IEquatable(Of MyProjectionFactory).Equals
            Dim eq As Boolean = Not (other Is Nothing)
            If eq Then
                Return Egale(other)
            End If
            Return eq
        End Function

        ''' <summary>
        ''' Subclasses give display text for each parameter and store each value that AddParams
        ''' passes them. Clone is used by GetCustomProjections and GetProjectionFromString to copy
        ''' catalogue entries.
        ''' </summary>
        Public MustOverride Function GetFormattedValueParam(ByVal Index As Integer) As String Implements IProjection.GetFormattedValueParam
        Public MustOverride Function GetTexteParam(ByVal Index As Integer) As String Implements IProjection.GetTexteParam
        Public MustOverride Sub AddParam(ByVal Index As Integer, ByVal Value As Object) Implements IProjection.AddParam
        Public MustOverride Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint Implements IProjection.XYtoLongLat
        Public MustOverride Function LongLattoXY(ByVal Pt As MyTriPoint) As MyTriPoint Implements IProjection.LongLattoXY
        Public MustOverride Function Clone() As Object Implements IProjection.Clone
        Public MustOverride Function CloneSansParams() As Object Implements IProjection.CloneSansParams
    End Class

End Namespace
