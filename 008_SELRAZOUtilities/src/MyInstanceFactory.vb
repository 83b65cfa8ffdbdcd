' Base for a persisted, case-insensitive catalogue of XML-backed drawing items, kept in a
' SortedDictionary under each item's upper-cased name. A subclass supplies the file name, root
' element, item XPath, item type and a GetListe that builds preview images. Load reads
' Config/<Fichier>.xml under AppRacine, or seeds that file from an embedded resource and writes it
' out, then builds the previews. Every public Add or Remove rewrites the whole file through save,
' which rebuilds the previews and can call ReloadDependencies.
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions


Public MustInherit Class MyInstanceFactory
    Inherits SortedDictionary(Of String, MyXMLObjectFactory)

    Public Enum TypeXMLObject
        'Base
        Bords
        Interieur
        Background
        Puce
        Texte
        'Schémas
        SchemaCouleurs
        SchemaPuces
        SchemaBords
        Fleche
        SchemaFleches
        Bornes

    End Enum

    'Memoire
    Private mImages As List(Of Bitmap)
    Public MustOverride ReadOnly Property TypeObject() As TypeXMLObject
    ''' <summary>
    ''' Every enum member has a case, so Nothing comes back only for an integer cast to the enum
    ''' outside its members. MySchemaBords.Instance, for one, creates and loads its catalogue on
    ''' first access.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal T As TypeXMLObject) As MyInstanceFactory
        Get
            Select Case T
                Case TypeXMLObject.Bords
                    Return MyBords.Instance
                Case TypeXMLObject.Background
                    Return MyBackgrounds.Instance
                Case TypeXMLObject.Interieur
                    Return MyInterieurs.Instance
                Case TypeXMLObject.Puce
                    Return MyPuces.Instance
                Case TypeXMLObject.Texte
                    Return MyTextes.Instance
                Case TypeXMLObject.SchemaBords
                    Return Selrazo.Utilities.Schemas.MySchemaBords.Instance
                Case TypeXMLObject.SchemaCouleurs
                    Return Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance
                Case TypeXMLObject.SchemaPuces
                    Return Selrazo.Utilities.Schemas.MySchemaPuces.Instance
                Case TypeXMLObject.Fleche
                    Return MyFleches.Instance
                Case TypeXMLObject.SchemaFleches
                    Return Selrazo.Utilities.Schemas.MySchemaFleches.Instance
                Case TypeXMLObject.Bornes
                    Return MyBornes.Instance
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    'Fichiers
    Public MustOverride ReadOnly Property Root() As String
    Public MustOverride ReadOnly Property Navigation() As String
    Public MustOverride ReadOnly Property Fichier() As String
    Public Sub Load()
        ' MakeLibrary may fail to create the folder, so the existence test is repeated below and
        ' nothing is loaded if the folder is still absent.
        If Not Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            MakeLibrary(Path.Combine(AppRacine, "Config"))
        End If
        If Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            Dim p As String = Path.Combine(AppRacine, "Config")
            If File.Exists(Path.Combine(p, Me.Fichier & ".xml")) Then
                Open()
            Else
                ' No saved file exists yet, so the default list is read from a resource embedded
                ' in this assembly and copied into the Config folder.
                Dim myAssembly As Assembly = Assembly.GetExecutingAssembly()
                ' The resource name is EspaceNom + Fichier + ".Liste.xml", e.g.
                ' "Selrazo.Utilities.SchemaBords.Liste.xml".
                Dim file As Stream = myAssembly.GetManifestResourceStream(EspaceNom & Me.Fichier & ".Liste.xml")
                Dim docNav As New XPathDocument(file)
                file.Close()
                Dim nav As XPathNavigator = docNav.CreateNavigator()

                Dim iter As XPathNodeIterator = nav.Select(Navigation)
                Me.Clear()
                While iter.MoveNext()
                    Dim C As MyXMLObjectFactory = MyXMLObjectFactory.GetNewInstance(TypeObject, False)

                    C.SetXMLBulk(iter)
                    ' Unlike Open, there is no Try here: a duplicate name in the resource makes
                    ' AddBrute throw and aborts the load.
                    Me.AddBrute(C)
                End While
                ' Writing the seeded list means the next Load takes the Open branch; False skips
                ' ReloadDependencies while the catalogue is still being built.
                save(False)
            End If
            Me.GetListe(True)
        End If


    End Sub
    Public Sub Open()

        If Not Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            MakeLibrary(Path.Combine(AppRacine, "Config"))
        End If
        If Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            Dim p As String = Path.Combine(AppRacine, "Config")
            ' FileMode.Open throws if the file is absent; Load calls Open only after checking that
            ' it exists.
            Using fsFichier As FileStream = New FileStream(Path.Combine(p, Me.Fichier & ".xml"), FileMode.Open)

            Dim docNav As New XPathDocument(fsFichier)
            Dim nav As XPathNavigator = docNav.CreateNavigator()

            Dim iter As XPathNodeIterator = nav.Select(Navigation)
            Me.Clear()
            While iter.MoveNext()
                Dim C As MyXMLObjectFactory = MyXMLObjectFactory.GetNewInstance(TypeObject, False)
                ' Each item is parsed in its own Try, so a malformed or duplicate entry is dropped
                ' silently and the rest still load.
                Try
                    C.SetXMLBulk(iter)
                    Me.AddBrute(C)
                Catch ex As Exception

                End Try
            End While
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Rewrites Config/&lt;Fichier&gt;.xml from scratch, with the root element wrapping each item's
    ''' GetXMLAll output in sorted-key order. FileMode.Create truncates any existing file.
    ''' </summary>
    Public Sub save(ByVal LoadDependencies As Boolean)

        If Not Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            MakeLibrary(Path.Combine(AppRacine, "Config"))
        End If
        If Directory.Exists(Path.Combine(AppRacine, "Config")) Then
            Dim p As String = Path.Combine(AppRacine, "Config")
            Dim chemin As String = Path.Combine(p, Me.Fichier & ".xml")
            Dim sb As StringBuilder = New StringBuilder
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
            Dim indent As Integer = 0
            Dim fsFichier As FileStream = New FileStream(chemin, System.IO.FileMode.Create)
            Dim F As StreamWriter = New StreamWriter(fsFichier)
            MyXML.SetBaliseOuvre(sb, indent, Me.Root)
            For Each elem As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                sb.Append(elem.Value.GetXMLAll(1))
            Next
            MyXML.SetBaliseFerme(sb, indent, Me.Root)

            F.Write(sb)
            F.Close()
            fsFichier.Close()
            Me.GetListe(True)
            If LoadDependencies Then ReloadDependencies()
        End If
    End Sub
    ''' <summary>
    ''' Hook for subclasses to refresh catalogues that depend on this one; save calls it only when
    ''' LoadDependencies is True.
    ''' </summary>
    Public Overridable Sub ReloadDependencies()

    End Sub
    Public ReadOnly Property EspaceNom() As String
        Get
            Return "Selrazo.Utilities."
        End Get
    End Property
    ''' <summary>
    ''' Lookups upper-case the key. A missing key returns the first entry in sorted order, or
    ''' Nothing when the catalogue is empty, instead of failing. The setter ignores keys that are
    ''' not already present.
    ''' </summary>
    Default Overloads Property Item(ByVal key As String) As MyXMLObjectFactory
        Get
            If ContainsKey(key) Then
                Return MyBase.Item(key.ToUpper)
            End If
            Return Me.FirstOrDefault.Value
        End Get
        Set(ByVal value As MyXMLObjectFactory)

            If ContainsKey(key) Then MyBase.Item(key.ToUpper) = value

        End Set
    End Property
    Public Property Images() As List(Of Bitmap)
        Get
            Return mImages
        End Get
        Set(ByVal value As List(Of Bitmap))
            mImages = value
        End Set
    End Property
    Public Overloads Function ContainsKey(ByVal key As String) As Boolean
        ' In Visual Basic an empty string also compares equal to Nothing, so both Nothing and ""
        ' return False.
        If key = Nothing Then Return False
        Return MyBase.ContainsKey(key.ToUpper)
    End Function
    Public Overloads Function Remove(ByVal key As String) As Boolean
        ' Entries reporting IsInterne cannot be removed; a successful removal is saved at once,
        ' with dependencies reloaded.
        If ContainsKey(key) AndAlso Not Me.Item(key).IsInterne Then
            MyBase.Remove(key.ToUpper)
            Me.save(True)
            Return True
        End If
        Return False
    End Function
    Private Overloads Sub AddBrute(ByVal B As MyXMLObjectFactory)
        ' SortedDictionary.Add throws on an existing key, so a repeated name in any letter case
        ' fails here.
        MyBase.Add(B.Nom.ToUpper, B)
    End Sub
    ''' <summary>
    ''' The item takes the key as its name in the caller's letter case. For example, Add("rouge", b)
    ''' when "ROUGE" exists replaces that entry and sets b.Nom to "rouge". The file is saved in both
    ''' branches.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As String, ByVal B As MyXMLObjectFactory)
        If ContainsKey(key) Then
            B.Nom = key
            Me.Item(key) = B
        Else
            B.Nom = key
            Add(B)
        End If
        Me.save(True)
    End Sub
    Private Overloads Sub Add(ByVal B As MyXMLObjectFactory)
        If ContainsKey(B.Nom) Then

            Me.Item(B.Nom) = B
        Else
            MyBase.Add(B.Nom.ToUpper, B)
        End If
    End Sub
    ''' <summary>
    ''' Linear scan that compares content with Egale rather than names; returns the first equal
    ''' entry's name, or "" when none matches.
    ''' </summary>
    Public Function GetName(ByVal B As MyXMLObjectFactory) As String
        For Each Elem As KeyValuePair(Of String, MyXMLObjectFactory) In Me
            If B.Egale(Elem.Value) Then Return Elem.Value.Nom
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns clones so a caller can change or dispose the bitmaps without touching the cached
    ''' previews; Images must already have been built by GetListe.
    ''' </summary>
    Public Function GetListeImages() As List(Of Bitmap)
        Dim L As New List(Of Bitmap)
        For i As Integer = 0 To mImages.Count - 1
            L.Add(CType(mImages.Item(i).Clone, Bitmap))
        Next
        Return L
    End Function
    Public Function ToList() As List(Of MyXMLObjectFactory)
        Dim L As New List(Of MyXMLObjectFactory)
        For Each elem As KeyValuePair(Of String, MyXMLObjectFactory) In Me
            L.Add(elem.Value)
        Next
        Return L
    End Function
    Public Function ToStrings() As List(Of String)
        Dim L As New List(Of String)
        For Each elem As KeyValuePair(Of String, MyXMLObjectFactory) In Me
            L.Add(elem.Key)
        Next
        Return L
    End Function
    ''' <summary>
    ''' When Reinit is True, an override such as the one in MySchemaBords rebuilds Images in key
    ''' order and returns the keys.
    ''' </summary>
    Public MustOverride Function GetListe(ByVal Reinit As Boolean) As List(Of String)
End Class
