' Represents an axis graph item. For each numeric, non-missing value of its X series it draws a
' line across the plot area at that value's height, and it saves its look as XML styles. Styles
' are found by name, first among embedded manifest resources named
' "<assembly>.Graph.Axe.<name>.xml" and then among XML files in the folder configured as
' "COULEURS". Open, OpenPath and SetXML build a temporary instance, and GetProprietesFromOpen
' copies its style fields onto the live one. GetListe caches the sorted names in shared Liste and
' builds matching previews in ImageListeImages. Draw fills the hit boxes that IsOnObject and
' GetFirstPoint read.
#Region "Imports"
Imports System.IO
Imports System.Reflection
Imports Selrazo.Graph.TypeConverters
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Parseur
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.TypeConverters
#End Region

#Region "MyAbscisse"
'Attention les style des axes doivent aussi être implémentés dans IsEqualData
<Serializable()> _
Public Class MyAbscisse
    Inherits MyGraphItemSerie

    ''' <summary>
    ''' Hit boxes rebuilt by every Draw as four parallel series X, Y, WIDTH and HEIGHT, one entry
    ''' per line drawn, relative to the top-left of RectCentre; readers use it only when it holds
    ''' exactly four series.
    ''' </summary>
    Private mSerieBounds As New MySeries

    ''' <summary>
    ''' Sets the default series for this item type, then, when HasInit is set, applies a style. It
    ''' tries the configured axis name first, then the embedded "Defaut", and otherwise writes the
    ''' current look to a local "Defaut" file. The loaders that rebuild from XML pass False, so
    ''' loading a style never starts another style lookup through this constructor.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        mSeries.SetDefaultSerie(Type)
        If HasInit Then
            ' NomExist accepts both embedded resources and readable user files, so the configured
            ' name wins over "Defaut" wherever it is stored.
            If NomExist(Config.Déclarations.CONFIG.GRAPH.Axe) Then
                Dim MyAbs As MyAbscisse = Open(Config.Déclarations.CONFIG.GRAPH.Axe)
                If Not MyAbs Is Nothing Then
                    Nom = MyAbs.Nom
                    ' Only style fields are copied; the default series set above stays in place.
                    GetProprietesFromOpen(MyAbs)
                End If


            ElseIf IsAssembly("Defaut") Then
                'on verifie que c'est bien un fichier qui existe
                Dim MyAbs As MyAbscisse = Open("Defaut")
                ' Open can still return Nothing if the resource fails to load, in which case the
                ' instance keeps its defaults.
                If Not MyAbs Is Nothing Then
                    Nom = MyAbs.Nom
                    GetProprietesFromOpen(MyAbs)
                End If
            Else
                'on enregistre un fichier en Local
                SaveXML("Defaut")
            End If
        End If
    End Sub
    ''' <summary>
    ''' The parameterless form always runs the style lookup, so it can read resources or write the
    ''' "Defaut" file.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Skips the default-series setup and the configured-name lookup of New(HasInit); when Nom is
    ''' unknown or fails to load, the instance keeps its base defaults and this constructor leaves
    ''' Nom unset.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim MyAbs As MyAbscisse = Open(Nom)
            If Not MyAbs Is Nothing Then
                Me.Nom = MyAbs.Nom
                GetProprietesFromOpen(MyAbs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from a byte buffer at Index, then takes every field through GetProprietesFrom,
    ''' including series and data source, not only the style.
    ''' </summary>
    Public Sub New(ByVal B As Byte(), ByVal Index As Integer)
        Dim MyAbs As MyAbscisse = Open(B, Index)
        If Not MyAbs Is Nothing Then
            GetProprietesFrom(MyAbs)
        End If
    End Sub

    ''' <summary>
    ''' Prefix shared by resource names and user file names. For example, style "Bleu" maps to the
    ''' resource "&lt;assembly&gt;.Graph.Axe.Bleu.xml" and is listed from a file named
    ''' "Graph.Axe.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Axe."
    End Function

    ''' <summary>
    ''' Applies a style without touching data: it copies the background, the two text styles and the
    ''' two label flags from C. Series, data source, colour schema and Nom are left as they are.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyAbscisse)

        mBack = C.mBack.Clone
        PoliceAbscisses = C.PoliceAbscisses.Clone
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel

    End Sub

    ''' <summary>
    ''' True only when Nom is non-empty, resolves to a stored style, and that style matches this
    ''' instance under Egale, so a named style edited afterwards no longer counts as named.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim IsNamedResult As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim MyAbs As MyAbscisse = Open(Nom)
                If MyAbs.Egale(Me) Then
                    IsNamedResult = True
                End If
            End If
        End If
        Return IsNamedResult
    End Function

    ''' <summary>
    ''' Compares look only: background, schema flag, border schema, legend, text styles and label
    ''' flags. Two axes with different values but the same appearance are equal.
    ''' </summary>
    Public Function Egale(ByVal B As MyAbscisse) As Boolean
        If Not mBack.Egale(B.mBack) Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If Not mSchemaBordure.Egale(B.mSchemaBordure) Then Return False
        If Not mLegend.Egale(B.mLegend) Then Return False

        If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False

        Return True
    End Function

    ''' <summary>
    ''' An element with a Nom attribute refers to a stored style; its look comes from that style,
    ''' and series values are read from the element only when WithData is set. An element without
    ''' Nom carries its Background and series inline.
    ''' </summary>
    Public Overloads Overrides Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim NomOpen As String = It.Current.GetAttribute("Nom", "")
        If NomOpen <> "" Then
            ' The attribute's Nom replaces any name set by the caller, even if the stored style
            ' then fails to open.
            Nom = NomOpen
            Dim MyCls As MyAbscisse = Open(NomOpen)
            If Not MyCls Is Nothing Then
                GetProprietesFromOpen(MyCls)
                If WithData Then SetXMLData(It)
            End If
        Else
            'fichier inline
            Dim itBack As XPathNodeIterator = It.Current.Select("Background")
            ' A missing Background child leaves the current background unchanged.
            If itBack.MoveNext Then mBack.SetXMLAll(itBack)
            SetXMLISerie(It, WithData)
        End If


    End Sub

    ''' <summary>
    ''' Sets Nom first, then applies every &lt;Axe&gt; found under Root, so later matches overwrite
    ''' earlier ones. With Root "" the path is "/Axe", which matches only the document element.
    ''' </summary>
    Public Overloads Overrides Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)

        Me.Nom = Nom

        Dim NodeIt As XPathNodeIterator
        Dim xNav As XPathNavigator = xPathDoc.CreateNavigator()
        'on regarde si le fichier Xml spécifié constitue une classe
        NodeIt = xNav.Select(Root + "/Axe")
        Do While NodeIt.MoveNext()
            SetXML(NodeIt, WithData)
        Loop

    End Sub
    ''' <summary>
    ''' Writes the full inline form: an optional XML declaration, then &lt;Axe&gt; containing
    ''' Background followed by the series.
    ''' </summary>
    Public Overloads Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New StringBuilder
        Dim NIndent As String = ""
        Dim I As Integer
        For I = 1 To niveau
            NIndent &= vbTab
        Next
        Dim Element As String = NIndent & vbTab

        ' SaveXML asks for the header to get a standalone file; when the element sits inside a
        ' larger document the caller passes False.
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If

        Config.MyXML.SetBaliseOuvre(sb, niveau, "Axe")

        'background
        'doit être avant les series : car geometry contient le rectCentre les series depend du Geometry
        sb.Append(mBack.GetXML(False, niveau + 1))
        sb.Append(GetXMLISerie(niveau + 1, WithData))

        Config.MyXML.SetBaliseFerme(sb, niveau, "Axe")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes the reference form that SetXML reads back by name. Nom is escaped for the attribute,
    ''' so "A&amp;B" becomes Nom="A&amp;amp;B". With WithData the element also wraps the series
    ''' values; otherwise it is self-closing.
    ''' </summary>
    Public Overloads Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New StringBuilder
        Dim NIndent As String = ""
        Dim I As Integer
        For I = 1 To niveau
            NIndent &= vbTab
        Next

        If WithData Then
            sb.Append(NIndent & "<Axe " & "Nom=" & """" & System.Security.SecurityElement.Escape(Nom) & """" & ">" & vbCrLf)
            sb.Append(mSeries.GetXML(niveau + 1))
            Config.MyXML.SetBaliseFerme(sb, niveau, "Axe")
        Else
            sb.Append(NIndent & "<Axe " & "Nom=" & """" & System.Security.SecurityElement.Escape(Nom) & """" & "/>" & vbCrLf)
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes the current look as a standalone file named after Nom, replacing any existing file
    ''' because FileMode.Create truncates.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)

        Dim mypath As String
        mypath = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        mypath &= ".xml"
        'Ne teste pas si le fichier existe
        Dim FichXML As New FileStream(mypath, FileMode.Create)
        Dim SWriteXML As New StreamWriter(FichXML)
        ' WithData False keeps series values out of the saved style.
        SWriteXML.Write(GetXML(True, 0, False))
        SWriteXML.Close()
        FichXML.Close()
        ' Nom changes only after the file is written, and the shared list and previews are rebuilt
        ' so the new name shows up at once.
        Me.Nom = Nom

        'on récupère les libéllés dans le dropdown list
        GetListe(True)

    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is absent or when parsing or applying the XML throws; the
    ''' stream is closed on both the failure and success paths.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyAbscisse
        Dim MyCls As New MyAbscisse(False)


        If File.Exists(Path) Then
            Dim FichXML As FileStream
            FichXML = New FileStream(Path, FileMode.Open)
            Try
                Dim xPathDoc As XPathDocument = New XPathDocument(FichXML)
                MyCls.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                FichXML.Close()
                Return Nothing
            End Try
            FichXML.Close()
            Return MyCls

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Constructing with New() runs the full style lookup first, which may read resources or write
    ''' "Defaut", and GetFromBytes then overwrites the result. Any exception from GetFromBytes
    ''' yields Nothing.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal B As Byte(), ByVal Index As Integer) As MyAbscisse
        Dim MyCc As New MyAbscisse

        Try
            MyCc.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return MyCc

    End Function

    ''' <summary>
    ''' An embedded resource takes precedence over a user file with the same name. Either way, Nom
    ''' is set to the caller's spelling, so "defaut" stays "defaut" even if the stored element
    ''' differs.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal Nom As String) As MyAbscisse

        If IsAssembly(Nom) Then
            'on verifie que c'est bien un fichier qui existe
            Dim Thisexe As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim MyCc As MyAbscisse
            ' GetAssemblyName supplies the exact resource name, because manifest resource lookup
            ' is case-sensitive while IsAssembly matches without regard to case.
            Using ResStream As Stream = Thisexe.GetManifestResourceStream(GetAssemblyName(Nom))
                MyCc = Open(ResStream, Nom)
            End Using
            MyCc.Nom = Nom
            Return MyCc
        Else
            Dim mypath As String
            mypath = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            mypath &= ".xml"
            Dim MyCc As MyAbscisse = OpenPath(mypath, Nom)
            If Not MyCc Is Nothing Then
                MyCc.Nom = Nom
                Return MyCc
            End If
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds an instance with New(False), so no lookup runs, and returns Nothing if applying the
    ''' XML throws.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyAbscisse
        Dim xPathDoc As XPathDocument = New XPathDocument(IOStream)
        Dim MyCls As New MyAbscisse(False)
        Try
            MyCls.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return MyCls
    End Function

    ''' <summary>
    ''' Both checks ignore case; the resource check is cheaper and runs first.
    ''' </summary>
    Public Overloads Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Scans the "COULEURS" folder for *.xml files whose base name starts with "Graph.Axe." without
    ''' regard to case and whose remainder equals Nom. For example, "graph.axe.Bleu.xml" matches Nom
    ''' "BLEU". A match counts only if OpenPath can load the file, so an unreadable file yields
    ''' False.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        'pour tous les objets user file
        If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim mydir As String = Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")
            Dim info As New DirectoryInfo(mydir)
            Dim finfos() As FileInfo
            ' on stocke le tous dans le tableau de <FileInfo>
            finfos = info.GetFiles("*.xml")
            If finfos.Length > 0 Then
                Dim finfo As FileInfo
                For Each finfo In finfos
                    Dim FName As String = finfo.Name.Substring(0, finfo.Name.LastIndexOf("."))
                    If FName.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        FName = FName.Substring(GetNameSpace.Length)
                        If FName.ToUpper = Nom.ToUpper Then
                            Dim mypath As String
                            ' The path is rebuilt from Nom through RenvoiFichier rather than taken
                            ' from the FileInfo found.
                            mypath = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                            mypath &= ".xml"
                            Dim MyCc As MyAbscisse = OpenPath(mypath, Nom)
                            If Not MyCc Is Nothing Then
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Drops the last four characters of each resource name, its ".xml", and compares the rest to
    ''' "&lt;ASSEMBLY&gt;.GRAPH.AXE." plus Nom, all upper-cased. For example,
    ''' "Lib.Graph.Axe.Defaut.xml" matches Nom "defaut".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean

        Dim Thisexe As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim resources As String() = Thisexe.GetManifestResourceNames()
        For Each rs As String In resources
            Dim rsname As String = rs.Remove(rs.Length - 4, 4)
            ' The extension test keeps other four-character endings from matching after the cut.
            If rsname.ToUpper = Thisexe.GetName().Name.ToUpper + "." & GetNameSpace.ToUpper & Nom.ToUpper And rs.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same match as IsAssembly but returns the resource name with its original case and
    ''' extension, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String

        Dim Thisexe As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim resources As String() = Thisexe.GetManifestResourceNames()
        For Each rs As String In resources
            Dim rsname As String = rs.Remove(rs.Length - 4, 4)
            If rsname.ToUpper = Thisexe.GetName().Name.ToUpper + "." & GetNameSpace.ToUpper & Nom.ToUpper And rs.ToUpper.EndsWith(".XML") Then
                Return rs
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Shared cache of style names, filled by GetListe and indexed in the same order as
    ''' ImageListeImages.
    ''' </summary>
    Public Shared Liste As ArrayList
    ''' <summary>
    ''' Rebuilds the cache only when Reinit is set or on first use, then returns a fresh List copy,
    ''' so callers cannot alter the cache. Embedded styles come first, user files are added when not
    ''' already listed, and the result is sorted.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)

        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList

            Dim Thisexe As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim resources As String() = Thisexe.GetManifestResourceNames()
            For Each rs As String In resources
                If rs.ToUpper.StartsWith(Thisexe.GetName().Name.ToUpper + "." & GetNameSpace.ToUpper) And rs.ToUpper.EndsWith(".XML") Then
                    Dim rsname As String = rs.Remove(rs.Length - 4, 4)
                    ' With the assembly named "MyLib", "MyLib.Graph.Axe.Defaut.xml" loses ".xml",
                    ' then 5 + 1 + 10 = 16 leading characters, leaving "Defaut".
                    rsname = rsname.Remove(0, Thisexe.GetName().Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(rsname)
                End If
            Next
            'pour tous les objets user file
            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim mydir As String = Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")
                Dim info As New DirectoryInfo(mydir)
                Dim finfos() As FileInfo
                ' on stocke le tous dans le tableau de <FileInfo>
                finfos = info.GetFiles("*.xml")
                If finfos.Length > 0 Then
                    Dim finfo As FileInfo
                    For Each finfo In finfos
                        'on cherche s'il egalement dans la liste des assembly
                        Dim ext As String = finfo.Extension.ToUpper
                        If ext = ".XML" Then
                            If finfo.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                ' For "Graph.Axe.Bleu.xml" the last dot is at index 14, so
                                ' Substring(10, 4) gives "Bleu".
                                If Not Liste.Contains(finfo.Name.Substring(GetNameSpace.Length, finfo.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                    Liste.Add(finfo.Name.Substring(GetNameSpace.Length, finfo.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Sorting must come before DrawListe so that each preview index matches its name
            ' index.
            Liste.Sort()
            DrawListe()
        End If
        Dim mylist As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            mylist.Add(Liste(i))
        Next
        Return mylist
    End Function
    ''' <summary>
    ''' Preview bitmaps built by DrawListe, parallel to Liste; it stays Nothing until GetListe has
    ''' run once.
    ''' </summary>
    Public Shared ImageListeImages As ArrayList

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ' Each preview reopens its style by name from a resource or file, so the rebuild cost
        ' grows with the number of styles.
        ImageListeImages = New ArrayList
        For Each N As String In Liste
            ImageListeImages.Add(New MyAbscisse(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones, so callers may dispose or change the bitmaps without affecting the cache.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim myArray As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1
            myArray.Add(ImageListeImages(i).Clone)
        Next
        Return myArray
    End Function


    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            ' The constructor passes this value to SetDefaultSerie, so it decides which default
            ' series an axis starts with.
            Return IGraphItem.TypeItem.Abscisse
        End Get
    End Property

    <Category("Apparence"), Description("Style des abscisses"), _
      Editor(GetType(MyAbscisseConverterEditor), GetType(UITypeEditor)), _
      TypeConverter(GetType(MyAbscisseConverter))> _
    Public Property Style() As MyAbscisse
        Get
            ' Returning the instance itself lets the property grid's converter and editor show and
            ' pick the current style.
            Return Me
        End Get
        Set(ByVal Value As MyAbscisse)
            If Not Value Is Nothing Then
                ' A chosen style changes only the look and the name; the axis values are kept.
                GetProprietesFromOpen(Value)
                Nom = Value.Nom
            End If
        End Set
    End Property


    <Browsable(False), TypeConverter(GetType(MySeriesConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor)), Category("Données"), Description("Bounds des labels")> _
       Public Property BoundsLabels() As MySeries
        Get
            ' Exposes the hit boxes computed by the last Draw; they are empty until something has
            ' been drawn.
            Return mSerieBounds
        End Get
        Set(ByVal Value As MySeries)
            mSerieBounds = Value
        End Set
    End Property

    ' series associées aux données
    <Category("Données"), Description("Valeurs des abscisses"), TypeConverter(GetType(MySerieConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property AbscissesValues() As MySerie
        Get
            ' The axis values are the X series of mSeries, the same series Draw turns into lines
            ' and Translate shifts.
            Return mSeries.mX
        End Get
        Set(ByVal Value As MySerie)
            mSeries.mX = Value
        End Set
    End Property


#Region "Propriétés Exclus"
    <Browsable(False)> _
     Public Overrides Property Back() As MyInterieur
        Get
            ' The background's interior stands in for Back; the members in this region stay usable
            ' from code but are hidden from the property grid.
            Return mBack.Interieur
        End Get
        Set(ByVal Value As MyInterieur)
            mBack.Interieur = Value
        End Set
    End Property



    'schema des couleurs
    <Browsable(False)> _
    Public Overrides Property Schema() As MySchemaCouleur
        Get
            Return mSchema
        End Get
        Set(ByVal Value As MySchemaCouleur)
            mSchema = Value
        End Set
    End Property

    'schema des puces
    <Browsable(False)> _
    Public Overrides Property SchemaPuce() As MySchemaPuce
        Get
            Return mSchemaPuce
        End Get
        Set(ByVal Value As MySchemaPuce)
            mSchemaPuce = Value
        End Set
    End Property

    ' series associées aux données
    <Browsable(False)> _
    Public Overrides Property Series() As MyGraphSerie
        Get
            Return mSeries
        End Get
        Set(ByVal Value As MyGraphSerie)
            mSeries = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property PoliceAbscisses() As MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceAbscisses = Value
        End Set
    End Property

    <Browsable(False)> _
 Public Overrides Property PoliceValeurs() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property

    <Browsable(False)> _
     Public Overrides Property IsAbscisseLabel() As Boolean
        Get
            Return mIsAbscisseLabel
        End Get
        Set(ByVal Value As Boolean)
            mIsAbscisseLabel = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property IsValuesLabel() As Boolean
        Get
            Return mIsValuesLabel
        End Get
        Set(ByVal Value As Boolean)
            mIsValuesLabel = Value
        End Set
    End Property

    'mis dans troncon
    <Browsable(False)> _
    Public Overrides Property IsSchema() As Boolean
        Get
            Return mIsSchema
        End Get
        Set(ByVal Value As Boolean)
            mIsSchema = Value
        End Set
    End Property


#End Region

#Region "Méthodes Publiques"
    ''' <summary>
    ''' Raises the draw notification, saves the graphics state and excludes the margins. It then
    ''' moves the origin to the top-left of RectCentre, so the coordinates from CoordX and CoordY,
    ''' and the stored hit boxes, are relative to the plot area.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        Dim g_state As Drawing2D.GraphicsState = g.Save()
        ExcludeMarge(g)

        Dim mtr As New Matrix()
        mtr.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(mtr)

        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' Bounds are cleared and all four series are re-added even when the values are not
        ' numeric, leaving them empty, so readers always find four series after a draw.
        mSerieBounds.Clear()
        Dim myX As New ArrayList
        Dim myY As New ArrayList
        Dim myWidth As New ArrayList
        Dim myHeight As New ArrayList

        Dim AbscissesSerie As MySerie = mSeries.mX

        Dim P1, P2 As PointF
        If AbscissesSerie.IsNumeric Then
            Dim i As Integer
            For i = 0 To AbscissesSerie.Count - 1
                Dim myS As MyValue = AbscissesSerie(i)
                ' Missing values are skipped, so a box index can differ from the value index in
                ' the series.
                If Not myS.mIsMissing Then
                    ' Each line runs from CoordX(Min.X) to CoordX(Max.X) at the value's height.
                    ' Its hit box starts 1 px above the line and is 2 px tall; a line at y = 50
                    ' gives a box covering y 49 and 50.
                    P1 = New PointF(CoordX(Min.X), CoordY(CType(myS.Valeur, Single)))
                    P2 = New PointF(CoordX(Max.X), CoordY(CType(myS.Valeur, Single)))
                    myX.Add(P1.X)
                    myY.Add(P1.Y - 1)
                    myWidth.Add(P2.X - P1.X)
                    myHeight.Add(2)
                    Bord.DrawLine(g, P1.X, P1.Y, P2.X, P2.Y)
                End If
            Next
        End If
        mSerieBounds.Add(New MySerie("X", MyVariable.TypeDeVariable.[Double], "0", "", myX))
        mSerieBounds.Add(New MySerie("Y", MyVariable.TypeDeVariable.[Double], "0", "", myY))

        mSerieBounds.Add(New MySerie("WIDTH", MyVariable.TypeDeVariable.[Double], "0", "", myWidth))
        mSerieBounds.Add(New MySerie("HEIGHT", MyVariable.TypeDeVariable.[Double], "0", "", myHeight))

        ' Restoring the state undoes the clip and the translation, so later items draw in
        ' untouched coordinates.
        g.Restore(g_state)
        mtr.Dispose()
    End Sub

    Private mSelectedIndex As Integer = -1
    ''' <summary>
    ''' Scales the point by Rapport and adds the RectCentre offset back to each stored box; for
    ''' example, x = 100 with Rapport.X = 2 is tested at 200. The first box containing the point
    ''' wins: its index is kept and Rect is left relative to the plot area. On a miss the index
    ''' becomes -1.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then
            Dim myX As Single = x * Rapport.X
            Dim myY As Single = y * Rapport.Y
            Dim LgRect, HtRect, X1, Y1 As Integer
            Dim I As Integer
            For I = 0 To mSerieBounds("X").Count - 1
                X1 = CType(mSerieBounds("X")(I).Valeur, Integer)
                Y1 = CType(mSerieBounds("Y")(I).Valeur, Integer)
                LgRect = CType(mSerieBounds("WIDTH")(I).Valeur, Integer)
                HtRect = CType(mSerieBounds("HEIGHT")(I).Valeur, Integer)
                Rect = New Rectangle(CType(X1 + RectCentre.X, Integer), CType(Y1 + RectCentre.Y, Integer), LgRect, HtRect)
                If Rect.Contains(CInt(myX), CInt(myY)) Then
                    mSelectedIndex = I
                    Rect = New Rectangle(CInt(Rect.X - RectCentre.X), CInt(Rect.Y - RectCentre.Y), Rect.Width, Rect.Height)
                    Return True
                End If

            Next
        End If
        mSelectedIndex = -1
        Return False

    End Function

    Public Overrides Function GetFirstPoint() As PointF
        ' Takes the centre of the selected hit box, moves it back by the RectCentre offset and
        ' converts it with GetCoordFromPetitGraph. Without a valid selection, Nothing gives a
        ' PointF at (0, 0).
        If mSerieBounds.Count = 4 AndAlso mSelectedIndex >= 0 AndAlso mSerieBounds("X").Count > mSelectedIndex Then
            Dim X1 As Integer = CType(mSerieBounds("X")(mSelectedIndex).Valeur, Integer)
            Dim Y1 As Integer = CType(mSerieBounds("Y")(mSelectedIndex).Valeur, Integer)
            Dim LgRect As Integer = CType(mSerieBounds("WIDTH")(mSelectedIndex).Valeur, Integer)
            Dim HtRect As Integer = CType(mSerieBounds("HEIGHT")(mSelectedIndex).Valeur, Integer)

            Dim mypt As New PointF(CSng(X1 + LgRect / 2 + RectCentre.X), CSng(Y1 + HtRect / 2 + RectCentre.Y))
            mypt = GetCoordFromPetitGraph(mypt.X, mypt.Y)
            Return mypt
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only Trans.Y matters, because every line lies at a single value height. It is added
    ''' unchanged to each non-missing value, so 10 with Trans.Y = 2.5 becomes 12.5; non-numeric
    ''' series are left alone.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        If AbscissesValues.IsNumeric Then
            Dim I As Integer
            For I = 0 To AbscissesValues.Count - 1
                Dim myS As MyValue = AbscissesValues(I)
                If Not myS.mIsMissing Then
                    myS.mValeur += Trans.Y
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Full copy, unlike GetProprietesFromOpen: the name, series, data source and colour schema
    ''' come along with the style. It throws if It is not a MyAbscisse.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim MyABS As MyAbscisse = CType(It, MyAbscisse)
        Nom = MyABS.Nom
        mBack = CType(MyABS.mBack.Clone(), MyBackground)
        mSeries = CType(MyABS.mSeries.Clone, MyGraphSerie)
        mDataSource = CType(MyABS.mDataSource.Clone(), MyDataSource)
        mSchema = CType(MyABS.mSchema.Clone, MySchemaCouleur)
        mIsSchema = MyABS.mIsSchema
        PoliceAbscisses = CType(MyABS.PoliceAbscisses.Clone(), MyTexte)
        mPoliceValeurs = CType(MyABS.mPoliceValeurs.Clone(), MyTexte)
        mIsAbscisseLabel = MyABS.mIsAbscisseLabel
        mIsValuesLabel = MyABS.mIsValuesLabel
    End Sub

    Public Overrides Function GetSyntaxe() As String
        Dim MySG As String = ""
        ' Produces a line such as "Series Type = Abscisse YValues = '<values>' ;", taking the
        ' values from the X series, followed by the background statement.
        MySG &= "Series Type = " & Type.ToString & " YValues = " & "'" & mSeries.mX.GetListeValues & "' " & ";" & vbCrLf
        MySG &= GetSyntaxeBackground()
        Return MySG
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        ' The background statement is built from Bord under the key "BORD".
        Return "SeriesBack " & Bord.GetSyntaxeCOUCHEMSH("BORD") & " " & ";"
    End Function

    ''' <summary>
    ''' New(False) avoids any style lookup or file write. The clone gets style, data and layout
    ''' geometry (rectangles, coordinates, Min, Max and ratios), so it can draw in the same place;
    ''' its hit boxes stay empty until it is drawn.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim mclone As New MyAbscisse(False)
        mclone.Nom = Nom

        mclone.Groupe = Groupe
        mclone.mBack = CType(mBack.Clone(), MyBackground)
        mclone.mSeries = CType(mSeries.Clone, MyGraphSerie)
        mclone.mDataSource = CType(mDataSource.Clone(), MyDataSource)
        mclone.mSchema = CType(mSchema.Clone, MySchemaCouleur)
        mclone.mSchemaBordure = CType(mSchemaBordure.Clone, MySchemaBord)
        mclone.mIsSchema = mIsSchema
        mclone.PoliceAbscisses = CType(PoliceAbscisses.Clone(), MyTexte)
        mclone.mPoliceValeurs = CType(mPoliceValeurs.Clone(), MyTexte)
        mclone.mIsAbscisseLabel = mIsAbscisseLabel
        mclone.mIsValuesLabel = mIsValuesLabel
        mclone.RectCentre = RectCentre
        mclone.RectBas = RectBas
        mclone.RectGauche = RectGauche
        mclone.RectTitre = RectTitre
        mclone.Unite = Unite
        mclone.Coord1 = Coord1
        mclone.Coord2 = Coord2
        mclone.Min = Min
        mclone.Max = Max
        mclone.Rapport = Rapport
        mclone.RapportImpression = RapportImpression

        Return mclone
    End Function
#End Region

End Class
#End Region
