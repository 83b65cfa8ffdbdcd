' Defines a radar chart item: each X entry of the series becomes a spoke spread evenly around
' Coord1, and each numeric series is drawn as a closed shape whose corners sit at its values along
' those spokes. Styles are kept as XML, either as embedded resources of the executing assembly or
' as files in the COULEURS library directory. The shared Open, NomExist and GetListe functions
' look styles up, checking the assembly before user files. Constructors load a style through Open
' and copy it with GetProprietesFromOpen, and GetXML writes the element layout that SetXML reads
' back. Drawing runs Draw, then InitRectangle, then DrawRadar, which layers the frame, series
' fills, spokes, grid rings, points and labels in that order.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports System.Drawing.Drawing2D
Imports System.Xml.XPath
Imports System.Xml
Imports Selrazo.Utilities
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Selrazo.Utilities.TypeConverters
Imports Selrazo.Graph.TypeConverters
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin.TypeConverters
Imports Selrazo.Utilities.Schemas

<System.Serializable()> _
Partial Public Class MyRadar
    Inherits MyGraphItemSerie
    Implements IPuceable
    Implements ILegende

#Region "Variables"
    ''' <summary>
    ''' Radius in data units, which InitRectangle scales by Unite. A series value equal to it
    ''' reaches the end of a spoke, so with mR 10 a value of 5 lands halfway along its spoke.
    ''' </summary>
    Public mR As Single = 10 'rayon
    ''' <summary>
    ''' Background of the radar frame itself. Its Interieur fills the disc or polygon behind the
    ''' series, and its Bord draws the spokes in DrawEtoile and the rings in DrawGrille.
    ''' </summary>
    Public mBackRadar As New MyBackground("Radar")
    ''' <summary>
    ''' When True, DrawRadar places mPuce at every X position of each numeric series.
    ''' </summary>
    Public mIsPoint As Boolean = True
    Public mPuce As New MyPuce
    ''' <summary>
    ''' Radial draws the frame and the grid rings as discs, while Polygone joins the spoke ends with
    ''' straight segments.
    ''' </summary>
    Public mTypeRadar As TypeDeRadar = TypeDeRadar.Radial
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' With HasInit False every style lookup is skipped. OpenPath, Open(stream) and Clone pass
    ''' False, so building a radar while a style is being read does not start another Open and
    ''' recurse. With True, the configured style name is used first when it exists, then the
    ''' assembly "Defaut", and if neither exists the current field defaults are saved as a user
    ''' "Defaut" file.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        ' The default series is set before the style is loaded, because GetProprietesFromOpen
        ' never touches mSeries.
        mSeries.SetDefaultSerie(Me.Type)
        If HasInit Then
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Radar) Then 'niveau user > assembly
                Dim Radar As MyRadar = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Radar)
                If Radar IsNot Nothing Then
                    Nom = Radar.Nom
                    GetProprietesFromOpen(Radar)
                End If
            ElseIf IsAssembly("Defaut") Then 'niveau assembly
                Dim Radar As MyRadar = Open("Defaut")
                If Radar IsNot Nothing Then
                    Nom = Radar.Nom
                    GetProprietesFromOpen(Radar)
                End If
            Else 'on crée le Defaut dans le user (exception)
                ' SaveXML also sets Nom to "Defaut" and rebuilds the shared style list together
                ' with its previews.
                SaveXML("Defaut")
            End If
        End If
    End Sub
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Loads a named style when it exists. Unlike New(Boolean) it does not call SetDefaultSerie,
    ''' and an unknown name keeps the field defaults. DrawListe uses this constructor to render
    ''' previews.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim Radar As MyRadar = Open(Nom)
            If Radar IsNot Nothing Then
                Me.Nom = Radar.Nom
                GetProprietesFromOpen(Radar)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Open builds a complete radar from the bytes, and GetProprietesFrom then copies its data,
    ''' centre and radius as well as its style. When decoding fails, Open returns Nothing and this
    ''' object keeps its field defaults.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer) 'pour reconstruire le radar utilisé dans la tbl Config ds la Byte[]
        Dim Radar As MyRadar = Open(B, Index)
        If Radar IsNot Nothing Then
            GetProprietesFrom(Radar)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Prefix shared by resource names and user file names. For a style "Bleu" the resource is
    ''' "&lt;assembly&gt;.Graph.Radar.Bleu.xml" and the user file is "Graph.Radar.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Radar."
    End Function

    ''' <summary>
    ''' Copies style fields only, including mTypeRadar. Series, data source, centre, radius, Nom and
    ''' Groupe stay as they are, so applying a style keeps the chart's data and placement.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyRadar)
        mBack = C.mBack.Clone
        mSchema = C.mSchema.Clone
        mSchemaBordure = C.mSchemaBordure.Clone
        mIsSchema = C.mIsSchema
        mLegend = C.mLegend.Clone
        mBackRadar = C.mBackRadar.Clone
        mPuce = C.mPuce.Clone
        mIsPoint = C.mIsPoint
        mTypeRadar = C.mTypeRadar
        PoliceAbscisses = C.PoliceAbscisses.Clone
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub

#Region "IO"
    ''' <summary>
    ''' Returns True only when Nom is set, a stored style of that name exists, and that style
    ''' matches this radar through Egale, meaning the style has not been edited since it was loaded
    ''' or saved. The stored style is reopened from the resources or from disk on every call.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim B As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then 'NomExist indépen de OK
                Dim C As MyRadar = Open(Nom)
                If C.Egale(Me) Then
                    B = True ' clic sur '+'
                End If
            End If
        End If
        Return B
    End Function
    ''' <summary>
    ''' Compares style fields only. Series values, centre and radius play no part, and the two fonts
    ''' are compared through their own Egale with True.
    ''' </summary>
    Public Function Egale(ByVal B As MyRadar) As Boolean
        If Not mBack.Egale(B.mBack) Then Return False
        If Not mBackRadar.Egale(B.mBackRadar) Then Return False
        If mIsPoint <> B.mIsPoint Then Return False
        If Not mPuce.Egale(B.mPuce) Then Return False
        'Schémas
        If mIsSchema <> B.mIsSchema Then Return False
        If Not mSchema = B.mSchema Then Return False
        'SchémaBordure
        If Not mSchemaBordure.Egale(B.mSchemaBordure) Then Return False
        'Legende
        If Not mLegend.Egale(B.mLegend) Then Return False
        'valeurs au bord du radar
        If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False
        If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False

        Return True
    End Function
    ''' <summary>
    ''' An element that carries a Nom attribute is a reference: the named style is opened and
    ''' copied, and the data and Centre are read only when WithData is True. If the named style
    ''' cannot be opened, Nom is the only thing that changes. An element without Nom holds a
    ''' complete style in the layout GetXML writes.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)
        Dim sNom As String = It.Current.GetAttribute("Nom", "")
        If sNom <> "" Then
            Nom = sNom
            Dim Radarx As MyRadar = Open(Nom)
            If Radarx IsNot Nothing Then
                GetProprietesFromOpen(Radarx)
                If WithData Then
                    'passage de la config á la data...
                    SetXMLData(It)
                    'Le radar le plus utilisé peut avoir été ou anciennement : auto
                    'Redéfinir ses coordonnées
                    Dim It4 As XPathNodeIterator
                    It4 = It.Current.Select("Centre")
                    If It4.MoveNext() Then
                        ' Centre is read back in the form GetXML and GetXMLNamed write it, so the
                        ' radar stays where it was saved.
                        Coord1 = MyXML.GetPointFFromXML(It4.Current.Value)
                    End If
                End If
            End If
        Else
            Dim It2 As XPathNodeIterator
            It2 = It.Current.Select("Type")
            It2.MoveNext()
            ' Parsed case-insensitively, so "polygone" and "Polygone" give the same value. A name
            ' that is not in the enum throws, and Open(stream) and OpenPath turn that exception
            ' into Nothing.
            mTypeRadar = [Enum].Parse(GetType(TypeDeRadar), It2.Current.Value, True)
            It2 = It.Current.Select("IsPoint")
            It2.MoveNext()
            ' Boolean.Parse accepts the "True" and "False" that GetXML writes through ToString.
            ' Any other text throws.
            IsPoint = Boolean.Parse(It2.Current.Value)
            It2 = It.Current.Select("Puce")
            If It2.MoveNext() Then
                mPuce.SetXMLAll(It2)
            End If
            ' Select("Background") matches direct children only, so the frame background nested
            ' under Back never lands in mBack.
            It2 = It.Current.Select("Background")
            If It2.MoveNext() Then
                mBack.SetXMLAll(It2)
            End If
            'selection du radar dans sa Back
            It2 = It.Current.Select("Back/Background")
            If It2.MoveNext() Then
                mBackRadar.SetXMLAll(It2)
            End If
            ' The series part of the element is read by the base class, matching GetXMLISerie on
            ' the writing side.
            SetXMLISerie(It, WithData)
            If WithData Then
                'Le radar le plus utilisé peut avoir été ou anciennement : auto
                'Redéfinir ses coordonnées
                It2 = It.Current.Select("Centre")
                If It2.MoveNext() Then
                    Coord1 = MyXML.GetPointFFromXML(It2.Current.Value)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Nom is set first. With Root set to "" the path is "/Radar", the document element. Each
    ''' matching element is applied in turn, so when there are several the later ones overwrite the
    ''' earlier ones.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim It As XPathNodeIterator
        Dim xPathNav As XPathNavigator
        xPathNav = xPathDoc.CreateNavigator()
        'Select 'Data' root for Radar
        It = xPathNav.Select(Root & "/Radar")
        While It.MoveNext
            SetXML(It, WithData)
        End While
    End Sub
    ''' <summary>
    ''' The order is Type, IsPoint, Puce, Background for mBack, Back wrapping mBackRadar, the series
    ''' part, then an optional Centre, which mirrors the no-Nom branch of SetXML. IsHeader adds the
    ''' XML declaration needed for a standalone file, which is how SaveXML calls it.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim SB As New System.Text.StringBuilder
        If IsHeader Then
            SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
            SB.Append(vbCrLf)
            SB.Append(vbCrLf)
        End If
        'données (qui sont dans le serverxml)
        MyXML.SetBaliseOuvre(SB, niveau, "Radar")
        MyXML.SetBalise(SB, niveau + 1, "Type", mTypeRadar.ToString)
        MyXML.SetBalise(SB, niveau + 1, "IsPoint", IsPoint.ToString)
        SB.Append(mPuce.GetXML(False, niveau + 1))
        SB.Append(mBack.GetXML(False, niveau + 1))
        ' Wrapping mBackRadar in Back keeps its Background element apart from the one for mBack,
        ' which SetXML reads as a direct child.
        MyXML.SetBaliseOuvre(SB, niveau + 1, "Back")
        SB.Append(mBackRadar.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(SB, niveau + 1, "Back")
        'Le radar le plus utilisé peut avoir été ou anciennement : auto
        SB.Append(GetXMLISerie(niveau + 1, WithData))
        If WithData Then
            ' Centre goes through Point, which holds Integers, so it is saved rounded to whole
            ' units. For example, Coord1 (12.7, 3.2) is written as (13, 3).
            MyXML.SetBalise(SB, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(Me.Coord1.X, Me.Coord1.Y)))
        End If
        MyXML.SetBaliseFerme(SB, niveau, "Radar")

        Return SB.ToString
    End Function
    ''' <summary>
    ''' Writes only a reference by Nom, which SetXML later resolves through Open. The name is
    ''' escaped with SecurityElement.Escape and the line is indented by one tab per niveau. With
    ''' data, the element also carries GetXMLData and Centre; without data it is self-closing.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim SB As New System.Text.StringBuilder
        'style
        Dim IndentStyle As String = ""
        For i As Integer = 1 To niveau
            IndentStyle &= vbTab
        Next
        If WithData Then
            SB.Append(IndentStyle & "<Radar Nom=" & """" & System.Security.SecurityElement.Escape(Nom) & """" & ">" & vbCrLf)
            'données (qui sont dans le serverxml)
            SB.Append(GetXMLData(niveau + 1))
            ' Goes through the same Integer rounding as in GetXML.
            MyXML.SetBalise(SB, niveau + 1, "Centre", MyXML.GetXMLPointF(New Point(Me.Coord1.X, Me.Coord1.Y)))
            MyXML.SetBaliseFerme(SB, niveau, "Radar")
        Else
            SB.Append(IndentStyle & "<Radar Nom=" & """" & System.Security.SecurityElement.Escape(Nom) & """" & "/>" & vbCrLf)
        End If

        Return SB.ToString
    End Function

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Radar
        End Get
    End Property
    ''' <summary>
    ''' Writes the style only, with a header but without data or Centre, and FileMode.Create
    ''' replaces any existing file of that name. The radar then takes on the name, and the shared
    ''' list is rebuilt so the new style appears with its preview.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)

        Dim Fichier As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        Fichier &= ".xml"

        Dim stream As New System.IO.FileStream(Fichier, IO.FileMode.Create)
        Dim xw As New IO.StreamWriter(stream)
        xw.Write(GetXML(True, 0, False))
        xw.Close()
        stream.Close()

        Me.Nom = Nom
        GetListe(True)

    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is missing or when any exception occurs while reading it, and
    ''' the stream is closed on both paths. The radar is created with False so that no default style
    ''' is loaded before the file is applied.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyRadar
        Dim Radar As New MyRadar(False)
        If System.IO.File.Exists(Path) Then

            Dim stream As New System.IO.FileStream(Path, IO.FileMode.Open)
            Try
                Dim xPathDoc As New System.Xml.XPath.XPathDocument(stream)
                Radar.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                stream.Close()
                Return Nothing
            End Try
            stream.Close()
            Return Radar
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' New MyRadar runs New(True), which loads the default style before GetFromBytes fills the
    ''' object. Any exception returns Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyRadar
        Dim R As New MyRadar
        Try
            R.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return R
    End Function
    ''' <summary>
    ''' An assembly resource takes precedence over a user file with the same name. Both branches set
    ''' Nom to the name that was requested.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyRadar
        Dim Radar As MyRadar
        If IsAssembly(Nom) Then
            Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Using ResStream As System.IO.Stream = MyAssembly.GetManifestResourceStream(GetAssemblyName(Nom))
                Radar = Open(ResStream, Nom)
            End Using
            Radar.Nom = Nom
            Return Radar
        Else
            Dim Fichier As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            Fichier &= ".xml"
            Radar = OpenPath(Fichier, Nom)
            If Radar IsNot Nothing Then
                Radar.Nom = Nom
                Return Radar
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The XPathDocument is built outside the Try, so unreadable XML throws to the caller. Only
    ''' failures while applying the document return Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyRadar
        Dim xPathDoc As New XPathDocument(IOStream)
        Dim Radar As New MyRadar(False)
        Try
            Radar.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Radar
    End Function
    ''' <summary>
    ''' Checks in the same order Open uses: assembly resources first, then user files.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Requires the COULEURS library to be registered and its directory to exist. Names are matched
    ''' case-insensitively, and the file must also load through OpenPath, so a file whose name
    ''' matches but which cannot be read gives False.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim DirectoryInfo As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim lstFiles() As IO.FileInfo = DirectoryInfo.GetFiles("*.xml")
            If lstFiles.Length > 0 Then
                For Each Fichier As IO.FileInfo In lstFiles
                    ' Removes the extension, then the prefix: "Graph.Radar.Bleu.xml" becomes
                    ' "Graph.Radar.Bleu" and then "Bleu".
                    Dim A As String = Fichier.Name.Substring(0, Fichier.Name.LastIndexOf("."))
                    If A.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        A = A.Substring(GetNameSpace.Length)
                        If A.ToUpper = Nom.ToUpper Then
                            Dim Fichier2 As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                            Fichier2 &= ".xml"
                            Dim Style As MyRadar = OpenPath(Fichier2, Nom)
                            If Style IsNot Nothing Then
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
    ''' Returns True when a resource named "&lt;assembly&gt;.Graph.Radar.&lt;Nom&gt;.xml" exists,
    ''' compared case-insensitively.
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean

        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim lstStrings() As String = MyAssembly.GetManifestResourceNames()
        For Each MyString As String In lstStrings
            ' Drops the four-character extension before the comparison. The EndsWith test confirms
            ' that extension really was ".xml".
            Dim w As String = MyString.Remove(MyString.Length - 4, 4)
            If w.ToUpper = MyAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And MyString.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Runs the same search as IsAssembly but returns the resource name as it is stored, which is
    ''' what GetManifestResourceStream is given. Returns "" when there is no match.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String

        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim lstStrings() As String = MyAssembly.GetManifestResourceNames()
        For Each MyString As String In lstStrings
            Dim w As String = MyString.Remove(MyString.Length - 4, 4)
            If w.ToUpper = MyAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And MyString.ToUpper.EndsWith(".XML") Then
                Return MyString
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Style names are cached in the shared Liste and rebuilt when Reinit is True or on first use:
    ''' assembly styles first, then user files. The caller receives a copy, so changes to it do not
    ''' reach the cache.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit = True Or Liste Is Nothing Then
            Liste = New List(Of String)
            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim lstStrings() As String = MyAssembly.GetManifestResourceNames()
            For Each MyString As String In lstStrings
                If MyString.ToUpper.StartsWith(MyAssembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And MyString.ToUpper.EndsWith(".XML") Then
                    Dim w As String = MyString.Remove(MyString.Length - 4, 4)
                    ' Removes "<assembly>." and the prefix. For example,
                    ' "<assembly>.Graph.Radar.Defaut.xml" becomes "Defaut".
                    w = w.Remove(0, MyAssembly.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(w)
                End If
            Next

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim DirectoryInfo As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim lstFiles() As IO.FileInfo = DirectoryInfo.GetFiles("*.xml")
                If lstFiles.Length > 0 Then
                    For Each Fichier As IO.FileInfo In lstFiles
                        Dim FileExtension As String = Fichier.Extension.ToUpper
                        If FileExtension = ".XML" Then
                            If Fichier.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                ' Contains compares case-sensitively. A user file with the same
                                ' name and case as an assembly style is listed once, but one that
                                ' differs only in case is listed twice.
                                If Not Liste.Contains(Fichier.Name.Substring(GetNameSpace.Length, Fichier.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                    Liste.Add(Fichier.Name.Substring(GetNameSpace.Length, Fichier.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            Liste.Sort()
            ' Previews are regenerated on every rebuild, and each one opens its own style, so the
            ' cost grows with the number of styles.
            DrawListe()
        End If
        Dim Liste2 As New List(Of String)
        For Each l As String In Liste
            Liste2.Add(l)
        Next
        Return Liste2
    End Function
    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ImageListeImages.Add(New MyRadar(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones, so callers can dispose their images without affecting the cache.
    ''' ImageListeImages is assigned only in DrawListe, so GetListe must have built the list before
    ''' this is called.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim Liste2 As New List(Of Bitmap)
        For Each image As Bitmap In ImageListeImages
            Liste2.Add(image.Clone)
        Next
        Return Liste2
    End Function

#End Region

#Region "Panneau de propriétés"
    <CategoryAttribute("Apparence"), _
    TypeConverter(GetType(MyRadarConverter)), _
    DescriptionAttribute("Style du radar"), _
    Editor(GetType(MyRadarConverterEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Style() As MyRadar
        Get
            ' The getter returns the radar itself, so the converter and editor work on the live
            ' object. The setter copies the chosen style, but not its data, and takes on its name.
            Return Me
        End Get
        Set(ByVal Value As MyRadar)
            If Value IsNot Nothing Then 'cast étrange : vaut nothing lors de l'ouverture combo
                GetProprietesFromOpen(Value)
                Nom = Value.Nom
            End If
        End Set
    End Property

    <CategoryAttribute("Apparence"), _
        DescriptionAttribute("Bordure du cadre du radar"), _
        TypeConverter(GetType(MyBordReseauConverter)), _
        Editor(GetType(MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overridable Property BordRadar() As MyBord
        Get
            Return mBackRadar.Bord
        End Get

        Set(ByVal Value As MyBord)
            mBackRadar.Bord = Value
        End Set
    End Property

    <CategoryAttribute("Apparence"), _
    DescriptionAttribute("Intérieur du cadre du radar"), _
    TypeConverter(GetType(MyBackConverter)), _
    Editor(GetType(MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Overridable Property BackRadar() As MyInterieur
        Get
            Return mBackRadar.Interieur
        End Get

        Set(ByVal Value As MyInterieur)
            mBackRadar.Interieur = Value
        End Set
    End Property

    <CategoryAttribute("Apparence"), _
    DescriptionAttribute("Puce"), _
    TypeConverter(GetType(MyPuceConverter)), _
    Editor(GetType(MyPuceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Puce() As MyPuce Implements IPuceable.Puce
        Get
            Return mPuce
        End Get

        Set(ByVal Value As MyPuce)
            mPuce = Value
        End Set
    End Property

    Public Enum TypeDeRadar
        Radial
        Polygone
    End Enum

    <CategoryAttribute("Apparence"), _
    DescriptionAttribute("Radar polygone ou radial")> _
    Public Property TypeRadar() As TypeDeRadar
        Get
            Return mTypeRadar
        End Get

        Set(ByVal Value As TypeDeRadar)
            mTypeRadar = Value
        End Set
    End Property

    <CategoryAttribute("Apparence"), _
    DescriptionAttribute("Affichage des points")> _
    Public Property IsPoint() As Boolean Implements IPuceable.IsPoint
        Get
            Return mIsPoint
        End Get

        Set(ByVal Value As Boolean)
            mIsPoint = Value
        End Set
    End Property

    <CategoryAttribute("Position"), _
DescriptionAttribute("Rayon du radar")> _
    Public Property Rayon() As Single
        Get
            Return mR
        End Get

        Set(ByVal Value As Single)
            mR = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows gives the radar its own shared name list and preview cache, apart from any shared
    ''' members of the same name in the base class.
    ''' </summary>
    Private Shared Shadows Liste As List(Of String)
    Private Shared Shadows ImageListeImages As List(Of Bitmap)

#End Region

#Region "Surcharge"

    <CategoryAttribute("Données"), _
DescriptionAttribute("Valeurs des grilles"), _
TypeConverter(GetType(MySerieConverter)), _
Editor(GetType(MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property GridValues() As MySerie
        Get
            Return Me.mSeries.mGroup
        End Get

        Set(ByVal Value As MySerie)
            Me.mSeries.mGroup = Value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the property grid. It maps to mBack, whose Bord draws the spokes laid under the
    ''' first series.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Bord() As MyBord
        Get
            Return Me.mBack.Bord
        End Get
        Set(ByVal Value As MyBord)
            Me.mBack.Bord = Value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the property grid. It maps to mBack's interior, while the visible BackRadar
    ''' edits the frame.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Back() As MyInterieur
        Get
            Return Me.mBack.Interieur
        End Get

        Set(ByVal Value As MyInterieur)
            Me.mBack.Interieur = Value
        End Set
    End Property

#End Region

#Region "Définition de MyGraphItem"
    ''' <summary>
    ''' InitRectangle must run before DrawRadar, because DrawRadar reads RectVrai to decide whether
    ''' anything fits.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        Me.OnDrawItem(Me)
        InitRectangle()
        DrawRadar(g)
    End Sub
#End Region

#Region "Création récursive"
    Public Sub DrawRadar(ByVal g As Graphics)
        ' Nothing is drawn without at least one series and one X entry.
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim i As Integer
        ' The state is saved so that the clipping from ExcludeMarge and the translation are undone
        ' by Restore before the labels are drawn.
        Dim GrState As GraphicsState = g.Save
        ExcludeMarge(g)
        'positionner le repère á Coord1
        Dim MyMatrix As New Matrix
        ' Moves the origin to the top-left corner of RectCentre, so the positions from CoordX and
        ' CoordY are drawn relative to that area.
        MyMatrix.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(MyMatrix)
        Dim MyRect As New Rectangle(Me.RectVrai.X, Me.RectVrai.Y, Me.RectVrai.Width, Me.RectVrai.Height)
        ' When RectVrai is smaller than one pixel, the matrix is disposed and the state restored
        ' before leaving, so nothing leaks or stays transformed.
        If MyRect.Width < 1 Or MyRect.Height < 1 Then
            MyMatrix.Dispose()
            g.Restore(GrState)
            Exit Sub
        End If
        'intérieur de l'étoile = axe
        DrawInterieurEtoile(g)
        'séries
        Dim MyS(Me.mSeries.mSeries.Count - 1) As MySerie 'liste des séries
        i = 0
        For Each KVP As DictionaryEntry In Me.mSeries.mSeries
            MyS(i) = CType(KVP.Value, MySerie)
            i += 1
        Next
        For j As Integer = 0 To MyS.Length - 1
            Dim LaSerie As MySerie = MyS(j)
            Dim mB As MyBackground = GetBack(j)
            If LaSerie.IsNumeric Then
                ' PointList has one slot for every X entry and is filled for each of them.
                Dim PointList(Me.mSeries.mX.Count - 1) As PointF
                If LaSerie.Count > 2 Then 'traçage des branches non couvert par Path.. (erreur de GDI+)
                    For i = 0 To Me.mSeries.mX.Count - 1
                        ' Spokes are drawn only once, during the first series, with mBack.Bord and
                        ' beneath the fills. DrawEtoile later draws them again on top with the
                        ' frame border. A first series with two values or fewer leaves out this
                        ' pass.
                        If j = 0 Then
                            Dim S1 As PointF = GetCoord1()
                            Dim S2 As PointF = GetCoord2(i)
                            mBack.Bord.DrawLine(g, S1.X, S1.Y, S2.X, S2.Y)
                        End If
                        Dim A As PointF = GetValue(i, LaSerie)
                        PointList(i) = A
                    Next

                    'intérieur de la série
                    Dim ChemMin As New GraphicsPath
                    ' A tension of 0 gives straight segments, so the closed curve is a polygon
                    ' through the values. For example, three X entries with values 5, 5 and 5 give
                    ' a triangle halfway out along the spokes.
                    ChemMin.AddClosedCurve(PointList, 0)
                    mB.Draw(g, ChemMin, True)
                    ChemMin.Dispose()
                End If
            End If
        Next

        'étoile
        DrawEtoile(g)

        'grille
        DrawGrille(g)

        'points
        If Me.mIsPoint Then
            ' Points are drawn last inside the translation, so they sit on top of the fills,
            ' spokes and rings. Every X entry of each numeric series gets a point, and missing
            ' values get one at the centre.
            For j As Integer = 0 To MyS.Length - 1
                Dim LaSerie As MySerie = MyS(j)
                If LaSerie.IsNumeric Then 'points
                    For i = 0 To Me.mSeries.mX.Count - 1
                        Dim B As PointF = GetValue(i, LaSerie)
                        Me.mPuce.Draw(g, B.X, B.Y)
                    Next
                End If
            Next
        End If

        MyMatrix.Dispose()
        ' The state is restored before the labels, because DrawAbscissesLabels and
        ' DrawValuesLabels apply their own translation to RectCentre.
        g.Restore(GrState)

        'abscisses
        If Me.mIsAbscisseLabel Then
            DrawAbscissesLabels(g)
        End If
        'valeurs
        If Me.mIsValuesLabel Then
            DrawValuesLabels(g)
        End If
    End Sub
    ''' <summary>
    ''' In Polygone mode a polygon is built through the spoke ends with tension 0. In Radial mode a
    ''' disc is filled inside the square of side 2 × Rayon around Coord1.
    ''' </summary>
    Public Sub DrawInterieurEtoile(ByVal g As Graphics)
        If mSeries.mX.Count = 0 Then Exit Sub
        If mTypeRadar = TypeDeRadar.Polygone Then
            Dim ChemMin As New GraphicsPath
            Dim P(mSeries.mX.Count - 1) As PointF
            For i As Integer = 0 To mSeries.mX.Count - 1
                P(i) = GetCoord2(i)
            Next
            ChemMin.AddClosedCurve(P, 0)
            mBackRadar.Interieur.Draw(g, ChemMin)
            ChemMin.Dispose()
        Else 'radial
            Dim Point1 As PointF = New PointF(CoordX(Coord1.X - Rayon), CoordY(Coord1.Y - Rayon))
            Dim Point2 As PointF = New PointF(CoordX(Coord1.X + Rayon), CoordY(Coord1.Y + Rayon))
            ' Min and Abs build a valid rectangle from the two converted corners even when a
            ' conversion flips an axis. For example, corners (40,90) and (60,70) give
            ' (40,70,20,20).
            Dim R As New Rectangle(Math.Min(Point1.X, Point2.X), Math.Min(Point1.Y, Point2.Y), Math.Abs(Point1.X - Point2.X), Math.Abs(Point1.Y - Point2.Y))
            mBackRadar.Interieur.DrawDisque(g, R)
        End If
    End Sub
    ''' <summary>
    ''' Draws one line with the frame border from the centre to the end of each spoke, over the
    ''' series fills.
    ''' </summary>
    Public Sub DrawEtoile(ByVal g As Graphics)
        If mSeries.mX.Count = 0 Then Exit Sub
        Dim S1, S2 As PointF
        For i As Integer = 0 To Me.mSeries.mX.Count - 1
            S1 = GetCoord1()
            S2 = GetCoord2(i)
            mBackRadar.Bord.DrawLine(g, S1.X, S1.Y, S2.X, S2.Y)
        Next
    End Sub
    ''' <summary>
    ''' Runs only when GridValues is numeric. Each value that is not missing and is greater than
    ''' zero draws a ring, and zero or negative values are skipped. Ring labels depend on
    ''' mIsAbscisseLabel, the same flag used for the spoke names.
    ''' </summary>
    Public Sub DrawGrille(ByVal g As Graphics)
        If mSeries.mX.Count = 0 Then Exit Sub
        If GridValues.IsNumeric Then
            For i As Integer = 0 To GridValues.Count - 1
                Dim A As MyValue = GridValues(i)
                If Not A.mIsMissing AndAlso A.Valeur > 0 Then
                    'dessin radial
                    If mTypeRadar = TypeDeRadar.Polygone Then
                        Dim ChemMin As New GraphicsPath
                        Dim P(mSeries.mX.Count - 1) As PointF
                        For j As Integer = 0 To mSeries.mX.Count - 1
                            Dim B As PointF = GetCoord2(j, A.Valeur)
                            P(j) = B
                        Next
                        ChemMin.AddClosedCurve(P, 0)
                        mBackRadar.Bord.Draw(g, ChemMin, True)
                        ChemMin.Dispose()
                    Else 'radial
                        ' The ring radius is the grid value in data units, so a value of 5 with
                        ' Rayon 10 gives a ring halfway to the frame. Min and Abs keep the
                        ' rectangle valid as in DrawInterieurEtoile.
                        Dim Point1 As PointF = New PointF(CoordX(Coord1.X - A.Valeur), CoordY(Coord1.Y - A.Valeur))
                        Dim Point2 As PointF = New PointF(CoordX(Coord1.X + A.Valeur), CoordY(Coord1.Y + A.Valeur))
                        Dim R As New Rectangle(Math.Min(Point1.X, Point2.X), Math.Min(Point1.Y, Point2.Y), Math.Abs(Point1.X - Point2.X), Math.Abs(Point1.Y - Point2.Y))
                        mBackRadar.Bord.DrawDisque(g, R)
                    End If
                End If
            Next
            If mIsAbscisseLabel Then
                DrawGrilleLabels(g)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The name of each branch (mX) written at its end, in the abscissa font.
    ''' </summary>
    Public Sub DrawAbscissesLabels(ByVal g As Graphics)
        ' Called after DrawRadar has restored its state, so the same translation to RectCentre is
        ' applied again here.
        Dim GrState As GraphicsState = g.Save
        g.TranslateTransform(Me.RectCentre.Left, Me.RectCentre.Top)
        For i As Integer = 0 To Me.mSeries.mX.Count - 1
            Dim P As PointF = GetCoord2(i)
            ' Each label is anchored at the end of its spoke, with the position rounded to whole
            ' pixels.
            Me.PoliceAbscisses.Draw(g, Me.mSeries.mX.GetLabel(i), CInt(P.X), CInt(P.Y))
        Next
        g.Restore(GrState)
    End Sub

    ''' <summary>
    ''' The value of each ring written on the first branch, in the abscissa font. DrawGrille calls
    ''' it inside DrawRadar's translation.
    ''' </summary>
    Public Sub DrawGrilleLabels(ByVal g As Graphics)
        For i As Integer = 0 To GridValues.Count - 1
            Dim A As MyValue = GridValues(i)
            If Not A.mIsMissing AndAlso A.Valeur > 0 Then
                ' Each ring label is placed where that ring crosses the first spoke, at angle 0.
                Dim P As PointF = GetCoord2(0, A.Valeur)
                Me.PoliceAbscisses.Draw(g, GridValues.GetLabel(i), CInt(P.X), CInt(P.Y))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Labels are placed greedily: Region collects the area of every label already drawn, and a
    ''' label that overlaps it is skipped, so earlier series win contested spots. Empty labels are
    ''' skipped, as are points outside the clip bounds, which are read before the translation is
    ''' applied.
    ''' </summary>
    Public Sub DrawValuesLabels(ByVal g As Graphics)
        Dim Region As New Region
        Region.MakeEmpty()
        'contains...
        Dim aRPixel As RectangleF = g.VisibleClipBounds
        Dim GrState As GraphicsState = g.Save
        'positionner le repère á Coord1
        Dim MyMatrix As New Matrix
        MyMatrix.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(MyMatrix)

        Dim i As Integer
        'liste des séries
        Dim MyS(Me.mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each KVP As DictionaryEntry In Me.mSeries.mSeries
            MyS(i) = CType(KVP.Value, MySerie)
            i += 1
        Next
        'pour chaque série
        For j As Integer = 0 To MyS.Length - 1
            Dim LaSerie As MySerie = MyS(j)
            If LaSerie.IsNumeric Then
                'récupérer tous les points
                Dim PointList(mSeries.mX.Count - 1) As PointF
                For k As Integer = 0 To mSeries.mX.Count - 1
                    Dim A As PointF = GetValue(k, LaSerie)
                    Dim X1, Y1 As Single
                    X1 = A.X
                    Y1 = A.Y
                    If Not aRPixel.Contains(X1, Y1) Then Continue For 'skip pour points non inclus
                    'test si le texte est OK place ou pas
                    Dim LabelText As String = MyS(j).GetLabel(k)
                    If LabelText = "" Then Continue For
                    ' MacroTexte is set before GetRegion and Draw so that both measure and draw
                    ' this label.
                    Me.PoliceValeurs.MacroTexte = LabelText
                    Dim MyRegion2 As Region = Me.PoliceValeurs.GetRegion(g, X1, Y1)
                    ' The intersection is taken on a clone so the accumulated region stays intact.
                    Dim MyClon As Region = Region.Clone
                    MyClon.Intersect(MyRegion2)
                    Dim MyRectF As RectangleF = MyClon.GetBounds(g)
                    ' Empty bounds mean no overlap, so the label is drawn and its area is added to
                    ' Region.
                    If MyRectF.Width > 0 And MyRectF.Height > 0 Then
                        'si intersection ,vire
                        Continue For
                    Else
                        Me.PoliceValeurs.Draw(g, X1, Y1)
                        Region.Union(MyRegion2)
                    End If
                Next
            End If
        Next

        MyMatrix.Dispose()
        g.Restore(GrState)

    End Sub

    ''' <summary>
    ''' Moves Coord1 in data units. The drawn position follows at the next Draw, which recomputes
    ''' the rectangles.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As PointF)
        Me.Coord1 = New PointF(Me.Coord1.X + Trans.X, Me.Coord1.Y + Trans.Y)
    End Sub

    ''' <summary>
    ''' Draws one row per numeric series inside the legend bounds, starting at the top margin. Each
    ''' row takes the puce height plus mEspacePuce.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim R As Rectangle = mLegend.GetBounds(g, Me)
        Me.mLegend.Back.Interieur.DrawRectangle(g, R) 'fond de la descripteur
        Dim Y As Integer
        Dim i As Integer
        'liste des séries 
        Dim MyS(Me.mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each KVP As DictionaryEntry In Me.mSeries.mSeries
            MyS(i) = CType(KVP.Value, MySerie)
            i += 1
        Next

        ' For example, with R.Y 100, a top margin of 5, a puce height of 10 and a spacing of 4,
        ' the rows start at 105 and 119, and the first text box runs from 103 with a height of 14.
        Y = Me.mLegend.mMargeHautBas.X + R.Y 'haut haut
        For i = 0 To MyS.Length - 1
            Dim LaSerie As MySerie = MyS(i)
            If LaSerie.IsNumeric Then
                ' The index i counts every series, including non-numeric ones, matching j in
                ' DrawRadar so each row shows the same background as its fill.
                Dim mB As MyBackground = CType(Me.GetBack(i).Clone, MyBackground)
                'puce
                Dim R2 As New Rectangle(R.X + Me.mLegend.mMargeGaucheDroite.X, Y, Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height)
                Me.mLegend.DrawPuce(g, mB, R2)
                'texte
                Dim R3 As New Rectangle(R.X + Me.mLegend.mMargeGaucheDroite.X + 10 + Me.mLegend.mSizePuce.Width, CInt(Y - (Me.mLegend.mEspacePuce / 2)), R.Width - 10 - Me.mLegend.mMargeGaucheDroite.X - Me.mLegend.mMargeGaucheDroite.Y - Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce)
                Dim LegendText As String = LaSerie.Nom
                If Not LaSerie.Label = "" Then LegendText = LaSerie.Label
                Me.mLegend.mT.DrawLegende(g, LegendText, R3)
                'saut de ligne
                Y += Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce
            End If
        Next

        ' The border is drawn last, over the rows.
        Me.mLegend.Back.Bord.DrawRectangle(g, R)

    End Sub
    ''' <summary>
    ''' Returns the width of the widest legend text among numeric series, using Label when it is not
    ''' empty and Nom otherwise; margins and the puce are not included. It leaves mLegend.mT.Texte
    ''' set to the last text measured.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim Width As Integer = 0
        Dim i As Integer
        Dim MyS(Me.mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each KVP As DictionaryEntry In Me.mSeries.mSeries
            MyS(i) = CType(KVP.Value, MySerie)
            i += 1
        Next
        For i = 0 To MyS.Length - 1
            Dim LaSerie As MySerie = MyS(i)
            If LaSerie.IsNumeric Then
                Dim LegendText As String = LaSerie.Nom
                If Not LaSerie.Label = "" Then LegendText = LaSerie.Label
                Me.mLegend.mT.Texte = LegendText
                Dim FontSize As SizeF = Me.mLegend.mT.GetSize(g)
                If Width < FontSize.Width Then Width = CInt(FontSize.Width)
            End If
        Next
        Return Width
    End Function
    ''' <summary>
    ''' Returns the number of rows DrawLegende draws, and 0 when there is no series or no X entry.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem


        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim NbItem As Integer = 0

        'liste des séries
        Dim i As Integer
        Dim MyS(Me.mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each KVP As DictionaryEntry In Me.mSeries.mSeries
            MyS(i) = CType(KVP.Value, MySerie)
            i += 1
        Next
        For i = 0 To MyS.Length - 1
            Dim LaSerie As MySerie = MyS(i)
            If LaSerie.IsNumeric Then
                NbItem += 1
            End If
        Next

        Return NbItem
    End Function

#End Region

#Region "Gestion des coordonnées"
    ''' <summary>
    ''' Returns the centre in drawing coordinates.
    ''' </summary>
    Private Function GetCoord1() As PointF
        Return New PointF(CoordX(Me.Coord1.X), CoordY(Me.Coord1.Y))
    End Function
    ''' <summary>
    ''' Returns the end of spoke Ligne, at distance Rayon from the centre.
    ''' </summary>
    Private Function GetCoord2(ByVal Ligne As Integer) As PointF
        If Me.mSeries.mX.Count > 0 Then
            'penser á parcourir le tableau dans l'ordre inverse
            Dim Angle As Double = MyANGLE.DegresToRadians(GetAngleCumule(Ligne))
            Return New PointF(CoordX(Coord1.X + Rayon * Math.Cos(Angle)), CoordY(Coord1.Y + Rayon * Math.Sin(Angle)))
        Else
            Return New PointF(CoordX(Coord1.X), CoordY(Coord1.Y))
        End If
    End Function
    ''' <summary>
    ''' Same as the spoke end, but at distance Grid in data units. Both ring positions and plotted
    ''' values use it.
    ''' </summary>
    Private Function GetCoord2(ByVal Ligne As Integer, ByVal Grid As Double) As PointF
        If Me.mSeries.mX.Count > 0 Then
            'penser á parcourir le tableau dans l'ordre inverse
            Dim Angle As Double = MyANGLE.DegresToRadians(GetAngleCumule(Ligne))
            Return New PointF(CoordX(Coord1.X + Grid * Math.Cos(Angle)), CoordY(Coord1.Y + Grid * Math.Sin(Angle)))
        Else
            Return New PointF(CoordX(Coord1.X), CoordY(Coord1.Y))
        End If
    End Function
    Private Function GetValue(ByVal Ligne As Integer, ByVal S As MySerie) As PointF
        If Me.mSeries.mX.Count > 0 Then
            ' Missing values, and X entries past the end of the series, are placed at the centre. A
            ' negative value is plotted on the opposite side of the centre.
            Dim A As MyValue = S.Item(Ligne)
            If A IsNot Nothing AndAlso Not A.mIsMissing Then
                Return GetCoord2(Ligne, A.Valeur)
            End If
        End If
        Return New PointF(CoordX(Coord1.X), CoordY(Coord1.Y))
    End Function
    ''' <summary>
    ''' Spokes are spaced equally. VB's "/" divides in floating point, so with 5 entries, Ligne 2
    ''' gives 2 / 5 × 360 = 144 degrees.
    ''' </summary>
    Private Function GetAngleCumule(ByVal Ligne As Integer) As Double
        Return Ligne / Me.mSeries.mX.Count * 360
    End Function

#End Region

    ''' <summary>
    ''' Copies everything: the style plus series, data source, centre, radius and Nom. The
    ''' byte-array constructor relies on it. CType throws when It is not a MyRadar.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim M As MyRadar = CType(It, MyRadar)
        Nom = M.Nom
        mBack = M.mBack.Clone
        mSeries = M.mSeries.Clone
        mDataSource = M.mDataSource.Clone
        mSchema = M.mSchema.Clone
        mSchemaBordure = M.mSchemaBordure.Clone
        mIsSchema = M.mIsSchema
        mLegend = M.mLegend.Clone
        Coord1 = M.Coord1
        mBackRadar = M.mBackRadar.Clone
        Rayon = M.mR
        mPuce = M.mPuce.Clone
        mIsPoint = M.mIsPoint
        mTypeRadar = M.mTypeRadar
        PoliceAbscisses = M.PoliceAbscisses.Clone
        mPoliceValeurs = M.mPoliceValeurs.Clone
        mIsAbscisseLabel = M.mIsAbscisseLabel
        mIsValuesLabel = M.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Builds text lines for the series, the series background, the centre and radius, and the
    ''' frame background. The Puces line is added only when points are shown.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim S As String = GetSyntaxeSerie() & vbCrLf
        S &= GetSyntaxeBackground() & vbCrLf
        S &= "Radar X = " & Me.Coord1.X.ToString & " Y = " & Me.Coord1.Y.ToString & " Rayon = " & Me.Rayon.ToString & " ;" & vbCrLf
        ' The RadarBack line uses the frame interior's syntax, prefixed with the item's Groupe.
        S &= "RadarBack Groupe = " & Me.Groupe.ToString & " " & BackRadar.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
        If mIsPoint Then
            S &= vbCrLf & GetSyntaxePuce()
        End If

        Return S
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & Me.ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
    ''' <summary>
    ''' Describes the puce by its size, then either its symbol file or its shape with its
    ''' background.
    ''' </summary>
    Public Function GetSyntaxePuce() As String Implements IPuceable.GetSyntaxePuce
        Dim S As String = "Puces "
        S &= "Largeur = " & Puce.Bounds.Width & " Hauteur = " & Puce.Bounds.Height
        If Puce.IsSymbol Then
            S &= " Symbol = '" & Puce.Symbol.Fichier & "' "
        Else
            S &= " Puce = " & Puce.Puce.ToString & " " & Puce.Back.GetSyntaxeCOUCHEMSH("BORD")
        End If
        S &= " ;"
        Return S
    End Function
    ''' <summary>
    ''' RectVrai is a pixel square centred on Coord1 with side 2 × mR scaled by Unite, and Rect is
    ''' the same square divided by Rapport. For example, with mR 10, Unite (5,5), a centre at pixel
    ''' (100,80) and Rapport (2,2), RectVrai is (50,30,100,100) and Rect is (25,15,50,50).
    ''' </summary>
    Public Sub InitRectangle()
        'enumération á vide : d'autres types semblent plus compliqués
        Me.RectVrai = New RectangleF(Me.CoordX(Me.Coord1.X) - Me.mR * Me.Unite.X, Me.CoordY(Me.Coord1.Y) - (Me.mR * Me.Unite.Y), 2 * Me.mR * Me.Unite.X, 2 * Me.mR * Me.Unite.Y)
        Me.Rect = New Rectangle(CInt(Me.RectVrai.X / Rapport.X), CInt(Me.RectVrai.Y / Rapport.Y), CInt(Me.RectVrai.Width / Rapport.X), CInt(Me.RectVrai.Height / Rapport.Y))
    End Sub
#Region "Gestion des sélections"

    ''' <summary>
    ''' The click is scaled by Rapport into the scale of RectVrai, and Rect is rebuilt in that
    ''' scale, offset by the origin of RectCentre where drawing is translated. This replaces the
    ''' Rect that InitRectangle set. For example, with Rapport (2,2) a click at (40,30) is tested as
    ''' (80,60).
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) Then Return False 'jamais
        Dim Y2, X2 As Single
        X2 = x * Me.Rapport.X
        Y2 = y * Me.Rapport.Y
        Me.Rect = New Rectangle(Me.RectVrai.X + Me.RectCentre.X, Me.RectVrai.Y + Me.RectCentre.Y, CInt(Me.RectVrai.Width), CInt(Me.RectVrai.Height))
        If Me.Rect.Contains(X2, Y2) Then
            Return True 'le point saisi est compris dans le rectangle de l'objet
        End If
        Return False
    End Function
    Public Overrides Function GetFirstPoint() As PointF
        Return Me.Coord1
    End Function

#End Region

    ''' <summary>
    ''' Created with False to skip the style lookup. The clone receives style, data, and the layout
    ''' and scale fields, so it draws in the same place as the source.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim C As New MyRadar(False)
        C.Nom = Nom
        C.Groupe = Me.Groupe
        C.mBack = Me.mBack.Clone
        C.mBackRadar = Me.mBackRadar.Clone
        C.Rayon = Me.mR
        C.mPuce = Me.mPuce.Clone
        C.mIsPoint = Me.mIsPoint
        C.mTypeRadar = Me.mTypeRadar

        C.mSeries = Me.mSeries.Clone
        C.mDataSource = Me.mDataSource.Clone
        C.mSchema = Me.mSchema.Clone
        C.mSchemaBordure = Me.mSchemaBordure.Clone
        C.mIsSchema = Me.mIsSchema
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
