' Draws, hit-tests and stores the text labels placed along a graph's X axis. Each numeric X value
' gets a label at the height of a reference Y value, and a label is skipped if it would overlap
' one already drawn. Named styles are kept as XML, either as manifest resources in the running
' assembly or as user files in the configured COULEURS library folder. The constructors and SetXML
' find a style by name (NomExist, then Open, which tries the embedded resource before OpenPath on
' the user file) and copy its text and reference value with GetProprietesFromOpen. DrawNormal
' fills mSerieBounds, which IsOnObject and GetFirstPoint read, so hit-testing only works after a
' draw. The shared Liste and ImageListeImages cache the style names and their previews;
' GetListe(True) rebuilds them, and SaveXML calls it.
Imports System
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Outils
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Editeur
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Utilities.Licences
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Xml.XPath
Imports SELRAZO.Config
Imports SELRAZO.Parseur

<Serializable()> _
Public Class MyLabelAbscisse
    Inherits MyGraphItemSerie
    Implements ILabelAxe
    Implements ILabel
    ''' <summary>
    ''' Data-space Y value that every label sits on: DrawNormal passes it through CoordY. It is
    ''' written as the RefValue element, is part of a named style and is compared by Egale.
    ''' </summary>
    Public mRefValue As Double = 0

#Region "NEW"


    ''' <summary>
    ''' With HasInit set, loads the style named in CONFIG.GRAPH.LabelAxe if it exists, else the
    ''' embedded "Defaut" style, else writes a "Defaut" file from the current values. OpenPath,
    ''' Open(Stream) and Clone construct with False so that building an instance does not start
    ''' another style lookup.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        mPoliceValeurs = New MyTexte("LabelAxe")
        mPoliceValeurs.mPosText = MyTexte.TypePositionTexte.Bas
        mRefValue = 0
        ' The default series is set before any style is applied; GetProprietesFromOpen copies only
        ' the text and RefValue, so a loaded style leaves these default series in place.
        mSeries.SetDefaultSerie(Me.Type)
        If HasInit Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.LabelAxe) Then
                ' Open returns Nothing when the stored XML cannot be applied, so the result is
                ' checked before it is copied.
                Dim C As MyLabelAbscisse = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.LabelAxe)
                If Not C Is Nothing Then
                    Me.Nom = C.Nom
                    GetProprietesFromOpen(C)
                End If
            ElseIf IsAssembly("Defaut") Then
                Dim C As MyLabelAbscisse = Open("Defaut")
                If Not C Is Nothing Then
                    Me.Nom = C.Nom
                    GetProprietesFromOpen(C)
                End If
            Else
                ' Because the name is "Defaut", SaveXML returns before refreshing the shared style
                ' list.
                SaveXML("Defaut")

            End If
        End If
    End Sub
    ''' <summary>
    ''' The parameterless form runs the full default-style lookup.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Loads only the named style. If the name is unknown or fails to load, nothing is copied and
    ''' no default lookup or default series setup from New(Boolean) is done.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim C As MyLabelAbscisse = Open(Nom)
            If Not C Is Nothing Then
                Me.Nom = C.Nom
                GetProprietesFromOpen(C)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the named loads, a byte-stream load copies everything through GetProprietesFrom,
    ''' including series, data source and schema.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim C As MyLabelAbscisse = Open(B, Index)
        If Not C Is Nothing Then
            GetProprietesFrom(C)
        End If
    End Sub

    Private Shared Function GetNameSpace() As String
        Return "Graph.LabelAxe."
    End Function

    ''' <summary>
    ''' Copies only the style part: a clone of the value text, so later edits do not reach the
    ''' source, and the reference value. Series, schema and legend are left as they are.
    ''' </summary>
    Public Overloads Sub GetProprietesFromOpen(ByVal C As MyLabelAbscisse)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone, MyTexte)
        mRefValue = C.mRefValue
    End Sub
    ''' <summary>
    ''' True only when the item has a name, a stored style with that name exists and that stored
    ''' style still equals this instance under Egale. An item edited after loading therefore reports
    ''' False.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim Res As Boolean = False
        If Not Nom = "" Then
            If NomExist(Nom) Then
                Dim My As MyLabelAbscisse = Open(Nom)
                If My.Egale(Me) Then Res = True
            End If
        End If
        Return Res
    End Function
#End Region

    ''' <summary>
    ''' Compares the style-relevant state: reference value, schema flag and schema, legend, both
    ''' texts and both label flags. Name, position and series data are not compared, so two items
    ''' with different X values can be equal.
    ''' </summary>
    Public Overloads Function Egale(ByVal B As MyLabelAbscisse) As Boolean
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

#Region "XML"
    ''' <summary>
    ''' Reads one LabelAxe element, which has two forms. If it has a Nom attribute, it refers to a
    ''' stored style: the style is reloaded by name, and inline series data is read only when
    ''' WithData is set. If the name cannot be opened, only Nom changes. Without the attribute,
    ''' RefValue and Texte are read inline, followed by the series part.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim NomAssembly As String = It.Current.GetAttribute("Nom", "")
        If NomAssembly <> "" Then
            Nom = NomAssembly
            Dim MyAss As MyLabelAbscisse = MyLabelAbscisse.Open(Nom)
            If Not MyAss Is Nothing Then
                GetProprietesFromOpen(MyAss)
                If WithData Then SetXMLData(It)
            End If
        Else
            Dim It2 As XPathNodeIterator
            It2 = It.Current.Select("RefValue")
            It2.MoveNext()
            ' Parsed with the current culture, the same culture GetXML's ToString uses. A file
            ' therefore round-trips only between machines that share a decimal separator.
            mRefValue = Double.Parse(It2.Current.Value)
            It2 = It.Current.Select("Texte")
            ' Texte is optional; when it is missing, the current text is kept.
            If It2.MoveNext Then mPoliceValeurs.SetXMLAll(It2)
            SetXMLISerie(It, WithData)
        End If
    End Sub
    ''' <summary>
    ''' Applies every LabelAxe element under Root. With Root "" the path is "/LabelAxe", the
    ''' document element that GetXML writes, so a file saved by SaveXML matches exactly once. If
    ''' several elements matched, the last one applied would win.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim _Chemin As String = Root & "/LabelAxe"
        Dim _XPathNav As XPathNavigator = xPathDoc.CreateNavigator()
        Dim _XPIter As XPathNodeIterator
        _XPIter = _XPathNav.Select(_Chemin)
        While (_XPIter.MoveNext())
            SetXML(_XPIter, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Writes the inline form that the Nom-less branch of SetXML reads: RefValue, the text's own
    ''' XML, a Groupe tag, and the series only when WithData is set. IsHeader adds the XML
    ''' declaration used for the standalone files written by SaveXML.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim _Texte As New System.Text.StringBuilder
        If IsHeader Then
            _Texte.Append("<?xml version='1.0' encoding='UTF-8'?>")
            _Texte.Append(vbCrLf)
            _Texte.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(_Texte, niveau, "LabelAxe")
        MyXML.SetBalise(_Texte, niveau + 1, "RefValue", mRefValue.ToString)
        _Texte.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))
        MyXML.SetBalise(_Texte, niveau, "Groupe", Groupe.ToString)
        If WithData Then _Texte.Append(mSeries.GetXML(niveau + 1))
        MyXML.SetBaliseFerme(_Texte, niveau, "LabelAxe")
        Return _Texte.ToString
    End Function


    ''' <summary>
    ''' Writes the by-reference form: only the escaped Nom attribute, plus the data children when
    ''' WithData is set. Indentation is one tab per niveau, so niveau 2 prefixes two tabs.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim _Texte As New System.Text.StringBuilder
        Dim _Message As String = ""
        ' For niveau 0 or less the loop does not run and the tag gets no indentation.
        For i As Integer = 1 To niveau
            _Message &= vbTab
        Next
        If WithData Then
            _Texte.Append(_Message & "<LabelAxe Nom=""" & System.Security.SecurityElement.Escape(Nom) & """>" & vbCrLf)
            _Texte.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(_Texte, niveau, "LabelAxe")
        Else
            _Texte.Append(_Message & "<LabelAxe Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & vbCrLf)
        End If
        Return _Texte.ToString
    End Function


    ''' <summary>
    ''' Writes the header form without data to the file that RenvoiFichier gives for
    ''' "COULEURS.Graph.LabelAxe." &amp; Nom, plus ".xml". FileMode.Create overwrites an existing
    ''' style, and a saved style never holds series values. The item then takes the name, and the
    ''' shared list is rebuilt unless the name is "defaut" in any case.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim _Chemin As String
        _Chemin = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
        _Chemin &= ".xml"
        Dim _FileStr As New FileStream(_Chemin, FileMode.Create)
        Dim _FileWri As New StreamWriter(_FileStr)
        _FileWri.Write(GetXML(True, 0, False))
        _FileWri.Close()
        _FileStr.Close()
        Me.Nom = Nom
        If Nom.ToLower = "defaut" Then Exit Sub
        GetListe(True)
    End Sub
    ''' <summary>
    ''' Returns Nothing when the file is missing or when parsing or applying it throws; the stream
    ''' is closed on both paths. The instance is built with False so that loading one style does not
    ''' trigger the default lookup.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabelAbscisse
        Dim C As New MyLabelAbscisse(False)
        If Not File.Exists(Path) Then Return Nothing
        Dim FileIO As New System.IO.FileStream(Path, IO.FileMode.Open)
        Dim XMLR As XPath.XPathDocument
        Try
            XMLR = New XPath.XPathDocument(FileIO)
            C.SetXML(XMLR, "", Nom, False)
        Catch e As Exception
            FileIO.Close()
            Return Nothing
        End Try
        FileIO.Close()
        Return C
    End Function

    ''' <summary>
    ''' Uses the full constructor and then the inherited GetFromBytes. Any exception during the byte
    ''' read yields Nothing.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabelAbscisse
        Dim C As New MyLabelAbscisse
        Try
            C.GetFromBytes(B, Index)
        Catch e As Exception
            Return Nothing
        End Try
        Return C
    End Function
    ''' <summary>
    ''' An embedded resource takes precedence over a user file with the same name. Names match
    ''' case-insensitively, and the returned item carries the Nom the caller passed in, not the
    ''' casing of the resource.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal Nom As String) As MyLabelAbscisse
        If IsAssembly(Nom) Then
            Dim myAssembly As System.Reflection.Assembly
            myAssembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim C As MyLabelAbscisse
            Using RS As Stream = myAssembly.GetManifestResourceStream(GetAssemblyName(Nom))
                C = Open(RS, Nom)
            End Using
            C.Nom = Nom
            Return C
        Else
            Dim _Chemin As String
            _Chemin = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
            _Chemin &= ".xml"

            Dim C As MyLabelAbscisse = OpenPath(_Chemin, Nom)
            If Not C Is Nothing Then
                C.Nom = Nom
                Return C
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' The XPathDocument is built outside the Try, so a stream that is not well-formed XML throws
    ''' to the caller. Only a failure while applying the XML returns Nothing.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyLabelAbscisse
        Dim XMLR = New XPath.XPathDocument(IOStream)
        Dim C As New MyLabelAbscisse(False)
        Try
            C.SetXML(XMLR, "", Nom, False)
        Catch e As Exception
            Return Nothing
        End Try
        Return C
    End Function

    ''' <summary>
    ''' A name exists if it is embedded or if a user file with that name actually loads.
    ''' </summary>
    Public Shared Shadows Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) = True Then Return True
        If IsUserFile(Nom) = True Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Scans the COULEURS library folder for *.xml files whose base name starts with
    ''' "Graph.LabelAxe." (any case) and compares the rest with Nom, ignoring case. For example,
    ''' "graph.labelaxe.Bleu.xml" matches Nom "BLEU". A match counts only if OpenPath can load it. A
    ''' missing library entry, a missing or empty folder, or an exception all give False, since
    ''' Nothing converts to False here.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        Dim _Chemin As String

        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = False Then Return Nothing
        Try
            If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim FI As System.IO.FileInfo()
                Dim DI As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                FI = DI.GetFiles("*.xml")
                If FI.Length <= 0 Then Return False
                Dim Fichier As IO.FileInfo
                Dim NomFic As String
                For Each Fichier In FI
                    ' LastIndexOf removes only the last extension, so "Graph.LabelAxe.A.b.xml"
                    ' yields the name "A.b".
                    NomFic = Fichier.Name.Substring(0, Fichier.Name.LastIndexOf("."))
                    If NomFic.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        NomFic = NomFic.Substring(GetNameSpace.Length)
                        If NomFic.ToUpper = Nom.ToUpper Then
                            Dim M1 As MyLabelAbscisse
                            _Chemin = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
                            _Chemin &= ".xml"
                            M1 = OpenPath(_Chemin, Nom)
                            If Not M1 Is Nothing Then Return True
                        End If
                    End If
                Next
            End If
            Return False
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Embedded style resources are named "&lt;assembly name&gt;.Graph.LabelAxe.&lt;Nom&gt;.xml".
    ''' The last four characters are dropped and the rest is compared ignoring case, while the
    ''' EndsWith test makes sure those four characters were ".XML". For an assembly named Asm,
    ''' "Asm.Graph.LabelAxe.Defaut.xml" matches Nom "defaut".
    ''' </summary>
    Public Shared Shadows Function IsAssembly(ByVal Nom As String) As Boolean
        Dim myAssembly As System.Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim noms() As String = myAssembly.GetManifestResourceNames()
        Dim S As String
        For Each S In noms
            Dim N As String = S.Remove(S.Length - 4, 4)
            If N.ToUpper = myAssembly.GetName.Name.ToUpper & "." & GetNameSpace().ToUpper & Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same match as IsAssembly but returns the resource name with its real casing, which
    ''' GetManifestResourceStream needs. Returns "" when nothing matches.
    ''' </summary>
    Public Shared Shadows Function GetAssemblyName(ByVal Nom As String) As String
        Dim myAssembly As System.Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim noms() As String = myAssembly.GetManifestResourceNames()
        Dim S As String
        For Each S In noms
            Dim N As String = S.Remove(S.Length - 4, 4)
            If N.ToUpper = myAssembly.GetName.Name.ToUpper & "." & GetNameSpace().ToUpper & Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then Return S
        Next
        Return ""
    End Function


#End Region

#Region "Liste"
    'Property
    Public Shared Liste As ArrayList
    ''' <summary>
    ''' Preview bitmaps, one per entry of Liste, in the same order; they are created only by
    ''' DrawListe.
    ''' </summary>
    Public Shared ImageListeImages As ArrayList
    'Get Method
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit = True Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim myAssembly As System.Reflection.Assembly
            myAssembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim noms() As String = myAssembly.GetManifestResourceNames()
            Dim S As String
            For Each S In noms
                If S.ToUpper.StartsWith(myAssembly.GetName.Name.ToUpper & "." & GetNameSpace().ToUpper) And S.ToUpper.EndsWith(".XML") Then
                    Dim N As String = S.Remove(S.Length - 4, 4)
                    ' Strips "<assembly name>." and the namespace; the + 1 accounts for the dot
                    ' after the assembly name.
                    N = N.Remove(0, myAssembly.GetName.Name.Length + 1 + GetNameSpace().Length)
                    Liste.Add(N)
                End If
            Next

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim FI As System.IO.FileInfo()
                    Dim DI As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    FI = DI.GetFiles("*.xml")
                    If FI.Length > 0 Then
                        Dim Fichier As IO.FileInfo
                        Dim Exten As String
                        For Each Fichier In FI
                            Exten = Fichier.Extension.ToUpper
                            If Exten = ".XML" Then
                                If Fichier.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                    ' Takes the text between the namespace and the last dot, so
                                    ' "Graph.LabelAxe.Bleu.xml" gives "Bleu".
                                    If Liste.Contains(Fichier.Name.Substring(GetNameSpace.Length, Fichier.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                                        Liste.Add(Fichier.Name.Substring(GetNameSpace.Length, Fichier.Name.LastIndexOf(".") - GetNameSpace.Length))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If


            ' Sorting happens before DrawListe, so the previews follow the sorted order.
            Liste.Sort()
            DrawListe()
        End If
        ' A copy, as the sibling styles return, so callers cannot change the shared list.
        Return Liste.Cast(Of String).ToList
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ' Each preview constructs the style by name, which loads it from the store again, so
        ' rebuilding costs one load and one drawing per style.
        ImageListeImages = New ArrayList
        For Each N As String In Liste
            ImageListeImages.Add(New MyLabelAbscisse(N).GetApercu(100, 100))
        Next
    End Sub

    Public Shared Function GetListeImages() As List(Of Bitmap)
        ' GetListe must have run first, since ImageListeImages is created only by DrawListe. Each
        ' bitmap is cloned, so callers can change or dispose theirs without touching the cache.
        Return ImageListeImages.Cast(Of Bitmap).Select(Function(B) CType(B.Clone, Bitmap)).ToList
    End Function

#End Region


#Region "Proprietes"
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.LabelAbscisse
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the item itself so the property grid's style editor can show it. The
    ''' setter copies only the style part and takes the style's name; Nothing is ignored.
    ''' </summary>
    <System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.Description("Style des labels des abscisses"), _
    System.ComponentModel.Editor(GetType(SELRAZO.Graph.TypeConverters.MyLabelAbscisseConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(SELRAZO.Graph.TypeConverters.MyLabelAbscisseConverter))> _
    Public Property Style() As MyLabelAbscisse
        Get
            Return Me
        End Get
        Set(ByVal Value As MyLabelAbscisse)
            If Not Value Is Nothing Then
                GetProprietesFromOpen(Value)
                Nom = Value.Nom
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposes the label rectangles recorded by the most recent DrawNormal.
    ''' </summary>
    <System.ComponentModel.Category("Données"), System.ComponentModel.Browsable(False), _
   System.ComponentModel.Description("Bounds des labels"), _
   System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.TypeConverters.MySeriesConverter)), _
   System.ComponentModel.Editor(GetType(SELRAZO.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal Value As MySeries)
            mSerieBounds = Value
        End Set
    End Property
    ''' <summary>
    ''' Texte, PoliceValeurs, Offset, Marge, Back and Bord all act on the same mPoliceValeurs
    ''' object. Setting Texte stores the given instance itself, so later changes made through it
    ''' show up here.
    ''' </summary>
    <System.ComponentModel.Description("Texte du label"), _
    System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteConverter)), _
    System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("Texte")> _
    Public Overloads Property Texte() As MyTexte Implements ILabel.Texte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Overrides Property PoliceValeurs() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overloads Overrides Property PoliceAbscisses() As MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceAbscisses = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Series() As MyGraphSerie
        Get
            Return mSeries
        End Get
        Set(ByVal Value As MyGraphSerie)
            mSeries = Value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(SELRAZO.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Valeurs des abscisses"), _
    System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.TypeConverters.MySerieConverter)), _
    System.ComponentModel.Category("Données")> _
    Public Property Values() As MySerie Implements ILabelAxe.Values
        Get
            ' Values is the X serie of mSeries, so replacing Series also changes what Values
            ' returns.
            Return mSeries.mX
        End Get
        Set(ByVal Value As MySerie)
            mSeries.mX = Value
        End Set
    End Property

#End Region

#Region "Position"

    ''' <summary>
    ''' The label position is stored in Coord1.
    ''' </summary>
    Public Overloads Property Position() As System.Drawing.PointF
        Get
            Return Coord1
        End Get
        Set(ByVal Value As System.Drawing.PointF)
            Coord1 = Value
        End Set
    End Property
    <System.ComponentModel.Description("Décalage du label"), System.ComponentModel.Category("Coordonnées")> _
    Public Overloads Property Offset() As Point Implements ILabel.Offset
        Get
            Return mPoliceValeurs.mOffset
        End Get
        Set(ByVal value As Point)
            mPoliceValeurs.mOffset = value
        End Set
    End Property
    <System.ComponentModel.Description("Marge du cadre du label"), System.ComponentModel.Category("Coordonnées")> _
    Public Overloads Property Marge() As Size Implements ILabel.Marge
        Get
            Return mPoliceValeurs.mMarge
        End Get
        Set(ByVal value As Size)
            mPoliceValeurs.mMarge = value
        End Set
    End Property

    <System.ComponentModel.Description("Valeur de référence des abscisses"), _
    System.ComponentModel.Category("Coordonnées")> _
    Public Overloads Property RefValue() As Double Implements ILabelAxe.RefValue
        Get
            Return mRefValue
        End Get
        Set(ByVal Value As Double)
            mRefValue = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter discards the value, so the position changes only through Position or Coord1.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property X() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Y() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
        Public Overrides Property Width() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Height() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
#End Region

#Region "Couleurs"
    'Proprietes
    <System.ComponentModel.Description("Intérieur"), System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackConverter))> _
    Public Overrides Property Back() As MyInterieur
        Get
            ' The label background is the background of the value text, not mBack.
            Return mPoliceValeurs.Back.Interieur
        End Get
        Set(ByVal Value As MyInterieur)
            mPoliceValeurs.Back.Interieur = Value
        End Set
    End Property
    <System.ComponentModel.Description("Bordure"), System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauConverter)), _
    System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overrides Property Bord() As MyBord
        Get
            Return mPoliceValeurs.Back.Bord
        End Get
        Set(ByVal Value As MyBord)
            mPoliceValeurs.Back.Bord = Value
        End Set
    End Property

#End Region

#Region "Draw"
    ''' <summary>
    ''' OnDrawItem is raised before drawing, so its handlers still see the bounds from the previous
    ''' draw.
    ''' </summary>
    Overrides Sub Draw(ByVal g As Graphics)
        OnDrawItem(Me)
        DrawNormal(g)
    End Sub

    ''' <summary>
    ''' Saves the graphics state, clips off the left and right margins and moves the origin to the
    ''' top-left of RectCentre, so label coordinates are relative to the plot area. Each non-null
    ''' value is placed at CoordX of its value and CoordY of mRefValue. It is skipped if outside the
    ''' visible clip, if its label text is empty, or if it overlaps a label already drawn. Earlier
    ''' values in Values therefore win. The state is restored at the end.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As Graphics)
        Dim S As Drawing2D.GraphicsState
        S = g.Save()
        ExcludeMargeGauche(g)
        ExcludeMargeDroite(g)
        Dim transform As New System.Drawing.Drawing2D.Matrix
        transform.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(transform)
        Dim oldReg As New Region
        oldReg.MakeEmpty()
        ' Read after the transform and the exclusions, so the clip is in the translated
        ' coordinates that VX and VY use.
        Dim VisibleClip As RectangleF = g.VisibleClipBounds
        Dim BK As MyBackground = GetBack(0)
        ' Cleared on every draw. Even when Values is not numeric, the four empty series are added
        ' below, so IsOnObject sees four series and no rectangles.
        mSerieBounds.Clear()
        Dim Xarr As New ArrayList
        Dim Yarr As New ArrayList
        Dim Warr As New ArrayList
        Dim Harr As New ArrayList
        If Values.IsNumeric = True Then
            Dim i As Integer
            For i = 0 To Values.Count - 1
                Dim Cur As MyValue = Values.Item(i)
                If Not Cur Is Nothing Then
                    Dim VX, VY As Single
                    VX = CoordX(Cur.Valeur)
                    VY = CoordY(mRefValue)
                    If VisibleClip.Contains(VX, VY) Then

                        Dim TexteValeur As String = Values.GetLabel(i)

                        If TexteValeur <> "" Then
                            Dim Reg1 As Region
                            PoliceValeurs.MacroTexte = TexteValeur
                            Reg1 = PoliceValeurs.GetRegion(g, VX, VY)
                            ' Cloned because Intersect changes the region it is called on, and
                            ' oldReg must keep the full union.
                            Dim Reg2 As Region = oldReg.Clone
                            Reg2.Intersect(Reg1)
                            Dim RI As RectangleF = Reg2.GetBounds(g)
                            Reg2.Dispose()
                            ' A zero-area intersection counts as no overlap. If an earlier label
                            ' spans x 0 to 40, a new one at 30 to 70 overlaps by 10 and is
                            ' skipped, while one at 40 to 80 only touches it and is drawn.
                            If Not (RI.Width > 0 And RI.Height > 0) Then
                                Dim RO As RectangleF = Reg1.GetBounds(g)

                                Xarr.Add(RO.X)
                                Yarr.Add(RO.Y)
                                Warr.Add(RO.Width)
                                Harr.Add(RO.Height)
                                PoliceValeurs.Draw(g, VX, VY)
                                ' The union grows only with labels that were actually drawn, so
                                ' skipped labels never block later ones.
                                oldReg.Union(Reg1)
                            End If
                            Reg1.Dispose()

                        End If
                    End If
                End If
            Next
        End If

        ' The four series share one index per drawn label, in drawing order, in coordinates
        ' relative to RectCentre.
        mSerieBounds.Add(New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Xarr))
        mSerieBounds.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Yarr))
        mSerieBounds.Add(New MySerie("WIDTH", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Warr))
        mSerieBounds.Add(New MySerie("HEIGHT", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Harr))

        transform.Dispose()
        oldReg.Dispose()
        g.Restore(S)

    End Sub
    ''' <summary>
    ''' Written by DrawNormal and read by IsOnObject and GetFirstPoint. mSelectedIndex is the label
    ''' hit by the last IsOnObject call, or -1.
    ''' </summary>
    Dim mSerieBounds As New MySeries
    Dim mSelectedIndex As Integer = -1
    ''' <summary>
    ''' Scales the point by Rapport into drawing space, shifts each stored rectangle by RectCentre
    ''' and returns on the first rectangle that contains the point. It stores that rectangle in Rect
    ''' relative to RectCentre and records its index. Stored bounds are rounded to integers; X 12.6
    ''' becomes 13.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then
            Dim I As Integer
            Dim VX, VY As Single
            VX = x * Rapport.X
            VY = y * Rapport.Y
            For I = 0 To mSerieBounds.Item("X").Count - 1
                Dim posx, posy, width, height As Integer
                posx = mSerieBounds.Item("X").Item(I).Valeur
                posy = mSerieBounds.Item("Y").Item(I).Valeur
                width = mSerieBounds.Item("WIDTH").Item(I).Valeur
                height = mSerieBounds.Item("HEIGHT").Item(I).Valeur

                Rect = New Rectangle(posx + RectCentre.X, posy + RectCentre.Y, width, height)
                If Rect.Contains(VX, VY) Then
                    mSelectedIndex = I
                    Rect = New Rectangle(Rect.X - RectCentre.X, Rect.Y - RectCentre.Y, Rect.Width, Rect.Height)
                    Return True
                End If
            Next
        End If
        ' A miss clears the selection, so GetFirstPoint then returns the default point.
        mSelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' Returns the centre of the selected label, converted by GetCoordFromPetitGraph. With posx 10,
    ''' width 20 and RectCentre.X 50, the centre X is 10 + 10 + 50 = 70. With no valid selection,
    ''' Nothing gives the zero PointF.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        If mSerieBounds.Count = 4 Then
            If mSelectedIndex >= 0 AndAlso mSerieBounds.Item("X").Count > mSelectedIndex Then

                Dim posx, posy, width, height As Integer
                posx = mSerieBounds.Item("X").Item(mSelectedIndex).Valeur
                posy = mSerieBounds.Item("Y").Item(mSelectedIndex).Valeur
                width = mSerieBounds.Item("WIDTH").Item(mSelectedIndex).Valeur
                height = mSerieBounds.Item("HEIGHT").Item(mSelectedIndex).Valeur

                Dim NewPos As New Drawing.PointF(posx + width / 2 + RectCentre.X, posy + height / 2 + RectCentre.Y)
                NewPos = GetCoordFromPetitGraph(NewPos.X, NewPos.Y)
                Return NewPos
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Moves the labels by adding Trans.X, in data units, to each X value that is not missing.
    ''' Trans.Y is not used because the height comes from RefValue. Non-numeric values are not
    ''' moved.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        If Values.IsNumeric = True Then
            Dim i As Integer
            For i = 0 To Values.Count - 1
                Dim Cur As MyValue = Values.Item(i)
                If Cur.mIsMissing = False Then
                    Cur.mValeur += Trans.X
                End If
            Next
        End If
    End Sub
#End Region

#Region "Autres"

    ''' <summary>
    ''' Full copy from another item of the same type: name, background, series, data source, schema,
    ''' RefValue, both texts and both label flags. Objects are cloned so the two items stay
    ''' independent. Passing any other item type makes DirectCast throw.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim A As MyLabelAbscisse = DirectCast(It, MyLabelAbscisse)
        Nom = A.Nom
        mBack = DirectCast(A.mBack.Clone, MyBackground)
        mSeries = DirectCast(A.mSeries.Clone, MyGraphSerie)
        mDataSource = DirectCast(A.mDataSource.Clone, MyDataSource)
        mSchema = DirectCast(A.mSchema.Clone, MySchemaCouleur)
        mIsSchema = A.mIsSchema
        mRefValue = A.mRefValue
        PoliceAbscisses = DirectCast(A.PoliceAbscisses.Clone, MyTexte)
        mPoliceValeurs = DirectCast(A.mPoliceValeurs.Clone, MyTexte)
        mIsAbscisseLabel = A.mIsAbscisseLabel
        mIsValuesLabel = A.mIsValuesLabel
    End Sub
#End Region

#Region "Syntaxe"

    ''' <summary>
    ''' Three statements, label axis then text then background, separated by line breaks.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim Texte As String
        Texte = GetSyntaxeLabelAxe() & vbCrLf
        Texte &= GetSyntaxeTexte() & vbCrLf
        Texte &= GetSyntaxeBackground()
        Return Texte
    End Function
    ''' <summary>
    ''' With the default reference value this starts "LabelAxe Type = LabelAbscisse RefValue = 0
    ''' Format = '", followed by the X serie's format and value list.
    ''' </summary>
    Function GetSyntaxeLabelAxe() As String Implements ILabelAxe.GetSyntaxeLabelAxe
        Dim Texte As String
        Texte = "LabelAxe Type = " & Type.ToString
        Texte &= " RefValue = " & RefValue.ToString
        Texte &= " Format = '" & Series.mX.mFormat
        Texte &= "' XValues = '" & Series.mX.GetListeValues & "'"
        Texte &= " ;"
        Return Texte
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return Texte.GetSyntaxeGRAPHTEXTEBACK("")
    End Function
    Function GetSyntaxeTexte() As String Implements ILabel.GetSyntaxeTexte
        Dim Texte As String = ""
        ' Inside this function the name Texte refers to the local string, so the property has to
        ' be reached through Me.Texte.
        Texte = Texte & "Texte " & Me.Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"

        Return Texte
    End Function


#End Region

    ''' <summary>
    ''' Built with False to skip the style lookup. Copies name, group, series, data source, text,
    ''' RefValue, the layout rectangles and the scaling. mSerieBounds is not copied, so a clone can
    ''' be hit-tested only after it has been drawn once.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim A As New MyLabelAbscisse(False)
        A.Nom = Nom
        A.Groupe = Groupe
        A.mSeries = DirectCast(mSeries.Clone, MyGraphSerie)
        A.mDataSource = DirectCast(Me.mDataSource.Clone, MyDataSource)
        A.PoliceValeurs = DirectCast(Me.mPoliceValeurs.Clone, MyTexte)
        A.mRefValue = Me.mRefValue
        A.RectCentre = Me.RectCentre
        A.RectBas = Me.RectBas
        A.RectGauche = Me.RectGauche
        A.RectTitre = Me.RectTitre
        A.Unite = Me.Unite
        A.Coord1 = Me.Coord1
        A.Coord2 = Me.Coord2
        A.Min = Me.Min
        A.Max = Me.Max
        A.Rapport = Me.Rapport
        A.RapportImpression = Me.RapportImpression
        Return A
    End Function
End Class
