' Draws numeric series as bars and keeps named bar styles as XML, read from embedded resources or
' from files in the "COULEURS" library folder. The bars are flat or 3D, and stacked or side by
' side. The constructors use NomExist and Open to copy a stored style into a new object. SaveXML
' writes GetXML output to a file, then rebuilds the shared Liste and ImageListeImages caches
' through GetListe and DrawListe. DrawBarre turns each value into a rectangle through GetCoord1
' and GetCoord2 and records the drawn rectangles in mSerieBounds. IsOnObject and GetFirstPoint
' read mSerieBounds later, so a draw must come before hit-testing can find a bar.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin

<Serializable()> _
Partial Public Class MyBarre
    Inherits MyGraphItemSerie
    Implements ILegende

#Region "Membres"

    ''' <summary>
    ''' GetXML writes the member names ("Barre3D", "Flat") and SetXML reads them back with
    ''' Enum.Parse, so renaming a member makes stored styles unreadable.
    ''' </summary>
    Public Enum TypeDeBarre
        Barre3D = 1
        Flat = 2
    End Enum
    Public mTypeBarre As TypeDeBarre = TypeDeBarre.Barre3D

    Public mRect3 As RectangleF
    ''' <summary>
    ''' When True and there is more than one series, GetCoord1 and GetCoord2 put each bar on top of
    ''' the running sum of the earlier series at the same index. When False, the series share the
    ''' slot width side by side.
    ''' </summary>
    Public mIsEmpile As Boolean = True
    ''' <summary>
    ''' Percentage of half the bar width that gives the height of the 3D end ellipses. The Rapport3D
    ''' property clamps it to 0..100, but SetXML and the copy methods assign it directly.
    ''' </summary>
    Public mRapport3D As Integer = 50
    ''' <summary>
    ''' Width of one bar slot in X data units, used when mBounds gives no value for an index.
    ''' Without a bound, a bar runs from X - width/2 to X + width/2.
    ''' </summary>
    Public mWidth As Double = 1

#End Region

    ''' <summary>
    ''' Sets the default series for the bar type. With HasInit it then tries, in order: the style
    ''' named in CONFIG.GRAPH.Barres, then the embedded "Defaut", and otherwise writes the current
    ''' defaults as a "Defaut" file. Only the name and the style properties are taken from a loaded
    ''' style, never its data.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        'setdefaultSérie
        mSeries.SetDefaultSerie(Me.Type)

        ' OpenPath, Open(stream) and Clone build their result with False, so creating that object
        ' does not itself open a stored style.
        If HasInit Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Barres) Then
                Dim S As MyBarre = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Barres)
                If S IsNot Nothing Then
                    nom = S.Nom
                    GetProprietesFromOpen(S)

                End If
            ElseIf IsAssembly("Defaut") Then
                Dim S As MyBarre = Open("Defaut")
                If S IsNot Nothing Then
                    nom = S.Nom
                    GetProprietesFromOpen(S)
                End If
            Else
                ' Creates the "Defaut" file, sets nom to "Defaut" and rebuilds the shared name
                ' list and preview images through SaveXML.
                SaveXML("Defaut")
            End If
        End If
    End Sub

    Public Sub New()
        Me.new(True)
    End Sub

    ''' <summary>
    ''' Does not call SetDefaultSerie. When the name is unknown or its style fails to load, the
    ''' object keeps its field defaults.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim S As MyBarre = Open(Nom)
            If S IsNot Nothing Then
                Me.nom = S.Nom
                GetProprietesFromOpen(S)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses GetProprietesFrom, which also takes the name, series and data source, so data saved in
    ''' the bytes comes back with the style. When GetFromBytes fails, Open returns Nothing and the
    ''' object keeps its defaults.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Int32)
        Dim S As MyBarre = Open(B, Index)
        If S IsNot Nothing Then
            GetProprietesFrom(S)
        End If
    End Sub


#Region "Shared"

    ''' <summary>
    ''' Prefix shared by the embedded resource names
    ''' ("&lt;assembly&gt;.Graph.Barre.&lt;Nom&gt;.xml") and the file names in the COULEURS folder
    ''' ("Graph.Barre.&lt;Nom&gt;.xml"). IsUserFile, IsAssembly, GetAssemblyName and GetListe all
    ''' cut names at this exact length.
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Barre."
    End Function

#End Region

    ''' <summary>
    ''' Copies only the style (bar shape, background, schema, legend, fonts, label flags) and clones
    ''' each reference member so the two objects do not share it. The name, series, data source,
    ''' coordinates and bounds stay as they are.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyBarre)
        Me.mTypeBarre = C.mTypeBarre
        Me.mIsEmpile = C.mIsEmpile
        Me.mRapport3D = C.mRapport3D
        Me.mWidth = C.mWidth
        Me.mBack = C.mBack.Clone
        Me.mSchema = C.mSchema.Clone
        Me.mSchemaBordure = C.mSchemaBordure.Clone
        Me.mIsSchema = C.mIsSchema

        Me.mLegend = C.mLegend.Clone

        Me.PoliceAbscisses = C.PoliceAbscisses.Clone
        Me.mPoliceValeurs = C.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = C.mIsAbscisseLabel
        Me.mIsValuesLabel = C.mIsValuesLabel
    End Sub


    ''' <summary>
    ''' True only when the object has a name, that name exists as a stored style, and the stored
    ''' style equals this one field by field. A style changed after loading therefore reports as not
    ''' named.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim bRes As Boolean = False
        If Me.nom <> "" Then
            If NomExist(Me.Nom) Then
                Dim S As MyBarre = Open(Me.Nom)
                If S.Egale(Me) Then
                    bRes = True
                End If
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Compares the style fields copied by GetProprietesFromOpen and returns False at the first
    ''' difference. Series and data are not compared. The two fonts are compared with Egale(…,
    ''' True), while mSchema uses the = operator.
    ''' </summary>
    Public Function Egale(ByVal B As MyBarre) As Boolean
        If mBack.Egale(B.mBack) = False Then Return False


        If mTypeBarre <> B.mTypeBarre Then Return False
        If mIsEmpile <> B.mIsEmpile Then Return False

        If mRapport3D <> B.mRapport3D Then Return False

        If mWidth <> B.mWidth Then Return False


        If mIsSchema <> B.mIsSchema Then Return False
        If Not (mSchema = B.mSchema) Then Return False
        If mSchemaBordure.Egale(B.mSchemaBordure) = False Then Return False

        If mLegend.Egale(B.mLegend) = False Then Return False
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False


        Return True
    End Function

    ''' <summary>
    ''' An element carrying a Nom attribute refers to a stored style: that style is opened by name
    ''' and copied, and data is read only when it loads and WithData is set. An element without Nom
    ''' is an inline style, read from its Type, IsEmpile, Rapport3D, Largeur and optional Background
    ''' children, with the rest handled by SetXMLISerie.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        'méthodes de lecture du xml de config

        Dim NomT As String = It.Current.GetAttribute("Nom", "")
        If NomT <> "" Then
            ' nom keeps the attribute value even when Open finds nothing, in which case the
            ' current properties stay unchanged.
            Me.nom = NomT
            Dim S As MyBarre = Open(Me.nom)
            If S IsNot Nothing Then
                GetProprietesFromOpen(S)
                If WithData Then SetXMLData(It)
            End If
        Else

            Dim itT As System.Xml.XPath.XPathNodeIterator
            itT = It.Current.Select("Type")
            itT.MoveNext()
            ' Parses the text written by TypeDeBarre.ToString in GetXML, so it must be an exact
            ' member name such as "Flat".
            Me.mTypeBarre = [Enum].Parse(GetType(TypeDeBarre), itT.Current.Value)

            itT = It.Current.Select("IsEmpile")
            itT.MoveNext()
            Me.mIsEmpile = Boolean.Parse(itT.Current.Value)

            itT = It.Current.Select("Rapport3D")
            itT.MoveNext()
            Me.mRapport3D = Integer.Parse(itT.Current.Value)

            itT = It.Current.Select("Largeur")
            itT.MoveNext()
            ' Double.Parse here and mWidth.ToString in GetXML both use the current culture, so a
            ' value such as 0.8 reads back as written under the same culture.
            Me.mWidth = Double.Parse(itT.Current.Value)

            itT = It.Current.Select("Background")
            ' Background is optional. Without it, mBack keeps its current value.
            If itT.MoveNext Then
                mBack.SetXMLAll(itT)
            End If

            SetXMLISerie(It, WithData)
        End If

    End Sub

    ''' <summary>
    ''' Root is prefixed to "/Barre", so an empty Root selects a root Barre element. Every matching
    ''' element is applied in document order, and later ones override earlier ones.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.nom = Nom
        Dim objXPathNav As System.Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator
        Dim objXPathNodeIterator As System.Xml.XPath.XPathNodeIterator = _
        objXPathNav.Select(Root & "/Barre")
        Do While objXPathNodeIterator.MoveNext
            SetXML(objXPathNodeIterator, WithData)
        Loop

    End Sub

    ''' <summary>
    ''' Writes the inline form that the no-Nom branch of SetXML reads. Children are read by name, so
    ''' their order here does not matter to the reader. With IsHeader, the XML declaration is
    ''' followed by two CRLF pairs.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim strB As New Text.StringBuilder

        If IsHeader Then
            strB.Append("<?xml version='1.0' encoding='UTF-8'?>")
            strB.Append(Chr(13) + Chr(10))
            strB.Append(Chr(13) + Chr(10))
        End If

        MyXML.SetBaliseOuvre(strB, niveau, "Barre")
        MyXML.SetBalise(strB, niveau + 1, "Type", Me.mTypeBarre.ToString)
        MyXML.SetBalise(strB, niveau + 1, "IsEmpile", Me.mIsEmpile.ToString)
        MyXML.SetBalise(strB, niveau + 1, "Rapport3D", Me.mRapport3D.ToString)
        MyXML.SetBalise(strB, niveau + 1, "Largeur", Me.mWidth.ToString)
        strB.Append(mBack.GetXML(False, niveau + 1))
        strB.Append(GetXMLISerie(niveau + 1, WithData))

        MyXML.SetBaliseFerme(strB, niveau, "Barre")

        Return strB.ToString

    End Function

    ''' <summary>
    ''' Writes the reference form: an empty Barre element with only the escaped Nom attribute, or
    ''' with WithData an open element holding GetXMLData and a closing tag. Indentation is one tab
    ''' per level, so niveau 2 gives two tabs.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        'méthodes de sauvegarde du xml de config
        Dim strB As New Text.StringBuilder
        ' Starts empty, so niveau 0 writes no indentation.
        Dim strTab As String = ""
        For i As Integer = 1 To niveau
            strTab &= "" & Chr(9)
        Next
        If WithData Then
            strB.Append(strTab & "<Barre Nom=""" & System.Security.SecurityElement.Escape(Me.nom) & """>" & vbCrLf)
            strB.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(strB, niveau, "Barre")
        Else
            strB.Append(strTab & "<Barre Nom=""" & System.Security.SecurityElement.Escape(Me.nom) & """/>" & vbCrLf)
        End If
        Return strB.ToString
    End Function

    ''' <summary>
    ''' Writes the full inline style without data, using the same path rule as Open(Nom) so the
    ''' saved style reopens by name. FileMode.Create replaces an existing file of that name. The
    ''' name list and every preview are then rebuilt.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        'sauvegarder
        Dim path As String = RenvoiFichier("COULEURS." & GetNameSpace & Nom, "", False)
        path &= ".xml"
        Dim fs As New IO.FileStream(path, IO.FileMode.Create)
        Dim st As New IO.StreamWriter(fs)

        st.Write(GetXML(True, 0, False))
        st.Close()
        fs.Close()
        Me.nom = Nom
        GetListe(True)

    End Sub

    ''' <summary>
    ''' Builds its result with HasInit False and parses with DTDs ignored and no resolver. It
    ''' returns Nothing when the path does not exist.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyBarre
        Dim S As New MyBarre(False)
        If IO.File.Exists(Path) Then
            Dim fs As New IO.FileStream(Path, IO.FileMode.Open)

            Dim Settings As New System.Xml.XmlReaderSettings
            Settings.DtdProcessing = System.Xml.DtdProcessing.Ignore
            Settings.XmlResolver = Nothing
            ' Malformed XML and SetXML errors both give Nothing, so IsUserFile reports such a file
            ' as absent.
            Try
                Dim xPathDoc As New System.Xml.XPath.XPathDocument(System.Xml.XmlReader.Create(fs, Settings))
                S.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                fs.Close()
                Return Nothing
            End Try
            fs.Close()
            Return S
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the object through New(), which runs the full HasInit loading before GetFromBytes
    ''' overwrites it. Any exception from GetFromBytes gives Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Int32) As MyBarre
        Dim S As New MyBarre
        Try
            S.GetFromBytes(B, Index)

        Catch ex As Exception
            Return Nothing
        End Try
        Return S
    End Function

    ''' <summary>
    ''' Embedded resources take priority over user files of the same name. The exact resource name
    ''' comes from GetAssemblyName, which uses the same matching as IsAssembly.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyBarre
        'Warning !!! Works only for Windows application.
        If IsAssembly(Nom) Then
            'Get the current assembly.
            Dim CurrentAssembly As System.Reflection.Assembly
            CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim S As MyBarre
            Using RS As IO.Stream = CurrentAssembly.GetManifestResourceStream(GetAssemblyName(Nom))
                S = MyBarre.Open(RS, Nom)
            End Using
            S.nom = Nom
            Return S
        Else
            ' Same path rule as SaveXML: RenvoiFichier on "COULEURS.Graph.Barre.<Nom>" plus
            ' ".xml".
            Dim path As String = RenvoiFichier("COULEURS." & GetNameSpace & Nom, "", False)
            path &= ".xml"
            Dim S As MyBarre = MyBarre.OpenPath(path, Nom)
            If S IsNot Nothing Then
                S.nom = Nom
                Return S
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The XML is parsed outside the Try, so a malformed stream raises its exception to the caller.
    ''' Only failures inside SetXML give Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MyBarre

        Dim Settings As New System.Xml.XmlReaderSettings
        Settings.DtdProcessing = System.Xml.DtdProcessing.Ignore
        Settings.XmlResolver = Nothing
        Dim xPathDoc As System.Xml.XPath.XPathDocument
        Using XR As System.Xml.XmlReader = System.Xml.XmlReader.Create(IOStream, Settings)
            xPathDoc = New System.Xml.XPath.XPathDocument(XR)
        End Using

        ' HasInit False keeps the parsed style from being overwritten by a loaded default before
        ' SetXML runs.
        Dim S As New MyBarre(False)
        Try
            S.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try

        Return S
    End Function

    ''' <summary>
    ''' Embedded styles are checked first. A user file counts only when IsUserFile can also parse
    ''' it.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then
            Return True
        End If
        If IsUserFile(Nom) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Scans the folder registered in mLibs as "COULEURS", if any, for *.xml files. Each name loses
    ''' its last extension, must start with "Graph.Barre." ignoring case, and the rest must equal
    ''' Nom ignoring case. For example, "graph.barre.Bleu.XML" matches Nom "BLEU".
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        Dim path As String

        'tenter de trouver le fichier xml
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")
            If IO.Directory.Exists(path) Then
                Dim d As New IO.DirectoryInfo(path)
                Dim objT() As IO.FileInfo
                objT = d.GetFiles("*.xml")
                ' An empty folder ends the search at once.
                If objT.Length <= 0 Then Return False
                For Each o As IO.FileInfo In objT
                    Dim nomC As String = o.Name.Substring(0, o.Name.LastIndexOf("."))
                    If nomC.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        nomC = nomC.Substring(GetNameSpace.Length)
                        If nomC.ToUpper = Nom.ToUpper Then
                            path = RenvoiFichier("COULEURS." & GetNameSpace & Nom, "", False)
                            path &= ".xml"
                            Dim S As MyBarre = MyBarre.OpenPath(path, Nom)
                            If S IsNot Nothing Then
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
    ''' A resource matches when its name, without its last four characters, equals
    ''' "&lt;AssemblyName&gt;.Graph.Barre.&lt;Nom&gt;" ignoring case and the full name ends in
    ''' ".XML". The name is only reported, not opened.
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim CurrentAssembly As System.Reflection.Assembly
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim bRes As Boolean = False

        Dim str() As String
        str = CurrentAssembly.GetManifestResourceNames()

        For Each s As String In str
            ' Cutting four characters assumes a ".xml" tail. The EndsWith test on the same
            ' condition makes sure only such names can match.
            Dim strT As String = s.Remove(s.Length - 4, 4)

            If strT.ToUpper = CurrentAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper() & Nom.ToUpper And s.ToUpper.EndsWith(".XML") Then
                Return True
            End If

        Next

        Return bRes
    End Function
    ''' <summary>
    ''' Same test as IsAssembly, but returns the resource name with its original casing, which
    ''' GetManifestResourceStream needs. It returns "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim CurrentAssembly As System.Reflection.Assembly
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim str() As String
        str = CurrentAssembly.GetManifestResourceNames()

        For Each s As String In str
            Dim strT As String = s.Remove(s.Length - 4, 4)

            If strT.ToUpper = CurrentAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper() & Nom.ToUpper And s.ToUpper.EndsWith(".XML") Then
                Return s
            End If

        Next

        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds the shared cache on request or on first use: embedded names first, then user-file
    ''' names not already present, sorted. It always returns a fresh List so callers cannot change
    ''' the cache.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As Generic.List(Of String)

        If Reinit Or (Liste Is Nothing) Then
            Liste = New ArrayList
            Dim CurrentAssembly As System.Reflection.Assembly
            CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim str() As String
            str = CurrentAssembly.GetManifestResourceNames()

            For Each s As String In str
                If s.ToUpper.StartsWith(CurrentAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper()) And s.ToUpper.EndsWith(".XML") Then
                    Dim nom As String = s.Remove(s.Length - 4, 4)
                    ' Example: "App.Graph.Barre.Bleu.xml" loses ".xml" to give
                    ' "App.Graph.Barre.Bleu", then 3 + 1 + 12 = 16 leading characters to give
                    ' "Bleu".
                    nom = nom.Remove(0, CurrentAssembly.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(nom)

                End If

            Next

            Dim path As String

            'tenter de trouver le fichier xml
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")
                If IO.Directory.Exists(path) Then
                    Dim d As New IO.DirectoryInfo(path)
                    Dim objT() As IO.FileInfo
                    objT = d.GetFiles("*.xml")
                    If objT.Length > 0 Then
                        For Each o As IO.FileInfo In objT
                            Dim st As String = o.Extension.ToUpper
                            If st = ".XML" AndAlso o.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                ' Takes the text between the prefix and the last dot: in
                                ' "Graph.Barre.Bleu.xml" the last dot is at index 16, so 4
                                ' characters from index 12 give "Bleu". The duplicate test on the
                                ' ArrayList is case-sensitive.
                                If Not Liste.Contains(o.Name.Substring(GetNameSpace.Length, o.Name.LastIndexOf(".") - GetNameSpace.Length)) Then

                                    Liste.Add(o.Name.Substring(GetNameSpace.Length, o.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If

                            End If
                        Next
                    End If
                End If
            End If

            ' Sorting must come before DrawListe so that each preview image has the same index as
            ' its name.
            Liste.Sort()

            DrawListe()

        End If
        Dim listef As New Generic.List(Of String)
        For i As Integer = 0 To Liste.Count - 1

            listef.Add(Liste.Item(i))
        Next
        Return listef
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ' Replaces the whole preview list. Each style is loaded by name through New(Nom) before
        ' its preview is drawn.
        ImageListeImages = New ArrayList
        For Each N As String In Liste
            ImageListeImages.Add(New MyBarre(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Clones every bitmap so callers can use or dispose their copies without touching the cache.
    ''' ImageListeImages exists only after GetListe has built the list once.
    ''' </summary>
    Public Shared Function GetListeImages() As Generic.List(Of Bitmap)
        Dim listef As New Generic.List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1

            listef.Add(ImageListeImages.Item(i).Clone)
        Next
        Return listef
    End Function

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Barre
        End Get
    End Property

    ''' <summary>
    ''' Shared by all instances. Only GetListe rebuilds it, and SaveXML does so through GetListe.
    ''' </summary>
    Public Shared Liste As ArrayList
    Public Shared ImageListeImages As ArrayList

    <System.ComponentModel.TypeConverter(GetType(TypeConverters.MyBarreConverter)), _
   System.ComponentModel.Category("Apparence"), _
     System.ComponentModel.Editor(GetType(TypeConverters.MyBarreConverterEditor), _
            GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.Description("Style des barres")> _
    Public Property Style() As MyBarre
        Get
            ' Returns the item itself, so the type converter and editor work on this object. The
            ' setter copies only style and name, never data.
            Return Me
        End Get
        Set(ByVal value As MyBarre)
            If value IsNot Nothing Then
                GetProprietesFromOpen(value)
                Me.nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled by each DrawBarre with four series, X, Y, WIDTH and HEIGHT. They hold one entry per
    ''' drawn rectangle, measured from the top-left of RectCentre.
    ''' </summary>
    Private mSerieBounds As New Utilities.MySeries
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.TypeConverter(GetType(Utilities.TypeConverters.MySeriesConverter)), _
       System.ComponentModel.Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.Description("Bounds des labels"), _
     System.ComponentModel.Category("Données")> _
    Public Property BoundsLabels() As Utilities.MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal value As Utilities.MySeries)
            mSerieBounds = value
        End Set
    End Property

    ''' <summary>
    ''' Index into mSerieBounds set by IsOnObject and read by GetFirstPoint. It is -1 when nothing
    ''' is selected.
    ''' </summary>
    Private mSelectedIndex As Int32 = -1

    <System.ComponentModel.Description("Type de barre (Flat ou 3D)"), _
      System.ComponentModel.Category("Description")> _
    Public Property TypeBarre() As TypeDeBarre
        Get
            Return mTypeBarre
        End Get
        Set(ByVal value As TypeDeBarre)
            mTypeBarre = value
        End Set
    End Property

    <System.ComponentModel.Description("Rapport des disques 3D (entre 0 et 100)"), _
      System.ComponentModel.Category("Apparence")> _
    Public Property Rapport3D() As Int32
        Get
            Return Me.mRapport3D
        End Get
        Set(ByVal value As Int32)
            ' Examples: 150 is stored as 100, -5 as 0, and 40 stays 40.
            If value > 100 Then
                Me.mRapport3D = 100
            ElseIf value < 0 Then
                Me.mRapport3D = 0
            Else
                Me.mRapport3D = value
            End If
        End Set
    End Property


    <System.ComponentModel.Description("Largeur des barres"), _
    System.ComponentModel.Category("Apparence")> _
    Public Property Largeur() As Double
        Get
            Return Me.mWidth
        End Get
        Set(ByVal value As Double)
            Me.mWidth = value
        End Set
    End Property


    <System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.Description("empilement des barres")> _
    Public Property IsEmpile() As Boolean
        Get
            Return Me.mIsEmpile
        End Get
        Set(ByVal value As Boolean)
            Me.mIsEmpile = value
        End Set
    End Property

    ''' <summary>
    ''' OnDrawItem is raised before drawing. A mTypeBarre outside the two enum values draws nothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        If mTypeBarre = TypeDeBarre.Flat Then
            'dessin des barres
            DrawBarre(g, False)
        ElseIf mTypeBarre = TypeDeBarre.Barre3D Then
            'dessin des barres
            DrawBarre(g, True)
        End If
    End Sub
    ''' <summary>
    ''' Centres the Coord1–Coord2 box on the point given by GetCoordFromPetitGraph while keeping its
    ''' size. For example, Coord1 (0,10), Coord2 (4,0) and centre (10,10) give (8,15) and (12,5).
    ''' The coordinates are put back afterwards. OnDrawItem is not raised here.
    ''' </summary>
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        'transformer les coords
        Dim Ct As PointF = Me.GetCoordFromPetitGraph(x, y)
        Dim CO1 As New PointF(Coord1.X, Coord1.Y)
        Dim CO2 As New PointF(Coord2.X, Coord2.Y)

        Coord1 = New PointF(Ct.X - Math.Abs(CO1.X - CO2.X) / 2, Ct.Y + Math.Abs(CO1.Y - CO2.Y) / 2)
        Coord2 = New PointF(Ct.X + Math.Abs(CO1.X - CO2.X) / 2, Ct.Y - Math.Abs(CO1.Y - CO2.Y) / 2)
        InitRectangle()

        If mTypeBarre = TypeDeBarre.Flat Then
            'dessin des barres
            DrawBarre(g, False)
        ElseIf mTypeBarre = TypeDeBarre.Barre3D Then
            'dessin des barres
            DrawBarre(g, True)
        End If

        'remettre les coords bac
        Coord1 = CO1
        ' Restoring both corners and the rectangles keeps later draws and hit-tests on the item's
        ' real position.
        Coord2 = CO2
        InitRectangle()

    End Sub


    ''' <summary>
    ''' Box of the bar extent Coord1-Coord2, in drawing units (RectVrai) and in pixels (Rect), as
    ''' the other items build theirs.
    ''' </summary>
    Public Sub InitRectangle()
        ' CoordX and CoordY give drawing units. Dividing by Rapport gives pixels. Min and Abs make
        ' the box the same whichever corner is larger.
        Dim P1 As New PointF(CoordX(Coord1.X), CoordY(Coord1.Y))
        Dim P2 As New PointF(CoordX(Coord2.X), CoordY(Coord2.Y))
        RectVrai = New RectangleF(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Abs(P1.X - P2.X), Math.Abs(P1.Y - P2.Y))
        Rect = New Rectangle(CInt(RectVrai.X / Rapport.X), CInt(RectVrai.Y / Rapport.Y), CInt(RectVrai.Width / Rapport.X), CInt(RectVrai.Height / Rapport.Y))
    End Sub

    ''' <summary>
    ''' The abscissa of each category written under the plotting area, in the abscissa font.
    ''' </summary>
    Private Sub DrawAbscissesLabels(ByVal g As Graphics)
        Dim gs As Drawing2D.GraphicsState = g.Save
        ' Uses the same origin as DrawBarre, so CoordX positions line up with the bars.
        g.TranslateTransform(Me.RectCentre.Left, Me.RectCentre.Top)
        For i As Integer = 0 To Me.mSeries.mX.Count - 1
            ' A string or positional abscissa puts category i at slot i + 1. A numeric abscissa
            ' uses its value and skips missing entries.
            Dim Xv As Single = i + 1
            If Not Me.mSeries.mX.IsString Then
                If Me.mSeries.mX(i).mIsMissing Then Continue For
                Xv = CSng(Me.mSeries.mX(i).Valeur)
            End If
            ' The text is placed at the bottom edge of the plotting area, y = RectCentre.Height.
            Me.PoliceAbscisses.Draw(g, Me.mSeries.mX.GetLabel(i), CInt(CoordX(Xv)), CInt(Me.RectCentre.Height))
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' The value of each bar written at its end, in the values font, with the geometry DrawBarre
    ''' gives the bar.
    ''' </summary>
    Private Sub DrawValuesLabels(ByVal g As Graphics)
        Dim gs As Drawing2D.GraphicsState = g.Save
        g.TranslateTransform(Me.RectCentre.Left, Me.RectCentre.Top)
        Dim MySeries(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim ind As Integer = 0
        For Each KV As DictionaryEntry In Me.mSeries.mSeries
            MySeries(ind) = KV.Value
            ind += 1
        Next
        For nSerie As Integer = 0 To MySeries.Length - 1
            Dim S As MySerie = MySeries(nSerie)
            If S.IsNumeric Then
                For i As Integer = 0 To S.Count - 1
                    If S(i).mIsMissing Then Continue For
                    Dim Xv As Double = i + 1
                    ' Uses the same X rule as DrawBarre, so each label sits over its own bar. A
                    ' missing numeric X also skips the label.
                    If Not (Me.mSeries.mX.IsString Or Me.mSeries.mX.Count = 0) Then
                        If Me.mSeries.mX(i) Is Nothing OrElse Me.mSeries.mX(i).mIsMissing Then Continue For
                        Xv = Me.mSeries.mX(i).Valeur
                    End If
                    Dim Bound As MyValue = Me.mSeries.mBounds(i)
                    ' A non-missing bound gives the bar's width and makes X its left edge instead
                    ' of its centre, as in DrawBarre.
                    Dim IsBound As Boolean = Bound IsNot Nothing AndAlso Not Bound.mIsMissing
                    Dim C1 As PointF = GetCoord1(Xv, MySeries, i, nSerie, IsBound)
                    Dim C2 As PointF = GetCoord2(Xv, If(IsBound, CDbl(Bound.Valeur), Me.mWidth), MySeries, i, nSerie, IsBound)
                    ' Centred horizontally on the bar. The smaller y of the two corners is its
                    ' upper end.
                    Me.PoliceValeurs.Draw(g, S.GetLabel(i), CInt((C1.X + C2.X) / 2), CInt(Math.Min(C1.Y, C2.Y)))
                Next
            End If
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' For each numeric series and each non-missing value, it builds the bar rectangle from
    ''' GetCoord1 and GetCoord2 and fills and outlines it. For 3D it adds the end ellipses, then
    ''' records the rectangle for hit-testing. Labels are drawn last, after the graphics state is
    ''' restored.
    ''' </summary>
    Public Sub DrawBarre(ByVal g As System.Drawing.Graphics, ByVal Is3D As Boolean)
        Dim gs As Drawing2D.GraphicsState = g.Save
        ExcludeMarge(g)

        'translate du rectcentre
        Dim gm As Drawing2D.Matrix = New Drawing2D.Matrix
        gm.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(gm)

        'initalisation des séries
        Dim MySeries(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim ind As Integer = 0
        For Each KV As DictionaryEntry In Me.mSeries.mSeries
            MySeries(ind) = KV.Value
            ind += 1
        Next

        ' Cleared on every draw, so hit-testing only ever sees the bars of the latest drawing.
        mSerieBounds.Clear()
        Dim Xserie As New ArrayList
        Dim Yserie As New ArrayList
        Dim Wserie As New ArrayList
        Dim Hserie As New ArrayList

        For nSerie As Integer = 0 To MySeries.Length - 1 Step 1
            Dim S As MySerie = MySeries(nSerie)
            If S.IsNumeric Then
                For i As Integer = 0 To S.Count - 1 Step 1

                    Dim X As MyValue = Me.mSeries.mX(i)
                    Dim CurrentBound As MyValue = Me.mSeries.mBounds(i)
                    Dim IsBound As Boolean = False
                    ' Without a bound, mWidth is the width and the bar is centred on X. A
                    ' non-missing bound replaces both the width and the centring.
                    Dim BoundValue As Double = Me.mWidth
                    If CurrentBound IsNot Nothing AndAlso CurrentBound.mIsMissing = False Then
                        IsBound = True
                        BoundValue = CurrentBound.Valeur
                    End If
                    Dim y As MyValue = S(i)
                    ' Missing values add no entry to mSerieBounds, so an index in it can differ
                    ' from the data index i.
                    If y.mIsMissing = False Then
                        Dim Coord1 As PointF
                        Dim Coord2 As PointF
                        ' When X holds strings or is empty, bars sit at the slots 1, 2, 3 and so
                        ' on.
                        If Me.mSeries.mX.IsString Or Me.mSeries.mX.Count = 0 Then
                            Coord1 = GetCoord1(i + 1, MySeries, i, nSerie, IsBound)
                            Coord2 = GetCoord2(i + 1, BoundValue, MySeries, i, nSerie, IsBound)


                        Else

                            ' A numeric abscissa that is missing at this index draws no bar for
                            ' any series.
                            If X Is Nothing OrElse X.mIsMissing = True Then
                                Continue For
                            End If
                            Coord1 = GetCoord1(X.Valeur, MySeries, i, nSerie, IsBound)
                            Coord2 = GetCoord2(X.Valeur, BoundValue, MySeries, i, nSerie, IsBound)

                        End If

                        Dim x1 As Single = Coord1.X
                        Dim y1 As Single = Coord1.Y
                        Dim x2 As Single = Coord2.X
                        Dim y2 As Single = Coord2.Y
                        Dim Back As MyBackground = GetBack(nSerie)
                        Dim BackTransparent As MyBackground = Back.Clone
                        Dim BackDisque As MyBackground = Back.Clone
                        ' The end ellipse at the smaller y is filled without the gradient, and the
                        ' rest keep the series' full fill.
                        BackDisque.Interieur.IsDegrade = False
                        Dim R As RectangleF
                        ' A negative value puts y2 below y1, so the rectangle is normalised to a
                        ' positive height.
                        If y1 > y2 Then
                            R = New RectangleF(x1, y2, x2 - x1, y1 - y2)
                        Else
                            R = New RectangleF(x1, y1, x2 - x1, y2 - y1)
                        End If
                        ' Bars of zero width or height are neither drawn nor recorded.
                        If R.Width > 0 And R.Height > 0 Then
                            Xserie.Add(R.X)
                            Yserie.Add(R.Y)
                            Wserie.Add(R.Width)
                            Hserie.Add(R.Height)

                            Dim gp As New Drawing2D.GraphicsPath
                            gp.AddRectangle(R)
                            BackTransparent.Interieur.Draw(g, gp)
                            Me.mBack.Bord.Draw(g, gp, True)
                            gp.Dispose()
                        End If

                        If Is3D Then
                            ' Example: a bar 40 wide with Rapport3D 50 gives H = 40 / 2 × 0.5 =
                            ' 10, so each ellipse spans 5 above and 5 below its end. The values
                            ' are converted to Integer for Rectangle.
                            Dim H As Single = Math.Abs((x2 - x1) / 2 * (Rapport3D / 100))
                            Dim Rd1 As New Rectangle(x1, y1 - H / 2, x2 - x1, H)
                            Dim Rd2 As New Rectangle(x1, y2 - H / 2, x2 - x1, H)
                            ' After this swap Rd1 is always at the larger y and Rd2 at the smaller
                            ' y.
                            If y2 > y1 Then
                                Rd1 = New Rectangle(x1, y2 - H / 2, x2 - x1, H)
                                Rd2 = New Rectangle(x1, y1 - H / 2, x2 - x1, H)
                            End If
                            ' With Rapport3D 0 the height is 0 and no ellipses are drawn.
                            If Rd1.Width > 0 And Rd1.Height > 0 Then

                                BackTransparent.Interieur.DrawDisque(g, Rd1)
                                BackDisque.Interieur.DrawDisque(g, Rd2)
                            End If
                        End If

                    End If
                Next
            End If
        Next
        ' IsOnObject and GetFirstPoint look for exactly four series with these names.
        mSerieBounds.Add(New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Xserie))
        mSerieBounds.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Yserie))
        mSerieBounds.Add(New MySerie("WIDTH", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Wserie))
        mSerieBounds.Add(New MySerie("HEIGHT", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Hserie))

        gm.Dispose()
        ' Restoring before the label methods matters because they apply their own RectCentre
        ' translation. Without it, the two translations would add up.
        g.Restore(gs)

        If mIsAbscisseLabel Then
            DrawAbscissesLabels(g)
        End If

        If mIsValuesLabel Then
            DrawValuesLabels(g)
        End If

    End Sub


    ''' <summary>
    ''' Scales the point to pixels with Rapport and tests each recorded bar in drawing order, with
    ''' RectCentre added. The first hit wins, stores its index and leaves Rect as that bar relative
    ''' to RectCentre. Bound values are converted to Int32.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then

            Dim Xt As Single = x * Me.Rapport.X
            Dim Yt As Single = y * Me.Rapport.Y

            For i As Int32 = 0 To Me.mSerieBounds.Item("X").Count - 1
                Dim Xs As Int32 = Me.mSerieBounds.Item("X").Item(i).Valeur
                Dim ys As Int32 = Me.mSerieBounds.Item("Y").Item(i).Valeur
                Dim Ws As Int32 = Me.mSerieBounds.Item("WIDTH").Item(i).Valeur
                Dim Hs As Int32 = Me.mSerieBounds.Item("HEIGHT").Item(i).Valeur

                Rect = New Rectangle(Xs + Me.RectCentre.X, ys + Me.RectCentre.Y, Ws, Hs)
                If Rect.Contains(Xt, Yt) Then
                    mSelectedIndex = i
                    Rect = New Rectangle(Rect.X - Me.RectCentre.X, Rect.Y - Me.RectCentre.Y, Rect.Width, Rect.Height)
                    Return True
                End If

            Next

        End If
        ' A miss resets the selection, so GetFirstPoint then returns an empty point.
        mSelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' Returns the centre of the selected bar, passed through GetCoordFromPetitGraph. With no valid
    ''' selection the function ends without Return and gives PointF's default (0,0).
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        If mSerieBounds.Count = 4 Then
            If mSelectedIndex >= 0 AndAlso mSerieBounds.Item("X").Count > mSelectedIndex Then
                Dim MyRes As PointF
                Dim x As Int32 = Me.mSerieBounds.Item("X").Item(mSelectedIndex).Valeur
                Dim y As Int32 = Me.mSerieBounds.Item("Y").Item(mSelectedIndex).Valeur
                Dim w As Int32 = Me.mSerieBounds.Item("WIDTH").Item(mSelectedIndex).Valeur
                Dim h As Int32 = Me.mSerieBounds.Item("HEIGHT").Item(mSelectedIndex).Valeur
                MyRes = New PointF(x + w / 2 + RectCentre.X, y + h / 2 + RectCentre.Y)
                MyRes = Me.GetCoordFromPetitGraph(MyRes.X, MyRes.Y)
                Return MyRes
            End If
        End If

    End Function


    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        ' This guard is the same in DrawLegende, GetLegendWidth and GetLegendNbItem, so the drawn
        ' rows, the width and the count agree.
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return
        'tracer le rectangle du legend
        'les rect
        Dim Rect As Rectangle = Me.mLegend.GetBounds(g, Me)

        mLegend.Back.Interieur.DrawRectangle(g, Rect)
        'initalisation des séries
        Dim MySeries(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim ind As Integer = 0
        For Each KV As DictionaryEntry In Me.mSeries.mSeries
            MySeries(ind) = KV.Value
            ind += 1
        Next

        Dim R As Rectangle
        ' Rows start below the top margin, mMargeHautBas.X. Each numeric series moves y down by
        ' the marker height plus mEspacePuce.
        Dim y As Integer = Me.mLegend.mMargeHautBas.X + Rect.Y
        For nSerie As Integer = 0 To MySeries.Length - 1 Step 1
            Dim S As MySerie = MySeries(nSerie)
            If S.IsNumeric Then
                Dim Back As MyBackground = GetBack(nSerie).Clone

                R = New Rectangle(Rect.X + Me.mLegend.mMargeGaucheDroite.X, y, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                Me.mLegend.DrawPuce(g, Back, R)
                'texte
                Dim RectText As New Rectangle(Rect.X + Me.mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, y - mLegend.mEspacePuce / 2, Rect.Width - 10 - Me.mLegend.mMargeGaucheDroite.X - Me.mLegend.mMargeGaucheDroite.Y - Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce)
                Dim ts As String = S.Nom
                ' A non-empty Label is shown instead of the series name, the same rule
                ' GetLegendWidth measures.
                If S.Label <> "" Then ts = S.Label
                Me.mLegend.mT.DrawLegende(g, ts, RectText)
                y += (Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce)

            End If

        Next

        ' The border is drawn last so it sits over the fill and the entries.
        Me.mLegend.Back.Bord.DrawRectangle(g, Rect)

    End Sub


    ''' <summary>
    ''' Widest label among the numeric series, converted to Integer. Each label is measured by
    ''' setting mLegend.mT.Texte, which afterwards holds the last label measured.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0

        Dim MaxWidth As Integer = 0

        Dim MySeries(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim ind As Integer = 0
        For Each KV As DictionaryEntry In Me.mSeries.mSeries
            MySeries(ind) = KV.Value
            ind += 1
        Next
        For nSerie As Integer = 0 To MySeries.Length - 1 Step 1
            Dim S As MySerie = MySeries(nSerie)
            If S.IsNumeric Then
                Dim nom As String = S.Nom
                If S.Label <> "" Then nom = S.Label
                Me.mLegend.mT.Texte = nom
                Dim svalue As SizeF = Me.mLegend.mT.GetSize(g)
                If MaxWidth < svalue.Width Then MaxWidth = svalue.Width
            End If
        Next
        Return MaxWidth
    End Function

    ''' <summary>
    ''' Counts the numeric series, which is the number of rows DrawLegende draws.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0

        Dim nb As Integer = 0
        Dim MySeries(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim ind As Integer = 0
        For Each KV As DictionaryEntry In Me.mSeries.mSeries
            MySeries(ind) = KV.Value
            ind += 1
        Next
        For nSerie As Integer = 0 To MySeries.Length - 1 Step 1
            Dim S As MySerie = MySeries(nSerie)
            If S.IsNumeric Then

                nb += 1
            End If
        Next
        Return nb
    End Function

    ''' <summary>
    ''' Gives the base corner of a bar. Example: one series, X = 2, Largeur 0.8, no bound gives the
    ''' left edge 1.6 at the baseline Coord1.Y. Stacked series 1 with values 3 and 5 starts at
    ''' Coord1.Y + 3. Side by side with two series, series 1 starts at 1.6 + 0.8 × 1 / 2 = 2.0.
    ''' </summary>
    Private Function GetCoord1(ByVal X As Double, ByVal T() As MySerie, ByVal i As Integer, ByVal NumBarre As Integer, ByVal HasBounds As Boolean) As PointF
        If T.Length > 0 Then
            If HasBounds = False Then X = X - Me.Largeur / 2
            Dim S As MySerie = T(NumBarre)
            Dim x1 As MyValue = S(i)

            If T.Length > 1 Then
                ' For series 0 the sum runs to -1 and gives 0, so the first stacked bar starts at
                ' the baseline.
                Dim Somme As Double = GetSommeGroupeCumulee(T, i, NumBarre - 1)

                If mIsEmpile Then
                    Return New PointF(Me.CoordX(CSng(X)), Me.CoordY(Coord1.Y + Somme))
                Else
                    Dim W As Double = Me.Largeur
                    If HasBounds Then W = Me.mSeries.mBounds(i).Valeur
                    Return New PointF(Me.CoordX(CSng(X + W * NumBarre / T.Length)), Me.CoordY(Coord1.Y + 0))
                End If
            Else
                Return New PointF(Me.CoordX(CSng(X)), Me.CoordY(Coord1.Y))
            End If
        End If
        ' Returned only when T is empty. DrawBarre and DrawValuesLabels call this only inside a
        ' loop over T.
        Return New PointF(Me.CoordX(Coord1.X), Me.CoordY(Coord1.Y))
    End Function

    ''' <summary>
    ''' Gives the opposite corner of a bar. Continuing the example: one series gives a right edge of
    ''' 1.6 + 0.8 = 2.4 at Coord1.Y + value. Stacked series 1 tops out at Coord1.Y + 8 across the
    ''' full slot. Side by side, series 1 ends at 1.6 + 0.8 × 2 / 2 = 2.4.
    ''' </summary>
    Private Function GetCoord2(ByVal X As Double, ByVal largeur As Double, ByVal T() As MySerie, ByVal i As Integer, ByVal NumBarre As Integer, ByVal HasBounds As Boolean) As PointF

        If T.Length > 0 Then
            If HasBounds = False Then X = X - largeur / 2
            Dim S As MySerie = T(NumBarre)
            Dim x1 As MyValue = S(i)


            If T.Length > 1 Then
                If mIsEmpile Then
                    Dim Somme As Double = GetSommeGroupeCumulee(T, i, NumBarre)
                    Return New PointF(Me.CoordX(CSng(X + largeur)), Me.CoordY(Coord1.Y + Somme))
                Else
                    Return New PointF(Me.CoordX(CSng(X + largeur * (NumBarre + 1) / T.Length)), Me.CoordY(Coord1.Y + x1.Valeur))
                End If

            Else
                Return New PointF(Me.CoordX(CSng(X + largeur)), Me.CoordY(Coord1.Y + x1.Valeur))
            End If
        End If
        Return New PointF(Me.CoordX(Coord2.X), Me.CoordY(Coord2.Y))
    End Function

    ''' <summary>
    ''' Totals the values of every series at index i. Missing values and series too short to have
    ''' index i are skipped.
    ''' </summary>
    Private Function GetSommeGroupe(ByVal T() As MySerie, ByVal i As Integer) As Double
        Dim Somme As Double = 0
        For j As Int32 = 0 To T.Length - 1
            If i < T(j).Count() Then
                Dim S As MyValue = T(j).Item(i)
                If S.mIsMissing = False Then
                    Somme += S.Valeur
                End If
            End If
        Next

        Return Somme
    End Function
    ''' <summary>
    ''' Running total of series 0 to NumBarre at index i, with the same skipping rules. NumBarre -1
    ''' gives 0.
    ''' </summary>
    Private Function GetSommeGroupeCumulee(ByVal T() As MySerie, ByVal i As Integer, ByVal NumBarre As Integer) As Double
        Dim Somme As Double = 0
        For j As Int32 = 0 To NumBarre
            If i < T(j).Count() Then
                Dim S As MyValue = T(j).Item(i)
                If S.mIsMissing = False Then
                    Somme += S.Valeur
                End If
            End If
        Next

        Return Somme
    End Function

    ''' <summary>
    ''' Share of the group total reached by series 0 to NumBarre. Example: values 3 and 5 at series
    ''' 0 give 3 / 8 = 0.375. A group total of 0 gives NaN or infinity from Double division.
    ''' </summary>
    Private Function GetPctCumulee(ByVal T() As MySerie, ByVal i As Integer, NumBarre As Integer) As Double

        Dim Pct As Double
        Dim SommeGroupe As Double = GetSommeGroupe(T, i)

        Dim SommeCumulee As Double = GetSommeGroupeCumulee(T, i, NumBarre)

        Pct = SommeCumulee / SommeGroupe

        Return Pct
    End Function

    ''' <summary>
    ''' It must be a MyBarre, or the conversion throws. Unlike GetProprietesFromOpen, it also takes
    ''' the name, series and data source, and mSchemaBordure is left as it is.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim C As MyBarre = It
        Me.Nom = C.Nom
        Me.mBack = C.mBack.Clone
        Me.TypeBarre = C.TypeBarre
        Me.mSeries = C.mSeries.Clone()
        Me.mDataSource = C.mDataSource.Clone
        Me.mSchema = C.mSchema.Clone()
        Me.mIsSchema = C.mIsSchema

        Me.mIsEmpile = C.mIsEmpile
        Me.mRapport3D = C.mRapport3D
        Me.mWidth = C.mWidth


        Me.mLegend = C.mLegend.Clone

        Me.PoliceAbscisses = C.PoliceAbscisses.Clone
        Me.mPoliceValeurs = C.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = C.mIsAbscisseLabel
        Me.mIsValuesLabel = C.mIsValuesLabel

    End Sub

    ''' <summary>
    ''' Builds the series syntax, the background syntax and a "Barres" line. For example, a stacked
    ''' 3D style with width 1 gives "Barres Type = Barre3D IsEmpile Width = 1 ;". Rapport3D is not
    ''' part of the output.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim MyRes As String
        MyRes = GetSyntaxeSerie() & vbCrLf
        MyRes &= GetSyntaxeBackground() & vbCrLf
        MyRes &= "Barres " & "Type = " & Me.TypeBarre.ToString
        If IsEmpile Then
            MyRes &= " IsEmpile"
        End If

        If IsAbscisseLabel Then
            MyRes &= " IsAbscisseLabel"
        End If
        If IsValuesLabel Then
            MyRes &= " IsValueLabel"
        End If
        MyRes &= " Width = " & mWidth.ToString & " ;"
        Return MyRes
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        Dim MyRes As String
        ' Wraps the background's syntax, built with the "BORD" argument, as a "SeriesBack … ;"
        ' statement.
        MyRes = "SeriesBack " & Me.ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
        Return MyRes
    End Function


    ''' <summary>
    ''' Built with HasInit False so no stored style is loaded into the copy. Style, series and data
    ''' source are cloned, and the layout rectangles, coordinates and scale factors are assigned.
    ''' mSerieBounds and mSelectedIndex are not copied, so the clone finds no bar until it has been
    ''' drawn.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim C As New MyBarre(False)

        C.Nom = Me.Nom
        C.Groupe = Me.Groupe
        C.mBack = Me.mBack.Clone

        C.TypeBarre = Me.TypeBarre
        C.mSchema = Me.mSchema.Clone
        C.mSchemaBordure = Me.mSchemaBordure.Clone
        C.mSeries = Me.mSeries.Clone()
        C.mDataSource = Me.mDataSource.Clone
        C.mIsSchema = Me.mIsSchema
        C.mIsEmpile = Me.mIsEmpile
        C.mRapport3D = Me.mRapport3D
        C.mWidth = Me.mWidth


        C.PoliceAbscisses = Me.PoliceAbscisses.Clone
        C.mPoliceValeurs = Me.mPoliceValeurs.Clone
        C.mIsAbscisseLabel = Me.mIsAbscisseLabel
        C.mIsValuesLabel = Me.mIsValuesLabel
        C.mLegend = Me.mLegend.Clone

        C.RectCentre = Me.RectCentre
        C.RectBas = Me.RectBas
        C.RectGauche = Me.RectGauche
        C.RectTitre = Me.RectTitre
        C.Unite = Me.Unite
        C.Coord1 = Me.Coord1
        C.Coord2 = Me.Coord2

        C.Min = Me.Min
        C.Max = Me.Max
        C.Rapport = Me.Rapport
        C.RapportImpression = Me.RapportImpression

        Return C
    End Function
End Class
