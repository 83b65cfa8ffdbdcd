' Draws a radar chart: each abscissa gets a spoke at an even angle around the centre Coord1, and
' each numeric series is filled as a closed polygon whose vertices sit at their values' distances
' along the spokes. Draw recomputes the bounds, then DrawRadar paints the interior, the series
' fills, the spokes, the grid rings and the points, and finally the labels. Styles are stored as
' XML, either as resources embedded in the executing assembly or as user files in the "COULEURS"
' library folder, and are looked up by name through Open, NomExist and GetListe. Applying a style
' copies appearance only (GetProprietesFromOpen), while GetProprietesFrom and Clone also copy
' data, position and radius. The shared Liste caches the available style names and is rebuilt
' after every SaveXML.
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Utilities
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
''' <summary>
''' Serializable chart item that also supplies markers (IPuceable) and legend drawing (ILegende) for
''' its series.
''' </summary>
<System.Serializable()>  _
Public Class MyRadar
    Inherits MyGraphItemSerie
    Implements IPuceable, ILegende

#Region "enums"
#End Region

#Region "Membres"
    ''' <summary>
    ''' Radius in the same units as Coord1, because GetCoord2 adds Rayon times cos/sin to Coord1
    ''' before conversion. GetProprietesFromOpen leaves it untouched, so applying a named style
    ''' keeps the current radius.
    ''' </summary>
    Public mR As Single = 10.0
    ''' <summary>
    ''' Fill and border of the radar frame itself: its Back fills the disc or polygon interior, and
    ''' its Bord draws the spokes and grid rings. It is serialized inside a "Back" element, apart
    ''' from the inherited mBack.
    ''' </summary>
    Public mBackRadar As New MyPathBackground("Radar")
    ''' <summary>
    ''' When True, mPuce is drawn at every value point after the fills and grid.
    ''' </summary>
    Public mIsPoint As Boolean = True
    Public mPuce As New MyPuce
    ''' <summary>
    ''' Chooses between a round interior and round grid rings (Radial) and closed straight-edged
    ''' shapes through the spoke ends (Polygone).
    ''' </summary>
    Public mTypeRadar As TypeDeRadar = TypeDeRadar.Radial
#End Region

#Region "Proprietes"


#End Region

#Region "New"
    ''' <summary>
    ''' Default series setup runs whatever HasInit is. With HasInit the appearance comes from the
    ''' style named in CONFIG.GRAPH.Radar, or else from the embedded "Defaut" resource. If neither
    ''' exists, the current field defaults are saved as a user "Defaut" file. Open, OpenPath and
    ''' Clone pass False: Open constructs a radar itself, so a True there would make the lookup
    ''' construct radars again without end.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        mSeries.SetDefaultSerie(Type)
        If HasInit Then
            If NomExist(CONFIG.GRAPH.Radar) Then
                Dim R As MyRadar = Open(CONFIG.GRAPH.Radar)
                If R IsNot Nothing Then
                    Nom = R.Nom
                    Me.GetProprietesFromOpen(R)
                End If
            Else
                If IsAssembly("Defaut") Then
                    Dim R As MyRadar = Open("Defaut")
                    If R IsNot Nothing Then
                        Nom = R.Nom
                        Me.GetProprietesFromOpen(R)
                    End If
                Else
                    ' Writes the field-initializer appearance to disk, sets Nom to "Defaut" and
                    ' refreshes Liste, so the next construction can find this style by name.
                    SaveXML("Defaut")
                End If
            End If

        End If
    End Sub

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Applies a style only when the name resolves; an unknown name leaves the field initializer
    ''' values. Unlike New(HasInit), this constructor does not call SetDefaultSerie.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim B As MyRadar = Open(Nom)
            If B IsNot Nothing Then
                Me.Nom = B.Nom
                Me.GetProprietesFromOpen(B)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a complete radar from a byte buffer starting at Index, copying data, centre and
    ''' radius through GetProprietesFrom. If decoding throws, Open returns Nothing and this instance
    ''' keeps its defaults.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim R As MyRadar = Open(B, Index)
        If R IsNot Nothing Then
            Me.GetProprietesFrom(R)
        End If
    End Sub

#End Region

#Region "Shared Fonctions"
    ''' <summary>
    ''' Prefix shared by resource names (after "SELRAZO.GRAPH.") and user-file names. Its length,
    ''' 12, is used to strip the prefix back off names in IsUserFile and GetListe.
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Radar."
    End Function

#End Region

#Region "Fonctions"

    ''' <summary>
    ''' Copies only appearance: backgrounds, colour and border schemes, legend, marker, fonts and
    ''' label flags, each as a clone so the style object and this radar share no mutable parts. Nom,
    ''' series, data source, centre and radius stay as they are.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyRadar)
        mBack = DirectCast(C.mBack.Clone, MyPathBackground)
        mSchema = DirectCast(C.mSchema.Clone, MySchemaCouleurs)
        mSchemaBordure = DirectCast(C.mSchemaBordure.Clone, MySchemaBordures)
        mIsSchema = C.mIsSchema
        mLegend = DirectCast(C.mLegend.Clone, MyLegend)
        mBackRadar = DirectCast(C.mBackRadar.Clone, MyPathBackground)
        mPuce = DirectCast(C.mPuce.Clone, MyPuce)
        mIsPoint = C.mIsPoint
        mTypeRadar = C.mTypeRadar
        PoliceAbscisses = DirectCast(C.PoliceAbscisses.Clone, MyTexte)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone, MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Returns True only when Nom is set, a style of that name exists, and the stored style matches
    ''' the current appearance per Egale. Any edit made after applying a style therefore makes the
    ''' radar unnamed again.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        IsNamed = False
        If Nom <> "" Then
            If MyRadar.NomExist(Nom) Then
                Dim B As MyRadar = MyRadar.Open(Nom)
                If B.Egale(Me) Then Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Field-by-field appearance comparison that stops at the first difference. Series data, centre
    ''' and radius are not compared, so two radars plotting different data can still be equal.
    ''' </summary>
    Public Function Egale(ByVal B As MyRadar) As Boolean
        If Not mBack.Egale(B.mBack) Then Return False
        If Not mBackRadar.Egale(B.mBackRadar) Then Return False
        If mIsPoint <> B.mIsPoint Then Return False
        If Not mPuce.Egale(B.mPuce) Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If Not mSchema.Egale(B.mSchema) Then Return False
        If Not mSchemaBordure.Egale(B.mSchemaBordure) Then Return False
        If Not mLegend.Egale(B.mLegend) Then Return False
        If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function

#Region "XML"
    ''' <summary>
    ''' Reads one Radar element in either of the two forms GetXML and GetXMLNamed produce. With a
    ''' Nom attribute, the element refers to a stored style: its appearance is copied, and series
    ''' data and Centre are read only when WithData is set. If that style cannot be opened, nothing
    ''' else is read, including the data. Without Nom, the full inline form is read element by
    ''' element.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        'Nom
        Dim N As String
        N = It.Current.GetAttribute("Nom", "")
        If N <> "" Then
            Me.Nom = N
            Dim R As MyRadar = Open(Me.Nom)
            If R IsNot Nothing Then
                Me.GetProprietesFromOpen(R)
                If WithData Then
                    SetXMLData(It)
                    'centre
                    Dim Centre As System.Xml.XPath.XPathNodeIterator
                    Centre = It.Current.Select("Centre")
                    ' Centre only moves the radar; the radius is not read from XML and keeps its
                    ' current value.
                    If Centre.MoveNext Then Coord1 = MyXML.GetPointFFromXML(Centre.Current.Value)
                End If
            End If
        Else
            'Type
            Dim NIt As System.Xml.XPath.XPathNodeIterator
            NIt = It.Current.Select("Type")
            NIt.MoveNext()
            ' Enum parsing ignores case, so "polygone" and "Polygone" both give
            ' TypeDeRadar.Polygone.
            mTypeRadar = CType([Enum].Parse(GetType(TypeDeRadar), NIt.Current.Value, True), TypeDeRadar)
            'Puces
            NIt = It.Current.Select("IsPoint")
            NIt.MoveNext()
            IsPoint = Boolean.Parse(NIt.Current.Value)
            'puce
            NIt = It.Current.Select("Puce")
            ' Puce and both backgrounds are optional, and an absent element leaves the current
            ' value in place.
            If NIt.MoveNext Then
                mPuce.SetXML(NIt)
            End If
            'BackGround
            NIt = It.Current.Select("Background")
            If NIt.MoveNext Then
                mBack.SetXML(NIt)
            End If
            ' The nested path keeps the frame background apart from the top-level "Background",
            ' which belongs to mBack, matching the Back wrapper GetXML writes.
            NIt = It.Current.Select("Back/Background")
            If NIt.MoveNext Then
                mBackRadar.SetXML(NIt)
            End If
            'Serie
            Me.SetXMLISerie(It, WithData)

            If WithData Then
                'centre
                NIt = It.Current.Select("Centre")
                If NIt.MoveNext Then Coord1 = MyXML.GetPointFFromXML(NIt.Current.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nom is assigned before parsing, so a Nom attribute in the XML overrides it. Each Root/Radar
    ''' element is applied in document order, and later ones overwrite earlier ones. With Root "",
    ''' as OpenPath and Open pass it, the path is "/Radar", the document element.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim xPathIt As System.Xml.XPath.XPathNodeIterator
        Dim xPathNav As System.Xml.XPath.XPathNavigator
        xPathNav = xPathDoc.CreateNavigator()
        'Lecture de Serie
        xPathIt = xPathNav.Select(Root & "/Radar")
        While xPathIt.MoveNext()
            SetXML(xPathIt, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Writes the full inline form in the order SetXML reads it: Type, IsPoint, Puce, Background
    ''' (mBack), the Back wrapper holding mBackRadar, series, then Centre only with data. niveau is
    ''' the indentation depth, and IsHeader adds the XML declaration.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim Tmp As New System.Text.StringBuilder
        If IsHeader Then
            Tmp.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Tmp.Append(vbCrLf)
            Tmp.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(Tmp, niveau, "Radar")
        'Type
        MyXML.SetBalise(Tmp, niveau + 1, "Type", mTypeRadar.ToString())
        'Puces
        MyXML.SetBalise(Tmp, niveau + 1, "IsPoint", IsPoint.ToString)
        'puce
        Tmp.Append(mPuce.GetXML(False, niveau + 1))
        'background
        Tmp.Append(mBack.GetXML(False, niveau + 1))
        MyXML.SetBaliseOuvre(Tmp, niveau + 1, "Back")
        Tmp.Append(mBackRadar.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(Tmp, niveau + 1, "Back")
        'Serie
        Tmp.Append(GetXMLISerie(niveau + 1, WithData))
        If WithData Then
            'centre
            MyXML.SetBalise(Tmp, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(CInt(Coord1.X), CInt(Coord1.Y))))
        End If
        MyXML.SetBaliseFerme(Tmp, niveau, "Radar")
        Return Tmp.ToString
    End Function

    ''' <summary>
    ''' Writes the short reference form: a Radar element whose Nom attribute names a stored style,
    ''' indented by niveau tabs. Without data it is self-closing, and reading it back takes all
    ''' appearance from the named style.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim Tmp As New System.Text.StringBuilder
        Dim tab As String
        tab = ""
        For i As Integer = 1 To niveau
            tab = tab & vbTab
        Next
        If WithData Then
            Tmp.Append(tab & "<Radar" + " Nom=" & Chr(34) & Nom & Chr(34) & ">" & vbCrLf)
            Tmp.Append(GetXMLData(niveau + 1))
            'centre
            MyXML.SetBalise(Tmp, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(CInt(Coord1.X), CInt(Coord1.Y))))
            MyXML.SetBaliseFerme(Tmp, niveau, "Radar")
        Else
            Tmp.Append(tab & "<Radar" + " Nom=" & Chr(34) & Nom & Chr(34) & "/>" & vbCrLf)
        End If
        Return Tmp.ToString
    End Function

    ''' <summary>
    ''' The path is built from the "COULEURS." library key plus the namespace and name, and the file
    ''' is truncated or created. WithData is False, so only the style is stored, without series or
    ''' centre. The writer is closed before the underlying stream so its buffer is flushed first.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim Path As String
        Path = Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "")
        Path &= ".xml"
        Dim Fichier As New FileStream(Path, FileMode.Create)
        Dim F As New StreamWriter(Fichier)
        F.Write(GetXML(True, 0, False))
        F.Close()
        Fichier.Close()
        Me.Nom = Nom
        ' Rebuilds the shared name list so the new style appears right away.
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is missing or parsing or applying the XML throws, and closes
    ''' the stream on both paths. New(False) keeps the constructor from opening another style while
    ''' this one loads.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyRadar
        Dim S As New MyRadar(False)
        If File.Exists(Path) Then
            Dim Fichier As New FileStream(Path, FileMode.Open)
            Try
                Dim docnav As New System.Xml.XPath.XPathDocument(Fichier)
                S.SetXML(docnav, "", Nom, False)
            Catch Ex As Exception
                Fichier.Close()
                Return Nothing
            End Try
            Fichier.Close()
            Return S
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the parameterless constructor, so the default-style lookup runs first, and GetFromBytes
    ''' then overwrites the result. Any exception gives Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyRadar
        Dim S As New MyRadar()
        Try
            S.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return S
    End Function

    ''' <summary>
    ''' Embedded resources take precedence over a user file of the same name. The returned radar's
    ''' Nom is the spelling the caller passed, even when the stored name differs in case.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyRadar
        If IsAssembly(Nom) Then
            Dim Assembly As System.Reflection.Assembly
            Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim W As MyRadar
            ' GetManifestResourceStream needs the exact resource name, so GetAssemblyName supplies
            ' it with its real casing.
            Using St As IO.Stream = Assembly.GetManifestResourceStream(GetAssemblyName(Nom))
                W = Open(St, Nom)
            End Using
            W.Nom = Nom
            Return W
        Else
            Dim Path As String
            Path = Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "")
            Path &= ".xml"
            Dim W As MyRadar = OpenPath(Path, Nom)
            If W IsNot Nothing Then
                W.Nom = Nom
                Return W
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Building the XPathDocument sits outside the Try, so malformed XML throws to the caller,
    ''' while a failure while applying the XML returns Nothing.
    ''' </summary>
    Public Shared Function Open(IOStream As IO.Stream, ByVal Nom As String) As MyRadar
        Dim docnav As New System.Xml.XPath.XPathDocument(IOStream)
        Dim S As New MyRadar(False)
        Try
            S.SetXML(docnav, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return S
    End Function

    ''' <summary>
    ''' True when the name is an embedded resource or a user file that actually loads.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Scans *.xml files in the COULEURS library folder for one whose base name, minus the
    ''' "Graph.Radar." prefix and compared in upper case, equals Nom. For example,
    ''' "graph.radar.Bleu.xml" matches "BLEU". A matching file also has to open through OpenPath, so
    ''' an unreadable file counts as absent. Returns False when the library key or folder is
    ''' missing.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean

        If CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If System.IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim Tmp As System.IO.DirectoryInfo
                Dim FTmp() As System.IO.FileInfo
                Tmp = New System.IO.DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                FTmp = Tmp.GetFiles("*.xml")
                If FTmp.Length > 0 Then
                    Dim frompath As System.IO.FileInfo
                    Dim S1 As String
                    For Each frompath In FTmp
                        S1 = frompath.Name.Substring(0, frompath.Name.LastIndexOf("."))
                        If S1.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                            S1 = S1.Substring(GetNameSpace.Length)
                            If S1.ToUpper = Nom.ToUpper Then
                                Dim F As String
                                Dim B As MyRadar
                                F = Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() & Nom, "")
                                F &= ".xml"
                                B = OpenPath(F, Nom)
                                If B IsNot Nothing Then Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The last four characters are cut off as the extension. The remainder is compared in
    ''' upper case with "SELRAZO.GRAPH.GRAPH.RADAR." plus the name, so "Defaut" matches the
    ''' resource "SELRAZO.Graph.Graph.Radar.Defaut.xml".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim AssemblyResources As String() = MyAssembly.GetManifestResourceNames()
        Dim T As String
        Dim T1 As String
        For Each T In AssemblyResources
            T1 = T.Remove(T.Length - 4, 4)
            If T1.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And T.ToUpper.EndsWith(".XML") Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same match as IsAssembly but returns the stored resource name with its original
    ''' casing, or "" when none matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim AssemblyResources As String() = MyAssembly.GetManifestResourceNames()
        Dim T As String
        Dim T1 As String
        For Each T In AssemblyResources
            T1 = T.Remove(T.Length - 4, 4)
            If T1.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And T.ToUpper.EndsWith(".XML") Then Return T
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Caches the names in the shared Liste and rebuilds them only when Reinit is set or the list
    ''' was never built. Embedded names come first, then user files whose names are not already in
    ''' the list, and then everything is sorted.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList

            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim AssemblyResources As String() = MyAssembly.GetManifestResourceNames()
            Dim T As String
            Dim T1 As String
            For Each T In AssemblyResources
                If T.ToUpper.StartsWith("SELRAZO.GRAPH." & GetNameSpace.ToUpper) And T.ToUpper.EndsWith(".XML") Then
                    T1 = T.Remove(T.Length - 4, 4)
                    'Traitement pour avoir l'objet pur
                    T1 = T1.Remove(0, 14 + GetNameSpace.Length)
                    Liste.Add(T1)
                End If
            Next
            If CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If System.IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim Tmp As System.IO.DirectoryInfo
                    Tmp = New System.IO.DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim FTmp() As System.IO.FileInfo
                    FTmp = Tmp.GetFiles("*.xml")
                    If FTmp.Length > 0 Then
                        Dim frompath As System.IO.FileInfo
                        Dim Extension As String
                        For Each frompath In FTmp
                            Extension = frompath.Extension.ToUpper
                            ' The explicit ".XML" test is needed because a three-letter GetFiles
                            ' pattern also matches longer extensions such as ".xmlbak". Contains
                            ' compares case-sensitively, so a user file "defaut" is listed next to
                            ' the embedded "Defaut".
                            If Extension = ".XML" AndAlso frompath.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) AndAlso Not Liste.Contains(frompath.Name.Substring(GetNameSpace.Length, frompath.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                Liste.Add(frompath.Name.Substring(GetNameSpace.Length, frompath.Name.LastIndexOf(".") - GetNameSpace.Length))
                            End If
                        Next
                    End If
                End If
            End If
            Liste.Sort()

            DrawListe()
        End If
        Return Liste
    End Function

#End Region

#End Region

#Region "Interface"
#Region "New"

#End Region

#Region "Proprietes"
    ''' <summary>
    ''' Returns a constant, which makes it safe to read from the constructor for SetDefaultSerie.
    ''' </summary>
    Public Overrides ReadOnly Property Type As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Radar
        End Get
    End Property


    ''' <summary>
    ''' Shared cache of style names filled by GetListe.
    ''' </summary>
    Public Shared Liste As ArrayList
    Public Shared ImageListeImages As ArrayList
    ''' <summary>
    ''' The getter returns the radar itself so the property grid can offer a style picker through
    ''' the converter and editor. Setting a style copies its appearance and adopts its name; Nothing
    ''' is ignored.
    ''' </summary>
    <Category("Apparence"), Description("Style du radar")>
    <System.ComponentModel.TypeConverter(GetType(TypeConverters.MyRadarConverter))>
    <System.ComponentModel.Editor(GetType(TypeConverters.MyRadarConverterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Style As MyRadar
        Get
            Return Me
        End Get
        Set(ByVal value As MyRadar)
            If value IsNot Nothing Then
                Me.GetProprietesFromOpen(value)
                Nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the frame border, which draws the spokes and grid rings, while the inherited Bord is
    ''' hidden from the grid.
    ''' </summary>
    <Category("Apparence"), Description("Bordure du cadre du radar")>
    <Editor(GetType(Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBordReseauConverter))>
    Public Overridable Property BordRadar As MyBordReseau
        Get
            Return mBackRadar.Bord
        End Get
        Set(ByVal value As MyBordReseau)
            mBackRadar.Bord = value
        End Set
    End Property
    <Editor(GetType(Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <Category("Apparence"), Description("Intérieur du cadre du radar")>
    <System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBackConverter))>
    Public Overridable Property BackRadar As MyBackPathInterieur
        Get
            Return mBackRadar.Back
        End Get
        Set(ByVal value As MyBackPathInterieur)
            mBackRadar.Back = value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the given marker without cloning, so the caller and this radar share it.
    ''' </summary>
    <Description("Puce")>
    <Editor(GetType(Utilities.Dessin.TypeConverters.MyPuceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <Category("Apparence")>
    <System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyPuceConverter))>
    Public Property Puce As MyPuce Implements IPuceable.Puce
        Get
            Return mPuce
        End Get
        Set(ByVal value As MyPuce)
            mPuce = value
        End Set
    End Property


    ''' <summary>
    ''' Radial uses a disc interior and circular grid rings; Polygone uses closed straight-edged
    ''' paths through the spoke ends.
    ''' </summary>
    Public Enum TypeDeRadar
        Radial = 0
        Polygone = 1
    End Enum

    <Category("Apparence"), Description("Radar polygone ou radial")>
    Public Property TypeRadar As TypeDeRadar
        Get
            Return mTypeRadar
        End Get
        Set(ByVal value As TypeDeRadar)
            mTypeRadar = value
        End Set
    End Property

    <Category("Apparence"), Description("Affichage des points")>
    Public Property IsPoint As Boolean
        Get
            Return mIsPoint
        End Get
        Set(ByVal value As Boolean)
            mIsPoint = value
        End Set
    End Property


    ''' <summary>
    ''' Changing it does not move the bounds until InitRectangle runs again, which Draw does.
    ''' </summary>
    <Category("Position"), Description("Rayon du radar")>
    Property Rayon As Single
        Get
            Return mR
        End Get
        Set(ByVal value As Single)
            mR = value
        End Set
    End Property

    ''' <summary>
    ''' Grid rings come from the group series of mSeries. Each positive, non-missing value gives one
    ''' ring at that distance from the centre in chart units, so with Rayon 10 a grid value of 5 is
    ''' drawn halfway along every spoke.
    ''' </summary>
    <Category("Données"), Description("Valeurs des grilles")>
    <Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <System.ComponentModel.TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter))>
    Public Property GridValues As MySerie
        Get
            Return mSeries.mGroup
        End Get
        Set(ByVal value As MySerie)
            mSeries.mGroup = value
        End Set
    End Property


    ''' <summary>
    ''' Hidden from the property grid, yet mBack.Bord still draws the spokes in DrawRadar before the
    ''' series fills.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Bord As MyBordReseau
        Get
            Return mBack.Bord
        End Get
        Set(ByVal value As MyBordReseau)
            mBack.Bord = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Back As MyBackPathInterieur
        Get
            Return mBack.Back
        End Get
        Set(ByVal value As MyBackPathInterieur)
            mBack.Back = value
        End Set
    End Property


#End Region

#Region "Fonctions"

    ''' <summary>
    ''' OnDrawItem is raised first, and InitRectangle then recomputes the bounds from the current
    ''' centre and radius, so a Translate or radius change shows up on this draw.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Me.OnDrawItem(Me)
        InitRectangle()
        DrawRadar(g)
    End Sub

    ''' <summary>
    ''' Exits when there are no series or no abscissas. Coordinates are shifted to the top-left of
    ''' RectCentre inside a saved graphics state. Layers go from back to front: interior, series
    ''' fills, spokes, grid, then points. Labels are drawn after the state is restored, and
    ''' DrawValuesLabels applies its own shift.
    ''' </summary>
    Public Sub DrawRadar(ByVal g As System.Drawing.Graphics)
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim Ancien As Drawing2D.GraphicsState = g.Save
        ExcludeMarge(g)
        Dim Matrix As New System.Drawing.Drawing2D.Matrix
        Matrix.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(Matrix)
        'Dessin
        Dim RT As New Rectangle(CInt(RectVrai.X), CInt(RectVrai.Y), CInt(RectVrai.Width), CInt(RectVrai.Height))
        ' When the radius bounds are under one pixel wide or high, the transform is disposed and
        ' the state restored before leaving, so the caller's Graphics is unchanged.
        If RT.Width < 1 Or RT.Height < 1 Then
            Matrix.Dispose()
            g.Restore(Ancien)
            Exit Sub
        End If

        DrawInterieurEtoile(g)

        'Dessine les series
        Dim TSer(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        Dim D1 As DictionaryEntry
        For Each D1 In mSeries.mSeries
            TSer(i) = CType(D1.Value, MySerie)
            i += 1
        Next
        For i = 0 To TSer.Length - 1
            Dim S As MySerie
            S = TSer(i)
            Dim B As MyPathBackground = Me.GetBack(i)
            If S.IsNumeric() Then
                Dim Pt(S.Count - 1) As System.Drawing.PointF
                ' Only numeric series with more than two values are filled.
                If S.Count > 2 Then
                    Dim j As Integer
                    For j = 0 To mSeries.mX.Count - 1
                        ' Spokes in mBack.Bord are drawn only while the first series is processed,
                        ' so each spoke is drawn once. If that first series is not numeric or has
                        ' two values or fewer, these lines are not drawn.
                        If i = 0 Then
                            Dim P1 As System.Drawing.PointF = GetCoord1()
                            Dim P2 As System.Drawing.PointF = GetCoord2(j)
                            mBack.Bord.DrawLine(g, P1.X, P1.Y, P2.X, P2.Y)
                        End If
                        Dim P As System.Drawing.PointF = GetValue(j, S)
                        Pt(j) = P
                    Next
                    Dim GP As System.Drawing.Drawing2D.GraphicsPath
                    GP = New System.Drawing.Drawing2D.GraphicsPath
                    ' Tension 0 makes straight segments, so the curve is the polygon through the
                    ' value points, closed back to the first.
                    GP.AddClosedCurve(Pt, 0)
                    B.Draw(g, GP, True)
                    GP.Dispose()
                End If
            End If
        Next
        ' Spokes and grid come after the fills so they stay visible over the coloured areas.
        DrawEtoile(g)
        DrawGrille(g)
        'Points
        If mIsPoint Then
            For i = 0 To TSer.Length - 1
                Dim S As MySerie
                S = TSer(i)
                If S.IsNumeric() Then
                    Dim j As Integer
                    For j = 0 To mSeries.mX.Count - 1
                        Dim P As System.Drawing.PointF = GetValue(j, S)
                        mPuce.Draw(g, CDbl(P.X), CDbl(P.Y))
                    Next
                End If
            Next
        End If
        Matrix.Dispose()
        g.Restore(Ancien)
        'Abscisses
        If mIsAbscisseLabel Then DrawAbscissesLabels(g)
        If mIsValuesLabel Then DrawValuesLabels(g)

    End Sub

    ''' <summary>
    ''' Polygone fills the closed path through the full-radius spoke ends. Radial fills the disc
    ''' inside the square from Coord1 minus Rayon to Coord1 plus Rayon; for example, centre (50, 50)
    ''' with Rayon 10 gives corners (40, 40) and (60, 60) before conversion. Min and Abs keep the
    ''' rectangle positive if CoordY reverses the Y axis.
    ''' </summary>
    Public Sub DrawInterieurEtoile(ByVal g As System.Drawing.Graphics)
        'Dessin de l'étoile
        If mSeries.mX.Count = 0 Then Exit Sub
        Dim T As System.Drawing.PointF()

        If mTypeRadar = TypeDeRadar.Polygone Then
            Dim C As System.Drawing.Drawing2D.GraphicsPath
            C = New System.Drawing.Drawing2D.GraphicsPath
            ReDim T(mSeries.mX.Count - 1)
            Dim i As Integer
            For i = 0 To mSeries.mX.Count - 1
                T(i) = GetCoord2(i)
            Next
            C.AddClosedCurve(T, 0)
            mBackRadar.Back.Draw(g, C)
            C.Dispose()
        Else
            Dim R1 As System.Drawing.PointF
            R1 = New System.Drawing.PointF(Me.CoordX(Coord1.X - Rayon), Me.CoordY(Coord1.Y - Rayon))
            Dim R2 As System.Drawing.PointF
            R2 = New System.Drawing.PointF(Me.CoordX(Coord1.X + Rayon), Me.CoordY(Coord1.Y + Rayon))
            Dim RT As Rectangle
            RT = New Rectangle(CInt(Math.Min(R1.X, R2.X)), CInt(Math.Min(R1.Y, R2.Y)), CInt(Math.Abs(R1.X - R2.X)), CInt(Math.Abs(R1.Y - R2.Y)))
            mBackRadar.Back.DrawDisque(g, RT)
        End If
    End Sub


    ''' <summary>
    ''' Draws one spoke per abscissa from the centre to the full radius, using the frame border.
    ''' </summary>
    Public Sub DrawEtoile(ByVal g As Drawing.Graphics)
        'Dessin de l'étoile
        If mSeries.mX.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To mSeries.mX.Count - 1
            Dim P1 As System.Drawing.PointF = GetCoord1()
            Dim P2 As System.Drawing.PointF = GetCoord2(i)
            mBackRadar.Bord.DrawLine(g, P1.X, P1.Y, P2.X, P2.Y)
        Next
    End Sub

    ''' <summary>
    ''' Draws nothing unless the grid values are numeric, and skips missing values and values of
    ''' zero or less. Grid labels are tied to the abscissa label flag rather than to a separate
    ''' setting.
    ''' </summary>
    Public Sub DrawGrille(ByVal g As System.Drawing.Graphics)
        If mSeries.mX.Count = 0 Then Exit Sub
        If GridValues.IsNumeric Then
            Dim i As Integer
            For i = 0 To GridValues.Count - 1
                Dim V As MyValue = GridValues(i)
                If Not V.mIsMissing AndAlso V.Valeur > 0 Then
                    If mTypeRadar = TypeDeRadar.Polygone Then
                        Dim C As System.Drawing.Drawing2D.GraphicsPath
                        Dim T As System.Drawing.PointF()
                        C = New System.Drawing.Drawing2D.GraphicsPath
                        Dim j As Integer
                        ReDim T(mSeries.mX.Count - 1)
                        For j = 0 To mSeries.mX.Count - 1
                            Dim P As System.Drawing.PointF
                            P = GetCoord2(j, CDbl(V.Valeur))
                            T(j) = P
                        Next
                        C.AddClosedCurve(T, 0)
                        mBackRadar.Bord.Draw(g, C, True)
                        C.Dispose()
                    Else
                        Dim R1 As System.Drawing.PointF
                        ' The ring's bounds are the square at distance Valeur around the centre,
                        ' built with the same Min/Abs normalisation as the interior disc.
                        R1 = New System.Drawing.PointF(Me.CoordX(CSng(Coord1.X - V.Valeur)), Me.CoordY(CSng(Coord1.Y - V.Valeur)))
                        Dim R2 As System.Drawing.PointF
                        R2 = New System.Drawing.PointF(Me.CoordX(CSng(Coord1.X + V.Valeur)), Me.CoordY(CSng(Coord1.Y + V.Valeur)))
                        Dim RT As Rectangle
                        RT = New Rectangle(CInt(Math.Min(R1.X, R2.X)), CInt(Math.Min(R1.Y, R2.Y)), CInt(Math.Abs(R1.X - R2.X)), CInt(Math.Abs(R1.Y - R2.Y)))
                        mBackRadar.Bord.DrawDisque(g, RT)
                    End If
                End If
            Next
            If mIsAbscisseLabel Then DrawGrilleLabels(g)
        End If
    End Sub

    ''' <summary>
    ''' Labels each value point of every numeric series. A label is drawn only when its point lies
    ''' inside the visible clip bounds and its region does not overlap any label already drawn.
    ''' Drawn regions are merged into LastRegion, so when labels collide the first one in
    ''' series-then-abscissa order is kept.
    ''' </summary>
    Public Sub DrawValuesLabels(ByVal g As System.Drawing.Graphics)
        Dim LastRegion As New Region()
        LastRegion.MakeEmpty()
        Dim RG As RectangleF = g.VisibleClipBounds
        Dim Ancien As Drawing2D.GraphicsState = g.Save
        'Translate
        Dim Matrix As New System.Drawing.Drawing2D.Matrix
        Matrix.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(Matrix)
        'Serie
        Dim TSer(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        Dim D1 As DictionaryEntry
        For Each D1 In mSeries.mSeries
            TSer(i) = CType(D1.Value, MySerie)
            i += 1
        Next
        For i = 0 To TSer.Length - 1
            Dim S As MySerie
            S = TSer(i)
            If S.IsNumeric() Then
                Dim Pt(mSeries.mX.Count - 1) As System.Drawing.PointF
                Dim j As Integer
                For j = 0 To mSeries.mX.Count - 1
                    Dim P As System.Drawing.PointF = GetValue(j, S)
                    Dim X, Y As Single
                    X = P.X : Y = P.Y
                    'Texte
                    If RG.Contains(X, Y) Then
                        Dim Texte As String = TSer(i).GetLabel(j)
                        If Texte <> "" Then
                            ' MacroTexte is set before GetRegion so the region is measured for
                            ' this exact text.
                            PoliceValeurs.MacroTexte = Texte
                            Dim Region As Region = PoliceValeurs.GetRegion(g, CInt(X), CInt(Y))
                            Dim Region2 As Region = LastRegion.Clone
                            Region2.Intersect(Region)
                            Dim RT As RectangleF = Region2.GetBounds(g)
                            Region2.Dispose()
                            ' An intersection with a width or height of zero counts as no overlap,
                            ' so labels that only touch are both drawn.
                            If Not (RT.Width > 0 And RT.Height > 0) Then
                                PoliceValeurs.Draw(g, CInt(X), CInt(Y))

                                LastRegion.Union(Region)
                            End If
                            Region.Dispose()
                        End If
                    End If
                Next
            End If
        Next
        Matrix.Dispose()
        g.Restore(Ancien)
        LastRegion.Dispose()
    End Sub

    ''' <summary>
    ''' Moves only the centre; the radius and the cached rectangles update on the next
    ''' InitRectangle.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        Coord1 = New System.Drawing.PointF(Coord1.X + Trans.X, Coord1.Y + Trans.Y)
    End Sub

#Region "Legendes"
    ''' <summary>
    ''' Draws one row per numeric series, the same filter GetLegendNbItem counts, so the number of
    ''' rows matches the space the legend reserved. Each row has a swatch with the series background
    ''' and a text box 10 pixels to its right, expanded by half the spacing above and below. The
    ''' label is S.Label, or S.Nom when the label is empty. For example, with a top margin of 5,
    ''' R1.Y 100, swatch height 10 and spacing 4, rows start at y 105, 119 and 133. The border is
    ''' drawn last over the fill.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Drawing.Graphics) Implements ILegende.DrawLegende
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim R1 As Rectangle = mLegend.GetBounds(g, Me)
        'background.
        mLegend.mBack.Back.DrawRectangle(g, R1)

        'Dessin
        Dim TSer(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        Dim D1 As DictionaryEntry
        For Each D1 In mSeries.mSeries
            TSer(i) = CType(D1.Value, MySerie)
            i += 1
        Next
        Dim y1 As Integer = mLegend.mMargeHautBas.X + R1.Y
        For i = 0 To TSer.Length - 1
            Dim S As MySerie
            S = TSer(i)
            If S.IsNumeric() Then
                ' A clone of the series background is passed, so DrawPuce works on a copy rather
                ' than the series' own object.
                Dim B As MyPathBackground = CType(Me.GetBack(i).Clone, MyPathBackground)
                Dim R As Rectangle
                R = New Rectangle(R1.X + mLegend.mMargeGaucheDroite.X, y1, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                mLegend.DrawPuce(g, B, R)
                Dim R2 As Rectangle
                R2 = New Rectangle(R1.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, CInt(y1 - (mLegend.mEspacePuce / 2)), R1.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, mLegend.mSizePuce.Height + mLegend.mEspacePuce)
                Dim Label As String = S.Nom
                If S.Label <> "" Then Label = S.Label
                mLegend.mT.DrawLegende(g, Label, R2)
                y1 = y1 + (mLegend.mSizePuce.Height + mLegend.mEspacePuce)
            End If
        Next
        mLegend.mBack.Bord.DrawRectangle(g, R1)
    End Sub

    ''' <summary>
    ''' Returns the widest label text alone, without swatch or margins, or 0 when there are no
    ''' series or abscissas. As a side effect it leaves the last measured label in
    ''' mLegend.mT.MacroTexte.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As System.Drawing.Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim W As Integer = 0
        Dim TSer(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        Dim D1 As DictionaryEntry
        For Each D1 In mSeries.mSeries
            TSer(i) = CType(D1.Value, MySerie)
            i += 1
        Next
        For i = 0 To TSer.Length - 1
            Dim S As MySerie
            S = TSer(i)
            If S.IsNumeric() Then
                Dim Label As String = S.Nom
                If S.Label <> "" Then Label = S.Label
                mLegend.mT.MacroTexte = Label
                Dim Taille As System.Drawing.SizeF = mLegend.mT.GetSize(g)
                If W < Taille.Width Then W = CInt(Taille.Width)
            End If
        Next
        Return W
    End Function

    ''' <summary>
    ''' Counts numeric series only, matching the rows DrawLegende draws.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim NB As Integer = 0
        Dim TSer(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        Dim D1 As DictionaryEntry
        For Each D1 In mSeries.mSeries
            TSer(i) = CType(D1.Value, MySerie)
            i += 1
        Next
        For i = 0 To TSer.Length - 1
            Dim S As MySerie
            S = TSer(i)
            If S.IsNumeric() Then
                NB = NB + 1
            End If
        Next
        Return NB
    End Function
#End Region

    Private Function GetCoord1() As System.Drawing.PointF
        Return New System.Drawing.PointF(Me.CoordX(Coord1.X), Me.CoordY(Coord1.Y))
    End Function

    ''' <summary>
    ''' Takes the angle for spoke Ligne, adds Rayon times cos and sin to Coord1 in chart units, then
    ''' converts with CoordX/CoordY. Spoke 0 lies along the positive X direction. With no abscissas
    ''' it returns the centre.
    ''' </summary>
    Private Function GetCoord2(ByVal Ligne As Integer) As System.Drawing.PointF
        If mSeries.mX.Count > 0 Then
            Dim R As Double = MyANGLE.DegresToRadians(GetAngleCumule(Ligne))
            Return New System.Drawing.PointF(Me.CoordX(CSng(Coord1.X + (Rayon * Math.Cos(R)))), Me.CoordY(CSng(Coord1.Y + (Rayon * Math.Sin(R)))))
        Else
            Return New System.Drawing.PointF(Me.CoordX(Coord1.X), Me.CoordY(Coord1.Y))
        End If
    End Function

    ''' <summary>
    ''' Same as the spoke end but at distance Grid. For example, with 4 abscissas, centre (0, 0) and
    ''' Grid 5, index 1 is at 90 degrees and lands at (0, 5) before conversion.
    ''' </summary>
    Private Function GetCoord2(ByVal Ligne As Integer, ByVal Grid As Double) As System.Drawing.PointF
        If mSeries.mX.Count > 0 Then
            Dim R As Double = MyANGLE.DegresToRadians(GetAngleCumule(Ligne))

            Return New System.Drawing.PointF(Me.CoordX(CSng(Coord1.X + (Grid * Math.Cos(R)))), Me.CoordY(CSng(Coord1.Y + (Grid * Math.Sin(R)))))

        Else
            Return New System.Drawing.PointF(Me.CoordX(Coord1.X), Me.CoordY(Coord1.Y))
        End If
    End Function

    ''' <summary>
    ''' A missing value, or an empty set of abscissas, maps to the centre, so the fill polygon
    ''' passes through the centre there.
    ''' </summary>
    Private Function GetValue(ByVal Ligne As Integer, ByVal S As MySerie) As System.Drawing.PointF
        If mSeries.mX.Count > 0 Then
            Dim V As MyValue
            V = S(Ligne)
            If Not V.mIsMissing Then
                Return GetCoord2(Ligne, CDbl(V.Valeur))
            End If
        End If
        Return New System.Drawing.PointF(Me.CoordX(Coord1.X), Me.CoordY(Coord1.Y))
    End Function

    ''' <summary>
    ''' VB "/" is floating-point division, so 3 abscissas give 0, 120 and 240 degrees. Callers check
    ''' for a zero count first.
    ''' </summary>
    Private Function GetAngleCumule(ByVal Ligne As Integer) As Double
        Return Ligne / mSeries.mX.Count * 360
    End Function

    ''' <summary>
    ''' Full copy, unlike GetProprietesFromOpen: name, series, data source, centre and radius are
    ''' included, and each reference member is cloned. DirectCast throws InvalidCastException when
    ''' It is not a MyRadar.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim Tmp As MyRadar = DirectCast(It, MyRadar)
        Nom = Tmp.Nom
        mBack = DirectCast(Tmp.mBack.Clone, MyPathBackground)
        mSeries = CType(Tmp.mSeries.Clone, MyGraphSerie)
        mDataSource = CType(Tmp.mDataSource.Clone, MyDataSource)
        mSchema = DirectCast(Tmp.mSchema.Clone, MySchemaCouleurs)
        mSchemaBordure = DirectCast(Tmp.mSchemaBordure.Clone, MySchemaBordures)
        mIsSchema = Tmp.mIsSchema
        mLegend = DirectCast(Tmp.mLegend.Clone, MyLegend)
        Coord1 = Tmp.Coord1
        mBackRadar = DirectCast(Tmp.mBackRadar.Clone, MyPathBackground)
        Rayon = Tmp.mR
        mPuce = DirectCast(Tmp.mPuce.Clone, MyPuce)
        mIsPoint = Tmp.mIsPoint
        mTypeRadar = Tmp.mTypeRadar
        PoliceAbscisses = DirectCast(Tmp.PoliceAbscisses.Clone, MyTexte)
        mPoliceValeurs = DirectCast(Tmp.mPoliceValeurs.Clone, MyTexte)
        mIsAbscisseLabel = Tmp.mIsAbscisseLabel
        mIsValuesLabel = Tmp.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Builds the text description line by line: series, series background, the centre and radius
    ''' line (for example "Radar X = 50 Y = 40 Rayon = 10 ;"), the frame background with Groupe, and
    ''' the marker line only when points are shown.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim Texte As String = Me.GetSyntaxeSerie() + vbCrLf
        Texte += GetSyntaxeBackground() + vbCrLf
        Texte += "Radar X = " & Coord1.X.ToString & " Y = " & Coord1.Y.ToString & " Rayon = " & Rayon.ToString & " ;" & vbCrLf
        Texte += "RadarBack Groupe = " & Groupe.ToString & " " & Me.BackRadar.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
        If mIsPoint Then
            Texte += vbCrLf & Me.GetSyntaxePuce
        End If
        Return Texte
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function

    ''' <summary>
    ''' A symbol marker is described by its file, and a shape marker by its shape and background.
    ''' </summary>
    Public Function GetSyntaxePuce() As String
        Dim Texte As String = "Puces "
        Texte += "Largeur = " & Puce.Bounds.Width & " Hauteur = " & Puce.Bounds.Height
        If Puce.IsSymbol Then
            Texte += " Symbol = '" & Puce.mSymbol.Fichier & "' "
        Else
            Texte += " Puce = " & Puce.Puce.ToString & " " & Puce.mBack.GetSyntaxeCOUCHEMSH("BORD")
        End If
        Texte += " ;"
        Return Texte
    End Function

    ''' <summary>
    ''' RectVrai is the square of side 2·mR·Unite centred on the converted centre. For example,
    ''' centre (100, 100) in device units, mR 10 and Unite (2, 2) give (80, 80, 40, 40). Rect
    ''' divides that by Rapport, so a Rapport of (2, 2) gives (40, 40, 20, 20).
    ''' </summary>
    Public Sub InitRectangle()
        RectVrai = New System.Drawing.RectangleF(Me.CoordX(Coord1.X) - (mR * Unite.X), Me.CoordY(Coord1.Y) - (mR * Unite.Y), 2 * mR * Unite.X, 2 * mR * Unite.Y)
        Rect = New Rectangle(CInt(RectVrai.X / Rapport.X), CInt(RectVrai.Y / Rapport.Y), CInt(RectVrai.Width / Rapport.X), CInt(RectVrai.Height / Rapport.Y))

    End Sub

    ''' <summary>
    ''' The click point is scaled by Rapport, then tested against RectVrai shifted by the RectCentre
    ''' origin, the same shift DrawRadar applies. Rect is overwritten with that shifted rectangle as
    ''' a side effect.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Rect) Then Return False
        Dim X1 As Single
        Dim X2 As Single
        X1 = x * Rapport.X
        X2 = y * Rapport.Y
        Rect = New Rectangle(CInt(RectVrai.X + RectCentre.X), CInt(RectVrai.Y + RectCentre.Y), CInt(RectVrai.Width), CInt(RectVrai.Height))
        If Rect.Contains(CInt(X1), CInt(X2)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The centre is the radar's reference point.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        Return New System.Drawing.PointF(Coord1.X, Coord1.Y)
    End Function

    ''' <summary>
    ''' New(False) skips the style lookup. Appearance, data and the layout rectangles and scales are
    ''' all copied, so the clone draws in the same place without calling InitRectangle first.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Tmp As New MyRadar(False)
        Tmp.Nom = Nom
        Tmp.Groupe = Groupe
        Tmp.mBack = DirectCast(mBack.Clone, MyPathBackground)
        Tmp.mBackRadar = DirectCast(mBackRadar.Clone, MyPathBackground)
        Tmp.Rayon = mR
        Tmp.mPuce = DirectCast(mPuce.Clone, MyPuce)
        Tmp.mIsPoint = mIsPoint
        Tmp.mTypeRadar = mTypeRadar
        Tmp.mSeries = CType(mSeries.Clone, MyGraphSerie)
        Tmp.mDataSource = CType(mDataSource.Clone, MyDataSource)
        Tmp.mSchema = DirectCast(mSchema.Clone, MySchemaCouleurs)
        Tmp.mSchemaBordure = DirectCast(mSchemaBordure.Clone, MySchemaBordures)
        Tmp.mIsSchema = mIsSchema
        Tmp.PoliceAbscisses = DirectCast(PoliceAbscisses.Clone, MyTexte)
        Tmp.mPoliceValeurs = DirectCast(mPoliceValeurs.Clone, MyTexte)
        Tmp.mIsAbscisseLabel = mIsAbscisseLabel
        Tmp.mIsValuesLabel = mIsValuesLabel
        Tmp.mLegend = DirectCast(mLegend.Clone, MyLegend)
        Tmp.RectCentre = RectCentre
        Tmp.RectBas = RectBas
        Tmp.RectGauche = RectGauche
        Tmp.RectTitre = RectTitre
        Tmp.Unite = Unite
        Tmp.Coord1 = Coord1
        Tmp.Coord2 = Coord2
        Tmp.Min = Min
        Tmp.Max = Max
        Tmp.Rapport = Rapport
        Tmp.RapportImpression = RapportImpression

        Return Tmp
    End Function
#End Region
#End Region

End Class
