' Defines a pie chart item whose slices take their start and end angles, in degrees, from the
' first two numeric series, with named styles stored as XML either as embedded resources or in the
' COULEURS library folder. Styles are loaded by Open or OpenPath, which build an uninitialised
' instance and fill it through SetXML. GetProprietesFromOpen then copies only the style part onto
' the live item, while GetProprietesFrom and Clone also carry data and position. Drawing runs
' Draw, then InitRectangle to size the ellipse, then DrawSlice, which paints the 3D floor and
' walls before the top faces and ends with DrawValuesLabels. A shared cache of style names and
' preview bitmaps is rebuilt by GetListe.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections

Imports System.ComponentModel

<Serializable()> _
Partial Public Class MySlice : Inherits MyGraphItemSerie : Implements ILegende

#Region "Variables Membres"
    ''' <summary>
    ''' Pie radius in chart units; every pixel size multiplies it by Unite, so mR = 10 with Unite.X
    ''' = 5 gives an ellipse 100 pixels wide.
    ''' </summary>
    Public mR As Single = 1
    ''' <summary>
    ''' When True, DrawSlice paints a floor and side walls below the top faces, and InitRectangle
    ''' flattens the ellipse by mInclinaison3D.
    ''' </summary>
    Public mIs3D As Boolean = True
    ''' <summary>
    ''' Thickness of the 3D pie in pixels: the floor is drawn at the top face's position shifted
    ''' down by this amount.
    ''' </summary>
    Public mEpaisseur3D As Int16 = 20
    ''' <summary>
    ''' Pixels taken off each vertical half of the ellipse in 3D mode, which tilts the pie; it is
    ''' ignored when it is not smaller than mR * Unite.Y.
    ''' </summary>
    Public mInclinaison3D As Int16 = 0
    ''' <summary>
    ''' Pixel distance each slice is pushed out: each slice moves mExtrusion / 2 along its
    ''' mid-angle.
    ''' </summary>
    Public mExtrusion As Int16 = 0
    ''' <summary>
    ''' Chooses label placement: at two thirds of the radius inside the slice when True, at 1.1
    ''' times the radius outside it when False.
    ''' </summary>
    Public mIsLabelIN As Boolean = True
    ''' <summary>
    ''' When True, labels show the slice's share of 360 degrees as a percentage; otherwise they show
    ''' the first series' own label.
    ''' </summary>
    Public mIsLabelPCT As Boolean = True
#End Region

#Region "Gestion de la syntaxe XML"
#End Region

#Region "Gestion des Fichiers XML"

#Region "Variables Shared"
    ''' <summary>
    ''' Shared, sorted cache of style names from resources and the user folder. It is filled by
    ''' GetListe and copied out on each call.
    ''' </summary>
    Private Shared Liste As List(Of String)

    ''' <summary>
    ''' Preview bitmaps that run in step with Liste, rebuilt by DrawListe whenever Liste is rebuilt.
    ''' </summary>
    Private Shared ImageListeImages As List(Of System.Drawing.Bitmap)
#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' HasInit = False builds a bare instance. Open and OpenPath use it for their container so that
    ''' loading a style does not itself load the configured style again. With HasInit = True, the
    ''' style named in CONFIG.GRAPH.Slice is applied if it exists. Otherwise the embedded "Defaut"
    ''' is applied, and when neither exists the current defaults are written out as the user file
    ''' "Defaut".
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        Back.Col1 = Color.Violet
        Back.IsDegrade = False
        Bord.Color1 = Color.SteelBlue
        ' The series block is given the default layout for the Slice item type before any stored
        ' style is applied.
        mSeries.SetDefaultSerie(Type)
        mIsSchema = True
        mR = 10
        If HasInit Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Slice) Then
                Dim M As MySlice = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Slice)
                If M IsNot Nothing Then
                    Nom = M.Nom
                    GetProprietesFromOpen(M)
                End If
            ElseIf IsAssembly("Defaut") Then
                Dim M As MySlice = Open("Defaut")
                If M IsNot Nothing Then
                    Nom = M.Nom
                    GetProprietesFromOpen(M)
                End If
            Else
                ' This branch creates a "Defaut" file in the COULEURS folder from the defaults set
                ' above, so the next call finds a style by that name.
                SaveXML("Defaut")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The parameterless form always runs the style lookup of New(True), so every Clone and every
    ''' Open from bytes starts from the configured style before its own values are copied in.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Applies the stored style Nom when it exists. Because this constructor does not chain to
    ''' New(Boolean), the colours and the radius of 10 set there are not applied; only field
    ''' initializers such as mR = 1 hold. An unknown name leaves the instance with those initial
    ''' values and an empty Nom.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim M As MySlice = Open(Nom)
            If M IsNot Nothing Then
                Me.Nom = M.Nom
                GetProprietesFromOpen(M)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a full item, data included, from a byte buffer starting at Index. If decoding
    ''' fails, Open returns Nothing and this instance keeps the state from New().
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim M As MySlice = Open(B, Index)
        If M IsNot Nothing Then GetProprietesFrom(M)
    End Sub
#End Region

    ''' <summary>
    ''' Prefix shared by resource names and user file names for this item type; it always ends with
    ''' a dot so it can be stripped by length.
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Slice."
    End Function

    ''' <summary>
    ''' Copies only style settings (background, schema, legend, 3D and label options, fonts, label
    ''' flags) from a loaded style. Series, data source, centre, radius and Nom are left untouched
    ''' so the item keeps its data when its style changes.
    ''' </summary>
    Public Overloads Sub GetProprietesFromOpen(ByVal C As MySlice)
        Me.mBack = C.mBack.Clone
        Me.mSchema = C.mSchema.Clone
        Me.mIsSchema = C.mIsSchema
        Me.mLegend = C.mLegend.Clone
        Me.mIs3D = C.mIs3D
        Me.mEpaisseur3D = C.mEpaisseur3D
        Me.mInclinaison3D = C.mInclinaison3D
        Me.mExtrusion = C.mExtrusion
        Me.mIsLabelIN = C.mIsLabelIN
        Me.mIsLabelPCT = C.mIsLabelPCT
        Me.PoliceAbscisses = C.PoliceAbscisses.Clone
        Me.mPoliceValeurs = C.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = C.mIsAbscisseLabel
        Me.mIsValuesLabel = C.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' True only when Nom is not empty, a stored style of that name exists, and that stored style
    ''' matches the current one on both the base fields checked by Egale and the six slice-specific
    ''' fields. Any local change to the style makes it False, which tells callers the item no longer
    ''' matches its named style.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim Resultat As Boolean = False
        If Me.Nom <> "" Then
            If NomExist(Me.Nom) Then
                Dim M As MySlice = Open(Me.Nom)
                If M.Egale(Me) AndAlso M.mIs3D = Me.mIs3D AndAlso M.mEpaisseur3D = Me.mEpaisseur3D AndAlso M.mInclinaison3D = Me.mInclinaison3D AndAlso M.mExtrusion = Me.mExtrusion AndAlso M.mIsLabelIN = Me.mIsLabelIN AndAlso M.mIsLabelPCT = Me.mIsLabelPCT Then
                    Resultat = True
                End If
            End If
        End If
        Return Resultat
    End Function

    ''' <summary>
    ''' Compares the style fields common to series items: background, schema flag and value, legend,
    ''' both fonts and both label flags. It stops at the first difference. The slice-specific fields
    ''' are left to IsNamed.
    ''' </summary>
    Public Function Egale(ByVal B As MySlice) As Boolean
        If Not Me.mBack.Egale(B.mBack) Then Return False
        If Me.mIsSchema <> B.mIsSchema Then Return False
        If Not (Me.mSchema = B.mSchema) Then Return False
        If Not Me.mLegend.Egale(B.mLegend) Then Return False
        If Not Me.mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not Me.mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False
        If Me.mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If Me.mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function

#Region "XML"

    ''' <summary>
    ''' Reads one Slice element in either of two forms. With a Nom attribute, it is a reference: the
    ''' stored style is loaded by name and copied in, and data and centre are read only when
    ''' WithData is set. Without the attribute, the full style is inline, as written by GetXML. An
    ''' unknown name in the reference form leaves this instance unchanged.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim M As MySlice = Open(Me.Nom)
            If M IsNot Nothing Then
                GetProprietesFromOpen(M)
                If WithData Then
                    SetXMLData(It)
                    Dim IIt As System.Xml.XPath.XPathNodeIterator
                    IIt = It.Current.Select("Centre")
                    ' The centre is stored as a point string and read back through MyXML, so its
                    ' format must match what GetXML and GetXMLNamed write.
                    If IIt.MoveNext Then Coord1 = MyXML.GetPointFFromXML(IIt.Current.Value)
                End If
            End If
        Else
            'FUSION
            Dim IIt_ As System.Xml.XPath.XPathNodeIterator
            ' Inline form: each option is located by element name, so the order of children does
            ' not matter. A value that Boolean.Parse or Int16.Parse cannot read throws, and Open
            ' and OpenPath turn that into Nothing.
            IIt_ = It.Current.Select("Is3D")
            IIt_.MoveNext()
            mIs3D = Boolean.Parse(IIt_.Current.Value)
            IIt_ = It.Current.Select("Epaisseur3D")
            IIt_.MoveNext()
            mEpaisseur3D = Int16.Parse(IIt_.Current.Value)
            IIt_ = It.Current.Select("Inclinaison3D")
            IIt_.MoveNext()
            mInclinaison3D = Int16.Parse(IIt_.Current.Value)
            IIt_ = It.Current.Select("Extrusion")
            IIt_.MoveNext()
            mExtrusion = Int16.Parse(IIt_.Current.Value)
            IIt_ = It.Current.Select("IsLabelIN")
            IIt_.MoveNext()
            mIsLabelIN = Boolean.Parse(IIt_.Current.Value)
            IIt_ = It.Current.Select("IsLabelPCT")
            IIt_.MoveNext()
            mIsLabelPCT = Boolean.Parse(IIt_.Current.Value)
            'FIN DE LA FUSION

            Dim IIt As System.Xml.XPath.XPathNodeIterator
            IIt = It.Current.Select("Background")
            ' The Background element is optional here; when it is absent the current mBack is
            ' kept.
            If IIt.MoveNext Then mBack.SetXMLAll(IIt)

            'FUSION
            Me.SetXMLISerie(It, WithData)
            If WithData Then
                IIt = It.Current.Select("Centre")
                If IIt.MoveNext Then Coord1 = MyXML.GetPointFFromXML(IIt.Current.Value)
            End If
            'FIN DE LA FUSION

        End If
    End Sub

    ''' <summary>
    ''' Applies every element matching Root + "/Slice" in turn, so with several matches the last one
    ''' wins. The Open methods pass an empty Root, which selects a Slice document element. Nom is
    ''' set first, but a reference-form element may replace it.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim xPathItera As System.Xml.XPath.XPathNodeIterator
        Dim xPathNavig As System.Xml.XPath.XPathNavigator
        xPathNavig = xPathDoc.CreateNavigator
        xPathItera = xPathNavig.Select(Root + "/Slice")
        While xPathItera.MoveNext
            SetXML(xPathItera, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Writes the inline form that SetXML reads back when no Nom attribute is present: the six
    ''' slice options, the background, the base series block and, with WithData, the centre.
    ''' IsHeader adds the XML declaration for a standalone file, and niveau sets the indentation
    ''' depth. The centre is rounded to whole numbers through a Point before writing.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim St As New System.Text.StringBuilder
        If IsHeader Then
            St.Append("<?xml version='1.0' encoding='UTF-8'?>")
            St.Append(vbNewLine)
            St.Append(vbNewLine)
        End If
        MyXML.SetBaliseOuvre(St, niveau, "Slice")
        'Données Métier
        MyXML.SetBalise(St, niveau + 1, "Is3D", Me.mIs3D.ToString)
        MyXML.SetBalise(St, niveau + 1, "Epaisseur3D", Me.mEpaisseur3D.ToString)
        MyXML.SetBalise(St, niveau + 1, "Inclinaison3D", Me.mInclinaison3D.ToString)
        MyXML.SetBalise(St, niveau + 1, "Extrusion", Me.mExtrusion.ToString)
        MyXML.SetBalise(St, niveau + 1, "IsLabelIN", Me.mIsLabelIN.ToString)
        MyXML.SetBalise(St, niveau + 1, "IsLabelPCT", Me.mIsLabelPCT.ToString)
        St.Append(mBack.GetXML(False, niveau + 1))
        'FUSION
        St.Append(Me.GetXMLISerie(niveau + 1, WithData))
        If WithData Then
            MyXML.SetBalise(St, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(CInt(Me.Coord1.X), CInt(Me.Coord1.Y))))
        End If
        'FIN DE LA FUSION

        MyXML.SetBaliseFerme(St, niveau, "Slice")
        Return St.ToString
    End Function

    ''' <summary>
    ''' Writes the reference form: a Slice element carrying only the escaped style name, which
    ''' SetXML resolves through Open. With WithData the element also holds the data and the centre;
    ''' without it the element is self-closing. The indentation is niveau tabs.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim St As New System.Text.StringBuilder
        Dim S As String = ""
        For i As Integer = 1 To niveau
            S &= vbTab
        Next
        If WithData Then
            St.Append(S + "<Slice Nom=""" + System.Security.SecurityElement.Escape(Nom) + """>" & vbNewLine)
            St.Append(GetXMLData(niveau + 1))
            MyXML.SetBalise(St, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(CInt(Me.Coord1.X), CInt(Me.Coord1.Y))))
            MyXML.SetBaliseFerme(St, niveau, "Slice")
        Else
            St.Append(S + "<Slice Nom=""" + System.Security.SecurityElement.Escape(Nom) + """/>" & vbNewLine)
        End If
        Return St.ToString
    End Function

    ''' <summary>
    ''' Writes the current style, without data, to "COULEURS.Graph.Slice." + Nom + ".xml" as
    ''' resolved by RenvoiFichier. FileMode.Create overwrites an existing file of that name. The
    ''' item then takes the name, and GetListe(True) rebuilds the name list and previews so the new
    ''' style appears at once.
    ''' </summary>
    Public Overloads Sub SaveXML(ByVal Nom As String)
        Dim NomF As String
        NomF = RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
        NomF &= ".xml"
        Dim FIO As New System.IO.FileStream(NomF, IO.FileMode.Create)
        Dim SW As New System.IO.StreamWriter(FIO)
        SW.Write(Me.GetXML(True, 0, False))
        SW.Close()
        FIO.Close()
        Me.Nom = Nom
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing if the file is missing, cannot be parsed or SetXML throws. DTDs are refused and no external
    ''' resolver is used.
    ''' </summary>
    Public Shared Shadows Function OpenPath(ByVal Path As String, ByVal Nom As String) As MySlice
        ' Built with HasInit = False so the container does not load a style of its own before
        ' SetXML fills it.
        Dim BoardC As New MySlice(False)
        If IO.File.Exists(Path) Then
            Dim FIO As New System.IO.FileStream(Path, IO.FileMode.Open)
            Try
                Dim xPathDoc As New System.Xml.XPath.XPathDocument(System.Xml.XmlReader.Create(FIO, New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Prohibit, .XmlResolver = Nothing}))
                BoardC.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                ' The stream is closed before returning Nothing so a failed parse does not keep
                ' the file locked.
                FIO.Close()
                Return Nothing
            End Try
            FIO.Close()
            Return BoardC
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes a whole item, data included, from a byte buffer. Any exception from GetFromBytes
    ''' yields Nothing instead of a partial item.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MySlice
        Dim Board As New MySlice
        Try
            Board.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Board
    End Function

    ''' <summary>
    ''' Embedded resources are checked before user files, so a user file with the same name as a
    ''' resource is never loaded by this method. Both branches set Nom to the requested name,
    ''' whatever the stored content says. It returns Nothing when the name matches neither source or
    ''' the user file fails to parse.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal Nom As String) As MySlice
        If IsAssembly(Nom) Then
            Dim Courante As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim M As MySlice
            Using S As IO.Stream = Courante.GetManifestResourceStream(GetAssemblyName(Nom))
                M = Open(S, Nom)
            End Using
            M.Nom = Nom
            Return M
        Else
            Dim NomF As String
            NomF = RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
            NomF &= ".xml"
            Dim M As MySlice = OpenPath(NomF, Nom)
            If M IsNot Nothing Then
                M.Nom = Nom
                Return M
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The reader refuses DTDs and uses no resolver. XML that is not well formed throws from the
    ''' XPathDocument constructor outside the Try, while errors raised by SetXML yield Nothing.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MySlice
        Dim xPathDoc As System.Xml.XPath.XPathDocument
        Using Reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(IOStream, New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Prohibit, .XmlResolver = Nothing})
            xPathDoc = New System.Xml.XPath.XPathDocument(Reader)
        End Using
        Dim Schema As New MySlice(False)
        Try
            Schema.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Schema
    End Function

    ''' <summary>
    ''' A name exists when it is an embedded style or a user file that actually parses, so a corrupt
    ''' user file counts as absent.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Scans the COULEURS folder for *.xml files whose name without extension starts with
    ''' "Graph.Slice." and whose remainder equals Nom, ignoring case. For example,
    ''' "graph.slice.Bleu.xml" matches Nom "BLEU". A match counts only if OpenPath can load the
    ''' file, so a malformed file is treated as missing. It returns False when the COULEURS entry or
    ''' the folder does not exist.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim DirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim FInfos() As System.IO.FileInfo = DirInfo.GetFiles("*.xml")
                If FInfos.Length > 0 Then
                    For Each FInfo As System.IO.FileInfo In FInfos
                        Dim NomFichier As String = FInfo.Name.Substring(0, FInfo.Name.LastIndexOf("."))
                        If NomFichier.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                            NomFichier = NomFichier.Substring(GetNameSpace.Length)
                            If NomFichier.ToUpper = Nom.ToUpper Then
                                'lecture
                                Dim NomF As String
                                NomF = RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
                                NomF &= ".xml"
                                Dim M As MySlice = OpenPath(NomF, Nom)
                                If M IsNot Nothing Then Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resource names have the form "&lt;assembly name&gt;.Graph.Slice.&lt;Nom&gt;.xml". The last
    ''' four characters are cut off and the rest is compared without regard to case, so Nom "defaut"
    ''' matches a resource ending in "Graph.Slice.Defaut.xml".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim Courante As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ress() As String = Courante.GetManifestResourceNames()
        For Each Ree As String In Ress
            Dim RR As String = Ree.Remove(Ree.Length - 4, 4)
            If ((RR.ToUpper = Courante.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper + Nom.ToUpper) And (Ree.ToUpper.EndsWith(".XML"))) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same matching as IsAssembly, but it returns the exact resource name needed by
    ''' GetManifestResourceStream, or an empty string when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim Courante As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ress() As String = Courante.GetManifestResourceNames()
        For Each Ree As String In Ress
            Dim RR As String = Ree.Remove(Ree.Length - 4, 4)
            If ((RR.ToUpper = Courante.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper + Nom.ToUpper) And (Ree.ToUpper.EndsWith(".XML"))) Then Return Ree
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The cache is rebuilt when Reinit is set or on the first call. Embedded names come first,
    ''' then user file names not already present; that check is case-sensitive, so the same name in
    ''' a different case appears twice. The list is sorted and the previews are redrawn. A copy is
    ''' returned so callers cannot change the shared cache.
    ''' </summary>
    Public Shared Shadows Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Or Liste Is Nothing Then
            Liste = New List(Of String)
            Dim Courante As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim Ress() As String = Courante.GetManifestResourceNames()
            For Each Ree As String In Ress
                If ((Ree.ToUpper.StartsWith(Courante.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper)) And (Ree.ToUpper.EndsWith(".XML"))) Then
                    Dim NomF As String = Ree.Remove(Ree.Length - 4, 4)
                    ' Removes "<assembly name>." and the namespace prefix by length, leaving the
                    ' bare style name, for example "Defaut".
                    NomF = NomF.Remove(0, Courante.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(NomF)
                End If
            Next

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim DirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    Dim FInfos() As System.IO.FileInfo = DirInfo.GetFiles("*.xml")
                    If FInfos.Length > 0 Then
                        For Each FInfo As System.IO.FileInfo In FInfos
                            Dim Ext As String = FInfo.Extension.ToUpper
                            Select Case Ext
                                Case ".XML"
                                    If (FInfo.Name.ToUpper.StartsWith(GetNameSpace.ToUpper)) Then
                                        ' The style name lies between the prefix and the last dot,
                                        ' so "Graph.Slice.Rouge.xml" gives "Rouge".
                                        If Not Liste.Contains(FInfo.Name.Substring(GetNameSpace.Length, FInfo.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                            Liste.Add(FInfo.Name.Substring(GetNameSpace.Length, FInfo.Name.LastIndexOf(".") - GetNameSpace.Length))
                                        End If
                                    End If
                            End Select
                        Next
                    End If
                End If
            End If
            ' Sorting happens before DrawListe so that the previews keep the same order as the
            ' names.
            Liste.Sort()
            DrawListe()
        End If
        Dim Listee As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            Listee.Add(Liste(i))
        Next
        Return Listee
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ' Each preview builds a MySlice by name, which loads that style again from its
            ' resource or file, so rebuilding the list costs one load per style.
            ImageListeImages.Add(New MySlice(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones so callers can dispose of or change the bitmaps without touching the cache.
    ''' ImageListeImages is filled only through GetListe, so GetListe must run first.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim Liste As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1
            Liste.Add(CType(ImageListeImages(i).Clone, Bitmap))
        Next
        Return Liste
    End Function

#End Region

#Region "Propriétés"
    Public Overrides ReadOnly Property Type() As Graph.IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Slice
        End Get
    End Property


    ''' <summary>
    ''' Exposes the item itself as its style in the property grid. Setting a style copies only its
    ''' style part through GetProprietesFromOpen and takes its name. Nothing is ignored.
    ''' </summary>
    <Description("Style des slice"), Category("Apparence")> _
    <TypeConverter(GetType(TypeConverters.MySliceConverter)), Editor(GetType(TypeConverters.MySliceConverterEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Style() As MySlice
        Get
            Return Me
        End Get
        Set(ByVal value As MySlice)
            If value IsNot Nothing Then
                GetProprietesFromOpen(value)
                Me.Nom = value.Nom
            End If
        End Set
    End Property

    <Description("Rayon des camemberts"), Category("Position")> Public Property Rayon() As Single
        Get
            Return mR
        End Get
        Set(ByVal value As Single)
            mR = value
        End Set
    End Property

    <Description("Camemberts 3D"), Category("3D")> Public Property Is3D() As Boolean
        Get
            Return mIs3D
        End Get
        Set(ByVal value As Boolean)
            mIs3D = value
        End Set
    End Property

    <Description("Epaisseur"), Category("3D")> Public Property Epaisseur3D() As Int16
        Get
            Return mEpaisseur3D
        End Get
        Set(ByVal value As Int16)
            mEpaisseur3D = value
        End Set
    End Property


    <Description("Inclinaison"), Category("3D")> Public Property Inclinaison() As Int16
        Get
            Return mInclinaison3D
        End Get
        Set(ByVal value As Int16)
            mInclinaison3D = value
        End Set
    End Property

    <Description("Extrusion"), Category("Position")> Public Property Extrusion() As Int16
        Get
            Return mExtrusion
        End Get
        Set(ByVal value As Int16)
            mExtrusion = value
        End Set
    End Property

    <Description("Labels dans les camemberts"), Category("Texte")> Public Property IsLabelIN() As Boolean
        Get
            Return mIsLabelIN
        End Get
        Set(ByVal value As Boolean)
            mIsLabelIN = value
        End Set
    End Property

    <Description("Labels des camemberts en pct"), Category("Texte")> Public Property IsLabelPCT() As Boolean
        Get
            Return mIsLabelPCT
        End Get
        Set(ByVal value As Boolean)
            mIsLabelPCT = value
        End Set
    End Property

#End Region

#Region "Affichage"
    ''' <summary>
    ''' The rectangle must be recomputed on each draw because it depends on the centre, the radius,
    ''' Unite and the 3D tilt, any of which may have changed.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        Me.InitRectangle()
        Me.DrawSlice(g)
    End Sub

    ''' <summary>
    ''' Draws one slice per abscissa index, taking its start angle from series 0 and its end angle
    ''' from series 1, in degrees. An index is skipped when either value is missing, and nothing is
    ''' drawn unless both series are numeric. In 3D, the floor pass and then the wall pass are
    ''' painted before the common top-face pass, so the top faces cover them. Angles are negated
    ''' because screen Y grows downward, which makes increasing angles run counterclockwise on
    ''' screen.
    ''' </summary>
    Public Sub DrawSlice(ByVal g As Graphics)
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Exit Sub
        Dim GrS As Drawing2D.GraphicsState = g.Save
        ' Everything is drawn relative to RectCentre through this translation. The saved state GrS
        ' restores both the clip and the transform at the end.
        Me.ExcludeMarge(g)
        Dim Matrix As New Drawing2D.Matrix
        Matrix.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(Matrix)
        Dim RectImpression As Rectangle = New Rectangle(CInt(RectVrai.X), CInt(RectVrai.Y), CInt(RectVrai.Width), CInt(RectVrai.Height))
        If RectImpression.Width < 1 Or RectImpression.Height < 1 Then
            Matrix.Dispose()
            g.Restore(GrS)
            Exit Sub
        End If
        ' The series dictionary is copied into an array so the first two series can be addressed
        ' by position.
        Dim Valeurs(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim NumSerie As Integer = 0
        For Each E As DictionaryEntry In Me.mSeries.mSeries
            Valeurs(NumSerie) = CType(E.Value, MySerie)
            NumSerie += 1
        Next
        If Me.mIs3D Then
            If Valeurs.Length > 1 Then
                Dim SerieA As MySerie = Valeurs(0)
                Dim SerieB As MySerie = Valeurs(1)
                If SerieA.IsNumeric And SerieB.IsNumeric Then
                    Dim i As Integer
                    For i = 0 To SerieA.Count() - 1
                        Dim Abs As MyValue = Me.mSeries.mX(i)
                        Dim Valeur1 As MyValue = SerieA(i)
                        Dim Valeur2 As MyValue = SerieB(i)
                        Dim bord As MyValue = Me.mSeries.mBounds(i)
                        If Not (Valeur1.mIsMissing Or Valeur2.mIsMissing) Then
                            Dim b As Double = 0
                            If bord IsNot Nothing Then
                                ' A numeric bound gives the slice its own radius: b = mR - bound
                                ' shrinks the ellipse by Unite * b in total, centred. For example,
                                ' mR = 10, bound 8 and Unite.X = 5 give b = 2, so the width
                                ' shrinks by 10 and X moves 5 to the right.
                                If Not bord.mIsMissing And Me.mSeries.mBounds.IsNumeric Then
                                    b = mR - bord.Valeur
                                End If
                            End If
                            Dim Back As MyBackground = GetBack(i).Clone

                            Dim EA As Double = Valeur1.Valeur
                            Dim EB As Double = Valeur2.Valeur
                            ' Decal is a square of side mExtrusion centred on the origin, so its
                            ' point at the mid-angle is the extrusion offset. With mExtrusion =
                            ' 20, EA = 0 and EB = 90, the mid-angle -45 gives about (7, -7),
                            ' pushing the slice up and to the right.
                            Dim Decal As New Rectangle(CInt(-mExtrusion / 2), CInt(-mExtrusion / 2), CInt(mExtrusion), CInt(mExtrusion))
                            Dim Cent As Drawing.Point = GetPositionFromAngle(-(EA + EB) / 2, Decal)
                            ' Floor pass: the same ellipse as the top face, moved down by
                            ' mEpaisseur3D pixels.
                            Dim R As Rectangle = New Rectangle(CInt(RectImpression.X + Cent.X + Unite.X * b / 2), CInt(RectImpression.Y + Cent.Y + Me.mEpaisseur3D + Unite.Y * b / 2), CInt(RectImpression.Width - Unite.X * b), CInt(RectImpression.Height - Unite.Y * b))
                            Dim g2 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                            Dim R1, R2 As Single
                            ' Arc angles are converted from the parametric angles used by
                            ' GetPositionFromAngle into the angles of those same points as seen
                            ' from the ellipse centre, so the arc ends meet the radial lines to
                            ' Pa1 and Pa2.
                            R1 = GetEllipseAngleFromAngle(-EA, R)
                            R2 = GetEllipseAngleFromAngle(-EB, R)
                            Dim Pa1, Pc, Pa2 As Point
                            Pa1 = GetPositionFromAngle(-EA, R)
                            Pc = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
                            Pa2 = GetPositionFromAngle(-EB, R)
                            g2.AddArc(R, R1, R2 - R1)
                            Dim Po As PointF = g2.GetLastPoint
                            g2.AddLine(Pa2, Pc)
                            g2.AddLine(Pc, Pa1)
                            Back.Interieur.Draw(g, g2)
                            Me.mBack.Bord.Draw(g, g2, True)
                            g2.Dispose()
                        End If
                    Next
                End If
            End If
            ' The wall pass excludes each wall from the clip once it is painted. GrSe confines
            ' those exclusions to this pass, so the top faces drawn afterwards are not clipped by
            ' them.
            Dim GrSe As Drawing2D.GraphicsState = g.Save
            If Valeurs.Length > 1 Then
                Dim SerieA As MySerie = Valeurs(0)
                Dim SerieB As MySerie = Valeurs(1)
                If SerieA.IsNumeric And SerieB.IsNumeric Then
                    Dim i As Integer
                    For i = 0 To SerieA.Count() - 1
                        Dim Abs As MyValue = Me.mSeries.mX(i)
                        Dim Valeur1 As MyValue = SerieA(i)
                        Dim Valeur2 As MyValue = SerieB(i)
                        Dim bord As MyValue = Me.mSeries.mBounds(i)
                        If Not (Valeur1.mIsMissing Or Valeur2.mIsMissing) Then
                            Dim b As Double = 0
                            If bord IsNot Nothing Then
                                If Not bord.mIsMissing And Me.mSeries.mBounds.IsNumeric Then
                                    b = mR - bord.Valeur
                                End If
                            End If
                            Dim Back As MyBackground = GetBack(i).Clone
                            Dim EA As Double = Valeur1.Valeur
                            Dim EB As Double = Valeur2.Valeur
                            Dim Decal As New Rectangle(CInt(-mExtrusion / 2), CInt(-mExtrusion / 2), CInt(mExtrusion), CInt(mExtrusion))
                            Dim Cent As Drawing.Point = GetPositionFromAngle(-(EA + EB) / 2, Decal)
                            ' R is the top face ellipse and R1 is the floor ellipse. The walls
                            ' join matching points on the two.
                            Dim R As Rectangle = New Rectangle(CInt(RectImpression.X + Cent.X + Unite.X * b / 2), CInt(RectImpression.Y + Cent.Y + Unite.Y * b / 2), CInt(RectImpression.Width - Unite.X * b), CInt(RectImpression.Height - Unite.Y * b))
                            Dim R1 As New Rectangle(CInt(RectImpression.X + Cent.X + Unite.X * b / 2), CInt(RectImpression.Y + Cent.Y + Me.mEpaisseur3D + Unite.Y * b / 2), CInt(RectImpression.Width - Unite.X * b), CInt(RectImpression.Height - Unite.Y * b))
                            Dim PA1, PA2, PB1, PB2 As Point
                            PA1 = GetPositionFromAngle(-EB, R)
                            PA2 = GetPositionFromAngle(-EB, R1)
                            PB2 = GetPositionFromAngle(-EA, R1)
                            PB1 = GetPositionFromAngle(-EA, R)
                            Dim PcA As New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
                            Dim PcB As New Point(CInt(R1.X + R1.Width / 2), CInt(R1.Y + R1.Height / 2))
                            Dim R_R1, R1_R As Single
                            R_R1 = GetEllipseAngleFromAngle(-EA, R1)
                            R1_R = GetEllipseAngleFromAngle(-EB, R1)
                            Dim GR As Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                            ' The outer wall runs along the top arc from the start edge to the end
                            ' edge, drops to the floor, runs back along the floor arc and closes.
                            ' It is filled with the slice colour darkened by MyColor.Assombrir.
                            GR.AddArc(R, R_R1, R1_R - R_R1)
                            Dim Po As PointF = GR.GetLastPoint
                            GR.AddLine(PA1, PA2)
                            GR.AddArc(R1, R1_R, R_R1 - R1_R)
                            GR.AddLine(PB2, PB1)
                            ' The darkening is applied to the cloned background, so the shared
                            ' style colour stays unchanged for the top face and for later slices.
                            Back.Interieur.Col1 = MyColor.Assombrir(Back.Interieur.Col1, 100)
                            Back.Interieur.Draw(g, GR)
                            Dim Region As New System.Drawing.Region(GR)
                            ' Excluding the painted wall from the clip keeps walls drawn later
                            ' from covering it.
                            g.ExcludeClip(Region)
                            Region.Dispose()
                            GR.Dispose()
                            GR = New Drawing2D.GraphicsPath
                            ' Radial wall on the end-angle side: the quadrilateral from the rim
                            ' point PA1 down to PA2, in to the floor centre PcB and back up to the
                            ' top centre PcA.
                            GR.AddLine(PA1, PA2)
                            GR.AddLine(PA2, PcB)
                            GR.AddLine(PcB, PcA)
                            GR.AddLine(PcA, PA1)
                            Back.Interieur.Draw(g, GR)
                            ' This face is excluded from the clip only when the start edge's
                            ' ellipse angle lies in (-90, 0], the upper right quarter on screen.
                            ' Otherwise later faces may paint over it.
                            If R_R1 <= 0 And R_R1 > -90 Then
                                Dim Region2 As New System.Drawing.Region(GR)
                                g.ExcludeClip(Region2)
                                Region2.Dispose()
                            End If
                            GR.Dispose()
                            GR = New Drawing2D.GraphicsPath
                            ' Radial wall on the start-angle side. It is painted but never
                            ' excluded from the clip.
                            GR.AddLine(PB2, PB1)
                            GR.AddLine(PB1, PcA)
                            GR.AddLine(PcA, PcB)
                            GR.AddLine(PcB, PB2)

                            Back.Interieur.Draw(g, GR)
                            ' The three vertical edges are stroked with the border style so that
                            ' adjacent walls stay distinct.
                            Me.mBack.Bord.DrawLine(g, CSng(PA1.X), CSng(PA1.Y), CSng(PA2.X), CSng(PA2.Y))
                            Me.mBack.Bord.DrawLine(g, CSng(PB2.X), CSng(PB2.Y), CSng(PB1.X), CSng(PB1.Y))
                            Me.mBack.Bord.DrawLine(g, CSng(PcA.X), CSng(PcA.Y), CSng(PcB.X), CSng(PcB.Y))
                            GR.Dispose()
                        End If
                    Next
                End If
            End If
            g.Restore(GrSe)
        End If
        ' Top-face pass, run in both 2D and 3D, on the ellipse without the thickness offset, so in
        ' 3D it covers the floor and the inner parts of the walls.
        If Valeurs.Length > 1 Then
            Dim SerieA As MySerie = Valeurs(0)
            Dim SerieB As MySerie = Valeurs(1)
            If SerieA.IsNumeric And SerieB.IsNumeric Then
                Dim i As Integer
                For i = 0 To SerieA.Count() - 1
                    Dim Abs As MyValue = Me.mSeries.mX(i)
                    Dim Valeur1 As MyValue = SerieA(i)
                    Dim Valeur2 As MyValue = SerieB(i)
                    Dim bord As MyValue = Me.mSeries.mBounds(i)
                    If Not (Valeur1.mIsMissing Or Valeur2.mIsMissing) Then
                        Dim b As Double = 0
                        If bord IsNot Nothing Then
                            If Not bord.mIsMissing And Me.mSeries.mBounds.IsNumeric Then
                                b = mR - bord.Valeur
                            End If
                        End If
                        Dim Back As MyBackground = GetBack(i).Clone
                        Dim EA As Double = Valeur1.Valeur
                        Dim EB As Double = Valeur2.Valeur
                        Dim Decal As New Rectangle(CInt(-mExtrusion / 2), CInt(-mExtrusion / 2), CInt(mExtrusion), CInt(mExtrusion))
                        Dim Cent As Drawing.Point = GetPositionFromAngle(-(EA + EB) / 2, Decal)
                        Dim R As Rectangle = New Rectangle(CInt(RectImpression.X + Cent.X + Unite.X * b / 2), CInt(RectImpression.Y + Cent.Y + Unite.Y * b / 2), CInt(RectImpression.Width - Unite.X * b), CInt(RectImpression.Height - Unite.Y * b))

                        Dim Pa1, Pc, Pa2 As Point
                        Pa1 = GetPositionFromAngle(-EB, R)
                        Pc = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
                        Pa2 = GetPositionFromAngle(-EA, R)
                        Dim R1, R2 As Single
                        R1 = GetEllipseAngleFromAngle(-EA, R)
                        R2 = GetEllipseAngleFromAngle(-EB, R)
                        Dim g2 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
                        g2.AddArc(R, R1, R2 - R1)
                        Dim Po As PointF = g2.GetLastPoint
                        g2.AddLine(Pa1, Pc)
                        g2.AddLine(Pc, Pa2)
                        Back.Interieur.Draw(g, g2)
                        Me.mBack.Bord.Draw(g, g2, True)
                        g2.Dispose()
                    End If
                Next
            End If
        End If
        Matrix.Dispose()
        ' Labels are drawn after the state is restored because DrawValuesLabels sets up its own
        ' translation and must not inherit the clip changes.
        g.Restore(GrS)
        If Me.mIsValuesLabel Then
            Me.DrawValuesLabels(g)
        End If
    End Sub
    ''' <summary>
    ''' Places one label per slice along its mid-angle, measured from the extruded slice centre, at
    ''' 2/3 of the radius inside or 1.1 times the radius outside. Rects holds the union of labels
    ''' already drawn. A label whose region meets that union is skipped, so overlapping labels are
    ''' dropped in index order rather than drawn on top of each other. Labels use the full radius mR
    ''' and ignore per-slice bounds.
    ''' </summary>
    Public Sub DrawValuesLabels(ByVal g As Graphics)
        Dim Rects As New Region
        Rects.MakeEmpty()
        Dim visibleClip As RectangleF = g.VisibleClipBounds
        Dim GrS As Drawing2D.GraphicsState = g.Save
        Dim Matrix As New Drawing2D.Matrix
        Matrix.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(Matrix)
        Dim Valeurs(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim NumSerie As Integer = 0
        For Each E As DictionaryEntry In Me.mSeries.mSeries
            Valeurs(NumSerie) = CType(E.Value, MySerie)
            NumSerie += 1
        Next
        Dim R As Rectangle = New Rectangle(CInt(RectVrai.X), CInt(RectVrai.Y), CInt(RectVrai.Width), CInt(RectVrai.Height))
        If Valeurs.Length > 1 Then
            Dim SerieA As MySerie = Valeurs(0)
            Dim SerieB As MySerie = Valeurs(1)
            If SerieA.IsNumeric And SerieB.IsNumeric Then
                Dim i As Integer
                For i = 0 To SerieA.Count() - 1
                    Dim Abs As MyValue = Me.mSeries.mX(i)
                    Dim Valeur1 As MyValue = SerieA(i)
                    Dim Valeur2 As MyValue = SerieB(i)
                    If Not (Valeur1.mIsMissing Or Valeur2.mIsMissing) Then
                        Dim D As Integer = 0
                        Dim H As Integer = 0
                        Dim EA As Double = Valeur1.Valeur
                        Dim EB As Double = Valeur2.Valeur
                        Dim Decal As New Rectangle(CInt(-Me.mExtrusion / 2), CInt(-Me.mExtrusion / 2), CInt(Me.mExtrusion), CInt(Me.mExtrusion))
                        Dim Cent As Point = GetPositionFromAngle(-(EA + EB) / 2, Decal)
                        Dim Rec As New Rectangle(R.X + Cent.X, R.Y + Cent.Y, R.Width, R.Height)
                        Dim RecCent As Point = New Point(CInt(Rec.X + Rec.Width / 2), CInt(Rec.Y + Rec.Height / 2))
                        If Me.mIsLabelIN Then
                            Dim DecalLab As New Rectangle(CInt(-2.0 / 3.0 * mR * Unite.X), CInt(-2.0 / 3.0 * mR * Unite.Y), CInt(4.0 / 3.0 * mR * Unite.X), CInt(4.0 / 3.0 * mR * Unite.Y))
                            Dim CentLab As Point = GetPositionFromAngle(-(EA + EB) / 2, DecalLab)
                            D = CentLab.X + RecCent.X
                            H = CentLab.Y + RecCent.Y
                        Else
                            Dim DecalLab As New Rectangle(CInt(-1.1 * mR * Unite.X), CInt(-1.1 * mR * Unite.Y), CInt(2.2 * mR * Unite.X), CInt(2.2 * mR * Unite.Y))
                            Dim CentLab As Point = GetPositionFromAngle(-(EA + EB) / 2, DecalLab)
                            D = CentLab.X + RecCent.X
                            H = CentLab.Y + RecCent.Y
                        End If
                        Dim STexte As String = ""
                        ' When the legend is hidden, the abscissa value goes into the label on its
                        ' own line so each slice can still be identified.
                        If Me.mLegend.mIsLegende = False Then
                            STexte = Abs.Valeur.ToString + vbNewLine
                        End If
                        If Me.mIsLabelPCT Then

                            ' The share is the angular span over 360 degrees: EA = 0 and EB = 90
                            ' give 0.25, shown as "25.0%".
                            Dim PCT As Double = Math.Abs(EA - EB) / 360
                            STexte &= PCT.ToString("0.0%")
                        Else
                            STexte &= SerieA.GetLabel(i)
                        End If

                        Me.PoliceValeurs.MacroTexte = STexte
                        Dim Region As Region = Me.PoliceValeurs.GetRegion(g, D, H)
                        Dim RR As Region = Rects.Clone
                        RR.Intersect(Region)
                        Dim M As RectangleF = RR.GetBounds(g)
                        ' An empty intersection has zero bounds, which means there is no overlap
                        ' with earlier labels; only then is the label drawn and added to Rects.
                        If Not (M.Width > 0 And M.Height > 0) Then
                            PoliceValeurs.Draw(g, D, H)
                            Rects.Union(Region)
                        End If
                        RR.Dispose()
                        Region.Dispose()
                    End If
                Next
            End If
        End If
        Matrix.Dispose()
        g.Restore(GrS)
    End Sub


#Region "Legend"

    ''' <summary>
    ''' Draws the legend box, then one marker and one text row per non-missing value of the first
    ''' series, using the same GetBack(i) colour as the matching slice. PosY starts at the top
    ''' margin and advances by the marker height plus mEspacePuce for each row drawn. As in the
    ''' chart, at least two series are required, but only series 0 is checked for missing values.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Exit Sub
        Dim LegendeRect As Rectangle = Me.mLegend.GetBounds(g, Me)
        mLegend.Back.Interieur.DrawRectangle(g, LegendeRect)
        Dim Valeurs(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim NumSerie As Integer = 0
        For Each E As DictionaryEntry In Me.mSeries.mSeries
            Valeurs(NumSerie) = CType(E.Value, MySerie)
            NumSerie += 1
        Next
        If Valeurs.Length > 1 Then
            Dim Serie As MySerie = Valeurs(0)
            Dim PosY As Integer = Me.mLegend.mMargeHautBas.X + LegendeRect.Y
            If Serie.IsNumeric Then
                Dim i As Integer
                For i = 0 To Serie.Count() - 1
                    Dim Abs As MyValue = Me.mSeries.mX(i)
                    Dim Valeur As MyValue = Serie(i)
                    If Not Valeur.mIsMissing Then
                        Dim Back As MyBackground = GetBack(i).Clone
                        Dim Rect As New Rectangle(LegendeRect.X + mLegend.mMargeGaucheDroite.X, PosY, Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height)
                        mLegend.DrawPuce(g, Back, Rect)
                        ' The text box starts 10 pixels to the right of the marker and is widened
                        ' vertically by mEspacePuce, half above the row, so the text is centred on
                        ' the marker.
                        Dim RTEXT As Rectangle = New Rectangle(LegendeRect.X + mLegend.mMargeGaucheDroite.X + 10 + Me.mLegend.mSizePuce.Width, CInt(PosY - Me.mLegend.mEspacePuce / 2), LegendeRect.Width - 10 - Me.mLegend.mMargeGaucheDroite.X - Me.mLegend.mMargeGaucheDroite.Y - Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce)
                        Me.mLegend.mT.DrawLegende(g, CStr(Abs.Valeur), RTEXT)
                        PosY = PosY + Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce
                    End If
                Next
            End If
        End If

        mLegend.Back.Bord.DrawRectangle(g, LegendeRect)
    End Sub
    ''' <summary>
    ''' Returns the widest abscissa text over the rows that DrawLegende draws, measured with the
    ''' legend font. Measuring goes through mLegend.mT.Texte, so that text is left holding the last
    ''' abscissa. It returns 0 when there are no series or no abscissas.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0
        Dim MaxWidth As Integer = 0
        Dim Valeurs(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim NumSerie As Integer = 0
        For Each E As DictionaryEntry In Me.mSeries.mSeries
            Valeurs(NumSerie) = CType(E.Value, MySerie)
            NumSerie += 1
        Next
        If Valeurs.Length > 1 Then
            Dim Serie As MySerie = Valeurs(0)
            If Serie.IsNumeric Then
                Dim i As Integer
                For i = 0 To Serie.Count() - 1
                    Dim Abs As MyValue = Me.mSeries.mX(i)
                    Dim Valeur As MyValue = Serie(i)
                    If Not Valeur.mIsMissing Then
                        Dim Back As MyBackground = GetBack(i).Clone
                        mLegend.mT.Texte = Abs.Valeur.ToString
                        Dim size As SizeF = Me.mLegend.mT.GetSize(g)
                        If MaxWidth < size.Width Then MaxWidth = CInt(size.Width)
                    End If
                Next
            End If
        End If
        Return MaxWidth
    End Function
    ''' <summary>
    ''' Counts the legend rows with the same rules as DrawLegende: non-missing values of the first
    ''' numeric series, with at least two series present.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0
        Dim Res As Integer = 0
        Dim Valeurs(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim NumSerie As Integer = 0
        For Each E As DictionaryEntry In Me.mSeries.mSeries
            Valeurs(NumSerie) = CType(E.Value, MySerie)
            NumSerie += 1
        Next
        If Valeurs.Length > 1 Then
            Dim Serie As MySerie = Valeurs(0)
            If Serie.IsNumeric Then
                Dim i As Integer
                For i = 0 To Serie.Count() - 1
                    Dim Abs As MyValue = Me.mSeries.mX(i)
                    Dim Valeur As MyValue = Serie(i)
                    If Not Valeur.mIsMissing Then
                        Res += 1
                    End If
                Next
            End If
        End If
        Return Res
    End Function
#End Region

#End Region

#Region "Fonctions de la classe"
    ''' <summary>
    ''' Returns the point at parametric angle A, in degrees, on the ellipse inscribed in R. On R =
    ''' (0, 0, 100, 50), A = 0 gives (100, 25) and A = -90 gives (50, 0), the top, since screen Y
    ''' grows downward.
    ''' </summary>
    Private Function GetPositionFromAngle(ByVal A As Double, ByVal R As Rectangle) As Point
        Dim X As Integer
        Dim Y As Integer
        Dim A1 As Double = MyANGLE.DegresToRadians(A)
        Dim Cos As Double = Math.Cos(A1)
        Dim Sin As Double = Math.Sin(A1)
        X = CInt(R.X + R.Width / 2 + Cos * R.Width / 2)
        Y = CInt(R.Y + R.Height / 2 + Sin * R.Height / 2)
        Dim PB As New Point(X, Y)
        Return PB
    End Function

    ''' <summary>
    ''' Converts parametric angle A into the angle, seen from the centre of R, of the point that
    ''' GetPositionFromAngle returns, using atan2(sin * H / W, cos). For R 200 by 100, A = -45 gives
    ''' about -26.57. A is first brought into [-180, 180], counting the turns removed, and those
    ''' turns are added back afterwards, so A = -400 is handled as -40 and about -22.76 becomes
    ''' about -382.76. When cos is exactly 0 it returns ±90 directly.
    ''' </summary>
    Private Function GetEllipseAngleFromAngle(ByVal A As Double, ByVal R As Rectangle) As Single
        Dim Cpt As Integer = 0
        Dim Cpt1 As Integer = 0
        While A < -180
            A = A + 360
            Cpt += 1
        End While
        While A > 180
            A = A - 360
            Cpt1 += 1
        End While
        Dim A1 As Double = MyANGLE.DegresToRadians(A)
        Dim Cos As Double = Math.Cos(A1)
        Dim Sin As Double = Math.Sin(A1)
        Dim B As Double = Sin * R.Height / R.Width
        A = MyANGLE.RadiansToDegres(Math.Atan2(B, Cos))
        For k As Integer = 1 To Cpt
            A = A - 360
        Next
        For k As Integer = 1 To Cpt1
            A = A + 360
        Next
        If Cos < 0.0 Then
            Return CSng(A)
        ElseIf Cos = 0.0 Then
            If Sin > 0 Then
                Return 90
            Else
                Return -90
            End If
        Else
            Return CSng(A)
        End If
    End Function


#End Region

#Region "Gestion des Collections"


#End Region

#Region "Interface avec MyMaster"
    ''' <summary>
    ''' Full copy used by the master: unlike GetProprietesFromOpen, it also takes the name, series,
    ''' data source, centre and radius. It throws if It is not a MySlice.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim SS As MySlice = CType(It, MySlice)
        Me.Nom = SS.Nom
        Me.mBack = SS.mBack.Clone
        Me.mSeries = CType(SS.mSeries.Clone, MyGraphSerie)
        Me.mDataSource = CType(SS.mDataSource.Clone, MyDataSource)
        Me.mSchema = SS.mSchema.Clone
        Me.mIsSchema = SS.mIsSchema
        Me.mLegend = SS.mLegend.Clone
        Me.Coord1 = SS.Coord1
        Me.Rayon = SS.mR
        Me.mEpaisseur3D = SS.mEpaisseur3D
        Me.mIs3D = SS.mIs3D
        Me.mExtrusion = SS.mExtrusion
        Me.mInclinaison3D = SS.mInclinaison3D
        Me.mIsLabelIN = SS.mIsLabelIN
        Me.mIsLabelPCT = SS.mIsLabelPCT
        Me.PoliceAbscisses = SS.PoliceAbscisses.Clone
        Me.mPoliceValeurs = SS.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = SS.mIsAbscisseLabel
        Me.mIsValuesLabel = SS.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Builds the syntax text from the base series syntax followed by the background line, one per
    ''' line.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim St As String
        St = Me.GetSyntaxeSerie & vbNewLine
        St &= Me.GetSyntaxeBackground & vbNewLine
        Return St
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        ' The background syntax lists only the border layer of ArrierePlan.
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function

    ''' <summary>
    ''' Computes RectVrai, the ellipse bounds in pixels around the centre, and Rect, the same bounds
    ''' divided by Rapport. In 3D the ellipse is flattened by mInclinaison3D at the top and at the
    ''' bottom, keeping the same centre. For example, mR = 10, Unite.Y = 5 and a tilt of 20 give a
    ''' height of 60 instead of 100, starting 30 above the centre. When the tilt is not smaller than
    ''' mR * Unite.Y, the full circle is used.
    ''' </summary>
    Public Sub InitRectangle()
        If Me.mIs3D Then
            If (Me.mR * Unite.Y - mInclinaison3D) > 0 Then
                Me.RectVrai = New RectangleF(Me.CoordX(Me.Coord1.X) - Me.mR * Unite.X, Me.CoordY(Me.Coord1.Y) - Me.mR * Unite.Y + mInclinaison3D, 2 * Me.mR * Me.Unite.X, 2 * (Me.mR * Me.Unite.Y - mInclinaison3D))
            Else
                Me.RectVrai = New RectangleF(Me.CoordX(Me.Coord1.X) - Me.mR * Me.Unite.X, Me.CoordY(Me.Coord1.Y) - Me.mR * Me.Unite.Y, 2 * Me.mR * Me.Unite.X, 2 * Me.mR * Me.Unite.Y)
            End If
        Else
            Me.RectVrai = New RectangleF(Me.CoordX(Me.Coord1.X) - Me.mR * Me.Unite.X, Me.CoordY(Me.Coord1.Y) - Me.mR * Me.Unite.Y, 2 * Me.mR * Me.Unite.X, 2 * Me.mR * Me.Unite.Y)
        End If
        Me.Rect = New Rectangle(CInt(Me.RectVrai.X / Me.Rapport.X), CInt(Me.RectVrai.Y / Me.Rapport.Y), CInt(Me.RectVrai.Width / Me.Rapport.X), CInt(Me.RectVrai.Height / Me.Rapport.Y))
    End Sub

    ''' <summary>
    ''' Hit test in pixel space: the mouse point is scaled by Rapport, and the ellipse bounds are
    ''' grown by mExtrusion / 2 on each side so that extruded slices count. The grown box, shifted
    ''' by RectCentre, is stored back into Rect, replacing the value set by InitRectangle. The test
    ''' uses the bounding box, not the pie shape.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) Then Return False
        Dim X1 As Single = x * Rapport.X
        Dim Y1 As Single = y * Rapport.Y
        Dim Coord As Rectangle = New Rectangle(CInt(Me.RectVrai.X - Me.mExtrusion / 2), CInt(Me.RectVrai.Y - Me.mExtrusion / 2), CInt(Me.RectVrai.Width + Me.mExtrusion), CInt(Me.RectVrai.Height + Me.mExtrusion))
        Me.Rect = New Rectangle(CInt(Coord.X + Me.RectCentre.X), CInt(Coord.Y + Me.RectCentre.Y), CInt(Coord.Width), CInt(Coord.Height))
        If Me.Rect.Contains(CInt(X1), CInt(Y1)) Then Return True
        Return False
    End Function

    Public Overrides Function GetFirstPoint() As PointF
        Return New PointF(Me.Coord1.X, Me.Coord1.Y)
    End Function

    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        ' The centre is kept in chart units, so the shift is applied directly to Coord1 and takes
        ' effect at the next InitRectangle.
        Me.Coord1 = New PointF(Me.Coord1.X + Trans.X, Me.Coord1.Y + Trans.Y)
    End Sub

    ''' <summary>
    ''' Converts a cosine and sine pair to an angle in degrees within [0, 360) by adding a full turn
    ''' to negative atan2 results. For example, cos 0 and sin -1 give 270.
    ''' </summary>
    Private Function GetAngle(ByVal Cosinus As Double, ByVal Sinus As Double) As Single
        Dim A As Single
        A = CSng(Math.Atan2(Sinus, Cosinus))
        If A < 0 Then A = A + CSng(2 * Math.PI)
        A = CSng((A / (Math.PI)) * 180)
        Return A
    End Function

#End Region

#Region "Clone"
    Public Overrides Function Clone() As Object
        ' New() runs the configured style lookup first, and every field copied below then replaces
        ' what it loaded. The layout rectangles, units and ratios are copied as well, so the clone
        ' hit-tests and draws in the same place before its next layout.
        Dim Res As New MySlice
        Res.Nom = Me.Nom
        Res.Groupe = Me.Groupe
        Res.mBack = Me.mBack.Clone
        Res.Rayon = Me.mR
        Res.mEpaisseur3D = Me.mEpaisseur3D
        Res.mIs3D = Me.mIs3D
        Res.mExtrusion = Me.mExtrusion
        Res.mInclinaison3D = Me.mInclinaison3D
        Res.mIsLabelIN = Me.mIsLabelIN
        Res.mIsLabelPCT = Me.mIsLabelPCT
        Res.mSchema = Me.mSchema.Clone
        Res.mSchemaBordure = Me.mSchemaBordure.Clone
        Res.mSeries = CType(Me.mSeries.Clone, MyGraphSerie)
        Res.mDataSource = CType(Me.mDataSource.Clone, MyDataSource)
        Res.mIsSchema = Me.mIsSchema
        Res.PoliceAbscisses = Me.PoliceAbscisses.Clone
        Res.mPoliceValeurs = Me.mPoliceValeurs.Clone
        Res.mIsAbscisseLabel = Me.mIsAbscisseLabel
        Res.mIsValuesLabel = Me.mIsValuesLabel
        Res.mLegend = Me.mLegend.Clone
        Res.RectCentre = Me.RectCentre
        Res.RectBas = Me.RectBas
        Res.RectGauche = Me.RectGauche
        Res.RectTitre = Me.RectTitre
        Res.Unite = Me.Unite
        Res.Coord1 = Me.Coord1
        Res.Coord2 = Me.Coord2
        Res.Min = Me.Min
        Res.Max = Me.Max
        Res.Rapport = Me.Rapport
        Res.RapportImpression = Me.RapportImpression
        Return Res
    End Function

#End Region

End Class
