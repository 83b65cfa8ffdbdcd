' Draws pie charts from a set of series, one slice per non-missing value of each numeric series,
' with optional 3D thickness, inclination, slice extrusion, value labels and a legend. Named
' styles are XML files, either embedded resources under the "Graph.Slice." prefix or user files in
' the COULEURS library folder. Open, OpenPath, NomExist and IsUserFile resolve a name, SetXML and
' GetXML read and write the XML, and GetProprietesFromOpen copies only style fields onto an
' instance. The shared Liste and ImageListeImages cache the style names and one preview per name,
' and GetListe rebuilds both. Draw runs InitRectangle to size the ellipse, then DrawPie paints a
' shadow pass, a side pass and a top pass, and finally DrawValuesLabels adds the labels. Every
' slice angle comes from cumulative percentages of its series sum.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.ComponentModel
Imports Selrazo.Parseur.GeoProjections
Imports System.Text
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Différences
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin

<Serializable()> _
Partial Public Class MyPie
    Inherits MyGraphItemSerie
    Implements ILegende
    'Camemberts

#Region "Variables"
    ''' <summary>
    ''' Radius in chart units; the pixel radius is mR * Unite. The HasInit constructor replaces this
    ''' with 10, but the name constructor leaves it at 1, because GetProprietesFromOpen does not
    ''' copy it.
    ''' </summary>
    Public mR As Single = 1 '= 10 par defaut
    Public mIs3D As Boolean = True
    ''' <summary>
    ''' Vertical pixel offset between the top face and the shadow face in 3D drawing, and so the
    ''' height of the side band.
    ''' </summary>
    Public mEpaisseur3D As Short = 20
    ''' <summary>
    ''' Pixels taken from the ellipse's half-height in 3D by InitRectangle, which flattens the pie
    ''' and moves its top edge down by the same amount.
    ''' </summary>
    Public mInclinaison3D As Short = 0
    ''' <summary>
    ''' Side of a square centred on the origin; each slice is pushed toward its mid-angle by a point
    ''' on the ellipse inscribed in that square. A value of 20 moves every slice 10 pixels outward.
    ''' </summary>
    Public mExtrusion As Short = 0
    ''' <summary>
    ''' True puts labels at 2/3 of the radius, inside the slice; False puts them at 11/10 of the
    ''' radius, outside it.
    ''' </summary>
    Public mIsLabelIN As Boolean = True
    ''' <summary>
    ''' True labels each slice with its share of the series sum; False uses Serie.GetLabel.
    ''' </summary>
    Public mIsLabelPCT As Boolean = True
#End Region
#Region "Partage"
    ''' <summary>
    ''' Sorted style names built by GetListe. DrawListe walks it to make previews, so the two lists
    ''' stay index-aligned.
    ''' </summary>
    Private Shared Liste As List(Of String)
    ''' <summary>
    ''' Set only by DrawListe, so it stays Nothing until GetListe has rebuilt the list at least
    ''' once.
    ''' </summary>
    Private Shared ImageListeImages As List(Of Bitmap)
#End Region
#Region "new..."
    ''' <summary>
    ''' With HasInit the instance takes the configured pie style if that name resolves, otherwise
    ''' the embedded "Defaut" style, and if neither exists it writes its own defaults as the
    ''' "Defaut" user file. The shared loaders call this with False, so that loading a style does
    ''' not try to load the configured style again and recurse.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        Back.Col1 = Color.Violet
        Back.IsDegrade = False
        Bord.Color1 = Color.SteelBlue
        ' Type is Pie, so the default series are those the series set defines for pies.
        mSeries.SetDefaultSerie(Type)
        mR = 10
        mIsSchema = True
        If HasInit Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Pie) Then
                Dim G As MyPie = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Pie)
                If Not G Is Nothing Then
                    Me.Nom = G.Nom
                    Me.GetProprietesFromOpen(G)
                End If
            Else
                ' The fallback is checked only as an embedded resource. If it is missing, SaveXML
                ' creates a user file and rebuilds the shared list and previews.
                If IsAssembly("Defaut") Then
                    Dim GBien As MyPie = Open("Defaut")
                    If Not GBien Is Nothing Then
                        Me.Nom = GBien.Nom
                        Me.GetProprietesFromOpen(GBien)
                    End If
                Else
                    SaveXML("Defaut")
                End If
            End If
        End If
    End Sub

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' This constructor does not apply the colours, default series or radius of the HasInit
    ''' constructor. When the name is unknown or fails to load, the instance keeps only what
    ''' MyBase.New sets, with mR at 1.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        MyBase.New()
        If NomExist(Nom) Then
            Dim G As MyPie = Open(Nom)
            If Not G Is Nothing Then
                Me.Nom = G.Nom
                Me.GetProprietesFromOpen(G)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Open(B, Index) builds a complete MyPie, and GetProprietesFrom then copies data, centre and
    ''' radius as well as style. If the bytes fail to load, this instance keeps its base state.
    ''' </summary>
    Public Sub New(ByVal B As Byte(), ByVal Index As Integer)
        MyBase.New()
        Dim C As MyPie = Open(B, Index)
        If Not C Is Nothing Then
            GetProprietesFrom(C)
        End If
    End Sub
#End Region
#Region "Implémentation"
    'Partie Abstraite
    Private Shared Function GetNameSpace() As String
        ' Shared prefix for resource names, user file names and list entries; changing it means
        ' existing files and resources no longer match any name.
        Return "Graph.Slice."
    End Function
    'Proprietes Serie specifique
    Public Overloads Sub GetProprietesFromOpen(ByVal C As MyPie)
        ' Copies style fields only; series, data source, Coord1, mR and Nom are left as they are.
        ' Egale compares this same set, so a freshly opened style compares equal to its stored
        ' file.
        mBack = C.mBack.Clone
        Me.mIs3D = C.mIs3D
        Me.mEpaisseur3D = C.mEpaisseur3D
        Me.mInclinaison3D = C.mInclinaison3D
        Me.mExtrusion = C.mExtrusion
        Me.mIsLabelIN = C.mIsLabelIN
        Me.mIsLabelPCT = C.mIsLabelPCT
        Me.mSchema = C.mSchema.Clone
        Me.mIsSchema = C.mIsSchema
        Me.mLegend = C.mLegend.Clone
        Me.PoliceAbscisses = C.PoliceAbscisses.Clone
        Me.mPoliceValeurs = C.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = C.mIsAbscisseLabel
        Me.mIsValuesLabel = C.mIsValuesLabel
    End Sub

    'Nommage
    Public Overrides Function IsNamed() As Boolean
        ' True only when the stored style with the current name still equals this instance. An
        ' empty name, an unknown name or any style change made after loading gives False.
        IsNamed = False
        If Me.Nom <> "" Then
            If NomExist(Me.Nom) Then
                Dim GNamed As MyPie = Open(Me.Nom)
                If GNamed.Egale(Me) Then
                    IsNamed = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Field-by-field comparison that stops at the first difference. It keeps in step with
    ''' GetProprietesFromOpen, so a field added to one must be added to the other, or IsNamed will
    ''' drift.
    ''' </summary>
    Public Function Egale(ByVal B As MyPie) As Boolean
        If Not mBack.Egale(B.mBack) Then Return False
        If Me.mIs3D <> B.mIs3D Then Return False
        If Me.mEpaisseur3D <> B.mEpaisseur3D Then Return False
        If Me.mInclinaison3D <> B.mInclinaison3D Then Return False
        If Me.mExtrusion <> B.mExtrusion Then Return False
        If Me.mIsLabelIN <> B.mIsLabelIN Then Return False
        If Me.mIsLabelPCT <> B.mIsLabelPCT Then Return False
        If Me.mIsSchema <> B.mIsSchema Then Return False
        If Not mSchema = B.mSchema Then Return False
        If Not mLegend.Egale(B.mLegend) Then Return False
        If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False
        If Me.mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If Me.mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function

    'XML
    Public Overrides Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' A Slice element that carries a Nom attribute is a reference: the style is loaded from
        ' its own file and only data, centre and radius are read here. If that named style cannot
        ' be opened, nothing at all is read, data included.
        Dim NameSlice As String = It.Current.GetAttribute("Nom", "")
        If NameSlice <> "" Then
            Nom = NameSlice
            Dim O As MyPie = Open(Nom)
            If Not O Is Nothing Then
                GetProprietesFromOpen(O)
                If WithData Then
                    ' The data is read after the style copy, because GetProprietesFromOpen does
                    ' not touch series, so the two do not overwrite each other.
                    SetXMLData(It)
                    Dim IIt As XPath.XPathNodeIterator = It.Current.Select("Centre")
                    If IIt.MoveNext Then Me.Coord1 = MyXML.GetPointFFromXML(IIt.Current.Value)
                    IIt = It.Current.Select("Rayon")
                    ' Single.Parse uses the current culture, like mR.ToString in GetXML, so the
                    ' radius round-trips only when both run under the same culture.
                    If IIt.MoveNext Then mR = Single.Parse(IIt.Current.Value)
                End If
            End If
        Else
            'item trouve, le plus haut:
            Dim IIt As XPath.XPathNodeIterator = It.Current.Select("Is3D")
            ' Unlike Background, Centre and Rayon, these six elements are read without checking
            ' the MoveNext result; GetXML writes all six every time.
            IIt.MoveNext()
            mIs3D = Boolean.Parse(IIt.Current.Value)
            IIt = It.Current.Select("Epaisseur3D")
            IIt.MoveNext()
            mEpaisseur3D = Short.Parse(IIt.Current.Value)
            IIt = It.Current.Select("Inclinaison3D")
            IIt.MoveNext()
            mInclinaison3D = Short.Parse(IIt.Current.Value)
            IIt = It.Current.Select("Extrusion")
            IIt.MoveNext()
            mExtrusion = Short.Parse(IIt.Current.Value)
            IIt = It.Current.Select("IsLabelIN")
            IIt.MoveNext()
            mIsLabelIN = Boolean.Parse(IIt.Current.Value)
            IIt = It.Current.Select("IsLabelPCT")
            IIt.MoveNext()
            mIsLabelPCT = Boolean.Parse(IIt.Current.Value)

            ' The background is optional: without it mBack keeps its current value.
            IIt = It.Current.Select("Background")
            If IIt.MoveNext Then mBack.SetXMLAll(IIt)
            ' The series part follows in the same order GetXML writes it.
            SetXMLISerie(It, WithData)
            If WithData Then
                IIt = It.Current.Select("Centre")
                If IIt.MoveNext Then Me.Coord1 = MyXML.GetPointFFromXML(IIt.Current.Value)
                IIt = It.Current.Select("Rayon")
                If IIt.MoveNext Then mR = Single.Parse(IIt.Current.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each Slice under Root is applied in turn, so when there are several the last one wins. With
    ''' Root "" the path is "/Slice", which matches the root element that GetXML produces at niveau
    ''' 0.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim It As XPath.XPathNodeIterator
        Dim nav As XPath.XPathNavigator = xPathDoc.CreateNavigator
        It = nav.Select(Root & "/Slice")
        While It.MoveNext = True
            SetXML(It, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Style files are written with WithData False, so they hold no series data, centre or radius.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        ' Writes the full inline form, with no Nom attribute, which SetXML reads through its
        ' second branch.
        Dim sXML As New StringBuilder
        'header
        If IsHeader Then
            sXML.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sXML.Append(ControlChars.NewLine)
            sXML.Append(ControlChars.NewLine)
        End If

        MyXML.SetBaliseOuvre(sXML, niveau, "Slice")
        MyXML.SetBalise(sXML, niveau + 1, "Is3D", mIs3D.ToString)
        MyXML.SetBalise(sXML, niveau + 1, "Epaisseur3D", mEpaisseur3D.ToString)
        MyXML.SetBalise(sXML, niveau + 1, "Inclinaison3D", mInclinaison3D.ToString)
        MyXML.SetBalise(sXML, niveau + 1, "Extrusion", mExtrusion.ToString)
        MyXML.SetBalise(sXML, niveau + 1, "IsLabelIN", mIsLabelIN.ToString)
        MyXML.SetBalise(sXML, niveau + 1, "IsLabelPCT", mIsLabelPCT.ToString)

        sXML.Append(mBack.GetXML(False, niveau + 1))
        sXML.Append(GetXMLISerie(niveau + 1, WithData))
        If WithData Then
            ' New Point converts each Single coordinate to Integer, so the centre is stored
            ' rounded: an X of 12.6 is written as 13.
            MyXML.SetBalise(sXML, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(Coord1.X, Coord1.Y)))
            MyXML.SetBalise(sXML, niveau + 1, "Rayon", mR.ToString)
        End If
        MyXML.SetBaliseFerme(sXML, niveau, "Slice")
        Return sXML.ToString
    End Function

    ''' <summary>
    ''' Writes the reference form that SetXML's Nom branch reads. With data, the style is still
    ''' written only as its name; without data, the result is a self-closing element that holds
    ''' nothing but the name.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sXML As New StringBuilder
        Dim Tab As String = ""
        ' Builds one tab per nesting level; niveau 0 gives no indent.
        For i As Integer = 1 To niveau
            Tab &= ControlChars.Tab
        Next

        If WithData Then
            ' SecurityElement.Escape turns <, >, &, quote and apostrophe into entities, so a style
            ' name cannot break the attribute.
            sXML.Append(Tab & "<Slice Nom=""" & System.Security.SecurityElement.Escape(Nom) & """>" & ControlChars.NewLine)
            sXML.Append(GetXMLData(niveau + 1))
            MyXML.SetBalise(sXML, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(Coord1.X, Coord1.Y)))
            MyXML.SetBalise(sXML, niveau + 1, "Rayon", mR.ToString)
            MyXML.SetBaliseFerme(sXML, niveau, "Slice")
        Else
            sXML.Append(Tab & "<Slice Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & ControlChars.NewLine)
        End If

        Return sXML.ToString
    End Function

    ''' <summary>
    ''' Writes the style without data to the user folder; FileMode.Create replaces any existing file
    ''' of the same name. GetListe(True) then rebuilds every name and preview, so the new style
    ''' shows up at once.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim FileStrm As FileStream

        ' Open and IsUserFile build the user file path in the same way; the three must stay
        ' identical or saved styles will not be found.
        Dim PathFichier As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)

        PathFichier &= ".xml"

        FileStrm = New FileStream(PathFichier, FileMode.Create)
        Dim sw As New StreamWriter(FileStrm)
        sw.Write(GetXML(True, 0, False))
        sw.Close()
        FileStrm.Close()
        Me.Nom = Nom
        GetListe(True)
    End Sub
#End Region
#Region "Shared"
    ''' <summary>
    ''' The instance is created with HasInit False, so reading a file never triggers a
    ''' configured-style lookup. Errors while parsing or applying the XML close the stream and
    ''' return Nothing, and a missing file also returns Nothing.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyPie
        Dim G As New MyPie(False)
        If File.Exists(Path) Then
            Dim FileStrm As New FileStream(Path, FileMode.Open)
            Try
                Dim xPathDoc As New System.Xml.XPath.XPathDocument(FileStrm)
                G.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                FileStrm.Close()
                Return Nothing
            End Try
            FileStrm.Close()
            Return G
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' New MyPie runs the HasInit constructor, so the configured style is loaded first and then
    ''' replaced by whatever GetFromBytes restores. Any exception returns Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B As Byte(), ByVal Index As Integer) As MyPie
        Dim G As New MyPie
        Try
            G.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return G
    End Function

    ''' <summary>
    ''' An embedded resource wins over a user file with the same name; in either case the result is
    ''' given the requested name.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyPie
        'Assembly
        If IsAssembly(Nom) Then
            Dim assem As System.Reflection.Assembly
            assem = System.Reflection.Assembly.GetExecutingAssembly
            Dim G As MyPie
            ' The resource stream is released when the Using block ends.
            Using RS As Stream = assem.GetManifestResourceStream(GetAssemblyName(Nom))
                G = Open(RS, Nom)
            End Using
            G.Nom = Nom
            Return G
        Else
            'User file
            Dim PathFichier As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)

            PathFichier &= ".xml"

            Dim G As MyPie = OpenPath(PathFichier, Nom)
            If Not G Is Nothing Then
                G.Nom = Nom
                Return G
            End If
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' The XPathDocument is built before the Try, so unreadable XML raises an exception from here;
    ''' only errors while applying the XML return Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyPie
        Dim xPathDocAssem As New System.Xml.XPath.XPathDocument(IOStream)
        Dim G As MyPie = New MyPie(False)
        Try
            G.SetXML(xPathDocAssem, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return G
    End Function

    ''' <summary>
    ''' A user file counts only if it also parses, through IsUserFile, so each call may open and
    ''' read a file.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function

    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        ' Without a COULEURS library entry that points to an existing folder, no user style can
        ' exist.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim drive As New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim infos() As FileInfo

            infos = drive.GetFiles("*.xml")
            If infos.Length <= 0 Then
                Return False
            End If
            For Each File As FileInfo In infos
                ' Strips the last extension and the prefix without regard to case:
                ' "Graph.Slice.Bleu.xml" gives "Graph.Slice.Bleu" and then "Bleu". A match still
                ' has to load through OpenPath before True is returned.
                Dim Titre As String = File.Name.Substring(0, File.Name.LastIndexOf("."))
                If Titre.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                    Titre = Titre.Substring(GetNameSpace.Length)
                    If Titre.ToUpper = Nom.ToUpper Then
                        Dim PathFichier As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)

                        PathFichier &= ".xml"

                        Dim G As MyPie = OpenPath(PathFichier, Nom)
                        If Not G Is Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' A resource matches when its name, minus its last four characters, equals
    ''' "&lt;assembly&gt;.Graph.Slice.&lt;Nom&gt;" in any case and it ends in ".XML". Both tests use
    ''' And, so both are always evaluated.
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly

        Dim resname() As String = assem.GetManifestResourceNames()
        For Each s As String In resname
            Dim str1 As String = s.Remove(s.Length - 4, 4)
            If str1.ToUpper = assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And s.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same test as IsAssembly and returns the exact resource name, or an empty string
    ''' when none matches. Open calls it only after IsAssembly has succeeded.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly

        Dim resname() As String = assem.GetManifestResourceNames()
        For Each s As String In resname
            Dim str1 As String = s.Remove(s.Length - 4, 4)
            If str1.ToUpper = assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And s.ToUpper.EndsWith(".XML") Then
                Return s
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds the cache on request or on first use, then returns a copy so callers cannot change
    ''' the shared list.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        'Assembly
        If Reinit Or Liste Is Nothing Then
            Liste = New List(Of String)

            Dim assem As System.Reflection.Assembly
            assem = System.Reflection.Assembly.GetExecutingAssembly

            Dim resname() As String = assem.GetManifestResourceNames()
            For Each s As String In resname
                If s.ToUpper.StartsWith(assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And s.ToUpper.EndsWith(".XML") Then
                    Dim str1 As String = s.Remove(s.Length - 4, 4)
                    'seulement qu'il veut la partie du milieu
                    str1 = str1.Remove(0, assem.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(str1)
                End If
            Next

            Dim infos() As FileInfo
            'User files
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim drive As New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                infos = drive.GetFiles("*.xml")
                If infos.Length > 0 Then
                    For Each File As FileInfo In infos
                        ' GetFiles with "*.xml" can also return files whose extension only begins
                        ' with "xml", so the extension is checked again here.
                        Dim Ext As String = File.Extension.ToUpper
                        If Ext = ".XML" Then
                            ' The name lies between the 12-character prefix and the last dot.
                            ' Contains is case-sensitive, so a user file differing from a resource
                            ' name only in case is listed twice. Files are not parsed here, so a
                            ' file that does not load still appears in the list.
                            If File.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) AndAlso Not Liste.Contains(File.Name.Substring(GetNameSpace.Length, File.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                Liste.Add(File.Name.Substring(GetNameSpace.Length, File.Name.LastIndexOf(".") - GetNameSpace.Length))
                            End If
                        End If
                    Next
                End If
            End If

            ' Sorting comes before DrawListe, so each preview index matches its name index.
            Liste.Sort()
            DrawListe()
        End If
        Dim L As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            L.Add(Liste(i))
        Next
        Return L
    End Function
    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ' Each preview opens the style again through the name constructor; a name that fails
            ' to load gets a preview of the unloaded instance.
            ImageListeImages.Add(New MyPie(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns cloned bitmaps so callers can dispose them freely. GetListe must have run once
    ''' beforehand, because ImageListeImages is created only there.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim L As New List(Of Bitmap)

        For i As Integer = 0 To ImageListeImages.Count - 1
            L.Add(ImageListeImages(i).Clone)
        Next
        Return L
    End Function
#End Region
#Region "Proprietés"
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Pie
        End Get
    End Property
    ''' <summary>
    ''' Gives the property grid access to the whole style: the getter returns the instance itself,
    ''' and the setter copies style fields and name but keeps data, centre and radius. Nothing is
    ''' ignored.
    ''' </summary>
    <Editor(GetType(TypeConverters.MyPieConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Description("Style des camemberts"), _
    Category("Apparence"), _
    TypeConverter(GetType(TypeConverters.MyPieConverter))> _
    Public Property Style() As MyPie
        Get
            Return Me
        End Get
        Set(ByVal value As MyPie)
            If value Is Nothing Then Exit Property
            GetProprietesFromOpen(value)
            Me.Nom = value.Nom
        End Set
    End Property

    ''' <summary>
    ''' Chart units, not pixels; InitRectangle multiplies the value by Unite.
    ''' </summary>
    <Category("Position"), Description("Rayon des camemberts")> _
    Public Property Rayon() As Single
        Get
            Return mR
        End Get
        Set(ByVal value As Single)
            mR = value
        End Set
    End Property
    <Category("3D"), Description("Camemberts 3D")> _
    Public Property Is3D() As Boolean
        Get
            Return mIs3D
        End Get
        Set(ByVal value As Boolean)
            mIs3D = value
        End Set
    End Property
    <Category("3D"), Description("Epaisseur")> _
    Public Property Epaisseur3D() As Short
        Get
            Return mEpaisseur3D
        End Get
        Set(ByVal value As Short)
            mEpaisseur3D = value
        End Set
    End Property
    <Category("3D"), Description("Inclinaison")> _
    Public Property Inclinaison() As Short
        Get
            Return mInclinaison3D
        End Get
        Set(ByVal value As Short)
            mInclinaison3D = value
        End Set
    End Property
    <Category("Position"), Description("Extrusion")> _
    Public Property Extrusion() As Short
        Get
            Return mExtrusion
        End Get
        Set(ByVal value As Short)
            mExtrusion = value
        End Set
    End Property
    <Category("Texte"), Description("Labels dans les camemberts")> _
    Public Property IsLabelIN() As Boolean
        Get
            Return mIsLabelIN
        End Get
        Set(ByVal value As Boolean)
            mIsLabelIN = value
        End Set
    End Property
    <Category("Texte"), Description("Labels des camemberts en pct")> _
    Public Property IsLabelPCT() As Boolean
        Get
            Return mIsLabelPCT
        End Get
        Set(ByVal value As Boolean)
            mIsLabelPCT = value
        End Set
    End Property
#End Region

#Region "Dessin"
    ''' <summary>
    ''' InitRectangle has to run before DrawPie, because every pass reads the RectVrai it computes.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        InitRectangle()
        DrawPie(g)
    End Sub

    ''' <summary>
    ''' In 3D the order is shadow faces, then side bands, then top faces, so later passes cover
    ''' earlier ones. Missing values give no slice and are also left out of the angle sums, so the
    ''' drawn slices still close the circle.
    ''' </summary>
    Public Sub DrawPie(ByVal g As Graphics)
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        'récupération des données:
        Dim i As Integer
        Dim gs As GraphicsState
        ' The state is saved so that the margin clip and the RectCentre translation do not reach
        ' later drawing; each exit path restores it.
        gs = g.Save
        ExcludeMarge(g)

        Dim myMatrix As New Matrix
        ' After this translation RectVrai is read relative to the plot area's top-left corner.
        myMatrix.Translate(RectCentre.Left, RectCentre.Top) ' Translate
        g.MultiplyTransform(myMatrix)
        'dessin arrière:

        Dim RectVraiRel As New Rectangle(RectVrai.X, RectVrai.Y, RectVrai.Width, RectVrai.Height)

        ' A degenerate ellipse draws nothing.
        If RectVraiRel.Width < 1 Or RectVraiRel.Height < 1 Then
            myMatrix.Dispose()
            g.Restore(gs)
            Exit Sub
        End If
        ' Copies the series out of the dictionary in its enumeration order, which is also the
        ' order in which slices overlap.
        Dim Liste(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each Entry As DictionaryEntry In mSeries.mSeries
            Liste(i) = Entry.Value
            i += 1
        Next

        If mIs3D Then
            'Ombre...
            For Each Serie As MySerie In Liste
                If Serie.IsNumeric Then
                    For j As Integer = 0 To Serie.Count - 1
                        Dim Xval As MyValue = mSeries.mX(j)
                        Dim val As MyValue = Serie(j)
                        Dim bounds As MyValue = mSeries.mBounds(j)
                        If Not val.mIsMissing Then
                            'donc ça ne vaut pas 0...
                            Dim mRPetit As Double = 0
                            ' Category bounds shrink a slice to the bound's radius: with mR 10, a
                            ' bound of 6 and Unite.X 5, mRPetit is 4 and the width loses 20
                            ' pixels, so the radius goes from 50 to 30 pixels, which is 6 units.
                            ' Without numeric bounds, every slice uses the full radius.
                            If Not bounds Is Nothing AndAlso (Not bounds.mIsMissing And mSeries.mBounds.IsNumeric) Then
                                mRPetit = mR - bounds.Valeur
                            End If
                            ' Colours follow the category index j, not the series. The clone lets
                            ' the side pass darken its colour without touching the stored
                            ' background.
                            Dim mBack As MyBackground = Me.GetBack(j).Clone
                            ' For j = 0 the cumulative sum loops from 0 to -1 and gives 0. With
                            ' values 1, 2, 1, the slice at j = 1 runs from 90 to 270 degrees.
                            Dim AngleDeb As Double = GetAngleCumule(Serie, j - 1)
                            Dim AngleFin As Double = GetAngleCumule(Serie, j)
                            ' With mExtrusion 20 and a mid-angle of 0, the point on the inscribed
                            ' circle is (10, 0), so the slice moves 10 pixels to the right.
                            Dim RectV0 As New Rectangle(-mExtrusion / 2, -mExtrusion / 2, mExtrusion, mExtrusion)
                            ' Angles are negated because screen y points down; without this,
                            ' slices would run clockwise.
                            Dim d As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV0)
                            ' This is the shadow ellipse, lowered by the 3D thickness.
                            Dim rec As New Rectangle(RectVraiRel.X + d.X + Me.Unite.X * mRPetit / 2, RectVraiRel.Y + d.Y + mEpaisseur3D + Me.Unite.Y * mRPetit / 2, RectVraiRel.Width - Me.Unite.X * mRPetit, RectVraiRel.Height - Me.Unite.Y * mRPetit)
                            Dim pp As New System.Drawing.Drawing2D.GraphicsPath
                            ' GDI+ arc angles on an ellipse are geometric angles, while
                            ' GetPositionFromAngle uses the parametric angle. This conversion
                            ' makes the arc ends meet the radial lines.
                            Dim ADeb As Single = GetEllipseAngleFromAngle(-AngleDeb, rec)
                            Dim AFin As Single = GetEllipseAngleFromAngle(-AngleFin, rec)
                            Dim pointATraitDeb As Point = GetPositionFromAngle(-AngleDeb, rec)
                            Dim centre As New Point(rec.X + rec.Width / 2, rec.Y + rec.Height / 2)
                            Dim pointATraitFin As Point = GetPositionFromAngle(-AngleFin, rec)
                            pp.AddArc(rec, ADeb, AFin - ADeb)
                            Dim FirstPoint As PointF = pp.GetLastPoint
                            pp.AddLine(pointATraitFin, centre)
                            pp.AddLine(centre, pointATraitDeb)
                            mBack.Interieur.Draw(g, pp)
                            ' Inside these loops the local mBack hides the field; Me.mBack reaches
                            ' the item's own border, which is shared by every slice.
                            Me.mBack.Bord.Draw(g, pp, True)
                            pp.Dispose()
                        End If
                    Next
                End If
            Next
            'Coté
            Dim saveCote As GraphicsState = g.Save
            For Each Serie As MySerie In Liste
                If Serie.IsNumeric Then
                    For j As Integer = 0 To Serie.Count - 1
                        Dim Xval As MyValue = mSeries.mX(j)
                        Dim val As MyValue = Serie(j)
                        Dim bounds As MyValue = mSeries.mBounds(j)
                        If Not val.mIsMissing Then
                            'donc ça ne vaut pas 0...
                            Dim mRPetit As Double = 0
                            If Not bounds Is Nothing AndAlso (Not bounds.mIsMissing And mSeries.mBounds.IsNumeric) Then
                                mRPetit = mR - bounds.Valeur
                            End If
                            Dim mBack As MyBackground = Me.GetBack(j).Clone
                            Dim AngleDeb As Double = GetAngleCumule(Serie, j - 1)
                            Dim AngleFin As Double = GetAngleCumule(Serie, j)
                            Dim RectV0 As New Rectangle(-mExtrusion / 2, -mExtrusion / 2, mExtrusion, mExtrusion)
                            Dim d As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV0)
                            ' rec0 is the top ellipse and rec1 the same ellipse lowered by the
                            ' thickness. B0 and B1 lie at the end angle on each ellipse, and B2
                            ' and B3 at the start angle.
                            Dim rec0 As New Rectangle(RectVraiRel.X + d.X + Me.Unite.X * mRPetit / 2, RectVraiRel.Y + d.Y + Me.Unite.Y * mRPetit / 2, RectVraiRel.Width - Me.Unite.X * mRPetit, RectVraiRel.Height - Me.Unite.Y * mRPetit)
                            Dim rec1 As New Rectangle(RectVraiRel.X + d.X + Me.Unite.X * mRPetit / 2, RectVraiRel.Y + d.Y + mEpaisseur3D + Me.Unite.Y * mRPetit / 2, RectVraiRel.Width - Me.Unite.X * mRPetit, RectVraiRel.Height - Me.Unite.Y * mRPetit)
                            Dim B0 As Point = GetPositionFromAngle(-AngleFin, rec0)
                            Dim B1 As Point = GetPositionFromAngle(-AngleFin, rec1)
                            Dim B2 As Point = GetPositionFromAngle(-AngleDeb, rec1)
                            Dim B3 As Point = GetPositionFromAngle(-AngleDeb, rec0)
                            Dim centre0 As New Point(rec0.X + rec0.Width / 2, rec0.Y + rec0.Height / 2)
                            Dim centre1 As New Point(rec1.X + rec1.Width / 2, rec1.Y + rec1.Height / 2)
                            Dim ADeb As Single = GetEllipseAngleFromAngle(-AngleDeb, rec1)
                            Dim AFin As Single = GetEllipseAngleFromAngle(-AngleFin, rec1)
                            Dim pp As New System.Drawing.Drawing2D.GraphicsPath
                            ' The path follows the top arc from start to end, down to the lower
                            ' ellipse, back along it, and up again, enclosing the curved side
                            ' band.
                            pp.AddArc(rec0, ADeb, AFin - ADeb)
                            Dim FirstPoint As PointF = pp.GetLastPoint
                            pp.AddLine(B0, B1)
                            pp.AddArc(rec1, AFin, ADeb - AFin)
                            pp.AddLine(B2, B3)
                            ' Sides are drawn in a darker shade of the slice colour.
                            mBack.Interieur.Col1 = MyColor.Assombrir(mBack.Interieur.Col1, 100)
                            mBack.Interieur.Draw(g, pp)
                            ' Once drawn, the band is removed from the clip, so the radial faces
                            ' drawn after it in this pass cannot paint over it.
                            Dim r As New Region(pp)
                            g.ExcludeClip(r)
                            r.Dispose()
                            pp.Dispose()
                            pp = New GraphicsPath()
                            ' Vertical face along the slice's end edge, between the two centres.
                            pp.AddLine(B0, B1)
                            pp.AddLine(B1, centre1)
                            pp.AddLine(centre1, centre0)
                            pp.AddLine(centre0, B0)
                            mBack.Interieur.Draw(g, pp)
                            ' This face is excluded from the clip only when the slice's start
                            ' angle lies between straight right (0) and straight up (-90) in
                            ' screen terms.
                            If ADeb <= 0 And ADeb > -90 Then
                                r = New Region(pp)
                                g.ExcludeClip(r)
                                r.Dispose()
                                pp.Dispose()
                            End If
                            ' Vertical face along the start edge, drawn with no clip exclusion.
                            pp = New GraphicsPath()
                            pp.AddLine(B2, B3)
                            pp.AddLine(B3, centre0)
                            pp.AddLine(centre0, centre1)
                            pp.AddLine(centre1, B2)
                            mBack.Interieur.Draw(g, pp)
                            ' The vertical edges are outlined with the item's border so that
                            ' adjacent faces stay distinct.
                            Me.mBack.Bord.DrawLine(g, B0.X, B0.Y, B1.X, B1.Y)
                            Me.mBack.Bord.DrawLine(g, B2.X, B2.Y, B3.X, B3.Y)
                            Me.mBack.Bord.DrawLine(g, centre0.X, centre0.Y, centre1.X, centre1.Y)
                        End If
                    Next
                End If
            Next
            g.Restore(saveCote)
        End If
        ' The top faces are always drawn, and drawn last, so they cover the shadow and sides at
        ' full colour.
        For Each Serie As MySerie In Liste
            If Serie.IsNumeric Then
                For j As Integer = 0 To Serie.Count - 1
                    Dim Xval As MyValue = mSeries.mX(j)
                    Dim val As MyValue = Serie(j)
                    Dim bounds As MyValue = mSeries.mBounds(j)
                    If Not val.mIsMissing Then
                        'donc ça ne vaut pas 0...
                        Dim mRPetit As Double = 0
                        If Not bounds Is Nothing AndAlso (Not bounds.mIsMissing And mSeries.mBounds.IsNumeric) Then
                            mRPetit = mR - bounds.Valeur
                        End If
                        Dim mBack As MyBackground = Me.GetBack(j).Clone
                        Dim AngleDeb As Double = GetAngleCumule(Serie, j - 1)
                        Dim AngleFin As Double = GetAngleCumule(Serie, j)
                        Dim RectV0 As New Rectangle(-mExtrusion / 2, -mExtrusion / 2, mExtrusion, mExtrusion)
                        Dim d As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV0)
                        Dim rec As New Rectangle(RectVraiRel.X + d.X + Me.Unite.X * mRPetit / 2, RectVraiRel.Y + d.Y + Me.Unite.Y * mRPetit / 2, RectVraiRel.Width - Me.Unite.X * mRPetit, RectVraiRel.Height - Me.Unite.Y * mRPetit)
                        ' Here pointATraitDeb is the end-angle point where the arc finishes, so
                        ' the path runs on to the centre and back to the start point.
                        Dim pointATraitDeb As Point = GetPositionFromAngle(-AngleFin, rec)
                        Dim centre As New Point(rec.X + rec.Width / 2, rec.Y + rec.Height / 2)
                        Dim pointATraitFin As Point = GetPositionFromAngle(-AngleDeb, rec)
                        Dim ADeb As Single = GetEllipseAngleFromAngle(-AngleDeb, rec)
                        Dim AFin As Single = GetEllipseAngleFromAngle(-AngleFin, rec)
                        Dim pp As New System.Drawing.Drawing2D.GraphicsPath
                        pp.AddArc(rec, ADeb, AFin - ADeb)
                        Dim FirstPoint As PointF = pp.GetLastPoint
                        pp.AddLine(pointATraitDeb, centre)
                        pp.AddLine(centre, pointATraitFin)
                        mBack.Interieur.Draw(g, pp)
                        Me.mBack.Bord.Draw(g, pp, True)
                        pp.Dispose()
                    End If
                Next
            End If
        Next

        myMatrix.Dispose()
        g.Restore(gs)
        ' Labels are drawn after the restore; DrawValuesLabels applies its own translation.
        If mIsValuesLabel Then DrawValuesLabels(g)
    End Sub
    ''' <summary>
    ''' P collects the area of every label already drawn. A label that overlaps any of them is
    ''' skipped, so earlier series and categories win.
    ''' </summary>
    Public Sub DrawValuesLabels(ByVal g As Graphics)
        'Calcul de la redcution du clipAprès s'être affecté un peu de temps en moins
        Dim P As New System.Drawing.Region
        P.MakeEmpty()
        Dim gSave As RectangleF = g.VisibleClipBounds

        Dim gs As GraphicsState
        gs = g.Save
        Dim myMatrix As New Matrix
        myMatrix.Translate(RectCentre.Left, RectCentre.Top) ' Translate
        g.MultiplyTransform(myMatrix)
        'dessin arrière:

        Dim Liste(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        For Each Entry As DictionaryEntry In mSeries.mSeries
            Liste(i) = Entry.Value
            i += 1
        Next

        Dim RectVraiRel As New Rectangle(RectVrai.X, RectVrai.Y, RectVrai.Width, RectVrai.Height)
        If RectVraiRel.Width < 1 Or RectVraiRel.Height < 1 Then
            myMatrix.Dispose()
            P.Dispose()
            g.Restore(gs)
            Exit Sub
        End If
        For Each Serie As MySerie In Liste
            If Serie.IsNumeric Then
                For j As Integer = 0 To Serie.Count - 1
                    Dim Xval As MyValue = mSeries.mX(j)
                    Dim val As MyValue = Serie(j)
                    If Not val.mIsMissing Then
                        Dim DeltaX As Integer = 0
                        Dim DeltaY As Integer = 0
                        Dim AngleDeb As Double = GetAngleCumule(Serie, j - 1)
                        Dim AngleFin As Double = GetAngleCumule(Serie, j)

                        Dim RectV0 As New Rectangle(-mExtrusion / 2, -mExtrusion / 2, mExtrusion, mExtrusion)
                        Dim d As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV0)
                        ' Labels are placed against the full ellipse; bounds and 3D thickness do
                        ' not move them, but extrusion does.
                        Dim rec As New Rectangle(RectVraiRel.X + d.X, RectVraiRel.Y + d.Y, RectVraiRel.Width, RectVraiRel.Height)
                        Dim centre As New Point(rec.X + rec.Width / 2, rec.Y + rec.Height / 2)
                        If mIsLabelIN Then
                            ' With mR 10 and Unite 5, inside labels sit 33 pixels from the centre
                            ' and outside labels 55 pixels. RectV is centred on the origin, so
                            ' PosLabel is an offset that gets added to the centre.
                            Dim RectV As New Rectangle(-2 / 3 * mR * Unite.X, -2 / 3 * mR * Unite.Y, 4 / 3 * mR * Unite.X, 4 / 3 * mR * Unite.Y)
                            Dim PosLabel As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV)
                            DeltaX = PosLabel.X + centre.X
                            DeltaY = PosLabel.Y + centre.Y
                        Else
                            Dim RectV As New Rectangle(-11 / 10 * mR * Unite.X, -11 / 10 * mR * Unite.Y, 22 / 10 * mR * Unite.X, 22 / 10 * mR * Unite.Y)
                            Dim PosLabel As Point = GetPositionFromAngle(-(AngleDeb + AngleFin) / 2, RectV)
                            DeltaX = PosLabel.X + centre.X
                            DeltaY = PosLabel.Y + centre.Y
                        End If
                        Dim strValeur As String = ""
                        ' When no legend is shown, the category name goes on the first line of the
                        ' label so each slice can still be identified.
                        If Not mLegend.mIsLegende Then
                            strValeur = Xval.Valeur & ControlChars.NewLine
                        End If
                        If mIsLabelPCT Then
                            ' The share is the difference of two cumulative percentages: with
                            ' values 1, 2, 1, j = 1 gives 0.75 - 0.25, shown as "50.0%".
                            Dim Pct As Double = GetPctCumulee(Serie, j) - GetPctCumulee(Serie, j - 1)
                            strValeur &= Format(Pct, "0.0%")
                        Else
                            strValeur &= Serie.GetLabel(j)
                        End If
                        ' The shared value font is reused for every label, and it is left holding
                        ' the last label's text.
                        Me.PoliceValeurs.MacroTexte = strValeur
                        Dim r As Region = PoliceValeurs.GetRegion(g, DeltaX, DeltaY)

                        Dim ResRegion As System.Drawing.Region = P.Clone
                        ResRegion.Intersect(r)
                        Dim VisibleClip As RectangleF = ResRegion.GetBounds(g)
                        ResRegion.Dispose()
                        ' Empty bounds for the intersection mean the label does not overlap any
                        ' earlier one, so it is drawn and its region is added to P.
                        If Not ((VisibleClip.Width > 0 And VisibleClip.Height > 0)) Then
                            PoliceValeurs.Draw(g, DeltaX, DeltaY)
                            P.Union(r)
                        End If
                        r.Dispose()
                    End If
                Next
            End If
        Next
        myMatrix.Dispose()
        P.Dispose()
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Paints the legend box, then one bullet and category text per non-missing value, then the
    ''' border on top. YHautPuce restarts at the top for each series, so the entries of several
    ''' series share the same rows.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub

        'dessin de la legende:

        Dim i As Integer
        Dim RectL As Rectangle = mLegend.GetBounds(g, Me)
        mLegend.Back.Interieur.DrawRectangle(g, RectL)

        Dim Liste(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each Entry As DictionaryEntry In mSeries.mSeries
            Liste(i) = Entry.Value
            i += 1
        Next

        Dim YHautPuce As Integer
        For Each Serie As MySerie In Liste
            YHautPuce = RectL.Y + mLegend.mMargeHautBas.X
            If Serie.IsNumeric Then
                For j As Integer = 0 To Serie.Count - 1
                    Dim Xval As MyValue = mSeries.mX(j)
                    Dim val As MyValue = Serie(j)
                    If val.mIsMissing Then
                    Else
                        Dim mBack As MyBackground = Me.GetBack(j).Clone

                        Dim RectP As New Rectangle(RectL.X + mLegend.mMargeGaucheDroite.X, YHautPuce, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                        mLegend.DrawPuce(g, mBack, RectP)
                        ' The text starts 10 pixels right of the bullet and extends half the
                        ' spacing above and below, so it centres on the bullet row.
                        Dim RectT As New Rectangle(RectL.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, YHautPuce - mLegend.mEspacePuce / 2, RectL.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, mLegend.mSizePuce.Height + mLegend.mEspacePuce)
                        mLegend.mT.DrawLegende(g, Xval.Valeur, RectT)
                        ' Each row advances by the bullet height plus the spacing.
                        YHautPuce += mLegend.mSizePuce.Height + mLegend.mEspacePuce
                    End If
                Next
            End If
        Next

        mLegend.Back.Bord.DrawRectangle(g, RectL)
    End Sub

    ''' <summary>
    ''' Returns the width of the widest category text only; bullets and margins are not included.
    ''' mLegend.mT.Texte is left holding the last text measured.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        'dessin de la legende:

        Dim i As Integer
        Dim LeWidth As Integer = 0

        Dim Liste(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each Entry As DictionaryEntry In mSeries.mSeries
            Liste(i) = Entry.Value
            i += 1
        Next

        For Each Serie As MySerie In Liste
            If Serie.IsNumeric Then
                For j As Integer = 0 To Serie.Count - 1
                    Dim Xval As MyValue = mSeries.mX(j)
                    Dim val As MyValue = Serie(j)
                    If Not val.mIsMissing Then
                        Dim mBack As MyBackground = Me.GetBack(j).Clone
                        mLegend.mT.Texte = Xval.Valeur
                        Dim sz As SizeF = mLegend.mT.GetSize(g)
                        If LeWidth < sz.Width Then LeWidth = sz.Width
                    End If
                Next
            End If
        Next
        Return LeWidth
    End Function

    ''' <summary>
    ''' Uses the same filter as DrawLegende, so the count matches the number of bullets drawn across
    ''' all numeric series.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim Res As Integer = 0

        Dim Liste(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each Entry As DictionaryEntry In mSeries.mSeries
            Liste(i) = Entry.Value
            i += 1
        Next

        For Each Serie As MySerie In Liste
            If Serie.IsNumeric Then
                For j As Integer = 0 To Serie.Count - 1
                    Dim Xval As MyValue = mSeries.mX(j)
                    Dim val As MyValue = Serie(j)
                    If Not val.mIsMissing Then
                        Res += 1
                    End If
                Next
            End If
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Sums non-missing values from index 0 to i, skipping indexes past the end; i = -1 gives 0.
    ''' </summary>
    Private Function GetSommeGroupeCumulee(ByVal S As MySerie, ByVal i As Integer) As Double
        GetSommeGroupeCumulee = 0
        For j As Integer = 0 To i
            If j < S.Count Then
                Dim val As MyValue = S(j)
                If Not val.mIsMissing Then
                    GetSommeGroupeCumulee += val.Valeur
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Divides by the series total; a total of 0 gives NaN or Infinity under Double division rather
    ''' than an exception.
    ''' </summary>
    Private Function GetPctCumulee(ByVal S As MySerie, ByVal i As Integer) As Double
        Dim Somme As Double = S.GetSomme
        Dim SommeJusqua As Double = GetSommeGroupeCumulee(S, i)
        GetPctCumulee = SommeJusqua / Somme
    End Function
    ''' <summary>
    ''' Converts the cumulative share to degrees, 0 to 360.
    ''' </summary>
    Private Function GetAngleCumule(ByVal S As MySerie, ByVal i As Integer) As Double
        Dim Pct As Double = GetPctCumulee(S, i)
        GetAngleCumule = Pct * 360
    End Function

    ''' <summary>
    ''' Point at parametric angle A degrees on the ellipse inscribed in R, with CInt rounding. For R
    ''' = (0, 0, 100, 50) and A = -90 the result is (50, 0), the top middle.
    ''' </summary>
    Private Function GetPositionFromAngle(ByVal A As Double, ByVal R As Rectangle) As Point
        Dim Cosinus As Double = MyANGLE.DegresToRadians(A)
        Dim cos As Double = Math.Cos(Cosinus)
        Dim Sinus As Double = Math.Sin(Cosinus)

        Dim maX As Integer = CInt(R.X + R.Width / 2 + cos * R.Width / 2)
        Dim maY As Integer = CInt(R.Y + R.Height / 2 + Sinus * R.Height / 2)
        Return New Point(maX, maY)
    End Function

    ''' <summary>
    ''' Converts a parametric angle to the geometric angle that AddArc expects, using atan2(sin * H
    ''' / W, cos). For a 200 by 100 rectangle, -45 becomes about -26.57. Whole turns are removed
    ''' first and added back afterwards, so a single-value slice from 0 to -360 gives a sweep of
    ''' -360, a full ellipse, instead of 0.
    ''' </summary>
    Private Function GetEllipseAngleFromAngle(ByVal A As Double, ByVal R As Rectangle) As Single
        'trouve la tangente.

        'Stock a qq part le nombre de tours total que l'on fait
        Dim NbTourBas As Integer = 0
        Dim NbTourHaut As Integer = 0

        While A < -180
            A += 360
            NbTourBas += 1
        End While
        While A > 180
            A -= 360
            NbTourHaut += 1
        End While

        Dim Cosinus As Double = MyANGLE.DegresToRadians(A)
        Dim cos As Double = Math.Cos(Cosinus)
        Dim Sinus As Double = Math.Sin(Cosinus)

        Dim maxi As Double = MyANGLE.RadiansToDegres(Math.Atan2(Sinus * R.Height / R.Width, cos))

        For u As Integer = 1 To NbTourBas
            maxi -= 360
        Next
        For u As Integer = 1 To NbTourHaut
            maxi += 360
        Next

        ' Both nonzero-cosine branches return the converted angle; a cosine of exactly 0 returns
        ' ±90 without adding back the removed turns.
        If cos < 0 Then
            Return CSng(maxi)
        ElseIf cos = 0 Then
            'On ne peut pas calculer car il y a une tangente
            If Sinus > 0 Then
                Return 90
            Else
                Return -90
            End If
        Else
            Return CSng(maxi)
        End If
    End Function

    ''' <summary>
    ''' Unlike GetProprietesFromOpen, this copies everything, including name, series, data source,
    ''' centre and radius. The cast fails if It is not a MyPie.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim Item As MyPie = It
        Nom = Item.Nom
        Me.mBack = Item.mBack.Clone
        Me.mSeries = Item.mSeries.Clone
        Me.mDataSource = Item.mDataSource.Clone
        Me.mSchema = Item.mSchema.Clone
        Me.mIsSchema = Item.mIsSchema
        Me.mLegend = Item.mLegend.Clone
        Me.Coord1 = Item.Coord1
        Me.Rayon = Item.mR
        Me.mEpaisseur3D = Item.mEpaisseur3D
        Me.mIs3D = Item.mIs3D
        Me.mExtrusion = Item.mExtrusion
        Me.mInclinaison3D = Item.mInclinaison3D
        Me.mIsLabelIN = Item.mIsLabelIN
        Me.mIsLabelPCT = Item.mIsLabelPCT
        Me.PoliceAbscisses = Item.PoliceAbscisses.Clone
        Me.mPoliceValeurs = Item.mPoliceValeurs.Clone
        Me.mIsAbscisseLabel = Item.mIsAbscisseLabel
        Me.mIsValuesLabel = Item.mIsValuesLabel
    End Sub
#End Region

#Region "Syntaxe"
    ''' <summary>
    ''' The series syntax comes first, then the background syntax, each on its own line.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim S As String = GetSyntaxeSerie() & ControlChars.NewLine
        S &= GetSyntaxeBackground() & ControlChars.NewLine
        Return S
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
#End Region

#Region "Rectangles"
    ''' <summary>
    ''' Computes the pixel ellipse around the centre. In 3D, with mR 10, Unite.Y 5 and inclination
    ''' 20, the height is 2 × (50 - 20) = 60 and the top moves down by 20. An inclination of 50 or
    ''' more falls back to the full circle.
    ''' </summary>
    Public Sub InitRectangle()
        If mIs3D Then
            If mR * Unite.Y - mInclinaison3D > 0 Then
                Me.RectVrai = New RectangleF(Me.CoordX(Coord1.X) - mR * Unite.X, Me.CoordY(Coord1.Y) - mR * Unite.Y + mInclinaison3D, 2 * mR * Unite.X, 2 * (mR * Unite.Y - mInclinaison3D))
            Else
                Me.RectVrai = New RectangleF(Me.CoordX(Coord1.X) - mR * Unite.X, Me.CoordY(Coord1.Y) - mR * Unite.Y, 2 * mR * Unite.X, 2 * mR * Unite.Y)
            End If
        Else
            Me.RectVrai = New RectangleF(Me.CoordX(Coord1.X) - mR * Unite.X, Me.CoordY(Coord1.Y) - mR * Unite.Y, 2 * mR * Unite.X, 2 * mR * Unite.Y)
        End If
        ' Rect is RectVrai divided by Rapport.
        Me.Rect = New Rectangle(RectVrai.X / Rapport.X, RectVrai.Y / Rapport.Y, RectVrai.Width / Rapport.X, RectVrai.Height / Rapport.Y)
    End Sub
#End Region

#Region "IsOnObject"
    ''' <summary>
    ''' Box test, not an ellipse test: points in the corners of the box also hit. The box is widened
    ''' by half the extrusion on each side and shifted by RectCentre, as in drawing, but the 3D
    ''' thickness below the ellipse is not included.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Rect) Then Return False
        Dim xx As Single = x * Rapport.X
        Dim yy As Single = y * Rapport.Y

        Dim RectVraiRel As Rectangle = New Rectangle(RectVrai.X - mExtrusion / 2, RectVrai.Y - mExtrusion / 2, RectVrai.Width + mExtrusion, RectVrai.Height + mExtrusion)
        ' This replaces Rect with a rectangle in RectVrai's space, which is why the mouse
        ' coordinates are first multiplied by Rapport.
        Rect = New Rectangle(RectVraiRel.X + RectCentre.X, RectVraiRel.Y + RectCentre.Y, RectVraiRel.Width, RectVraiRel.Height)

        If [Rect].Contains(xx, yy) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Miscellaneous"
    Public Overrides Function GetFirstPoint() As PointF
        'Cette fonction part du principe que le rectvrai est connu !
        Return New PointF(Coord1.X, Coord1.Y)
    End Function
    ''' <summary>
    ''' Moves only the centre, in chart coordinates; the next InitRectangle places the ellipse
    ''' there.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As PointF)
        Coord1 = New PointF(Coord1.X + Trans.X, Coord1.Y + Trans.Y)
    End Sub
    ''' <summary>
    ''' Converts a cosine and sine to degrees in [0, 360): cos -1 and sin 0 give 180, and cos 0 and
    ''' sin -1 give 270.
    ''' </summary>
    Private Function GetAngle(ByVal Cosinus As Double, ByVal Sinus As Double) As Single
        GetAngle = Math.Atan2(Sinus, Cosinus)
        'en prime la boussole est en degres... 360 * RAD / (2 * Math.PI)
        If GetAngle < 0 Then
            GetAngle = GetAngle + 2 * Math.PI
        End If
        GetAngle = GetAngle / Math.PI * 180
    End Function
    ''' <summary>
    ''' HasInit is False, so cloning does not load the configured style. Besides style and data, the
    ''' clone takes Groupe, mSchemaBordure and the layout and scaling fields (RectCentre, Unite,
    ''' Rapport and others) that InitRectangle and the drawing methods read.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim r As New MyPie(False)
        r.Nom = Nom
        r.Groupe = Groupe
        r.mBack = Me.mBack.Clone
        r.Rayon = Me.mR
        r.mEpaisseur3D = Me.mEpaisseur3D
        r.mIs3D = Me.mIs3D
        r.mExtrusion = Me.mExtrusion
        r.mInclinaison3D = Me.mInclinaison3D
        r.mIsLabelIN = Me.mIsLabelIN
        r.mIsLabelPCT = Me.mIsLabelPCT
        r.mSchema = Me.mSchema.Clone
        r.mSchemaBordure = Me.mSchemaBordure.Clone
        r.mSeries = Me.mSeries.Clone
        r.mDataSource = Me.mDataSource.Clone
        r.mIsSchema = Me.mIsSchema
        r.PoliceAbscisses = Me.PoliceAbscisses.Clone
        r.mPoliceValeurs = Me.mPoliceValeurs.Clone
        r.mIsAbscisseLabel = Me.mIsAbscisseLabel
        r.mIsValuesLabel = Me.mIsValuesLabel
        r.mLegend = Me.mLegend.Clone
        r.RectCentre = RectCentre
        r.RectBas = RectBas
        r.RectGauche = RectGauche
        r.RectTitre = RectTitre
        r.Unite = Unite
        r.Coord1 = Me.Coord1
        r.Coord2 = Me.Coord2
        r.Min = Me.Min
        r.Max = Me.Max
        r.Rapport = Rapport
        r.RapportImpression = RapportImpression
        Clone = r
    End Function
#End Region

End Class
