' Defines a point (scatter) graph item that draws one marker per numeric series value, placed at
' the matching X value, and optionally sized per point from a bounds series. Styles are stored by
' name, either as XML resources embedded in the executing assembly or as XML files in the
' "COULEURS" library folder; name lookup, opening and listing check both sources, and the embedded
' one wins when both exist. The shared Liste caches every known style name and is rebuilt after a
' save. Drawing runs Draw, then InitRectangle, OnDrawItem and DrawPoint; DrawPoint changes the
' shared marker's background and bounds for each series and point, and puts them back at the end.
' Legend helpers and SetXML/GetXML round-trip the same style fields, and the serie part goes
' through the base class.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel


Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Dessin.TypeConverters
Imports SELRAZO.Graph.TypeConverters
Imports SELRAZO.Config 

Imports SELRAZO.Utilities.Schemas
Imports System.Xml
Imports System.Xml.XPath


''' <summary>
''' A graph item that draws series values as markers; the marker also supplies the background and
''' border shown in the Back and Bord properties.
''' </summary>
<Serializable()> Public Class MyPoint
    Inherits MyGraphItemSerie
    Implements IPuceable
    Implements ILegende

#Region "Declarations"

    ''' <summary>
    ''' The marker drawn at every data point. DrawPoint changes its mBack and Bounds for a while and
    ''' then restores them, so any other code reading it during a draw sees values for one point
    ''' only.
    ''' </summary>
    Public mPuce As New MyPuce
    ''' <summary>
    ''' A cache of style names shared by all instances. It stays Nothing until the first GetListe
    ''' call, and GetListe(True) replaces it with a new list.
    ''' </summary>
    Public Shared Liste As System.Collections.ArrayList
    Public Shared ImageListeImages As System.Collections.ArrayList

#End Region

#Region "Constructeur Destructeur"
    ''' <summary>
    ''' When HasInit is true, this loads the style named in the Point entry of the configuration. If
    ''' that name is unknown, it loads the embedded "Defaut" style. If there is no embedded "Defaut"
    ''' either, it writes the current defaults to a user file named "Defaut". Loaders pass False so
    ''' that building a temporary instance does not load the configured style again.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        Me.mSeries.SetDefaultSerie(Me.Type)
        If HasInit Then
            If NomExist(Déclarations.CONFIG.GRAPH.Point) Then
                Dim px As MyPoint = Me.Open(Déclarations.CONFIG.GRAPH.Point)
                If Not px Is Nothing Then
                    Me.Nom = px.Nom
                    Me.GetProprietesFromOpen(px)
                End If
            Else
                If IsAssembly("Defaut") Then
                    Dim px As MyPoint = Me.Open("Defaut")
                    If Not px Is Nothing Then
                        Me.Nom = px.Nom
                        Me.GetProprietesFromOpen(px)
                    End If
                Else
                    ' SaveXML skips the list rebuild for this name, so no GetListe runs during
                    ' construction.
                    Me.SaveXML("Defaut")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same as New(True): the new item starts with the configured or default style.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Loads only the style of the named entry. SetDefaultSerie is not called here, and an unknown
    ''' name leaves the base-class defaults in place, including an empty Nom.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        MyBase.New()
        If Me.NomExist(Nom) Then
            Dim px As MyPoint = Me.Open(Nom)
            If Not px Is Nothing Then
                Me.Nom = px.Nom
                Me.GetProprietesFromOpen(px)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores a whole item (style, series, data source and name) from a byte buffer. If decoding
    ''' fails, Open returns Nothing and the item keeps its base defaults.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        MyBase.New()

        Dim px As MyPoint = Me.Open(B, Index)
        If Not px Is Nothing Then
            Me.GetProprietesFrom(px)
        End If

    End Sub
#End Region

#Region "PROCEDURE::LES FICHIERS"

    ''' <summary>
    ''' Prefix for user file names and for embedded resources ("SELRAZO.GRAPH." &amp; prefix &amp;
    ''' name &amp; ".XML").
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Point."
    End Function
    ''' <summary>
    ''' Copies only the style: background, colour schema, legend, marker, fonts and label flags.
    ''' Series, data source and Nom are left alone, so a data-bearing item can take a stored style
    ''' and keep its values. Each object is cloned, so the source and this item share no mutable
    ''' parts.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyPoint)
        mBack = DirectCast(C.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
        mSchema = DirectCast(C.mSchema.Clone, SELRAZO.Utilities.Schemas.MySchemaCouleurs)
        mIsSchema = C.mIsSchema
        mLegend = DirectCast(C.mLegend.Clone, MyLegend)
        mPuce = DirectCast(C.mPuce.Clone, MyPuce)
        PoliceAbscisses = DirectCast(C.PoliceAbscisses.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel

    End Sub
    ''' <summary>
    ''' True only when Nom is not empty, the name resolves to a stored style, and that stored style
    ''' still equals this item's style. A style edited after loading therefore reports False.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        IsNamed = False
        If Me.Nom <> "" Then
            If Me.NomExist(Me.Nom) Then
                Dim p As MyPoint = Me.Open(Me.Nom)
                If p.Egale(Me) Then Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Compares style fields only. Data, Nom and geometry are ignored, so two items with different
    ''' values but the same look count as equal. It stops at the first mismatch.
    ''' </summary>
    Public Function Egale(ByVal B As MyPoint) As Boolean
        Egale = False
        'ASSEMBLEE
        If Not mBack.Egale(B.mBack) Then Exit Function
        If Not mPuce.Egale(B.mPuce) Then Exit Function
        'layer
        If mIsSchema <> B.mIsSchema Then Exit Function
        If Not mSchema.Egale(B.mSchema) Then Exit Function
        If Not mLegend.Egale(B.mLegend) Then Exit Function
        If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Exit Function
        If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Exit Function
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Exit Function
        If mIsValuesLabel <> B.mIsValuesLabel Then Exit Function
        Return True
    End Function
    ''' <summary>
    ''' A Point element with a non-empty Nom attribute is a reference: the stored style is loaded,
    ''' and data is read only when WithData is set. If the named style cannot be opened, nothing is
    ''' applied, and its data is skipped too. Without Nom, the marker and the serie content are read
    ''' inline from the element.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim C As MyPoint = Me.Open(Me.Nom)
            If Not C Is Nothing Then
                Me.GetProprietesFromOpen(C)
                If WithData Then
                    Me.SetXMLData(It)
                End If
            End If
        Else
            ' Only the first Puce child is applied; any other Puce children are ignored.
            Dim It2 As XPathNodeIterator = It.Current.Select("Puce")
            If It2.MoveNext Then
                mPuce.SetXML(It2)
            End If
            'serie
            MyBase.SetXMLISerie(It, WithData)

        End If

    End Sub
    ''' <summary>
    ''' With an empty Root the path is "/Point", so only a root-level Point element matches. When
    ''' several elements match, each is applied in turn and the last one wins for every field it
    ''' sets.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim navigator As XPathNavigator
        navigator = xPathDoc.CreateNavigator()

        Dim It As XPathNodeIterator
        It = navigator.Select(Root & "/Point")
        While It.MoveNext()
            Me.SetXML(It, WithData)
        End While

    End Sub
    ''' <summary>
    ''' Writes the full inline form that the unnamed branch of SetXML reads back: an optional XML
    ''' declaration and two blank lines, then a Point element holding the marker and the serie
    ''' content at the next nesting level.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim m As New System.Text.StringBuilder

        If IsHeader Then
            m.Append("<?xml version='1.0' encoding='UTF-8'?>")
            m.Append(vbCrLf)
            m.Append(vbCrLf)
        End If

        MyXML.SetBaliseOuvre(m, niveau, "Point")
        'puce 
        m.Append(mPuce.GetXML(False, niveau + 1))
        m.Append(MyBase.GetXMLISerie(niveau + 1, WithData))
        MyXML.SetBaliseFerme(m, niveau, "Point")

        Return m.ToString()

    End Function
    ''' <summary>
    ''' Writes the short reference form, indented with one tab per level. For example, level 2
    ''' without data gives two tabs followed by &lt;Point Nom="name"/&gt;. With data, the data is
    ''' nested one level deeper between opening and closing tags.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As String = ""
        Dim sn As String = ""
        Dim snBr As String = ""
        Dim i As Integer
        For i = 1 To niveau : sn &= vbTab : Next
        If WithData Then
            s &= sn & "<Point Nom=""" & Nom & """>" & vbCrLf
            'Data
            s &= GetXMLData(niveau + 1)
            'end
            s &= sn & "</Point>" & vbCrLf
        Else
            s &= sn & "<Point Nom=""" & Nom & """/>" & vbCrLf
        End If
        Return s

    End Function
    ''' <summary>
    ''' The target path comes from RenvoiFichier for "COULEURS.Graph.Point." plus the name, with
    ''' ".xml" added. FileMode.Create overwrites any existing file. Data is never written, only the
    ''' style. The name list is rebuilt afterwards so new names show up, except for "defaut" in any
    ''' letter case.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim F As FileStream
        Dim C As String
        C = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
        C &= ".xml"

        F = New FileStream(C, FileMode.Create)
        Dim sw As New StreamWriter(F)
        sw.Write(GetXML(True, 0, False))
        sw.Close()
        F.Close()

        Me.Nom = Nom

        If Nom.ToLower = "defaut" Then
            Exit Sub
        End If
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is missing or when parsing or applying the XML throws; the
    ''' stream is closed on both paths. The temporary item is built with False, so loading does not
    ''' first pull in the configured style.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyPoint
        Dim C As New MyPoint(False)
        If File.Exists(Path) Then
            Dim F As New FileStream(Path, FileMode.Open)
            Try
                Dim TxpPath As New XPathDocument(F)
                C.SetXML(TxpPath, "", Nom, False)
            Catch ex As Exception
                F.Close()
                Exit Function
            End Try
            F.Close()
            Return C
        End If
    End Function
    ''' <summary>
    ''' The new instance runs the full init (configured style) before the bytes overwrite it. Any
    ''' exception from decoding gives Nothing.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyPoint
        Dim P As New MyPoint
        Try
            P.GetFromBytes(B, Index)
        Catch ex As Exception
            Exit Function
        End Try
        Return P
    End Function
    ''' <summary>
    ''' An embedded resource is tried first and takes precedence over a user file with the same
    ''' name. Only when none is found is the library file path built and opened. The result is
    ''' Nothing if the file does not exist or cannot be read.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal Nom As String) As MyPoint
        If IsAssembly(Nom) Then
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim C As MyPoint = Open(assembly.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
            C.Nom = Nom
            Return C
        End If

        'par fichier
        Dim Fich As String

        Fich = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
        Fich &= ".xml"

        Dim C2 As MyPoint = OpenPath(Fich, Nom)
        If Not C2 Is Nothing Then
            C2.Nom = Nom
            Return C2
        End If
    End Function
    ''' <summary>
    ''' The XPathDocument is built before the Try, so an XML parse error is raised to the caller.
    ''' Only failures while applying the document give Nothing. The stream is not closed here.
    ''' </summary>
    Public Shared Shadows Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyPoint
        Dim m_docxpath As New XPathDocument(IOStream)
        Dim C As New MyPoint(False)
        Try
            C.SetXML(m_docxpath, "", Nom, False)
        Catch ex As Exception
            Exit Function
        End Try

        Return C

    End Function
    ''' <summary>
    ''' Checks the embedded resources first, then the user files. Both checks ignore letter case.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        'hardcoded
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Scans the library folder for *.xml files whose base name starts with "Graph.Point." (any
    ''' case) and whose rest equals Nom (any case). For example, "graph.point.Bleu.xml" matches
    ''' "BLEU". A match counts only if OpenPath can actually load it; a file that fails to load is
    ''' skipped and the scan goes on.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        'automatique par fichier
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim fi As IO.FileInfo()
                Dim directory As System.IO.DirectoryInfo
                directory = New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                fi = directory.GetFiles("*.xml")
                If fi.Length > 0 Then
                    For Each kwo As IO.FileInfo In fi
                        ' Only the last extension is removed, so a style name may itself contain
                        ' dots.
                        Dim Nom2 As String = kwo.Name.Substring(0, kwo.Name.LastIndexOf("."))
                        If Nom2.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                            Nom2 = Nom2.Substring(GetNameSpace.Length)
                            If Nom2.ToUpper = Nom.ToUpper Then
                                Dim Fich As String
                                Fich = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
                                Fich &= ".xml"
                                Dim C2 As MyPoint = OpenPath(Fich, Nom)
                                If Not C2 Is Nothing Then
                                    Return True
                                End If
                            End If
                        End If

                    Next
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' For each manifest resource, the last four characters are removed and the rest is compared,
    ''' ignoring case, with "SELRAZO.GRAPH.GRAPH.POINT." plus Nom. The EndsWith test makes sure the
    ''' removed characters were ".xml". For example, the resource
    ''' "SELRAZO.Graph.Graph.Point.Defaut.xml" matches Nom "defaut".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        'init à partir de la dll
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim nomsource As String() = assembly.GetManifestResourceNames
        Dim s As String
        Dim s2 As String
        For Each s In nomsource
            s2 = s.Remove((s.Length - 4), 4)
            If s2.ToUpper = ("SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper) And s.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same matching as IsAssembly but returns the resource name with its exact letter
    ''' case, as GetManifestResourceStream needs. It returns "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        'init à partir de la dll
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim nomsource As String() = assembly.GetManifestResourceNames
        Dim s As String
        Dim s2 As String
        For Each s In nomsource
            s2 = s.Remove((s.Length - 4), 4)
            If s2.ToUpper = ("SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper) And s.ToUpper.EndsWith(".XML") Then
                Return s
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds only when asked to or when the cache is empty; otherwise it returns the same shared
    ''' list instance. Embedded names come first, then user file names not already in the list. The
    ''' list is sorted before DrawListe runs.
    ''' </summary>
    Public Shared Shadows Function GetListe(ByVal Reinit As Boolean) As System.Collections.ArrayList
        'init à partir de la dll
        If Reinit = True Or Liste Is Nothing Then
            Liste = New System.Collections.ArrayList
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim nomsource As String() = assembly.GetManifestResourceNames
            Dim s As String
            Dim s2 As String

            For Each s In nomsource
                If (s.ToUpper.StartsWith("SELRAZO.GRAPH." & GetNameSpace.ToUpper) And s.ToUpper.EndsWith(".XML")) Then
                    s2 = s.Remove((s.Length - 4), 4)
                    ' Removes the 26-character prefix (14 for "SELRAZO.GRAPH." plus 12 for
                    ' "Graph.Point."). For example, "SELRAZO.Graph.Graph.Point.Defaut.xml" becomes
                    ' "Defaut".
                    s2 = s2.Remove(0, "SELRAZO.GRAPH.".Length + GetNameSpace.Length)
                    Liste.Add(s2)
                End If
            Next
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim directory As System.IO.DirectoryInfo
                    Dim fi As IO.FileInfo()
                    directory = New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    fi = directory.GetFiles("*.xml")
                    If fi.Length > 0 Then
                        Dim ext As String
                        For Each kwo As IO.FileInfo In fi
                            ext = kwo.Extension.ToUpper
                            If ext = ".XML" Then
                                If kwo.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                    ' Takes the text between the prefix and the last dot. For
                                    ' "Graph.Point.Bleu.xml" that means start 12 and length 16 -
                                    ' 12 = 4, which gives "Bleu".
                                    If Not Liste.Contains(kwo.Name.Substring(GetNameSpace.Length, kwo.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                        Liste.Add(kwo.Name.Substring(GetNameSpace.Length, kwo.Name.LastIndexOf(".") - GetNameSpace.Length))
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

#Region "PROPRIETES"


    ''' <summary>
    ''' Fixed to Point; the constructor passes it to SetDefaultSerie to pick the serie defaults.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As SELRAZO.Graph.IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Point
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the item itself so the property grid's converter and editor can show and
    ''' pick styles. The setter copies only the style and takes the name, keeping series data;
    ''' Nothing is ignored.
    ''' </summary>
    <TypeConverter(GetType(MyPointConverter)), Editor(GetType(MyPointConverterEditor), GetType(Drawing.Design.UITypeEditor)), Description("Style des points"), Category("Apparence")> Public Property Style() As MyPoint
        Get
            Return Me
        End Get
        Set(ByVal value As MyPoint)
            If Not value Is Nothing Then
                Me.GetProprietesFromOpen(value)
                Nom = value.Nom
            End If
        End Set
    End Property
    ''' <summary>
    ''' Redirects to the marker's background, so editing Back in the grid changes the marker fill
    ''' and not mBack. With the schema off, GetBack returns this same background for every series.
    ''' </summary>
    <Category("Apparence"), Editor(GetType(MyBackUITypeEditor), GetType(Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyBackConverter)), Description("Intérieur")> Public Overrides Property Back() As MyBackPathInterieur
        Get
            Return Puce.mBack.Back
        End Get
        Set(ByVal Value As MyBackPathInterieur)
            Puce.mBack.Back = Value
        End Set
    End Property
    ''' <summary>
    ''' Like Back, this reads and writes the border of the marker's background.
    ''' </summary>
    <Description("Bordure"), TypeConverter(GetType(MyBordReseauConverter)), Category("Apparence"), Editor(GetType(MyBordReseauUITypeEditor), GetType(Drawing.Design.UITypeEditor))> Public Overrides Property Bord() As MyBordReseau
        Get
            Return Puce.mBack.Bord
        End Get
        Set(ByVal Value As MyBordReseau)
            Puce.mBack.Bord = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the given object without cloning it, so the caller and this item share it
    ''' from then on.
    ''' </summary>
    <Category("Apparence"), Editor(GetType(MyPuceUITypeEditor), GetType(Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyPuceConverter)), Description("Puce")> Public Property Puce() As MyPuce Implements IPuceable.Puce
        Get
            Return mPuce
        End Get
        Set(ByVal value As MyPuce)
            mPuce = value
        End Set
    End Property

    <Browsable(False)> Public Overloads Property IsPoint() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            'for serialization
        End Set
    End Property
#End Region

#Region "PROCEDURE::CONSTRUCTION"

    ''' <summary>
    ''' InitRectangle runs before drawing so the hit-test rectangles used by IsOnObject match the
    ''' current coordinates and marker size.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

        g.SmoothingMode = SmoothingMode.HighQuality
        'draw
        InitRectangle()
        'graphique
        OnDrawItem(Me)
        DrawPoint(g)
    End Sub
    ''' <summary>
    ''' Saves the marker background and bounds first, because the loop below overwrites them for
    ''' each series and point, and restores them at the end so the stored style is unchanged by
    ''' drawing.
    ''' </summary>
    Public Sub DrawPoint(ByVal g As System.Drawing.Graphics)

        Dim bk As MyPathBackground = Me.mPuce.mBack.Clone
        Dim bd As Drawing.RectangleF = Me.mPuce.Bounds
        Dim s As System.Drawing.Drawing2D.GraphicsState
        Dim mat As System.Drawing.Drawing2D.Matrix

        ' The state is saved before clipping and translating and restored afterwards, so the
        ' caller's Graphics is left as it was. The translation makes CoordX and CoordY relative to
        ' the top-left of the plotting area.
        s = g.Save
        ExcludeMarge(g)

        mat = New System.Drawing.Drawing2D.Matrix
        mat.Translate(Me.RectCentre.Left, Me.RectCentre.Top)
        g.MultiplyTransform(mat)


        ' Copies the dictionary entries into an array so each series gets the index GetBack
        ' expects. The order is the dictionary's enumeration order.
        Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie
        Dim x As DictionaryEntry
        Dim i As Integer
        For Each x In Me.mSeries.mSeries
            Series(i) = x.Value
            i = i + 1
        Next

        Dim Itemback As MyPathBackground
        Dim j As Integer
        For i = 0 To Series.Length - 1
            Itemback = Me.GetBack(i)
            ' Each series draws with its own background, taken from the schema or from the marker,
            ' and a clone is stored so drawing never changes the schema entry.
            Me.mPuce.mBack = Itemback.Clone
            Dim So As MySerie = Series(i)
            Dim ValueX, BoundsX, ValueY As MyValue
            ' A series is skipped completely unless both it and the X values are numeric.
            If So.IsNumeric And Me.mSeries.mX.IsNumeric Then
                ' X, bounds and Y are read at the same index j. A point is drawn only when its Y
                ' value is not missing and its X value exists.
                For j = 0 To So.Count - 1
                    ValueX = Me.mSeries.mX.Item(j)
                    BoundsX = Me.mSeries.mBounds.Item(j)
                    ValueY = So.Item(j)
                    If Not ValueY.mIsMissing Then
                        If Not ValueX Is Nothing Then
                            If Not BoundsX Is Nothing Then
                                ' Bounds give a square marker centred on the point. For example, a
                                ' value of 10 gives (-5, -5, 10, 10). When there is no bounds
                                ' entry, the size from the previous point, or the original size,
                                ' is kept.
                                Me.mPuce.Bounds = New Drawing.Rectangle(-BoundsX.Valeur / 2, -BoundsX.Valeur / 2, BoundsX.Valeur, BoundsX.Valeur)
                            End If
                            Me.mPuce.Draw(g, Me.CoordX(ValueX.Valeur), Me.CoordY(ValueY.Valeur))
                        End If
                    End If
                Next
            End If
        Next

        ' Value labels are drawn after the transform is restored, so they are not shifted. They
        ' are drawn only when enabled, when at least one series exists, and when the label count
        ' equals the first series length.
        mat.Dispose()
        g.Restore(s)
        If Me.mIsValuesLabel AndAlso Series.Length > 0 AndAlso Me.mSeries.mLabel.Count = Series(0).Count Then
            Me.DrawValuesLabels(g)
        End If
        Me.mPuce.mBack = bk.Clone
        Me.mPuce.Bounds = bd
    End Sub
    ''' <summary>
    ''' Draws nothing when there are no series or no X values. Order matters: the legend background
    ''' first, then one row per numeric series (swatch, then text), then the border on top of it
    ''' all.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As System.Drawing.Graphics)
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Exit Sub
        Dim R1, R2 As Rectangle


        'recup bounds des legendes
        R1 = Me.mLegend.GetBounds(g, Me)
        ''dessine le background de legende
        Me.mLegend.mBack.Back.DrawRectangle(g, R1)


            Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie
            Dim i As Integer
            For Each x As DictionaryEntry In Me.mSeries.mSeries
                Series(i) = x.Value
                i = i + 1
            Next

            ' The X of the vertical margins is the top margin. Each row moves down by the swatch
            ' height plus the spacing; for example, a height of 10 and spacing of 4 puts rows at
            ' top, +14 and +28.
            Dim yActif As Integer = Me.mLegend.mMargeHautBas.X + R1.Y
            Dim Itemback As MyPathBackground
            For i = 0 To Series.Length - 1
                Dim So As MySerie = Series(i)
                If So.IsNumeric Then
                    ' The swatch uses the same GetBack index as the plotted markers, so legend
                    ' colours match the drawn series.
                    Itemback = Me.GetBack(i).Clone
                    R2 = New Drawing.Rectangle(R1.X + Me.mLegend.mMargeGaucheDroite.X, yActif, Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height)
                    Me.mLegend.DrawPuce(g, Itemback, R2)
                    ' The text box starts 10 pixels right of the swatch and extends up and down by
                    ' half the spacing. Its width is the legend width minus that gap, both side
                    ' margins and the swatch width.
                    R2 = New Drawing.Rectangle(R1.X + Me.mLegend.mMargeGaucheDroite.X + 10 + Me.mLegend.mSizePuce.Width, (yActif - (Me.mLegend.mEspacePuce / 2)), R1.Width - 10 - Me.mLegend.mMargeGaucheDroite.X - Me.mLegend.mMargeGaucheDroite.Y - Me.mLegend.mSizePuce.Width, Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce)
                    Dim Nom As String = So.Nom
                    If So.Label <> "" Then Nom = So.Label
                    Me.mLegend.mT.DrawLegende(g, Nom, R2)
                    yActif += Me.mLegend.mSizePuce.Height + Me.mLegend.mEspacePuce
                End If
            Next

            'dessine les bords du legendes
            Me.mLegend.mBack.Bord.DrawRectangle(g, R1)

    End Sub
    ''' <summary>
    ''' Returns the widest label text among the numeric series, using Label in place of Nom when it
    ''' is set. Swatch and margins are not included. It leaves the last measured name in the legend
    ''' text's MacroTexte.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As System.Drawing.Graphics) As Integer
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0
        GetLegendWidth = 0
            Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie
            Dim i As Integer
            For Each x As DictionaryEntry In Me.mSeries.mSeries
                Series(i) = x.Value
                i = i + 1
            Next

            Dim Largeur As Integer = 0
            For i = 0 To Series.Length - 1
                Dim So As MySerie = Series(i)
                If So.IsNumeric Then
                    Dim Nom As String = So.Nom
                    If So.Label <> "" Then Nom = So.Label
                    Me.mLegend.mT.MacroTexte = Nom
                    Dim Str As SizeF = Me.mLegend.mT.GetSize(g)
                    If Largeur < Str.Width Then
                        Largeur = Str.Width
                    End If
                End If
            Next
            Return Largeur
    End Function
    ''' <summary>
    ''' Counts the numeric series, using the same filter as DrawLegende, so the count matches the
    ''' rows actually drawn.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer
        If Me.mSeries.mSeries.Count = 0 Or Me.mSeries.mX.Count = 0 Then Return 0
            Dim Effectif As Integer = 0
            Dim Series(Me.mSeries.mSeries.Count - 1) As MySerie
            Dim i As Integer
            For Each x As DictionaryEntry In Me.mSeries.mSeries
                Series(i) = x.Value
                i = i + 1
            Next

            For i = 0 To Series.Length - 1
                Dim So As MySerie = Series(i)
                If So.IsNumeric Then
                    Effectif += 1
                End If
            Next
            Return Effectif
    End Function
#End Region

#Region "PROCEDURE"
    ''' <summary>
    ''' Unlike GetProprietesFromOpen, this copies the data (series and data source) and Nom as well.
    ''' DirectCast throws if the item is not a MyPoint.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim C As MyPoint = DirectCast(It, MyPoint)
        Me.Nom = C.Nom
        mBack = DirectCast(C.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
        mSeries = DirectCast(C.mSeries.Clone, MyGraphSerie)
        mDataSource = DirectCast(C.mDataSource.Clone, SELRAZO.Utilities.MyDataSource)
        mSchema = DirectCast(C.mSchema.Clone, SELRAZO.Utilities.Schemas.MySchemaCouleurs)
        mIsSchema = C.mIsSchema
        mLegend = DirectCast(C.mLegend.Clone, MyLegend)
        Me.Puce = DirectCast(C.Puce.Clone, MyPuce)
        PoliceAbscisses = DirectCast(C.PoliceAbscisses.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel


    End Sub
    ''' <summary>
    ''' With the schema off, the marker background is used. With it on, the schema entry at that
    ''' index is used while one exists. For example, with 3 schema entries, index 3 falls back to
    ''' the marker background.
    ''' </summary>
    Public Overrides Function GetBack(ByVal NumSerie As Integer) As SELRAZO.Utilities.Dessin.MyPathBackground
        If Not Me.mIsSchema Then Return Me.Puce.mBack
        If Not Me.mSchema Is Nothing Then
            If Me.mSchema.Count > NumSerie Then
                Return Me.mSchema.Item(NumSerie).mBack
            End If
        End If
        Return Me.Puce.mBack
    End Function
#End Region

#Region "GET SYNTAXE"
    ''' <summary>
    ''' Joins the serie syntax and the marker syntax, each ending with a line break.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim s As String = GetSyntaxeSerie() & vbCrLf
        s &= GetSyntaxeBackground() & vbCrLf
        Return s
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return GetSyntaxePuce()
    End Function
    ''' <summary>
    ''' Produces text such as "Puces Largeur = 8 Hauteur = 8" followed by either the symbol file
    ''' name or the marker kind plus the background's BORD layer syntax, and ends with " ;".
    ''' </summary>
    Public Function GetSyntaxePuce() As String
        Dim s As String = "Puces "
        s &= "Largeur = " & Me.Puce.Bounds.Width & " Hauteur = " & Me.Puce.Bounds.Height
        If Me.Puce.IsSymbol Then
            s += " Symbol = '" + Me.Puce.mSymbol.Fichier + "' "
        Else

            s += " Puce = " + Me.Puce.Puce.ToString + " " + Me.Puce.mBack.GetSyntaxeCOUCHEMSH("BORD")
        End If
        s += " ;"
        Return s
    End Function

#End Region

#Region "INTERRRACTIF"
    ''' <summary>
    ''' RectVrai is the marker box centred on Coord1 in scaled units; Rect is the same box divided
    ''' back by Rapport. For example, bounds 10x10, Rapport (2,2) and CoordX = 100 give RectVrai.X =
    ''' 100 - 5*2 = 90 with width 20, so Rect.X = 45 with width 10.
    ''' </summary>
    Public Sub InitRectangle()
        Me.RectVrai = New Drawing.RectangleF(Me.CoordX(Me.Coord1.X) - (Me.mPuce.Bounds.Width / 2) * Me.Rapport.X, Me.CoordY(Me.Coord1.Y) - (Me.mPuce.Bounds.Height / 2) * Me.Rapport.Y, Me.mPuce.Bounds.Width * Me.Rapport.X, Me.mPuce.Bounds.Height * Me.Rapport.Y)
        Me.Rect = New Drawing.Rectangle(Me.RectVrai.X / Me.Rapport.X, Me.RectVrai.Y / Me.Rapport.Y, Me.RectVrai.Width / Me.Rapport.X, Me.RectVrai.Height / Me.Rapport.Y)
    End Sub
    ''' <summary>
    ''' The point is scaled by Rapport and tested against RectVrai shifted by RectCentre, since
    ''' drawing happens in coordinates shifted to that corner. The comparisons are strict, so a
    ''' point exactly on the edge does not hit.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) Then Return False
        Dim x2, y2 As Single
        x2 = x * Me.Rapport.X
        y2 = y * Me.Rapport.Y
        'contenu
        Return (x2 > Me.RectCentre.X + Me.RectVrai.X) And (x2 < Me.RectCentre.X + Me.RectVrai.X + Me.RectVrai.Width) And (y2 > Me.RectCentre.Y + Me.RectVrai.Y) And (y2 < Me.RectCentre.Y + Me.RectVrai.Y + Me.RectVrai.Height)
    End Function

#End Region

#Region "FONCTIONS"
    ''' <summary>
    ''' New MyPoint runs the full init with the configured style, and every field is then
    ''' overwritten. Unlike GetProprietesFrom, this also copies Groupe, the border schema, the
    ''' layout rectangles and the coordinate and scaling values. The marker is cloned so the copy
    ''' never shares it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim X As New MyPoint
        X.Nom = Me.Nom
        X.Groupe = Me.Groupe
        X.Puce = DirectCast(Me.Puce.Clone, MyPuce)

        X.mBack = DirectCast(Me.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
        X.mSeries = DirectCast(Me.mSeries.Clone, MyGraphSerie)
        X.mDataSource = DirectCast(Me.mDataSource.Clone, SELRAZO.Utilities.MyDataSource)
        X.mSchema = DirectCast(Me.mSchema.Clone, SELRAZO.Utilities.Schemas.MySchemaCouleurs)
        X.mSchemaBordure = DirectCast(Me.mSchemaBordure.Clone, SELRAZO.Utilities.Schemas.MySchemaBordures)
        X.mIsSchema = Me.mIsSchema
        X.PoliceAbscisses = DirectCast(Me.PoliceAbscisses.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        X.mPoliceValeurs = DirectCast(Me.mPoliceValeurs.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        X.mIsAbscisseLabel = Me.mIsAbscisseLabel
        X.mIsValuesLabel = Me.mIsValuesLabel
        X.mLegend = DirectCast(Me.mLegend.Clone, MyLegend)

        X.RectCentre = Me.RectCentre
        X.RectBas = Me.RectBas
        X.RectGauche = Me.RectGauche
        X.RectTitre = Me.RectTitre

        X.Unite = Me.Unite
        X.Coord1 = Me.Coord1
        X.Coord2 = Me.Coord2
        X.Min = Me.Min
        X.Max = Me.Max
        X.Rapport = Me.Rapport
        X.RapportImpression = Me.RapportImpression

        Return X
    End Function

#End Region


End Class
