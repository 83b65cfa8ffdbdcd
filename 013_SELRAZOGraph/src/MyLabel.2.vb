' Draws a text label at each plotted point of the item's numeric series and skips any label whose
' box would overlap a label already drawn. It records the boxes it drew so that later hit tests
' and selection can find them. Named label styles are XML, stored either as embedded resources of
' the executing assembly or as ".xml" files whose names start with "Graph.Label." in the
' "COULEURS" library folder. Open, NomExist and GetListe look a name up in both places, and the
' assembly is checked first. Loading a style by name copies only the text settings, while
' GetProprietesFrom and Clone copy the full state. DrawNormal must run before IsOnObject or
' GetFirstPoint, because both read the bounds that each draw rebuilds.
Imports System.Drawing

<Serializable()> _
Partial Public Class MyLabel
    Inherits MyGraphItemSerie
    Implements ILabel



#Region "Constructeurs/Destructeurs"

    ''' <summary>
    ''' When HasInit is True, the constructor first tries the configured default label name, then an
    ''' embedded "Defaut" resource, and if neither exists it saves the current settings as a
    ''' "Defaut" file. The loaders OpenPath, Open(stream) and Clone build instances with False, so
    ''' reading a style never starts another load or save.
    ''' </summary>
    Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        PoliceValeurs = New SELRAZO.Utilities.Dessin.MyTexte("Label")
        ' Type is overridden to always return TypeItem.Label, so the series are seeded with the
        ' label defaults.
        mSeries.SetDefaultSerie(Type)

        If HasInit Then
            ' The configured name takes precedence over the built-in default, and only the name
            ' and the text style are copied from it.
            If NomExist(SELRAZO.Config.CONFIG.GRAPH.Label) Then
                Dim S As MyLabel = Open(SELRAZO.Config.CONFIG.GRAPH.Label)
                If S IsNot Nothing Then
                    Me.Nom = S.Nom
                    GetProprietesFromOpen(S)
                End If
            ElseIf IsAssembly("Defaut") Then
                Dim S As MyLabel = Open("Defaut")
                If S IsNot Nothing Then
                    Me.Nom = S.Nom
                    GetProprietesFromOpen(S)
                End If
            Else
                ' SaveXML returns before refreshing the shared list when the name is "defaut" in
                ' any letter case, so this fallback write does not rebuild the list.
                SaveXML("Defaut")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Equivalent to New(True), so a plain construction may read or write style files.
    ''' </summary>
    Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' If the name is unknown or fails to load, the instance keeps only what MyBase.New set up, and
    ''' Nom is not assigned here.
    ''' </summary>
    Sub New(ByVal Nom As String)
        MyBase.New()
        If NomExist(Nom) Then
            Dim I As MyLabel = Open(Nom)
            If I IsNot Nothing Then
                Me.Nom = I.Nom
                GetProprietesFromOpen(I)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the named constructors, this one copies the full state through GetProprietesFrom.
    ''' Open(B, Index) builds its temporary with the default constructor, so reading bytes may also
    ''' load the default style first.
    ''' </summary>
    Sub New(ByVal B() As Byte, ByVal Index As Integer)
        MyBase.New()
        Dim I As MyLabel = Open(B, Index)
        If I IsNot Nothing Then
            GetProprietesFrom(I)
        End If
    End Sub

#End Region


#Region "XML"

    ''' <summary>
    ''' Retourne le Namespace des objets XML
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetNameSpace() As String
        ' The trailing dot matters because names are built by plain concatenation. For example,
        ' the style "Bleu" becomes the file stem "Graph.Label.Bleu" and the resource stem
        ' "SELRAZO.Graph.Graph.Label.Bleu".
        Return "Graph.Label."
    End Function


    ''' <summary>
    ''' Back, Bord, Offset and Marge all delegate to mPoliceValeurs, so a named style carries the
    ''' font, background, border, offset and margin together. Cloning keeps the source object
    ''' independent of this one.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLabel)
        mPoliceValeurs = C.mPoliceValeurs.Clone
    End Sub


    ''' <summary>
    ''' Returns True only when Nom is not empty, a stored style with that name exists in either
    ''' store, and that stored style compares equal through Egale. The stored style is reopened on
    ''' every call.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim Res As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim C As MyLabel = Open(Nom)
                If C.Egale(Me) Then
                    Res = True
                End If
            End If
        End If
        Return Res
    End Function
    ''' <summary>
    ''' Compares the schema flag, the schema, the legend, both text styles and the two label flags.
    ''' Name, series data and position are not compared, so labels on different data can still count
    ''' as equal.
    ''' </summary>
    Public Function Egale(ByVal B As MyLabel) As Boolean
        If Me.mIsSchema <> B.mIsSchema Then Return False

        If Not Me.mSchema.Egale(B.mSchema) Then Return False

        If Not Me.mLegend.Egale(B.mLegend) Then Return False

        If Not Me.mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not Me.mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False

        If Me.mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If Me.mIsValuesLabel <> B.mIsValuesLabel Then Return False

        Return True
    End Function


    ''' <summary>
    ''' Implémente un MyLabel depuis un XMLNodeIterator
    ''' </summary>
    ''' <param name="It">Iterateur</param>
    ''' <remarks></remarks>
    Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' Two element forms are read here. A reference form `<Label Nom="..."/>`, written by
        ' GetXMLNamed, loads the stored style by name and reads data only when WithData is True. A
        ' full form, written by GetXML, carries the Texte child and the series part.
        Dim OldB As String = It.Current.GetAttribute("Nom", "")
        If OldB <> "" Then
            'Chargement même partiel de l'objet depuis la balise d'ouverture
            Nom = OldB
            Dim V As MyLabel = Open(Nom)
            If V IsNot Nothing Then
                GetProprietesFromOpen(V)
                ' When the named style cannot be opened, the whole element is ignored, including
                ' any data inside it.
                If WithData Then SetXMLData(It)
            End If
        Else
            'GetProprietes de l'objet
            Dim ItC As System.Xml.XPath.XPathNodeIterator
            ' The selection is relative to the current Label element, and only its first Texte
            ' child is applied.
            ItC = It.Current.Select("Texte")
            If ItC.MoveNext Then
                mPoliceValeurs.SetXML(ItC)
            End If

            SetXMLISerie(It, WithData)

        End If
    End Sub
    ''' <summary>
    ''' Nom is set before reading. Every matching Label element is applied in turn, so a later
    ''' element overrides the text settings of an earlier one. With Root "" the path is "/Label",
    ''' which matches the document element.
    ''' </summary>
    Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim nav As System.Xml.XPath.XPathNavigator
        Dim ItC As System.Xml.XPath.XPathNodeIterator
        nav = xPathDoc.CreateNavigator
        ItC = nav.Select(Root + "/Label")
        While ItC.MoveNext
            SetXML(ItC, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Style files are written through SaveXML with WithData False, so they hold the text style and
    ''' the group but no series. The text is nested one level deeper than the Label element.
    ''' </summary>
    Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New System.Text.StringBuilder()
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If


        SELRAZO.Config.SetBaliseOuvre(sb, niveau, "Label")
        sb.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))
        SELRAZO.Config.SetBalise(sb, niveau, "Groupe", Groupe.ToString)
        If WithData Then
            sb.Append(mSeries.GetXML(niveau + 1))
        End If
        SELRAZO.Config.SetBaliseFerme(sb, niveau, "Label")

        Return sb.ToString
    End Function
    ''' <summary>
    ''' The indent is one tab per level, so niveau 2 writes two tab characters before "&lt;Label".
    ''' Without data the element is self-closing; with data, GetXMLData fills it. SetXML's Nom
    ''' branch reads this form back.
    ''' </summary>
    Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New Text.StringBuilder
        Dim StBl As String = ""
        Dim i As Integer
        For i = 1 To niveau
            StBl += Chr(9)
        Next
        If WithData Then
            sb.Append(StBl + "<Label Nom=""" + Me.Nom + """>" + vbCrLf)
            sb.Append(GetXMLData(niveau + 1))
            SELRAZO.Config.SetBaliseFerme(sb, niveau, "Label")
        Else
            sb.Append(StBl + "<Label Nom=""" + Me.Nom + """/>" + vbCrLf)
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The path is built exactly as Open builds it: RenvoiFichier("COULEURS.Graph.Label." + Nom,
    ''' "") followed by ".xml". That way, a saved style reopens under the same name.
    ''' </summary>
    Sub SaveXML(ByVal Nom As String)
        Dim f As System.IO.FileStream
        Dim s As String = SELRAZO.Config.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "")
        s += ".xml"
        ' FileMode.Create truncates an existing file with the same name, so saving over a style
        ' replaces it completely.
        f = New System.IO.FileStream(s, IO.FileMode.Create)
        Dim w As New IO.StreamWriter(f)
        w.Write(GetXML(True, 0, False))
        w.Close()
        f.Close()
        ' Nom is assigned only after a successful write, so a failed write leaves the old name in
        ' place.
        Me.Nom = Nom
        If Nom.ToLower = "defaut" Then Return
        ' Rebuilds the shared list so that the newly saved name shows up.
        GetListe(True)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the file is missing or when parsing or SetXML throws. DTDs are ignored
    ''' and no resolver is set, so no DTD is processed and no external resources are fetched while
    ''' reading. The instance is built with False to avoid a recursive default load.
    ''' </summary>
    Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabel
        Dim I As New MyLabel(False)
        If IO.File.Exists(Path) Then
            Dim f As IO.FileStream = New IO.FileStream(Path, IO.FileMode.Open)
            Dim Settings As New System.Xml.XmlReaderSettings
            Settings.DtdProcessing = System.Xml.DtdProcessing.Ignore
            Settings.XmlResolver = Nothing
            Dim xPathDoc As System.Xml.XPath.XPathDocument
            Try
                xPathDoc = New System.Xml.XPath.XPathDocument(System.Xml.XmlReader.Create(f, Settings))
                I.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception : f.Close() : Return Nothing : End Try
            f.Close()
            Return I
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Any exception raised while reading the bytes yields Nothing instead of a partial object.
    ''' </summary>
    Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabel
        Dim T As New MyLabel
        Try
            T.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return T
    End Function
    ''' <summary>
    ''' An embedded resource wins over a user file with the same name. Otherwise the file path
    ''' mirrors the one used by SaveXML.
    ''' </summary>
    Shared Function Open(ByVal Nom As String) As MyLabel
        If IsAssembly(Nom) Then
            Dim assembly As System.Reflection.Assembly
            assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' GetAssemblyName returns the resource name with its real casing. The case-insensitive
            ' match in IsAssembly then resolves to the exact name that GetManifestResourceStream
            ' needs.
            Dim I As MyLabel = Open(assembly.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
            I.Nom = Nom
            Return I
        End If

        Dim Path As String = SELRAZO.Config.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "")
        Path += ".xml"
        Dim T As MyLabel = OpenPath(Path, Nom)
        If T IsNot Nothing Then T.Nom = Nom : Return T
        Return Nothing
    End Function
    ''' <summary>
    ''' The document is parsed outside the Try, so a malformed stream throws to the caller. Only
    ''' failures inside SetXML produce Nothing.
    ''' </summary>
    Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyLabel
        Dim Settings As New System.Xml.XmlReaderSettings
        Settings.DtdProcessing = System.Xml.DtdProcessing.Ignore
        Settings.XmlResolver = Nothing
        Dim xPathDoc As System.Xml.XPath.XPathDocument
        xPathDoc = New System.Xml.XPath.XPathDocument(System.Xml.XmlReader.Create(IOStream, Settings))
        Dim C As New MyLabel(False)
        Try
            C.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception : Return Nothing : End Try
        Return C
    End Function
    ''' <summary>
    ''' IsUserFile actually parses the file, so an existing but unreadable user file counts as
    ''' absent.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns False when the "COULEURS" library entry or its folder is missing. Otherwise each
    ''' file stem must start with "Graph.Label." and its remainder must equal Nom, both compared
    ''' without regard to case. For example, "graph.label.Bleu.xml" becomes "graph.label.Bleu", then
    ''' "Bleu", which matches the name "BLEU".
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If IO.Directory.Exists(SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim folder As New IO.DirectoryInfo(SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim Files() As System.IO.FileInfo = folder.GetFiles("*.xml")
                If Files.Length > 0 Then
                    Dim Fi As IO.FileInfo
                    Dim S As String
                    Dim U As MyLabel
                    Dim Path As String

                    For Each Fi In Files
                        ' Files come from the "*.xml" pattern, so each name contains a dot and the
                        ' extension is cut at the last one.
                        S = Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))
                        If S.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                            S = S.Substring(GetNameSpace.Length)
                            If S.ToUpper = Nom.ToUpper Then
                                Path = SELRAZO.Config.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "")
                                Path += ".xml"
                                U = OpenPath(Path, Nom)
                                If U IsNot Nothing Then Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Matches only resources whose name, compared without case, is "SELRAZO.GRAPH.GRAPH.LABEL."
    ''' followed by Nom and then ".xml".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim assembly As System.Reflection.Assembly
        assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ss() As String = assembly.GetManifestResourceNames()
        Dim S As String
        Dim j As String
        For Each S In Ss
            ' The last four characters are dropped, assuming an ".xml" suffix. For example,
            ' the resource "SELRAZO.Graph.Graph.Label.Defaut.xml" matches Nom "defaut" because
            ' the comparison ignores case.
            j = S.Remove(S.Length - 4, 4)
            If j.ToUpper = "SELRAZO.GRAPH." + GetNameSpace.ToUpper + Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then Return True

        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same matching rule as IsAssembly but returns the matching resource name as stored.
    ''' It returns "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim assembly As System.Reflection.Assembly
        assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ss() As String = assembly.GetManifestResourceNames()
        Dim S As String
        Dim j As String
        For Each S In Ss
            j = S.Remove(S.Length - 4, 4)
            If j.ToUpper = "SELRAZO.GRAPH." + GetNameSpace.ToUpper + Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then Return S

        Next
        Return ""
    End Function
    ''' <summary>
    ''' The result is cached in the shared Liste and rebuilt only when Reinit is True or nothing is
    ''' cached yet. Embedded names come first, user files are added next, and then the list is
    ''' sorted with the default comparer and DrawListe is called.
    ''' </summary>
    Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit = True Or Liste Is Nothing Then
            Liste = New ArrayList

            Dim assembly As System.Reflection.Assembly
            assembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim Ss() As String = assembly.GetManifestResourceNames()
            Dim S As String
            Dim j As String
            For Each S In Ss
                If S.ToUpper.StartsWith("SELRAZO.GRAPH." + GetNameSpace.ToUpper) And S.ToUpper.EndsWith(".XML") Then
                    j = S.Remove(S.Length - 4, 4)

                    ' 14 is the length of "SELRAZO.GRAPH.", and the namespace adds 12 more, so 26
                    ' characters are removed. For example, "SELRAZO.Graph.Graph.Label.Bleu.xml"
                    ' loses ".xml" and then the prefix, which leaves "Bleu".
                    j = j.Remove(0, 14 + GetNameSpace.Length)

                    Liste.Add(j)
                End If
            Next


            If SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If IO.Directory.Exists(SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim folder As New IO.DirectoryInfo(SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim Files() As System.IO.FileInfo = folder.GetFiles("*.xml")
                    If Files.Length > 0 Then
                        Dim Fi As IO.FileInfo
                        Dim EX As String
                        For Each Fi In Files
                            EX = Fi.Extension.ToUpper
                            If EX = ".XML" Then
                                If Fi.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                    ' For example, "Graph.Label.Bleu.xml" has its last dot at
                                    ' index 16, so Substring(12, 4) gives "Bleu".
                                    ' ArrayList.Contains compares case-sensitively, so "defaut"
                                    ' and "Defaut" would both be listed.
                                    If Not Liste.Contains(Fi.Name.Substring(GetNameSpace.Length, Fi.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                        Liste.Add(Fi.Name.Substring(GetNameSpace.Length, Fi.Name.LastIndexOf(".") - GetNameSpace.Length))
                                    End If
                                End If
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


#Region "Proprietes"

    ''' <summary>
    ''' Type de l'item
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Label
        End Get
    End Property


    ''' <summary>
    ''' Schema de labels
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Apparence") _
    , System.ComponentModel.TypeConverter(GetType(TypeConverters.MyLabelConverter)) _
    , System.ComponentModel.Editor(GetType(TypeConverters.MyLabelConverterEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , System.ComponentModel.Description("Style des labels")> _
    Public Property Style() As MyLabel
        Get
            ' Returns the label itself, so the property grid's converter and editor work on the
            ' whole object. Assigning copies only the text style and the name, never the data.
            Return Me
        End Get
        Set(ByVal value As MyLabel)
            If value IsNot Nothing Then
                GetProprietesFromOpen(value)
                Me.Nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' DrawNormal refills this on every draw with four series named X, Y, WIDTH and HEIGHT. Each
    ''' series has one entry per label actually drawn, in the same order as drawing, and positions
    ''' are measured from the top-left of RectCentre.
    ''' </summary>
    Dim mSerieBounds As New SELRAZO.Utilities.MySeries
    <System.ComponentModel.Category("Données") _
        , System.ComponentModel.TypeConverterAttribute(GetType(SELRAZO.Utilities.TypeConverters.MySeriesConverter)) _
        , System.ComponentModel.Editor(GetType(SELRAZO.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , System.ComponentModel.Description("Bounds des labels"), System.ComponentModel.Browsable(False)> _
    Public Property BoundsLabels() As SELRAZO.Utilities.MySeries

        Get
            Return mSerieBounds
        End Get
        Set(ByVal value As SELRAZO.Utilities.MySeries)
            mSerieBounds = value
        End Set
    End Property

    <System.ComponentModel.Category("Texte") _
       , System.ComponentModel.TypeConverterAttribute(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteConverter)) _
       , System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
       , System.ComponentModel.Description("Texte du label")> _
    Public Property Texte() As SELRAZO.Utilities.Dessin.MyTexte
        Get
            ' Texte and PoliceValeurs read and write the same field, so both are views of one text
            ' object.
            Return mPoliceValeurs
        End Get
        Set(ByVal value As SELRAZO.Utilities.Dessin.MyTexte)
            mPoliceValeurs = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property PoliceValeurs() As SELRAZO.Utilities.Dessin.MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal value As SELRAZO.Utilities.Dessin.MyTexte)
            mPoliceValeurs = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property PoliceAbscisses() As SELRAZO.Utilities.Dessin.MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal value As SELRAZO.Utilities.Dessin.MyTexte)
            mPoliceAbscisses = value
        End Set
    End Property
    Property Position() As PointF Implements ILabel.Position
        Get
            ' Position and the X and Y getters all read Coord1.
            Return Coord1
        End Get
        Set(ByVal Value As PointF)
            Coord1 = Value
        End Set
    End Property
    <System.ComponentModel.Category("Coordonnées") _
         , System.ComponentModel.Description("Décalage du label")> _
    Public Property Offset() As Point

        Get
            ' Offset and Marge live inside the text object, so they travel with named styles and
            ' with clones of mPoliceValeurs.
            Return mPoliceValeurs.mOffset
        End Get
        Set(ByVal value As Point)
            mPoliceValeurs.mOffset = value
        End Set
    End Property
    <System.ComponentModel.Category("Coordonnées") _
        , System.ComponentModel.Description("Marge du cadre du label")> _
    Public Property Marge() As Size
        Get
            Return mPoliceValeurs.mMarge
        End Get
        Set(ByVal value As Size)
            mPoliceValeurs.mMarge = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property X() As Single
        Get
            ' The setters of X, Y, Width and Height discard the value, so placement changes only
            ' through Position or Coord1.
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Y() As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Width() As Single
        Get
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Height() As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)

        End Set
    End Property


    <System.ComponentModel.Category("Apparence") _
       , System.ComponentModel.TypeConverterAttribute(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackConverter)) _
           , System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
            , System.ComponentModel.Description("Intérieur")> _
    Public Overrides Property Back() As SELRAZO.Utilities.Dessin.MyBackPathInterieur
        Get
            ' Back and Bord delegate to the text's own background, so they are part of the named
            ' style.
            Return Me.mPoliceValeurs.Back.Back
        End Get
        Set(ByVal value As SELRAZO.Utilities.Dessin.MyBackPathInterieur)
            Me.mPoliceValeurs.Back.Back = value
        End Set
    End Property


    <System.ComponentModel.Category("Apparence") _
        , System.ComponentModel.TypeConverterAttribute(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauConverter)) _
                   , System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
            , System.ComponentModel.Description("Bordure")> _
    Public Overrides Property Bord() As SELRAZO.Utilities.Dessin.MyBordReseau
        Get
            Return Me.mPoliceValeurs.Back.Bord
        End Get
        Set(ByVal value As SELRAZO.Utilities.Dessin.MyBordReseau)
            Me.mPoliceValeurs.Back.Bord = value
        End Set
    End Property


#End Region

#Region "Dessin"
    Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Draw handlers are notified before any painting.
        OnDrawItem(Me)
        DrawNormal(g)
    End Sub
    ''' <summary>
    ''' Saves the graphics state, clips out the margin and moves the origin to the top-left of
    ''' RectCentre, so the clip test and the recorded bounds are relative to the plot area. The
    ''' final Restore undoes both the clip and the transform.
    ''' </summary>
    Sub DrawNormal(ByVal g As System.Drawing.Graphics)
        Dim S As Drawing2D.GraphicsState
        S = g.Save
        Me.ExcludeMarge(g)
        Dim Mat As New Drawing2D.Matrix
        Mat.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(Mat)
        Dim Rg As New Region
        Rg.MakeEmpty()
        ' Read after the transform and the margin clip, so it is in plot-relative coordinates.
        ' Points outside it get no label.
        Dim Rectg As RectangleF = g.VisibleClipBounds

        Dim p As DictionaryEntry
        ' Copies the series out of the dictionary into an array so that index k matches
        ' GetBack(k). With no series the array is empty, and the bounds end up as four empty
        ' series.
        Dim sers(Me.mSeries.mSeries.Count - 1) As SELRAZO.Utilities.MySerie
        Dim i As Integer = 0

        For Each p In Me.mSeries.mSeries
            sers(i) = p.Value
            i += 1
        Next
        ' Clearing first removes the bounds from the previous draw, even when this draw produces
        ' no labels.
        Me.mSerieBounds.Clear()

        Dim lxs As New ArrayList
        Dim lys As New ArrayList
        Dim lws As New ArrayList
        Dim lhs As New ArrayList

        For k As Integer = 0 To sers.Length - 1
            Dim Back As SELRAZO.Utilities.Dessin.MyPathBackground = Me.GetBack(k)
            Dim Sert As SELRAZO.Utilities.MySerie = sers(k)
            ' Only a numeric series paired with a numeric X series is labelled, and other series
            ' add nothing.
            If Sert.IsNumeric And Me.mSeries.mX.IsNumeric Then

                For j As Integer = 0 To Sert.Count - 1

                    Dim X As SELRAZO.Utilities.MyValue = Me.mSeries.mX.Item(j)
                    ' The label, the X value and the Y value are all taken at index j, so the j-th
                    ' label text belongs to the j-th point.
                    Dim lab As SELRAZO.Utilities.MyValue = Me.mSeries.mLabel(j)
                    Dim Y As SELRAZO.Utilities.MyValue = Sert.Item(j)
                    ' A point without a label or an X value, or with a missing Y value, is
                    ' skipped.
                    If lab Is Nothing Or X Is Nothing Then
                        GoTo NextIteration
                    End If
                    If Y.mIsMissing Then
                        GoTo NextIteration
                    End If
                    Dim X1 As Single = Me.CoordX(CSng(X.Valeur))
                    Dim Y1 As Single = Me.CoordY(CSng(Y.Valeur))
                    If Rectg.Contains(X1, Y1) Then
                        Dim LabelTxt As String = Me.mSeries.mLabel.GetLabel(j)
                        ' An empty label text draws nothing and records no bounds.
                        If LabelTxt <> "" Then
                            Me.mPoliceValeurs.MacroTexte = LabelTxt
                            ' Rg accumulates the regions of every label drawn so far, across all
                            ' series. The first label is always drawn because Rg starts empty. If
                            ' a later label's box overlaps an earlier one by, say, 3×5 pixels,
                            ' RectII has a positive size and that label is skipped. Series order
                            ' and point order therefore decide which labels survive.
                            Dim Rt As Region = Me.mPoliceValeurs.GetRegion(g, X1, Y1)

                            ' The test is done on a clone so that Rg itself changes only when a
                            ' label is actually drawn.
                            Dim Rt2 As Region = Rg.Clone
                            Rt2.Intersect(Rt)
                            Dim RectII As RectangleF = Rt2.GetBounds(g)
                            Rt2.Dispose()
                            If Not (RectII.Width > 0 And RectII.Height > 0) Then
                                Dim Rection As RectangleF = Rt.GetBounds(g)
                                ' Bounds are added in drawing order, so entry j of mSerieBounds is
                                ' the j-th drawn label, not point j.
                                lxs.Add(Rection.X)
                                lys.Add(Rection.Y)
                                lws.Add(Rection.Width)
                                lhs.Add(Rection.Height)

                                Me.mPoliceValeurs.Draw(g, X1, Y1)

                                Rg.Union(Rt)
                            End If
                            Rt.Dispose()

                        End If
                    End If
NextIteration:
                Next j
            End If
        Next

        ' IsOnObject and GetFirstPoint rely on exactly these four series and these names.
        Me.mSerieBounds.Add(New SELRAZO.Utilities.MySerie("X", SELRAZO.Parseur.MyVariable.TypeDeVariable.Reel, "0", "", lxs))
        Me.mSerieBounds.Add(New SELRAZO.Utilities.MySerie("Y", SELRAZO.Parseur.MyVariable.TypeDeVariable.Reel, "0", "", lys))
        Me.mSerieBounds.Add(New SELRAZO.Utilities.MySerie("WIDTH", SELRAZO.Parseur.MyVariable.TypeDeVariable.Reel, "0", "", lws))
        Me.mSerieBounds.Add(New SELRAZO.Utilities.MySerie("HEIGHT", SELRAZO.Parseur.MyVariable.TypeDeVariable.Reel, "0", "", lhs))

        Mat.Dispose()
        Rg.Dispose()
        g.Restore(S)

    End Sub
    ''' <summary>
    ''' Scales the point by Rapport and rebuilds each label box in absolute coordinates by adding
    ''' RectCentre, and the first hit wins. For example, with bounds (10.6, 20.4, 30, 12) and
    ''' RectCentre at (50, 40), CInt gives the rectangle (61, 60, 30, 12), which a click at (70, 65)
    ''' with Rapport (1, 1) hits. A miss sets mSelectedIndex to -1.
    ''' </summary>
    Overloads Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

        If Me.mSerieBounds.Count = 4 Then
            Dim X0 As Single = x * Me.Rapport.X
            Dim Y0 As Single = y * Me.Rapport.Y
            For j As Integer = 0 To Me.mSerieBounds("X").Count - 1
                Dim XX As Integer = CInt(Me.mSerieBounds.Item("X").Item(j).Valeur)
                Dim YY As Integer = CInt(Me.mSerieBounds.Item("Y").Item(j).Valeur)
                Dim HH As Integer = CInt(Me.mSerieBounds.Item("WIDTH").Item(j).Valeur)
                Dim WW As Integer = CInt(Me.mSerieBounds.Item("HEIGHT").Item(j).Valeur)
                Me.Rect = New Rectangle(XX + Me.RectCentre.X, YY + Me.RectCentre.Y, HH, WW)
                If Me.Rect.Contains(X0, Y0) Then
                    Me.mSelectedIndex = j

                    ' On a hit, Rect is left relative to RectCentre, in the same frame as the
                    ' recorded bounds.
                    Me.Rect = New Drawing.Rectangle(Me.Rect.X - Me.RectCentre.X, Me.Rect.Y - Me.RectCentre.Y, Me.Rect.Width, Me.Rect.Height)

                    Return True
                End If
            Next
        End If

        Me.mSelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' Returns the centre of the selected label, converted through GetCoordFromPetitGraph. With the
    ''' bounds above, the centre before conversion is (76, 66). Without bounds, the result is the
    ''' default PointF.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As PointF
        If Me.mSerieBounds.Count = 4 Then
            If Me.mSerieBounds("X").Count > Me.mSelectedIndex Then
                Dim P As PointF
                Dim XX As Integer = CInt(Me.mSerieBounds.Item("X").Item(Me.mSelectedIndex).Valeur)
                Dim YY As Integer = CInt(Me.mSerieBounds.Item("Y").Item(Me.mSelectedIndex).Valeur)
                Dim HH As Integer = CInt(Me.mSerieBounds.Item("WIDTH").Item(Me.mSelectedIndex).Valeur)
                Dim WW As Integer = CInt(Me.mSerieBounds.Item("HEIGHT").Item(Me.mSelectedIndex).Valeur)
                P = New PointF(XX + HH / 2 + Me.RectCentre.X, YY + WW / 2 + Me.RectCentre.Y)
                P = GetCoordFromPetitGraph(P.X, P.Y)

                Return P
            End If
        End If
        Return Nothing
    End Function
#End Region


#Region "Membres IGraphItem"

    ''' <summary>
    ''' Expects It to be a MyLabel and copies the full state, cloning each object member so that the
    ''' two items share nothing.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim I As MyLabel = It
        Me.Nom = I.Nom
        Me.mBack = I.mBack.Clone
        Me.mSeries = I.mSeries.Clone

        Me.mDataSource = I.mDataSource.Clone
        Me.mSchema = I.mSchema.Clone
        Me.mIsSchema = I.mIsSchema

        Me.PoliceAbscisses = I.PoliceAbscisses.Clone
        Me.mPoliceValeurs = I.mPoliceValeurs.Clone

        Me.mIsAbscisseLabel = I.mIsAbscisseLabel
        Me.mIsValuesLabel = I.mIsValuesLabel
    End Sub

#End Region


#Region "Syntaxe"


    ''' <summary>
    ''' Joins the series, text and background syntax, with the first two each followed by a line
    ''' break.
    ''' </summary>
    Overrides Function GetSyntaxe() As String
        Dim synt As String = ""
        synt += GetSyntaxeSerie() + vbCrLf
        synt += GetSyntaxeTexte() + vbCrLf


        synt += GetSyntaxeBackground()

        Return synt
    End Function

    Overrides Function GetSyntaxeBackground() As String
        Return Me.Texte.GetSyntaxeGRAPHTEXTEBACK("")
    End Function
    Function GetSyntaxeTexte() As String
        Dim Synt As String = ""
        ' Produces "Texte " followed by the text syntax and " ;".
        Synt += "Texte " + Me.Texte.GetSyntaxeGRAPHTEXTE("", True) + " ;"
        Return Synt
    End Function
#End Region

#Region "Clone"
    ''' <summary>
    ''' The copy is built with HasInit False, so no style file is read or written. It takes the
    ''' data, schemas, text styles, layout rectangles and scale factors, but not mSerieBounds or
    ''' mSelectedIndex. A clone therefore has no hit-test bounds until it is drawn.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim O As New MyLabel(False)

        O.Nom = Me.Nom
        O.Groupe = Me.Groupe
        O.mSeries = Me.mSeries.Clone
        O.mDataSource = Me.mDataSource.Clone

        O.mSchema = Me.mSchema.Clone
        O.mSchemaBordure = Me.mSchemaBordure.Clone
        O.mIsSchema = Me.mIsSchema

        O.PoliceAbscisses = Me.PoliceAbscisses.Clone

        O.mPoliceValeurs = Me.mPoliceValeurs.Clone

        O.mIsAbscisseLabel = Me.mIsAbscisseLabel
        O.mIsValuesLabel = Me.mIsValuesLabel

        O.RectCentre = Me.RectCentre
        O.RectBas = Me.RectBas
        O.RectGauche = Me.RectGauche
        O.RectTitre = Me.RectTitre

        O.Unite = Me.Unite
        O.Coord1 = Me.Coord1
        O.Coord2 = Me.Coord2
        O.Min = Me.Min
        O.Max = Me.Max
        O.Rapport = Me.Rapport
        O.RapportImpression = Me.RapportImpression

        Return O
    End Function

#End Region

End Class
