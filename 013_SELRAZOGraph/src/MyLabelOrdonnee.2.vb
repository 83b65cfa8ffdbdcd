' Draws text labels for Y-axis values at a single X position taken from a reference value, and
' stores its text style as named XML presets. A preset name is looked up first among the executing
' assembly's embedded XML resources and then among user XML files in the "COULEURS" library
' folder. Every Open variant parses through SetXML. GetProprietesFromOpen copies only the text
' style and reference value from a loaded preset, so data is kept. DrawNormal places the labels,
' skips any label that overlaps one already drawn, and records the drawn rectangles in
' mSerieBounds; IsOnObject and GetFirstPoint read those rectangles back for hit testing.
#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Utilities.TypeConverters
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur
Imports SELRAZO.Graph.TypeConverters
Imports SELRAZO.Utilities.Dessin.TypeConverters
#End Region

<Serializable()> _
Partial Public Class MyLabelOrdonnee
    Inherits MyGraphItemSerie
    Implements ILabel, ILabelAxe

#Region "Variables membres"
#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' With HasInit True, the style comes from the preset named by CONFIG.GRAPH.LabelAxe if it
    ''' exists, otherwise from the embedded "Defaut" preset. When neither exists, the current
    ''' defaults are written out as a "Defaut" file. Open and OpenPath pass False so that loading a
    ''' preset does not re-enter this lookup and recurse into Open.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        PoliceValeurs = New MyTexte("LabelAxe")
        ' Labels are centred on their anchor point unless a loaded preset overrides this.
        mPoliceValeurs.mPosText = MyTexte.TypePositionTexte.CENTRE

        mRefValue = 0
        ' Prepares the default series for the LabelOrdonnee item type returned by the Type
        ' property.
        mSeries.SetDefaultSerie(Type)

        If HasInit Then
            If NomExist(CONFIG.GRAPH.LabelAxe) Then
                Dim T As MyLabelOrdonnee = Open(CONFIG.GRAPH.LabelAxe)
                If Not (T Is Nothing) Then
                    Nom = T.Nom
                    Me.GetProprietesFromOpen(T)
                End If
            ElseIf IsAssembly("Defaut") Then
                Dim T As MyLabelOrdonnee = Open("Defaut")
                If Not (T Is Nothing) Then
                    Nom = T.Nom
                    Me.GetProprietesFromOpen(T)
                End If
            Else
                ' SaveXML skips the list refresh for this name, so writing the default file does
                ' not call GetListe.
                Me.SaveXML("Defaut")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates with HasInit True, so each parameterless construction may read or write preset
    ''' files.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Base defaults are kept when no preset of that name exists or when it fails to open.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        MyBase.New()

        If MyLabelOrdonnee.NomExist(Nom) Then
            Dim T As MyLabelOrdonnee = MyLabelOrdonnee.Open(Nom)
            If Not (T Is Nothing) Then
                Me.Nom = T.Nom
                Me.GetProprietesFromOpen(T)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a label from a byte buffer through Open, which returns Nothing on any failure.
    ''' Unlike a preset load, GetProprietesFrom also copies the series and data source.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim Reseau As MyLabelOrdonnee = Open(B, Index)
        If Not (Reseau Is Nothing) Then
            GetProprietesFrom(Reseau)
        End If
    End Sub
#End Region

#Region "Méthodes propres"
    ''' <summary>
    ''' Prefix shared by resource names and user file names, for example a user file
    ''' "Graph.LabelAxe.Bleu.xml" or a resource "SELRAZO.Graph.Graph.LabelAxe.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.LabelAxe."
    End Function

    ''' <summary>
    ''' Takes only the cloned text style and the reference value, so applying a preset never
    ''' replaces the label's data. The clone keeps later edits from changing the preset object.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLabelOrdonnee)
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mRefValue = C.mRefValue
    End Sub

    ''' <summary>
    ''' True only when the name is non-empty, the preset exists, and the saved preset still equals
    ''' this object under Egale. A style edited after loading therefore counts as unnamed.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim Resultat As Boolean = False
        If Me.Nom <> "" Then
            If NomExist(Nom) Then
                Dim oldCourbe As MyLabelOrdonnee = Open(Nom)
                If oldCourbe.Egale(Me) Then
                    Resultat = True
                End If
            End If
        End If
        Return Resultat
    End Function

    ''' <summary>
    ''' Compares style only: reference value, schema flag and schema, legend, both text styles and
    ''' both label flags. Series values are not compared, so labels with different data but the same
    ''' style are equal.
    ''' </summary>
    Public Function Egale(ByVal B As MyLabelOrdonnee) As Boolean
        If mRefValue <> B.mRefValue Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If mSchema.Egale(B.mSchema) = False Then Return False
        If mLegend.Egale(B.mLegend) = False Then Return False
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function

    ''' <summary>
    ''' A node with a Nom attribute is a reference to a preset: the preset is opened, and data is
    ''' read only if that load succeeded. Otherwise the node is inline. RefValue is read
    ''' unconditionally with Double.Parse in the current culture, matching the culture-dependent
    ''' ToString in GetXML. The Texte element is optional.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim T As MyLabelOrdonnee = Open(Me.Nom)
            If Not (T Is Nothing) Then
                Me.GetProprietesFromOpen(T)
                If WithData Then SetXMLData(It)
            End If
        Else
            Dim X As XPathNodeIterator
            X = It.Current.Select("RefValue")
            X.MoveNext()
            mRefValue = Double.Parse(X.Current.Value)
            X = It.Current.Select("Texte")
            If X.MoveNext Then
                mPoliceValeurs.SetXML(X)
            End If
            SetXMLISerie(It, WithData)
        End If
    End Sub

    ''' <summary>
    ''' With an empty Root the path becomes "/LabelAxe", the document element. Each matching node is
    ''' applied in turn, so the last one wins.
    ''' </summary>
    Public Overrides Sub SetXML(xPathDoc As System.Xml.XPath.XPathDocument, Root As String, Nom As String, WithData As Boolean)
        Dim It1 As XPathNodeIterator
        Dim nav As XPathNavigator = xPathDoc.CreateNavigator()
        Me.Nom = Nom

        It1 = nav.Select(Root & "/LabelAxe")
        While It1.MoveNext
            SetXML(It1, WithData)
        End While
    End Sub

    ''' <summary>
    ''' RefValue and the text style are nested one level deeper than the LabelAxe tag. Series data
    ''' is appended only when WithData is set, and SaveXML never sets it.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim result As New System.Text.StringBuilder
        If IsHeader Then
            result.Append("<?xml version='1.0' encoding='UTF-8'?>")
            result.Append(vbCrLf)
            result.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(result, niveau, "LabelAxe")
        MyXML.SetBalise(result, niveau + 1, "RefValue", mRefValue.ToString)
        result.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))

        MyXML.SetBalise(result, niveau, "Groupe", Groupe.ToString)
        If WithData Then
            result.Append(mSeries.GetXML(niveau + 1))
        End If
        MyXML.SetBaliseFerme(result, niveau, "LabelAxe")
        Return result.ToString
    End Function

    ''' <summary>
    ''' Writes only a reference by name, indented with one tab per level, for example two tabs for
    ''' niveau 2. The data block is included only with WithData, in which case the element is closed
    ''' explicitly instead of self-closed.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim Result As New System.Text.StringBuilder
        Dim Tab As String = ""
        For I As Integer = 1 To niveau
            Tab = Tab & vbTab
        Next
        If WithData Then
            Result.Append(Tab & "<LabelAxe Nom=""" & Nom & """>" & vbCrLf)
            Result.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(Result, niveau, "LabelAxe")
        Else
            Result.Append(Tab & "<LabelAxe Nom=""" & Nom & """/>" & vbCrLf)
        End If
        Return Result.ToString
    End Function

    ''' <summary>
    ''' FileMode.Create overwrites an existing preset of the same name. Only style is saved, because
    ''' GetXML is called with WithData False.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim Path As String = RenvoiFichier("COULEURS." & Me.GetNameSpace() & Nom, "")
        Path = Path & ".xml"
        Dim fs As New IO.FileStream(Path, IO.FileMode.Create)
        Dim s As New StreamWriter(fs)

        s.Write(GetXML(True, 0, False))
        s.Close()
        fs.Close()

        Me.Nom = Nom
        ' Comparison is case-insensitive, so "Defaut", "DEFAUT" and similar names all skip the
        ' list refresh.
        If Nom.ToLower = "defaut" Then Exit Sub
        MyLabelOrdonnee.GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is absent or parsing throws. DTDs are ignored and no resolver
    ''' is set, so no external entity is fetched while reading.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabelOrdonnee
        Dim [MyClass] As New MyLabelOrdonnee(False)
        If System.IO.File.Exists(Path) = True Then
            Dim fs As New FileStream(Path, FileMode.Open)
            Dim Settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
            Try
                Dim xpdoc As XPathDocument = New XPathDocument(XmlReader.Create(fs, Settings))
                [MyClass].SetXML(xpdoc, "", Nom, False)
            Catch ex As Exception
                fs.Close()
                Return Nothing
            End Try
            fs.Close()
            Return [MyClass]
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Constructs with the parameterless constructor, which runs the preset lookup first;
    ''' GetFromBytes then overwrites the state. Any exception yields Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabelOrdonnee
        Dim [MyClass] As New MyLabelOrdonnee
        Try
            [MyClass].GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return [MyClass]
    End Function

    ''' <summary>
    ''' Embedded resources take precedence over a user file with the same name. User files are
    ''' resolved through RenvoiFichier with ".xml" appended.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyLabelOrdonnee
        If MyLabelOrdonnee.IsAssembly(Nom) Then
            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' The name match in IsAssembly ignores case, but the stream must be requested with the
            ' exact resource name, which GetAssemblyName returns.
            Dim T As MyLabelOrdonnee = Open(MyAssembly.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
            T.Nom = Nom
            Return T
        Else
            Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
            Path = Path & ".xml"
            Dim Result As MyLabelOrdonnee = OpenPath(Path, Nom)
            If Not (Result Is Nothing) Then
                Result.Nom = Nom
                Return Result
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' The XPathDocument is built outside the Try, so malformed XML raises to the caller. Only
    ''' failures inside SetXML return Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyLabelOrdonnee
        Dim Settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}
        Dim xpdoc As XPathDocument = New XPathDocument(XmlReader.Create(IOStream, Settings))
        Dim [MyClass] As New MyLabelOrdonnee(False)
        Try
            [MyClass].SetXML(xpdoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try

        Return [MyClass]
    End Function

    ''' <summary>
    ''' Embedded names need only to match. User files must also parse, because IsUserFile opens
    ''' them.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Each *.xml name loses its extension and must start with the namespace prefix. The remainder
    ''' is compared to Nom ignoring case, for example "Graph.LabelAxe.Bleu.xml" gives "Bleu". The
    ''' preset counts only if OpenPath then succeeds.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
            Dim mydir As New System.IO.DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
            Dim tabfic As FileInfo() = mydir.GetFiles("*.xml")
            If tabfic.Length <= 0 Then Return False
            For Each file As FileInfo In tabfic
                Dim TabNom As String = file.Name.Substring(0, file.Name.LastIndexOf("."))
                If TabNom.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                    TabNom = TabNom.Substring(GetNameSpace.Length)
                    If TabNom.ToUpper = Nom.ToUpper Then
                        Dim TabPath As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
                        TabPath = TabPath & ".xml"
                        Dim T As MyLabelOrdonnee = OpenPath(TabPath, Nom)
                        If Not (T Is Nothing) Then Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each resource name loses its last four characters (".xml") and is compared in upper case
    ''' with "SELRAZO.GRAPH.GRAPH.LABELAXE." followed by Nom, so
    ''' "SELRAZO.Graph.Graph.LabelAxe.Defaut.xml" matches "Defaut".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        'Attention les membres suivants sont sensible à la casse 
        Dim NS As String() = MyAssembly.GetManifestResourceNames()
        For Each X As String In NS
            Dim T As String = X.Remove(X.Length - 4, 4)
            If T.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And X.ToUpper.EndsWith(".XML") = True Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same matching as IsAssembly but returns the exact-case resource name, or an empty
    ''' string when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        'Attention les membres suivants sont sensible à la casse 
        Dim NS As String() = MyAssembly.GetManifestResourceNames()
        For Each X As String In NS
            Dim T As String = X.Remove(X.Length - 4, 4)
            If T.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And X.ToUpper.EndsWith(".XML") = True Then
                Return X
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The cached Liste is rebuilt only on Reinit or on the first call. Embedded names come first,
    ''' then user files not already listed; the result is sorted before DrawListe runs.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit = True Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim NS As String() = MyAssembly.GetManifestResourceNames()
            For Each X As String In NS
                If X.ToUpper.StartsWith("SELRAZO.GRAPH." & GetNameSpace.ToUpper) And X.ToUpper.EndsWith(".XML") = True Then
                    Dim Nom As String = X.Remove(X.Length - 4, 4)
                    ' "SELRAZO.GRAPH." is 14 characters and the namespace is 15, so
                    ' "SELRAZO.Graph.Graph.LabelAxe.Defaut" loses 29 characters and becomes
                    ' "Defaut".
                    Nom = Nom.Remove(0, 14 + GetNameSpace.Length)
                    Liste.Add(Nom)
                End If
            Next
            'Les fichiers de l'utilisateur if any
            If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim mydir As New System.IO.DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim tabfic As FileInfo() = mydir.GetFiles("*.xml")
                If tabfic.Length > 0 Then
                    Dim T As String
                    For Each file As FileInfo In tabfic
                        T = file.Extension.ToUpper
                        ' The name runs from the end of the namespace to the last dot: in
                        ' "Graph.LabelAxe.Bleu.xml" the dot is at 19, and 19 minus 15 gives the 4
                        ' characters of "Bleu". Contains compares case-sensitively.
                        If T = ".XML" AndAlso file.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) AndAlso Not Liste.Contains(file.Name.Substring(GetNameSpace.Length, file.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                            Liste.Add(file.Name.Substring(GetNameSpace.Length, file.Name.LastIndexOf(".") - GetNameSpace.Length))
                        End If
                    Next
                End If
            End If

            Liste.Sort()
            DrawListe()
        End If
        Return Liste
    End Function
#End Region

#Region "Accesseurs"
    ''' <summary>
    ''' Also passed to SetDefaultSerie in the constructor.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As SELRAZO.Graph.IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.LabelOrdonnee
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the object itself so the converter and editor can show its current style.
    ''' The setter copies another label's style and name but keeps this label's data.
    ''' </summary>
    <Editor(GetType(MyLabelOrdonneeConverterEditor), GetType(UITypeEditor)), Description("Style des labels des ordonnées"), Category("Apparence"), TypeConverter(GetType(MyLabelOrdonneeConverter))>
    Public Property Style() As MyLabelOrdonnee
        Get
            Return Me
        End Get
        Set(ByVal Value As MyLabelOrdonnee)
            If Not (Value Is Nothing) Then
                Me.GetProprietesFromOpen(Value)
                Me.Nom = Value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt on every DrawNormal call; holds one rectangle per drawn label.
    ''' </summary>
    <Browsable(False), Category("Données"), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor)), TypeConverter(GetType(MySeriesConverter)), Description("Bounds des labels")>
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal value As MySeries)
            mSerieBounds = value
        End Set
    End Property

    ''' <summary>
    ''' Visible alias of the hidden PoliceValeurs property; both read and write the same field.
    ''' </summary>
    <Category("Texte"), TypeConverter(GetType(MyTexteConverter)), Description("Texte du label"), Editor(GetType(MyTexteUITypeEditor), GetType(UITypeEditor))>
    Public Property Texte() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property PoliceValeurs() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property PoliceAbscisses() As MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceAbscisses = Value
        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property Series() As MyGraphSerie
        Get
            Return mSeries
        End Get
        Set(ByVal Value As MyGraphSerie)
            mSeries = Value
        End Set
    End Property

    ''' <summary>
    ''' The axis values are kept in the mX series of mSeries. DrawNormal maps each value through
    ''' CoordY, so they position labels vertically.
    ''' </summary>
    <Category("Données"), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor)), Description("Valeurs des ordonnées"), TypeConverter(GetType(MySerieConverter))>
    Public Property Values() As MySerie
        Get
            Return mSeries.mX
        End Get
        Set(ByVal Value As MySerie)
            mSeries.mX = Value
        End Set
    End Property

    Public Property Position As PointF Implements ILabel.Position
        Get
            Return Me.Coord1
        End Get
        Set(ByVal Value As PointF)
            Me.Coord1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Offset and Marge live inside the text style, so they are saved with presets and compared
    ''' through the text style in Egale.
    ''' </summary>
    <Description("Décalage du label"), Category("Coordonnées")>
    Public Property Offset() As System.Drawing.Point
        Get
            Return mPoliceValeurs.mOffset
        End Get
        Set(ByVal Value As System.Drawing.Point)
            mPoliceValeurs.mOffset = Value
        End Set
    End Property

    <Category("Coordonnées"), Description("Marge du cadre du label")>
    Public Property Marge() As System.Drawing.Size
        Get
            Return mPoliceValeurs.mMarge
        End Get
        Set(ByVal Value As System.Drawing.Size)
            mPoliceValeurs.mMarge = Value
        End Set
    End Property

    <Description("Valeur de référence des ordonnées"), Category("Coordonnées")>
    Public Property RefValue() As Double Implements ILabelAxe.RefValue
        Get
            Return mRefValue
        End Get
        Set(ByVal Value As Double)
            mRefValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The X, Y, Width and Height getters read Coord1, and their setters discard the assigned
    ''' value.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property X As Single
        Get
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    <Browsable(False)>
    Public Overrides Property Y As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    <Browsable(False)>
    Public Overrides Property Width As Single
        Get
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    <Browsable(False)>
    Public Overrides Property Height As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    ''' <summary>
    ''' The background and border belong to the text style, so they travel with presets and clones
    ''' of the style.
    ''' </summary>
    <TypeConverter(GetType(MyBackConverter)), Category("Apparence"), Editor(GetType(MyBackUITypeEditor), GetType(UITypeEditor)), Description("Intérieur")>
    Public Overrides Property Back() As MyBackPathInterieur
        Get
            Return mPoliceValeurs.Back.Back
        End Get
        Set(ByVal Value As MyBackPathInterieur)
            mPoliceValeurs.Back.Back = Value
        End Set
    End Property

    <TypeConverter(GetType(MyBordReseauConverter)), Editor(GetType(MyBordReseauUITypeEditor), GetType(UITypeEditor)), Description("Bordure"), Category("Apparence")>
    Public Overrides Property Bord() As MyBordReseau
        Get
            Return mPoliceValeurs.Back.Bord
        End Get
        Set(ByVal Value As MyBordReseau)
            mPoliceValeurs.Back.Bord = Value
        End Set
    End Property
#End Region

#Region "Méthodes sous/sur couchés"
    ''' <summary>
    ''' Raises the item-drawing notification before any drawing takes place.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        OnDrawItem(Me)
        DrawNormal(g)
    End Sub

    ''' <summary>
    ''' The graphics state is restored at the end so the margin exclusions and the origin shift do
    ''' not affect later items. After the translation, every coordinate is relative to RectCentre's
    ''' top-left corner, which is why IsOnObject and GetFirstPoint add RectCentre back.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As Graphics)
        Dim CloneState As Drawing2D.GraphicsState = g.Save()

        ExcludeMargeHaut(g)
        ExcludeMargeBas(g)

        Dim M As New System.Drawing.Drawing2D.Matrix
        M.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(M)
        Dim Region As New Region
        ' Starts empty and accumulates the regions of labels already drawn, for the overlap test.
        Region.MakeEmpty()

        ' Measured after the exclusions and translation; a label whose anchor falls outside it is
        ' skipped.
        Dim BoundsG As RectangleF = g.VisibleClipBounds
        Dim Back As MyPathBackground = Me.GetBack(0)
        mSerieBounds.Clear()
        Dim mySerieX As New ArrayList, mySerieY As New ArrayList, mySerieWidth As New ArrayList, mySerieHeight As New ArrayList

        ' Non-numeric values draw nothing, leaving the four bounds series empty.
        If Values.IsNumeric Then
            For i As Integer = 0 To Values.Count - 1
                Dim Item As MyValue = Values.Item(i)
                If Not (Item Is Nothing) Then
                    ' Every label shares the X given by RefValue; only its Y follows the value.
                    Dim mX As Single = CoordX(mRefValue)
                    Dim mmY As Single = CoordY(CSng(Item.Valeur))

                    If BoundsG.Contains(mX, mmY) Then
                        Dim text As String = Values.GetLabel(i)
                        ' Labels with empty text are not recorded, so an index into mSerieBounds
                        ' counts drawn labels, not positions in Values.
                        If text <> "" Then
                            PoliceValeurs.MacroTexte = text
                            Dim TextRegion As Region = PoliceValeurs.GetRegion(g, mX, mmY)

                            ' Intersects a copy of the accumulated region with this label. A
                            ' result with positive width and height means an earlier label
                            ' overlaps this one, so labels earlier in Values win.
                            Dim RegionClone As Region = Region.Clone
                            RegionClone.Intersect(TextRegion)
                            Dim RectClone As RectangleF = RegionClone.GetBounds(g)
                            RegionClone.Dispose()
                            ' An intersection with zero area counts as no overlap, so labels that
                            ' merely touch are both drawn.
                            If Not (RectClone.Width > 0 And RectClone.Height > 0) Then
                                Dim RectText As RectangleF = TextRegion.GetBounds(g)
                                mySerieX.Add(RectText.X)
                                mySerieY.Add(RectText.Y)
                                mySerieWidth.Add(RectText.Width)
                                mySerieHeight.Add(RectText.Height)
                                PoliceValeurs.Draw(g, mX, mmY)
                                ' Added after drawing so every later label is tested against this
                                ' one too.
                                Region.Union(TextRegion)
                            End If
                            TextRegion.Dispose()
                        End If
                    End If
                End If
            Next
        End If
        ' Four parallel series of equal length, one entry per drawn label, in coordinates relative
        ' to RectCentre.
        mSerieBounds.Add(New MySerie("X", MyVariable.TypeDeVariable.INTEGER, "0", "", mySerieX))
        mSerieBounds.Add(New MySerie("Y", MyVariable.TypeDeVariable.INTEGER, "0", "", mySerieY))
        mSerieBounds.Add(New MySerie("WIDTH", MyVariable.TypeDeVariable.INTEGER, "0", "", mySerieWidth))
        mSerieBounds.Add(New MySerie("HEIGHT", MyVariable.TypeDeVariable.INTEGER, "0", "", mySerieHeight))
        M.Dispose()
        Region.Dispose()
        g.Restore(CloneState)
    End Sub

    ''' <summary>
    ''' Requires exactly the four series DrawNormal builds, so this returns False before the first
    ''' draw. The point is scaled by Rapport, then each rectangle is shifted by RectCentre. For
    ''' example, a rectangle at (10,20) sized 30x12 with RectCentre at (50,40) is tested as
    ''' (60,60,30,12), and point (70,65) hits it. The first hit wins.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If Me.mSerieBounds.Count = 4 Then
            Dim PX As Single = x * Rapport.X
            Dim PY As Single = y * Rapport.Y

            For I As Integer = 0 To mSerieBounds.Item("X").Count - 1
                Dim X1 As Integer = mSerieBounds.Item("X")(I).Valeur
                Dim Y1 As Integer = mSerieBounds.Item("Y")(I).Valeur
                Dim W As Integer = mSerieBounds.Item("WIDTH")(I).Valeur
                Dim H As Integer = mSerieBounds.Item("HEIGHT")(I).Valeur
                Me.Rect = New System.Drawing.Rectangle(X1 + Me.RectCentre.X, Y1 + Me.RectCentre.Y, W, H)
                If Me.Rect.Contains(CInt(PX), CInt(PY)) = True Then
                    mSelectedIndex = I
                    ' Rect is stored back relative to RectCentre, matching the drawing
                    ' coordinates.
                    Me.Rect = New Rectangle(Me.Rect.X - Me.RectCentre.X, Me.Rect.Y - Me.RectCentre.Y, Me.Rect.Width, Me.Rect.Height)
                    Return True
                End If
            Next
        End If
        ' A miss clears the selection, so GetFirstPoint then has no selected label.
        mSelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' Returns the centre of the selected label's rectangle shifted by RectCentre, for example
    ''' X1=10 and W=30 give 25 plus RectCentre.X, converted by GetCoordFromPetitGraph. Returns an
    ''' empty PointF when the bounds are absent or the index exceeds their count.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As PointF
        If Me.mSerieBounds.Count = 4 AndAlso mSerieBounds.Item("X").Count > mSelectedIndex Then
            Dim X1 As Integer = mSerieBounds.Item("X")(mSelectedIndex).Valeur
            Dim Y1 As Integer = mSerieBounds.Item("Y")(mSelectedIndex).Valeur
            Dim W As Integer = mSerieBounds.Item("WIDTH")(mSelectedIndex).Valeur
            Dim H As Integer = mSerieBounds.Item("HEIGHT")(mSelectedIndex).Valeur
            Dim Pt As PointF = New PointF(X1 + W / 2 + Me.RectCentre.X, Y1 + H / 2 + Me.RectCentre.Y)
            Pt = GetCoordFromPetitGraph(Pt.X, Pt.Y)
            Return Pt
        End If
        Return New PointF
    End Function

    ''' <summary>
    ''' Only the vertical component is applied, and only to values that are not missing, because the
    ''' horizontal position is fixed by RefValue.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As PointF)
        If Values.IsNumeric Then
            For I As Integer = 0 To Values.Count - 1
                Dim Item As MyValue = Values.Item(I)
                If Item.mIsMissing = False Then
                    Item.mValeur = Item.mValeur + Trans.Y
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Unlike GetProprietesFromOpen, this also copies the name and cloned series and data source,
    ''' so the target fully takes on the source's content.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim T As MyLabelOrdonnee = It
        Me.Nom = T.Nom
        Me.mSeries = T.mSeries.Clone
        Me.mDataSource = T.mDataSource.Clone
        mRefValue = T.mRefValue
        mPoliceValeurs = T.mPoliceValeurs.Clone
    End Sub

    ''' <summary>
    ''' Joins the LabelAxe, Texte and background statements with line breaks. With RefValue 0 the
    ''' first line begins "LabelAxe Type = LabelOrdonnee RefValue = 0 Format = '".
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim RES As String = GetSyntaxeLabelAxe() & vbCrLf
        RES = RES & GetSyntaxeTexte() & vbCrLf
        RES = RES & GetSyntaxeBackground()
        Return RES
    End Function

    Public Function GetSyntaxeLabelAxe() As String
        Dim RES As String = "LabelAxe Type = " & Type.ToString
        RES = RES & " RefValue = " & RefValue.ToString
        RES = RES & " Format = '" & mSeries.mX.mFormat
        RES = RES & "' YValues = '" & mSeries.mX.GetListeValues & "'"
        RES = RES & " ;"
        Return RES
    End Function

    ''' <summary>
    ''' The background statement is generated from the text style, which owns the background.
    ''' </summary>
    Public Overrides Function GetSyntaxeBackground() As String
        Return Texte.GetSyntaxeGRAPHTEXTEBACK("")
    End Function

    Public Function GetSyntaxeTexte() As String
        Dim RES As String = ""
        RES = RES & "Texte " & Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"
        Return RES
    End Function

    ''' <summary>
    ''' Builds with HasInit False to avoid preset file access, then copies the data, style, layout
    ''' rectangles and scaling. mSerieBounds and mSelectedIndex are not copied, so the clone needs a
    ''' draw before hit testing works.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MyLabelOrdonnee(False)
        T.Nom = Me.Nom
        T.Groupe = Me.Groupe
        T.mSeries = Me.mSeries.Clone
        T.mDataSource = Me.mDataSource.Clone
        T.mPoliceValeurs = Me.mPoliceValeurs.Clone
        T.mRefValue = Me.mRefValue
        T.RectCentre = Me.RectCentre
        T.RectBas = Me.RectBas
        T.RectGauche = Me.RectGauche
        T.RectTitre = Me.RectTitre
        T.Unite = Me.Unite
        T.Coord1 = Me.Coord1
        T.Coord2 = Me.Coord2
        T.Min = Me.Min
        T.Max = Me.Max
        T.Rapport = Me.Rapport
        T.RapportImpression = Me.RapportImpression
        Return T
    End Function
#End Region
End Class
