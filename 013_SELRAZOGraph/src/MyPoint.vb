' Draws a graph item that places a marker (the puce) at each (X, value) pair of every numeric
' series, with optional value labels and a legend that has one row per numeric series. Named
' appearance styles are XML documents found in one of two places. The first is an embedded
' manifest resource named "<AssemblyName>.Graph.Point.<Nom>.xml". The second is a user file whose
' name starts with "Graph.Point." in the COULEURS library directory. Open checks the embedded
' resource first, then the user file, and the constructors copy the loaded style onto the new
' instance. SaveXML writes a style and rebuilds the shared name list Liste; each rebuild also
' renders a preview per name into ImageListeImages, which is kept in the same order. DrawPoint
' temporarily replaces the marker's background and size for each series and each point, and puts
' back the configured ones before it returns.
Imports System.Text
Imports System.Xml
Imports System.Reflection
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Symbol
Imports Selrazo.Utilities.SerieCD
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyXML
Imports Selrazo.Config.Déclarations

''' <summary>
''' Contient les propriétés d'un ITEM
''' </summary>
''' <remarks></remarks>
<Serializable()> Partial Public Class MyPoint
    Inherits MyGraphItemSerie
    Implements IPuceable, ILegende

#Region "Variables d'instances"

    ''' <summary>
    ''' Marker style for every point. The Back and Bord properties read and write its background, so
    ''' editing either one changes this object.
    ''' </summary>
    Public mPuce As New Selrazo.Utilities.Dessin.MyPuce
    ''' <summary>
    ''' Shared across all instances: the sorted names of the available styles, rebuilt by GetListe.
    ''' Callers only ever get copies of it.
    ''' </summary>
    Private Shared Liste As System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' Shared preview bitmaps, index-aligned with Liste. It stays Nothing until GetListe first
    ''' builds the list.
    ''' </summary>
    Private Shared ImageListeImages As System.Collections.Generic.List(Of Bitmap)

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Initialise une nouvelle instance de la classe
    ''' </summary>
    ''' <param name="HasInit">Initialisé les proprietés avec le style par defaut</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal HasInit As Boolean)

        ' The base constructor runs before anything else, so the loaded style below overwrites
        ' what it set.
        MyBase.New()

        ' Gives the series container the default series for the Point item type before any style
        ' is applied.
        Me.mSeries.SetDefaultSerie(Me.Type)

        ' Styles are looked up in this order: the name configured in CONFIG.GRAPH.Point, then an
        ' embedded "Defaut" resource. If neither exists, the current state is written out as a
        ' "Defaut" user file. Open and OpenPath build their instances with HasInit False, which
        ' keeps this lookup from recursing.
        If HasInit = True Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Point) = True Then
                Dim P As MyPoint
                P = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Point)
                If P IsNot Nothing Then
                    Me.Nom = P.Nom
                    ' Applies only the appearance of the loaded style; series and data on this
                    ' instance are left untouched.
                    GetProprietesFromOpen(P)
                End If
            ElseIf IsAssembly("Defaut") = True Then

                Dim P As MyPoint
                P = Open("Defaut")
                If P IsNot Nothing Then
                    Me.Nom = P.Nom
                    GetProprietesFromOpen(P)
                End If
            Else
                ' Creates the "Defaut" user file from the base defaults and sets Nom to "Defaut".
                ' SaveXML skips the list rebuild for that name.
                SaveXML("Defaut")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Initialise une nouvelle instance de la classe
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Parameterless creation always applies the configured or default style.
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Initialise une nouvelle intance de la classe
    ''' </summary>
    ''' <param name="Nom"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Nom As String)
        ' This overload does not call SetDefaultSerie. If the name is unknown, the instance keeps
        ' the base defaults and an unchanged Nom.
        MyBase.New()
        If NomExist(Nom) = True Then
            Dim P As MyPoint
            P = Open(Nom)
            If P IsNot Nothing Then
                Me.Nom = P.Nom
                GetProprietesFromOpen(P)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Initialise une nouvelle instance par un flux binaire
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal B As Byte(), ByVal Index As Integer)
        ' Decodes from a byte buffer at the given offset. On failure Open returns Nothing and the
        ' instance keeps its base state.
        MyBase.New()
        Dim P As MyPoint
        P = Open(B, Index)
        If P IsNot Nothing Then
            ' Uses the full copy, so the series, data source and Nom come from the decoded item as
            ' well as its style.
            GetProprietesFrom(P)
        End If
    End Sub

#End Region

#Region "Méthodes de classe"

    ''' <summary>
    ''' Renvoie le namespace XML des styles des items
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetNameSpace() As String
        ' Prefix used in resource names, user file names and list parsing. The trailing dot lets a
        ' style name be appended directly, giving for example "Graph.Point.Defaut".
        Return "Graph.Point."
    End Function

#End Region

#Region "Méthodes d'instances"
    ''' <summary>
    ''' Copies only appearance, using clones so the source can be changed later without side
    ''' effects. Series, data source, Nom and Groupe are left untouched, which lets a named style be
    ''' applied to an item that already holds data.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyPoint)
        mBack = C.mBack.Clone()
        mSchema = C.mSchema.Clone()

        mIsSchema = C.mIsSchema

        mLegend = C.mLegend.Clone()

        mPuce = C.mPuce.Clone()
        Me.PoliceAbscisses = C.PoliceAbscisses.Clone()
        Me.mPoliceValeurs = C.mPoliceValeurs.Clone()
        Me.mIsAbscisseLabel = C.mIsAbscisseLabel
        Me.mIsValuesLabel = C.mIsValuesLabel
    End Sub


    ''' <summary>
    ''' Renvoie vrai si l'element de la liste est nommé 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsNamed() As Boolean
        ' True only when the item has a name, a style with that name exists, and the stored style
        ' still equals the current one by Egale. An item whose style was edited after loading
        ' therefore counts as unnamed.
        Dim Resultat As Boolean
        Resultat = False
        If Not (Me.Nom = "") Then
            If Me.NomExist(Me.Nom) = True Then
                Dim t As MyPoint
                t = Open(Me.Nom)
                If t.Egale(Me) = True Then
                    Resultat = True
                End If
            End If
        End If
        Return Resultat
    End Function

    ''' <summary>
    ''' Teste si deux points sont identiques
    ''' </summary>
    ''' <param name="B"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Egale(ByVal B As MyPoint) As Boolean
        ' Compares the same appearance fields that GetProprietesFromOpen copies and ignores series
        ' data. It returns False at the first difference.
        If mBack.Egale(B.mBack) = False Then Return False
        If mPuce.Egale(B.mPuce) = False Then Return False

        If mIsSchema <> B.mIsSchema Then Return False
        ' The schema is compared with the = operator defined on its type, not with an Egale call.
        If Not (mSchema = B.mSchema) Then Return False

        If mLegend.Egale(B.mLegend) = False Then Return False

        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If Me.mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If Me.mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function

#Region "XML"

    ''' <summary>
    ''' An element that carries a Nom attribute is a reference written by GetXMLNamed. Its style is
    ''' reloaded from the named store, and only data is read from the element. Any other element is
    ''' a full description written by GetXML: its Puce child is read, and then the series content.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)

        Dim Nom As String
        Nom = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim hp As MyPoint
            ' If the named style cannot be opened, nothing is applied; Nom keeps the referenced
            ' name.
            hp = Open(Me.Nom)
            If hp IsNot Nothing Then
                GetProprietesFromOpen(hp)
                ' Data is read only after the style is applied, so it is not overwritten by the
                ' style copy.
                If WithData = True Then Me.SetXMLData(It)
            End If
        Else
            Dim atr As System.Xml.XPath.XPathNodeIterator
            atr = It.Current.Select("Puce")
            If atr.MoveNext() = True Then
                mPuce.SetXMLAll(atr)
            End If

            Me.SetXMLISerie(It, WithData)
        End If

    End Sub

    ''' <summary>
    ''' Nom is set before parsing. An element that carries its own Nom attribute replaces it.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Dim It As System.Xml.XPath.XPathNodeIterator
        Dim Nav As System.Xml.XPath.XPathNavigator

        Me.Nom = Nom

        Nav = xPathDoc.CreateNavigator()
        ' With Root "" the path is "/Point", which selects the document element written by GetXML.
        ' When several elements match, each is applied in turn, so the last one wins.
        It = Nav.Select(Root + "/" + "Point")
        Do While It.MoveNext()
            SetXML(It, WithData)
        Loop
    End Sub

    ''' <summary>
    ''' Writes the full style: a Point element holding the marker description, then the series
    ''' content one level deeper. The XML declaration is written only when a standalone file is
    ''' wanted, as SaveXML requests.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As New StringBuilder
        If IsHeader = True Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(vbCrLf)
            s.Append(vbCrLf)
        End If
        SetBaliseOuvre(s, niveau, "Point")

        s.Append(mPuce.GetXML(False, niveau + 1))
        s.Append(GetXMLISerie(niveau + 1, WithData))

        SetBaliseFerme(s, niveau, "Point")

        Return s.ToString()
    End Function

    ''' <summary>
    ''' Writes a reference to the style by name instead of its content. For example, niveau 2, Nom
    ''' "Bleu" and WithData False give two tabs followed by &lt;Point Nom="Bleu"/&gt; and a CRLF.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim zSTemp As String = ""
        Dim zSTemp0, zSTemp1 As String
        zSTemp0 = ""
        zSTemp1 = ""
        For i As Integer = 1 To niveau
            zSTemp0 += vbTab
        Next
        If WithData = True Then
            ' SecurityElement.Escape turns quotes, ampersands and angle brackets in the name into
            ' entities, so the attribute stays well formed.
            zSTemp = zSTemp + zSTemp0 + "<Point Nom=" + Chr(34) + System.Security.SecurityElement.Escape(Me.Nom) + Chr(34) + ">" + vbCrLf
            zSTemp += GetXMLData(niveau + 1)
            zSTemp += zSTemp0 + "</Point>" + vbCrLf
        Else
            zSTemp = zSTemp + zSTemp0 + "<Point Nom=" + Chr(34) + System.Security.SecurityElement.Escape(Me.Nom) + Chr(34) + "/>" + vbCrLf
        End If
        Return zSTemp
    End Function

    ''' <summary>
    ''' Writes the style only (no data) as a standalone XML file at the path built from the key
    ''' "COULEURS.Graph.Point.&lt;Nom&gt;". FileMode.Create replaces any existing file of that name.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim FileName As String
        Dim fs As FileStream
        Dim sw As StreamWriter
        FileName = Config.Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
        FileName += ".xml"
        fs = New FileStream(FileName, FileMode.Create)
        sw = New StreamWriter(fs)
        sw.Write(GetXML(True, 0, False))
        sw.Close()
        fs.Close()
        Me.Nom = Nom
        ' The comparison ignores case, so "DEFAUT" also skips the rebuild.
        If Nom.ToLower() = "defaut" Then Exit Sub
        ' Rebuilds the shared names and previews so the saved style shows up immediately.
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing both when the file is absent and when reading throws. HasInit False skips
    ''' the default style lookup, since the file supplies the style.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyPoint

        Dim point As New MyPoint(False)
        If File.Exists(Path) = True Then
            Dim fs As New FileStream(Path, FileMode.Open)
            Dim xPathDoc As System.Xml.XPath.XPathDocument

            Try
                xPathDoc = New System.Xml.XPath.XPathDocument(fs)
                point.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                fs.Close()
                Return Nothing
            End Try

            fs.Close()
            Return point
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Any exception thrown while decoding the bytes is turned into a Nothing result.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal B As Byte(), ByVal Index As Integer) As MyPoint
        Dim Po As New MyPoint
        Try
            Po.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try

        Return Po
    End Function

    ''' <summary>
    ''' An embedded resource takes priority over a user file of the same name. Nothing is returned
    ''' when neither can be loaded.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal Nom As String) As MyPoint
        Dim Path As String
        Dim Pt As MyPoint

        If IsAssembly(Nom) = True Then
            Dim ass As Assembly
            ass = Assembly.GetExecutingAssembly()
            ' GetAssemblyName returns the exact resource name, which differs from Nom in case and
            ' prefix.
            Using rs As Stream = ass.GetManifestResourceStream(GetAssemblyName(Nom))
                Pt = MyPoint.Open(rs, Nom)
            End Using
            Pt.Nom = Nom
            Return Pt
        Else
            ' Same path rule that SaveXML uses, so saved styles can be reopened here.
            Path = Config.Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
            Path = Path + ".xml"
            Pt = MyPoint.OpenPath(Path, Nom)
            If Pt IsNot Nothing Then
                Pt.Nom = Nom
                Return Pt
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The XPathDocument is built outside the Try, so malformed XML throws to the caller. Only
    ''' failures while applying the XML become Nothing.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyPoint

        Dim xPathDoc As System.Xml.XPath.XPathDocument
        xPathDoc = New System.Xml.XPath.XPathDocument(IOStream)

        Dim Point As New MyPoint(False)

        Try
            Point.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try

        Return Point
    End Function

    ''' <summary>
    ''' Embedded resources are checked first because checking them does not touch the disk.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) = True Then Return True
        If IsUserFile(Nom) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Vrai si il existe un fichier
    ''' </summary>
    ''' <param name="Nom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        ' Scans the COULEURS library directory for *.xml files whose base name, ignoring case, is
        ' "Graph.Point." followed by Nom. The file is then actually loaded, so a file that cannot
        ' be read counts as absent.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True Then
            If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim DirInfo As DirectoryInfo
                DirInfo = New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim SubFiles As FileInfo()
                SubFiles = DirInfo.GetFiles("*" + ".xml")

                If SubFiles.Length > 0 Then
                    For Each f As IO.FileInfo In SubFiles
                        Dim BaseName As String
                        ' Removes the last extension only. For example, "Graph.Point.Bleu.xml"
                        ' becomes "Graph.Point.Bleu", and after the prefix is stripped, "Bleu".
                        BaseName = f.Name.Substring(0, f.Name.LastIndexOf("."))
                        If BaseName.ToUpper().StartsWith(GetNameSpace().ToUpper()) Then
                            BaseName = BaseName.Substring(GetNameSpace().Length)
                            If BaseName.ToUpper = Nom.ToUpper Then
                                Dim FileName As String
                                ' The load uses the path built from the key rather than
                                ' f.FullName, the same path that Open and SaveXML use.
                                FileName = Config.Fonctions.RenvoiFichier("COULEURS." + GetNameSpace() + Nom, "", False)
                                FileName = FileName + ".xml"
                                Dim tx As MyPoint
                                tx = MyPoint.OpenPath(FileName, Nom)
                                If tx IsNot Nothing Then Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Strips the four-character extension from each resource name and compares the rest, ignoring
    ''' case, with the assembly name, the prefix and Nom. For an assembly "A",
    ''' "A.Graph.Point.Defaut.xml" matches Nom "defaut".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim l As String()
        Dim str As String
        Dim current As Assembly = Assembly.GetExecutingAssembly()
        l = current.GetManifestResourceNames()
        For Each name As String In l
            str = name.Remove(name.Length - 4, 4)

            If (str.ToUpper = current.GetName.Name.ToUpper + "." + GetNameSpace().ToUpper() + Nom.ToUpper) _
                And (name.ToUpper.EndsWith(".XML") = True) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Applies the same match as IsAssembly but returns the real resource name. It returns "" when
    ''' nothing matches, so callers check IsAssembly first.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim l As String()
        Dim str As String
        Dim current As Assembly = Assembly.GetExecutingAssembly()
        l = current.GetManifestResourceNames()

        For Each name As String In l
            str = name.Remove(name.Length - 4, 4)

            If (str.ToUpper = current.GetName.Name.ToUpper + "." + GetNameSpace().ToUpper() + Nom.ToUpper) _
                And (name.ToUpper.EndsWith(".XML") = True) Then


                Return name
            End If

        Next

        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds on request or on the first call, otherwise reuses the shared list. It always
    ''' returns a fresh copy, so callers cannot change the shared list.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As System.Collections.Generic.List(Of String)
        If Reinit Or (Liste Is Nothing) Then
            Liste = New System.Collections.Generic.List(Of String)
            Dim current As Assembly = Assembly.GetExecutingAssembly()
            Dim NomsFichiers As String() = current.GetManifestResourceNames()
            For Each S As String In NomsFichiers
                If (S.ToUpper.StartsWith(current.GetName.Name.ToUpper + "." + GetNameSpace().ToUpper) _
                    And S.ToUpper.EndsWith(".XML")) Then
                    ' For an assembly "A", "A.Graph.Point.Defaut.xml" loses ".xml" here, then the
                    ' 14 characters of "A.Graph.Point." below, leaving "Defaut".
                    Dim F As String = S.Remove(S.Length - 4, 4)
                    F = F.Remove(0, current.GetName.Name.Length + 1 + GetNameSpace().Length)
                    Liste.Add(F)
                End If
            Next

            ' User files are added after the embedded names.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True Then
                If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim DirInfo As DirectoryInfo
                    DirInfo = New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    Dim SubFiles As FileInfo()
                    SubFiles = DirInfo.GetFiles("*" + ".xml")

                    If SubFiles.Length > 0 Then
                        Dim extension As String
                        For Each f As IO.FileInfo In SubFiles
                            extension = f.Extension.ToUpper()
                            ' Keeps only files whose extension is exactly .xml, ignoring case.
                            If extension = ".XML" Then
                                ' For "Graph.Point.Bleu.xml" the name starts at index 12, and the
                                ' last dot is at 16, so the length is 4 and the name is "Bleu".
                                ' The Contains check is case-sensitive.
                                If f.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) _
                                    AndAlso Liste.Contains(f.Name.Substring(GetNameSpace().Length, f.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                                    Liste.Add(f.Name.Substring(GetNameSpace().Length, f.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' Sorting happens before the previews are drawn, so the images follow the sorted
            ' order.
            Liste.Sort()
            Call DrawListe()
        End If
        Dim LC As New System.Collections.Generic.List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            LC.Add(Liste(i))
        Next
        Return LC
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ' Each name is reopened through New(Nom), so a rebuild reads every style again. A name
            ' that fails to load still gets a preview of the base state.
            ImageListeImages.Add(New MyPoint(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones, index-aligned with the GetListe result. The shared images are filled only by
    ''' a GetListe rebuild, so GetListe must have run first.
    ''' </summary>
    Public Shared Function GetListeImages() As System.Collections.Generic.List(Of Bitmap)
        Dim LC As New System.Collections.Generic.List(Of Bitmap)

        For i As Integer = 0 To ImageListeImages.Count - 1
            LC.Add(ImageListeImages(i).Clone())
        Next

        Return LC
    End Function

#End Region

#End Region
#Region "Proprietes"

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            ' The constructor passes this value to SetDefaultSerie.
            Return IGraphItem.TypeItem.Point
        End Get
    End Property

    <System.ComponentModel.Editor(GetType(Selrazo.Graph.TypeConverters.MyPointConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.TypeConverter(GetType(Selrazo.Graph.TypeConverters.MyPointConverter)), _
    System.ComponentModel.Description("Style des points")> Public Shadows Property Style() As MyPoint
        Get
            ' The getter returns the item itself, so the property grid's editor and converter work
            ' on the whole style.
            Return Me
        End Get
        Set(ByVal value As MyPoint)
            If value IsNot Nothing Then
                ' Applies the chosen style's appearance and takes its name, keeping this item's
                ' data. A Nothing value is ignored.
                GetProprietesFromOpen(value)
                Me.Nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Renvoie ou définit l'intérieur des puces
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackConverter)), _
    System.ComponentModel.Description("Intérieur"), _
    System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Overrides Property Back() As MyInterieur
        Get
            ' Delegates to the marker's background interior, not to mBack.
            Return Me.Puce.Back.Interieur
        End Get
        Set(ByVal Value As MyInterieur)
            Me.Puce.Back.Interieur = Value
        End Set
    End Property
    ''' <summary>
    ''' Renvoie ou définit le bord des puces
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("Bordure"), _
    System.ComponentModel.Category("Apparence"), _
     System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBordReseauConverter)), System.ComponentModel.Editor(GetType(Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overrides Property Bord() As MyBord
        Get
            ' Like Back, this reads and writes the marker's border.
            Return Me.Puce.Back.Bord
        End Get
        Set(ByVal Value As MyBord)
            Me.Puce.Back.Bord = Value
        End Set
    End Property

    ''' <summary>
    ''' Renvoie ou définit le style de la puce
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPuceConverter)), _
    System.ComponentModel.Description("Puce"), _
    System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPuceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Puce() As MyPuce Implements IPuceable.Puce
        Get
            Return Me.mPuce
        End Get
        Set(ByVal Value As MyPuce)
            ' Stores the given instance without cloning it, so the caller and this item share it.
            mPuce = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property IsPoint() As Boolean Implements IPuceable.IsPoint
        Get
            ' Always True; the setter ignores the value it is given.
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region "Methodes d'Instance"

    Public Overrides Sub Draw(ByVal g As Graphics)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' The hit-test rectangles are computed before the draw event is raised, so handlers see
        ' current bounds.
        InitRectangle()

        ' déclanche le traitement des reactions
        OnDrawItem(Me)


        DrawPoint(g)
    End Sub

    ''' <summary>
    ''' Puce.Back and Puce.Bounds are overwritten for each series and each point. They are saved
    ''' here and restored at the end so the configured style survives drawing.
    ''' </summary>
    ''' <summary>
    ''' The label of each point (mLabel, one per value) written at the point, in the values font.
    ''' </summary>
    Public Sub DrawValuesLabels(ByVal g As Graphics)
        ' Saving the graphics state lets the translation to the plot area's top-left corner be
        ' undone afterwards.
        Dim GS As System.Drawing.Drawing2D.GraphicsState = g.Save()
        g.TranslateTransform(RectCentre.Left, RectCentre.Top)
        For Each kvp As DictionaryEntry In Me.mSeries.mSeries
            Dim serie As MySerie = kvp.Value
            If serie.IsNumeric And Me.mSeries.mX.IsNumeric Then
                ' The loop stops at the shorter of the series and X lengths, so neither is indexed
                ' past its end. A missing value on either side skips the label.
                For k As Integer = 0 To Math.Min(serie.Count, Me.mSeries.mX.Count) - 1
                    If serie(k).mIsMissing Or Me.mSeries.mX(k).mIsMissing Then Continue For
                    ' Label k is drawn at the point's position: the X value goes through CoordX
                    ' and the series value through CoordY.
                    Me.PoliceValeurs.Draw(g, Me.mSeries.mLabel.GetLabel(k), CInt(CoordX(CSng(Me.mSeries.mX(k).Valeur))), CInt(CoordY(CSng(serie(k).Valeur))))
                Next
            End If
        Next
        g.Restore(GS)
    End Sub

    Public Sub DrawPoint(ByVal g As Graphics)

        ' The clone and the copied bounds are taken before the loop overwrites them.
        Dim Back As MyBackground
        Back = Puce.Back.Clone()

        Dim Bounds As RectangleF
        Bounds = Puce.Bounds

        Dim GS As System.Drawing.Drawing2D.GraphicsState
        ' The state is saved before ExcludeMarge and the translation, so the single Restore below
        ' undoes both.
        GS = g.Save()
        ExcludeMarge(g)

        Dim xf As New System.Drawing.Drawing2D.Matrix()
        xf.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(xf)


        Dim index As Integer
        ' The dictionary values are copied into an array in enumeration order. Index s is the
        ' series number that GetBack, the legend and its item count all use.
        Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie

        index = 0
        For Each kvp As DictionaryEntry In Me.mSeries.mSeries
            Series(index) = kvp.Value
            index += 1
        Next


        For s As Integer = 0 To Series.Length - 1

            Dim iback As MyBackground = Me.GetBack(s)
            ' A clone is assigned so that drawing never changes the shared schema entry or the
            ' marker's own background.
            Me.Puce.Back = iback.Clone()

            Dim serie As MySerie
            serie = Series(s)

            If serie.IsNumeric() = True And Me.mSeries.mX.IsNumeric Then

                For k As Integer = 0 To serie.Count() - 1
                    Dim x As MyValue
                    Dim bound As MyValue
                    Dim y As MyValue

                    ' Despite the variable names, y holds the X-axis value and x the series value;
                    ' they go to CoordX and CoordY accordingly.
                    y = Me.mSeries.mX(k)
                    bound = Me.mSeries.mBounds(k)
                    x = serie.Item(k)
                    If Not x.mIsMissing Then
                        If y IsNot Nothing Then
                            If bound IsNot Nothing Then
                                ' Builds a square centered on the point. A bound of 8 gives (-4,
                                ' -4, 8, 8). A bound of 5 gives -2.5, which CInt rounds to even,
                                ' so -2, with size 5. When bound is Nothing, the size left from
                                ' the previous point is used.
                                Me.Puce.Bounds = New Rectangle(CInt(-bound.Valeur / 2), CInt(-bound.Valeur / 2), CInt(bound.Valeur), CInt(bound.Valeur))
                            End If
                            Me.Puce.Draw(g, Me.CoordX(CSng(y.Valeur)), Me.CoordY(CSng(x.Valeur)))
                        End If
                    End If
                Next
            End If
        Next
        xf.Dispose()
        g.Restore(GS)

        ' Labels are drawn after Restore, outside the margin exclusion. They are drawn only when
        ' the label count equals the first series' length.
        If Me.mIsValuesLabel AndAlso Series.Length > 0 AndAlso (Me.mSeries.mLabel.Count() = Series(0).Count()) Then Me.DrawValuesLabels(g)

        ' Puts back the configured background and size saved before the loop.
        Puce.Back = Back.Clone()
        Puce.Bounds = Bounds
    End Sub

    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        ' Nothing is drawn when there is no series or no X value.
        If Me.mSeries.mSeries.Count() = 0 Or Me.mSeries.mX.Count() = 0 Then Exit Sub

        Dim rec As Rectangle
        rec = mLegend.GetBounds(g, Me)

        ' The background is filled first and the border is drawn last, so swatches and text sit
        ' between the two.
        Me.mLegend.Back.Interieur.DrawRectangle(g, rec)

        Dim index As Integer
        Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie

        index = 0
        For Each kvp As DictionaryEntry In Me.mSeries.mSeries
            Series(index) = kvp.Value
            index += 1
        Next

        Dim posY As Integer
        ' The first row starts below the top margin.
        posY = rec.Y + mLegend.mMargeHautBas.X

        For s As Integer = 0 To Series.Length - 1

            Dim serie As MySerie
            serie = Series(s)

            If serie.IsNumeric() = True Then
                Dim Back As MyBackground
                Back = Me.GetBack(s).Clone()

                Dim recpuce As Rectangle
                recpuce = New Rectangle(rec.X + mLegend.mMargeGaucheDroite.X, posY, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                mLegend.DrawPuce(g, Back, recpuce)

                Dim recTexte As Rectangle
                ' The text box starts 10 pixels right of the swatch and extends by half the
                ' spacing above and below. For example, a swatch 10 high with spacing 6 gives a
                ' box from posY-3 that is 16 high, centered on the swatch. Its width is the legend
                ' width minus both margins, the swatch and the 10-pixel gap.
                recTexte = New Rectangle(rec.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, _
                                         CInt(posY - (mLegend.mEspacePuce / 2)), _
                                         rec.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, _
                                         mLegend.mSizePuce.Height + mLegend.mEspacePuce)
                Dim Nom As String
                Nom = serie.Nom
                ' A non-empty Label replaces the series name in the legend.
                If serie.Label <> "" Then Nom = serie.Label
                mLegend.mT.DrawLegende(g, Nom, recTexte)

                ' The row position advances only for numeric series, so skipped series leave no
                ' gaps.
                posY += mLegend.mSizePuce.Height + mLegend.mEspacePuce
            End If

        Next

        mLegend.Back.Bord.DrawRectangle(g, rec)
    End Sub

    ''' <summary>
    ''' Returns only the widest label text, without the swatch or margins, and uses the same series
    ''' filter as DrawLegende. Measuring works by setting mLegend.mT.Texte, so the last label stays
    ''' in mT afterwards.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth

        If Me.mSeries.mSeries.Count() = 0 Or Me.mSeries.mX.Count() = 0 Then Return 0

        Dim width As Integer
        width = 0

        Dim index As Integer
        Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie

        index = 0
        For Each kvp As DictionaryEntry In Me.mSeries.mSeries
            Series(index) = kvp.Value
            index += 1
        Next


        For s As Integer = 0 To Series.Length - 1

            Dim serie As MySerie
            serie = Series(s)

            If serie.IsNumeric() = True Then
                Dim label As String
                label = serie.Nom
                If serie.Label <> "" Then label = serie.Label
                mLegend.mT.Texte = label
                Dim si As SizeF
                si = mLegend.mT.GetSize(g)

                ' CInt rounds the measured width to the nearest integer.
                If width < si.Width Then width = CInt(si.Width)

            End If
        Next

        Return width
    End Function


    ''' <summary>
    ''' Counts the numeric series, which matches the number of rows DrawLegende draws and uses the
    ''' same empty guard.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If Me.mSeries.mSeries.Count() = 0 Or Me.mSeries.mX.Count() = 0 Then Return 0

        Dim cpt As Integer
        cpt = 0

        Dim index As Integer
        Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie

        index = 0
        For Each kvp As DictionaryEntry In Me.mSeries.mSeries
            Series(index) = kvp.Value
            index += 1
        Next


        For s As Integer = 0 To Series.Length - 1

            Dim serie As MySerie
            serie = Series(s)
            If serie.IsNumeric() = True Then cpt += 1
        Next

        Return cpt
    End Function

    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim o As MyPoint
        ' DirectCast throws InvalidCastException when the item is not a MyPoint.
        o = DirectCast(It, MyPoint)
        ' Unlike GetProprietesFromOpen, this copies the name, the series and the data source as
        ' well as the appearance.
        Me.Nom = o.Nom

        mBack = o.mBack.Clone()
        mSeries = o.mSeries.Clone()
        mDataSource = o.mDataSource.Clone()
        mSchema = o.mSchema.Clone()
        mIsSchema = o.mIsSchema
        mLegend = o.mLegend.Clone

        Puce = o.Puce.Clone()
        Me.PoliceAbscisses = o.PoliceAbscisses.Clone()
        Me.mPoliceValeurs = o.mPoliceValeurs.Clone()
        Me.mIsAbscisseLabel = o.mIsAbscisseLabel
        Me.mIsValuesLabel = o.mIsValuesLabel
    End Sub

    Public Overrides Function GetBack(ByVal NumSerie As Integer) As MyBackground
        ' When schema mode is off, every series uses the marker's background.
        If Not (Me.mIsSchema) Then Return Me.Puce.Back

        ' Series beyond the schema's length fall back to the marker background. With three schema
        ' entries, series index 3 gets Puce.Back. The reference itself is returned, so callers
        ' clone it before changing it.
        If mSchema IsNot Nothing AndAlso mSchema.Count() > NumSerie Then
            Return mSchema.Item(NumSerie)
        End If

        Return Me.Puce.Back
    End Function

    Public Overrides Function GetSyntaxe() As String
        Dim S As String
        ' The series syntax comes first, then the marker syntax, each on its own line.
        S = GetSyntaxeSerie() + vbCrLf
        S = S + GetSyntaxeBackground() + vbCrLf
        Return S
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return GetSyntaxePuce()
    End Function
    Public Function GetSyntaxePuce() As String Implements IPuceable.GetSyntaxePuce
        Dim S As String
        S = "Puces "
        ' Produces text such as "Puces Largeur = 8 Hauteur = 8" from the marker bounds.
        S &= "Largeur = " & Me.Puce.Bounds.Width & " Hauteur = " & Me.Puce.Bounds.Height
        ' A symbol marker is described by its file; otherwise the marker kind and its border
        ' syntax are written.
        If Me.Puce.IsSymbol Then
            S += " Symbol = '" + Me.Puce.Symbol.Fichier + "' "
        Else
            S += " Puce = " + Me.Puce.Puce.ToString() + " " + Me.Puce.Back.GetSyntaxeCOUCHEMSH("BORD")
        End If

        S = S + " ;"
        Return S
    End Function
    Public Sub InitRectangle()
        ' RectVrai is the marker box centered on Coord1, scaled by Rapport. For example, bounds of
        ' 10x10, a Rapport of 2 and CoordX equal to 50 give X = 40 and width 20.
        RectVrai = New System.Drawing.RectangleF(Me.CoordX(Me.Coord1.X) - Me.mPuce.Bounds.Width / 2 * Rapport.X, _
                    Me.CoordY(Me.Coord1.Y) - Me.mPuce.Bounds.Height / 2 * Rapport.Y, _
                    Me.mPuce.Bounds.Width * Rapport.X, _
                    Me.mPuce.Bounds.Height * Rapport.Y)

        ' Rect divides the scaling back out: the example above gives X = 20 and width 10.
        Rect = New Rectangle(CInt(RectVrai.X / Rapport.X), CInt(RectVrai.Y / Rapport.Y), _
                                            CInt(RectVrai.Width / Rapport.X), CInt(RectVrai.Height / Rapport.Y))

    End Sub
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) Then Return False

        Dim xx As Single
        Dim yy As Single
        ' The query point is scaled by Rapport into the units of RectVrai.
        xx = CSng(x * Me.Rapport.X)
        yy = CSng(y * Me.Rapport.Y)

        ' RectVrai is offset by the plot area's position. The test is strict, so a point exactly
        ' on an edge is not on the object.
        If (xx > Me.RectCentre.X + Me.RectVrai.X _
            And xx < Me.RectCentre.X + Me.RectVrai.X + Me.RectVrai.Width _
            And yy > Me.RectCentre.Y + Me.RectVrai.Y _
            And yy < Me.RectCentre.Y + Me.RectVrai.Y + Me.RectVrai.Height) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Renvoie une copie de l'objet
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object

        ' The new instance first runs the default style lookup, and everything below then
        ' overwrites it.
        Dim Item As New MyPoint

        Item.Nom = Me.Nom
        Item.Groupe = Me.Groupe

        Item.Puce = Me.Puce.Clone()

        Item.mBack = Me.mBack.Clone
        Item.mSeries = Me.mSeries.Clone
        Item.mDataSource = Me.mDataSource.Clone
        Item.mSchema = Me.mSchema.Clone()
        ' The schema border and Groupe are copied here but not by GetProprietesFrom.
        Item.mSchemaBordure = Me.mSchemaBordure.Clone()
        Item.mIsSchema = Me.mIsSchema

        Item.PoliceAbscisses = Me.PoliceAbscisses.Clone()
        Item.mPoliceValeurs = Me.mPoliceValeurs.Clone()
        Item.mIsAbscisseLabel = Me.mIsAbscisseLabel
        Item.mIsValuesLabel = Me.mIsValuesLabel

        Item.mLegend = mLegend.Clone()
        ' Layout rectangles, coordinates and scaling are copied too, so the copy can be drawn and
        ' hit-tested without recomputing them.
        Item.RectCentre = Me.RectCentre
        Item.RectBas = Me.RectBas
        Item.RectGauche = Me.RectGauche
        Item.RectTitre = Me.RectTitre
        Item.Unite = Me.Unite
        Item.Coord1 = Me.Coord1
        Item.Coord2 = Me.Coord2
        Item.Min = Me.Min
        Item.Max = Me.Max
        Item.Rapport = Me.Rapport
        Item.RapportImpression = Me.RapportImpression

        Return Item
    End Function
#End Region

End Class


#Region "Déclaration des Variables"
#End Region

#Region "Méthodes propres aux classes"

#End Region
