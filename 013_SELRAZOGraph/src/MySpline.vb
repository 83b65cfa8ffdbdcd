' Draws a chart series as a curve, a polyline, a polygon or a filled area, and stores its look as
' named styles. Styles are XML resources embedded in the executing assembly or XML files in the
' configured COULEURS folder, both under the "Graph.Spline." prefix, and Open looks at embedded
' ones first. GetXML writes the same element layout that SetXML reads, while GetXMLNamed writes
' only a name reference that SetXML resolves through Open. DrawSpline must run before IsOnObject
' and GetFirstPoint, because it rebuilds the point hit boxes those two read. The legend methods
' walk the series in the same order as DrawSpline, so each row gets the same background index as
' its series.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.XPath
Imports Selrazo.Utilities.Dessin
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports System.Text
Imports Selrazo.Config
Imports System.Drawing.Design
Imports System.ComponentModel
<Serializable()> _
Partial Public Class MySpline
    Inherits MyGraphItemSerie
    Implements IPuceable
    Implements ILegende

#Region "Attributes"
    'path des courbes
    <NonSerialized()> Public mPath As GraphicsPath
    <NonSerialized()> Public mPathPetit As GraphicsPath
    <NonSerialized()> Public mSelectedPoint As PointF

    'Forme de la Spline
    Public mTension As Single = 0.5
    ''' <summary>
    ''' Points of the series last drawn by DrawSpline, relative to the plot area's top-left;
    ''' overwritten for each series in turn.
    ''' </summary>
    Public mOp1 As PointF()
    ''' <summary>
    ''' Courbe and AireCourbe use a cardinal spline; Polygone and PolygonePlein build the same
    ''' closed polygon path in DrawSpline; AireCourbe and AirePolygone are closed down to the y = 0
    ''' line.
    ''' </summary>
    Public Enum TypeDeCourbeEnum
        Courbe
        AireCourbe
        Polygone
        PolygonePlein
        AirePolygone
    End Enum
    Public mTypeCourbe As TypeDeCourbeEnum = MySpline.TypeDeCourbeEnum.Courbe
    ''' <summary>
    ''' When True, DrawSpline draws mPuce on every kept data point.
    ''' </summary>
    Public mIsPoint As Boolean = True

    Public mPuce As New MyPuce
    ''' <summary>
    ''' Hit boxes refilled by DrawSpline as four parallel series X, Y, WIDTH and HEIGHT; IsOnObject
    ''' and GetFirstPoint treat any other count as nothing drawn yet.
    ''' </summary>
    Private mSerieBounds As New MySeries
    ''' <summary>
    ''' Index into mSerieBounds of the box last hit by IsOnObject; -1 means no selection.
    ''' </summary>
    Private mSelectedIndex As Integer = -1

    ''' <summary>
    ''' Shared cache of style names, rebuilt by GetListe; ImageListeImages holds one preview per
    ''' name, in the same order.
    ''' </summary>
    Private Shared Liste As List(Of String)
    Private Shared ImageListeImages As List(Of Bitmap)
#End Region

#Region "New"
    ''' <summary>
    ''' With HasInit, applies the style named in the configuration if it exists, else the embedded
    ''' "Defaut" style, else writes the current settings out as "Defaut". Loading code passes False,
    ''' so a temporary instance built inside Open does not open a style again and recurse.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        mTypeCourbe = MySpline.TypeDeCourbeEnum.AireCourbe
        mSchema = New Utilities.Schemas.MySchemaCouleur("Courbes")
        MyBase.mSeries.SetDefaultSerie(Type)
        If HasInit Then
            ' The configured name is searched among embedded styles and user files alike.
            If MySpline.NomExist(Config.Déclarations.CONFIG.GRAPH.Spline) Then
                Dim mTmp As MySpline = MySpline.Open(Config.Déclarations.CONFIG.GRAPH.Spline)
                If mTmp IsNot Nothing Then
                    Nom = mTmp.Nom
                    GetProprietesFromOpen(mTmp)
                End If
            Else
                If IsAssembly("Defaut") Then
                    Dim mTmp As MySpline = MySpline.Open("Defaut")
                    If mTmp IsNot Nothing Then
                        Nom = mTmp.Nom
                        GetProprietesFromOpen(mTmp)
                    End If
                Else
                    ' Reached only when no configured style and no embedded "Defaut" exist; the
                    ' values just set become the default file.
                    SaveXML("Defaut")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as New(True): loads the configured or default style.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Applies the style named Nom only when it exists; an unknown name leaves field defaults, and
    ''' the HasInit lookup is not run.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If MySpline.NomExist(Nom) Then
            Dim mTmp As MySpline = MySpline.Open(Nom)
            If mTmp IsNot Nothing Then
                Me.Nom = mTmp.Nom
                GetProprietesFromOpen(mTmp)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds an item from the buffer at Index and copies its data and style; when reading fails,
    ''' the fields keep their initial values.
    ''' </summary>
    Public Sub New(ByVal B As Byte(), ByVal Index As Integer)
        Dim mTmp As MySpline = MySpline.Open(B, Index)
        If mTmp IsNot Nothing Then
            GetProprietesFrom(mTmp)
        End If
    End Sub
#End Region

#Region "file"
    ''' <summary>
    ''' Prefix shared by resource names and user file names: a user file "Graph.Spline.Bleu.xml" is
    ''' listed as the style "Bleu".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Spline."
    End Function
    ''' <summary>
    ''' Copies only style properties, cloning those with a Clone method; series, data source and Nom
    ''' are left as they are, so callers set Nom themselves.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MySpline)
        mBack = C.mBack.Clone
        mSchema = C.mSchema.Clone
        mIsSchema = C.mIsSchema
        mLegend = C.mLegend.Clone
        mIsPoint = C.mIsPoint
        mPuce = C.mPuce.Clone
        mTension = C.mTension

        mTypeCourbe = C.mTypeCourbe
        PoliceAbscisses = C.PoliceAbscisses.Clone
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub
    ''' <summary>
    ''' True only when a saved style with this Nom exists and every property Egale compares still
    ''' matches it, so an edited style reports False.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim mRet As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim mTmp As MySpline = Open(Nom)
                If mTmp.Egale(Me) Then
                    mRet = True
                End If
            End If
        End If
        Return mRet
    End Function
    ''' <summary>
    ''' Compares style settings only; series data, name and layout rectangles are not checked.
    ''' </summary>
    Public Function Egale(ByVal B As MySpline) As Boolean
        If Not mBack.Egale(B.mBack) Then
            Return False
        End If
        If Me.mTension <> B.mTension Then
            Return False
        End If
        If Me.mIsPoint <> B.mIsPoint Then
            Return False
        End If
        If Not Me.mPuce.Egale(B.mPuce) Then
            Return False
        End If
        If Me.mTypeCourbe <> B.mTypeCourbe Then
            Return False
        End If


        If Me.mIsSchema <> B.mIsSchema Then
            Return False
        End If
        If Not Me.mSchema = B.mSchema Then
            Return False
        End If

        If Not Me.mLegend.Egale(B.mLegend) Then
            Return False
        End If

        If Not Me.mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then
            Return False
        End If
        If Not Me.mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then
            Return False
        End If
        If Me.mIsAbscisseLabel <> B.mIsAbscisseLabel Then
            Return False
        End If
        If Me.mIsValuesLabel <> B.mIsValuesLabel Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' An element carrying a Nom attribute is a reference written by GetXMLNamed: the style is
    ''' loaded by name, and inline data is read only when WithData is set. Otherwise the properties
    ''' are read from child elements.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)
        Dim Aa As String = It.Current.GetAttribute("Nom", "")
        If Aa <> "" Then
            Nom = Aa
            Dim mTmp As MySpline = MySpline.Open(Nom)
            If mTmp IsNot Nothing Then
                GetProprietesFromOpen(mTmp)
                If WithData Then SetXMLData(It)
            End If
        Else
            Dim It2 As XPathNodeIterator = It.Current.Select("IsPoint")
            It2.MoveNext()
            ' Boolean.Parse accepts "True" or "False" in any case, matching IsPoint.ToString in
            ' GetXML.
            IsPoint = Boolean.Parse(It2.Current.Value)

            It2 = It.Current.Select("Tension")
            It2.MoveNext()
            ' Tension is stored as a whole percentage, so "50" becomes 0.5. GetXML truncates with
            ' Int, so 0.457 is written as 45 and reads back as 0.45.
            mTension = Short.Parse(It2.Current.Value) / 100

            It2 = It.Current.Select("TypeCourbe")
            It2.MoveNext()
            ' Matched case-insensitively against the enum names that mTypeCourbe.ToString writes.
            System.Enum.TryParse(It2.Current.Value, True, mTypeCourbe)

            It2 = It.Current.Select("Puce")
            It2.MoveNext()

            It2 = It.Current.Select("Puce")
            ' Puce and Background are optional; when absent, the current values stay.
            If It2.MoveNext Then mPuce.SetXMLAll(It2)

            It2 = It.Current.Select("Background")
            If It2.MoveNext Then mBack.SetXMLAll(It2)
            ' The series part goes through the base reader, with or without data.
            SetXMLISerie(It, WithData)
        End If
    End Sub
    ''' <summary>
    ''' Root is an XPath prefix; with "" the query is "/Spline", the document element. Each matching
    ''' element is applied in turn, so when there are several the last one wins.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim It2 As XPathNodeIterator
        Dim XPathNav As XPathNavigator = xPathDoc.CreateNavigator()
        It2 = XPathNav.Select(Root & "/Spline")
        Do While It2.MoveNext
            SetXML(It2, WithData)
        Loop
    End Sub
    ''' <summary>
    ''' Writes the inline form read by SetXML's Else branch: IsPoint, Tension, TypeCourbe, then the
    ''' Puce, Background and series blocks. No Nom attribute is written, so the output does not
    ''' depend on any saved style.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim mTmp As New StringBuilder
        If IsHeader Then
            mTmp.Append("<?xml version='1.0' encoding='UTF-8'?>")
            mTmp.Append(vbCrLf)
            mTmp.Append(vbCrLf)
        End If

        MyXML.SetBaliseOuvre(mTmp, niveau, "Spline")
        MyXML.SetBalise(mTmp, niveau + 1, "IsPoint", IsPoint.ToString)
        MyXML.SetBalise(mTmp, niveau + 1, "Tension", Int(mTension * 100).ToString)
        MyXML.SetBalise(mTmp, niveau + 1, "TypeCourbe", mTypeCourbe.ToString)
        mTmp.Append(mPuce.GetXML(False, niveau + 1))
        mTmp.Append(mBack.GetXML(False, niveau + 1))
        mTmp.Append(GetXMLISerie(niveau + 1, WithData))
        MyXML.SetBaliseFerme(mTmp, niveau, "Spline")
        Return mTmp.ToString
    End Function
    ''' <summary>
    ''' Writes the reference form &lt;Spline Nom="..."&gt; indented by niveau tabs, with the name
    ''' escaped for use inside the attribute. Without data the element is self-closing, so reading
    ''' it back needs the named style to exist.
    ''' </summary>
    Public Overrides Function GetXMLNamed(niveau As Integer, WithData As Boolean) As String
        Dim mTmp As New StringBuilder
        Dim t As String = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next

        If WithData Then
            mTmp.Append(t & "<Spline Nom=" & Chr(34) & System.Security.SecurityElement.Escape(Nom) & Chr(34) & ">" & vbCrLf)
            mTmp.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(mTmp, niveau, "Spline")
        Else
            mTmp.Append(t & "<Spline Nom=" & Chr(34) & System.Security.SecurityElement.Escape(Nom) & Chr(34) & "/>" & vbCrLf)
        End If
        Return mTmp.ToString
    End Function
    ''' <summary>
    ''' Saves the style without series data, replacing any file of that name, then adopts Nom.
    ''' Saving "defaut", in any case, skips the rebuild of the cached list.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim FileStream As System.IO.FileStream
        Dim FilePath As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        FilePath &= ".xml"
        FileStream = New System.IO.FileStream(FilePath, System.IO.FileMode.Create)
        Dim mStreamWriter As New StreamWriter(FileStream)
        ' Closing the writer flushes its buffered text into the file before the stream is closed.
        mStreamWriter.Write(GetXML(True, 0, False))
        mStreamWriter.Close()
        FileStream.Close()
        Me.Nom = Nom
        If Nom.ToLower = "defaut" Then
            Exit Sub
        End If
        GetListe(True)
    End Sub
#End Region

#Region "Shared"
    ''' <summary>
    ''' Returns Nothing when the file is missing or cannot be applied, and the stream is closed on
    ''' both paths. Uses a non-initialising instance, so loading does not itself open another style.
    ''' </summary>
    Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MySpline
        Dim _XMLDoc As XPathDocument
        Dim _New As MySpline
        If IO.File.Exists(Path) Then
            Dim FileStream As New System.IO.FileStream(Path, System.IO.FileMode.Open)
            _New = New MySpline(False)
            Try
                _XMLDoc = New XPathDocument(FileStream)
                _New.SetXML(_XMLDoc, "", Nom, False)
            Catch ex As Exception
                FileStream.Close()
                Return Nothing
            End Try
            FileStream.Close()
            Return _New
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Starts from a fully initialised instance, with the configured style, and overlays what
    ''' GetFromBytes reads; any exception gives Nothing.
    ''' </summary>
    Shared Function Open(ByVal B As Byte(), ByVal Index As Integer) As MySpline
        Dim mTmp As New MySpline

        Try
            mTmp.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return mTmp
    End Function
    ''' <summary>
    ''' Embedded resources take priority: a user file with the same name as a built-in style is
    ''' never opened here. The file branch returns Nothing when the file is absent or unreadable.
    ''' </summary>
    Shared Function Open(ByVal Nom As String) As MySpline
        'Initialisation
        If IsAssembly(Nom) Then
            Dim _Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim mTmp As MySpline
            Using RS As IO.Stream = _Assembly.GetManifestResourceStream(MySpline.GetAssemblyName(Nom))
                mTmp = Open(RS, Nom)
            End Using
            mTmp.Nom = Nom
            Return mTmp
        Else
            Dim FilePath As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            FilePath &= ".xml"
            Dim A As MySpline = OpenPath(FilePath, Nom)
            If A IsNot Nothing Then
                A.Nom = Nom
                Return A
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>Ouvre un ressource et la transform en Spline</summary>
    ''' <param name="IOStream">Ressource</param>
    ''' <returns>Retourne la Spline, ou Nothing en cas d'erreur de lecture</returns>
    Shared Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MySpline
        ' Parsing happens before the Try, so a stream that is not well-formed XML raises to the
        ' caller; only errors while applying the document give Nothing.
        Dim mXMLDoc As XPathDocument = New XPathDocument(IOStream)
        Dim mRetour As New MySpline(False)
        Try
            mRetour.SetXML(mXMLDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return mRetour
    End Function

    ''' <summary>
    ''' Both lookups ignore case.
    ''' </summary>
    Shared Function NomExist(ByVal Nom As String) As Boolean
        If MySpline.IsAssembly(Nom) Then Return True
        If MySpline.IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Scans the COULEURS folder for "*.xml" files whose name, minus prefix and extension, equals
    ''' Nom ignoring case, and returns True only if that style also opens. A missing or unregistered
    ''' folder gives False.
    ''' </summary>
    Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim DirInfo As DirectoryInfo = New DirectoryInfo(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim AFileInfo As FileInfo() = DirInfo.GetFiles("*.xml")
            If AFileInfo.Length > 0 Then
                For Each mFileInfo As FileInfo In AFileInfo
                    ' LastIndexOf strips only the final extension: "Graph.Spline.Mon.Style.xml"
                    ' yields the style name "Mon.Style".
                    Dim NewNom As String = mFileInfo.Name.Substring(0, mFileInfo.Name.LastIndexOf("."))
                    If NewNom.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        NewNom = NewNom.Substring(GetNameSpace.Length)
                        If NewNom.ToUpper() = Nom.ToUpper Then
                            Dim FilePath As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                            FilePath &= ".xml"
                            Dim A As MySpline = OpenPath(FilePath, Nom)
                            If A IsNot Nothing Then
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
    ''' Resource names look like "&lt;assembly name&gt;.Graph.Spline.&lt;Nom&gt;.xml". The last four
    ''' characters are cut before comparing, and the ".XML" ending is checked separately.
    ''' </summary>
    Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim _Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        For Each sNom As String In _Assembly.GetManifestResourceNames
            Dim NewNom As String = sNom.Remove(sNom.Length - 4, 4)
            If NewNom.ToUpper() = _Assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And sNom.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same match as IsAssembly, but returns the exact resource name for GetManifestResourceStream,
    ''' or "" when nothing matches.
    ''' </summary>
    Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim _Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        For Each sNom As String In _Assembly.GetManifestResourceNames
            Dim NewNom As String = sNom.Remove(sNom.Length - 4, 4)
            If NewNom.ToUpper() = _Assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And sNom.ToUpper.EndsWith(".XML") Then
                Return sNom
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds on the first call or when Reinit is set: embedded names, then user-file names not
    ''' already listed, then a sort and a redraw of previews. Callers get a copy, so changing it
    ''' leaves the cache intact.
    ''' </summary>
    Shared Shadows Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Or MySpline.Liste Is Nothing Then
            MySpline.Liste = New List(Of String)
            Dim _Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            For Each sNom As String In _Assembly.GetManifestResourceNames
                If sNom.ToUpper.StartsWith(_Assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And sNom.ToUpper.EndsWith(".XML") Then
                    Dim NewNom As String = sNom.Remove(sNom.Length - 4, 4)
                    ' Removes "<assembly name>." and the prefix: for an assembly named "App",
                    ' "App.Graph.Spline.Defaut.xml" gives "Defaut".
                    NewNom = NewNom.Remove(0, _Assembly.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(NewNom)
                End If
            Next


            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim DirInfo As DirectoryInfo = New DirectoryInfo(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim AFileInfo As FileInfo() = DirInfo.GetFiles("*.xml")
                If AFileInfo.Length > 0 Then
                    For Each mFileInfo As FileInfo In AFileInfo
                        Dim mTmp As String = mFileInfo.Extension.ToUpper
                        ' Contains is case-sensitive, so a user file whose name differs from a
                        ' built-in one only by case is listed as a second entry.
                        If mTmp = ".XML" AndAlso mFileInfo.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) AndAlso Not Liste.Contains(mFileInfo.Name.Substring(GetNameSpace.Length, mFileInfo.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                            Liste.Add(mFileInfo.Name.Substring(GetNameSpace.Length, mFileInfo.Name.LastIndexOf(".") - GetNameSpace.Length))
                        End If
                    Next
                End If
            End If

            Liste.Sort()
            ' Previews are rebuilt right after the sort, so the two lists keep the same order.
            DrawListe()
        End If

        Dim mRoombati As New List(Of String)
        For i As Integer = 0 To MySpline.Liste.Count - 1
            mRoombati.Add(MySpline.Liste(i))
        Next
        Return mRoombati
    End Function
    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ' Each preview loads the style by name into a new instance and renders it at 100 by
            ' 100.
            ImageListeImages.Add(New MySpline(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones, so callers may dispose them. ImageListeImages is filled only through
    ''' GetListe, which must have run first.
    ''' </summary>
    Shared Function GetListeImages() As List(Of Bitmap)
        Dim mListeimage As New List(Of Bitmap)
        For i As Integer = 0 To MySpline.ImageListeImages.Count - 1
            mListeimage.Add(CType(MySpline.ImageListeImages(i).Clone, Bitmap))
        Next
        Return mListeimage
    End Function
#End Region

#Region "Properties"


    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Spline
        End Get
    End Property
    ''' <summary>
    ''' Shows the item itself in the property grid; assigning another style copies only its style
    ''' properties and its name.
    ''' </summary>
    <TypeConverter(GetType(Graph.TypeConverters.MySplineConverter))>
    <Editor(GetType(Graph.TypeConverters.MySplineConverterEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <Category("Apparence")>
    <Description("Style des spline")>
    Public Shadows Property Style() As MySpline
        Get
            Return Me
        End Get
        Set(ByVal value As MySpline)
            If value IsNot Nothing Then
                GetProprietesFromOpen(value)
                Nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; DrawSpline clears and refills this set on every draw.
    ''' </summary>
    <Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(Utilities.TypeConverters.MySeriesConverter))>
    <Browsable(False)> _
    <category("Données")> _
    <Description("Bounds des labels")> _
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal value As MySeries)
            mSerieBounds = value
        End Set
    End Property

    <Description("Type de Spline")>
    <Category("Description")>
    Public Property TypeCourbe() As TypeDeCourbeEnum
        Get
            Return mTypeCourbe
        End Get
        Set(ByVal Value As TypeDeCourbeEnum)
            mTypeCourbe = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to GraphicsPath.AddCurve for the curve types: 0 gives straight segments and larger
    ''' values give rounder curves. The polygon types ignore it.
    ''' </summary>
    <Description("Tension du Spline")>
    <Category("Description")>
    Public Property Tension() As Single
        Get
            Return mTension
        End Get
        Set(ByVal Value As Single)
            mTension = Value
        End Set
    End Property
    <TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyPuceConverter))>
    <Editor(GetType(Utilities.Dessin.TypeConverters.MyPuceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <Category("Apparence")>
    <Description("Puce")>
    Public Property Puce() As MyPuce Implements IPuceable.Puce
        Get
            Return mPuce
        End Get
        Set(ByVal Value As MyPuce)
            mPuce = Value
        End Set
    End Property
    <Category("Apparence")>
    <Description("Affichage des points")>
    Public Property IsPoint() As Boolean Implements IPuceable.IsPoint
        Get
            Return mIsPoint
        End Get
        Set(ByVal Value As Boolean)
            mIsPoint = Value
        End Set
    End Property

#End Region

#Region "Function"

    ''' <summary>
    ''' Raises the draw notification before painting.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        DrawSpline(g)
    End Sub
    Sub DrawSpline(ByVal g As System.Drawing.Graphics)
        ' The saved state is restored at the end, undoing both the clip from ExcludeMarge and the
        ' translation.
        Dim mGS As GraphicsState = g.Save()
        'reduction de la zone de dessin
        ExcludeMarge(g)

        Dim mMatrix As New Matrix
        ' From here on, coordinates are relative to the plot area's top-left, which is why hit
        ' boxes are later shifted by RectCentre.
        mMatrix.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(mMatrix)

        ' Copied into an array so that the position yy gives each series the same background index
        ' in drawing and in the legend.
        Dim LesSeries(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        For Each mSer As DictionaryEntry In mSeries.mSeries
            LesSeries(i) = CType(mSer.Value, MySerie)
            i += 1
        Next

        mSerieBounds.Clear()
        Dim mX As New ArrayList
        Dim mY As New ArrayList
        Dim mWidth As New ArrayList
        Dim mHeight As New ArrayList

        For yy As Integer = 0 To LesSeries.Length - 1
            Dim mSerie As MySerie = LesSeries(yy)
            ' Non-numeric series are skipped but still use up an index, so colours stay tied to
            ' series position.
            If mSerie.IsNumeric() = False Then
                Continue For
            End If

            'ajoute les valeurs a la courbe
            Dim mTriArray As New MyTriPointArray
            For x As Integer = 0 To mSerie.Count - 1
                Dim mAb As MyValue = mSeries.mX.Item(x)
                Dim mOr As MyValue = mSerie.Item(x)
                If mOr.mIsMissing Then Continue For
                ' With text abscissas, or none at all, the point index x is the horizontal
                ' position. Otherwise the abscissa value is used, and points with a missing
                ' abscissa are dropped. Missing ordinates are dropped in both cases.
                If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                    mTriArray.AddSansBounds(New MyTriPoint(CoordX(x), CoordY(Ctype(mOr.Valeur, single))))
                Else
                    If mAb Is Nothing OrElse mAb.mIsMissing Then Continue For
                    mTriArray.AddSansBounds(New MyTriPoint(CoordX(CSng(mAb.Valeur)), CoordY(CSng(mOr.Valeur))))
                End If
            Next

            ' At least two points are needed to form a line or a curve.
            If mTriArray.Count <= 1 Then Continue For
            Dim mPointParaabscisseG As PointF
            Dim mPointParaabscisseD As PointF
            Select Case mTypeCourbe
                ' Area types drop to y = 0 below the first and last points. Example: points from
                ' (10,50) to (30,40) with CoordY(0) = 100 give the path (10,100) → (10,50) → … →
                ' (30,40) → (30,100), which the background fills.
                Case MySpline.TypeDeCourbeEnum.AireCourbe, MySpline.TypeDeCourbeEnum.AirePolygone
                    If mTriArray.Count > 0 Then
                        mPointParaabscisseG = New PointF(mTriArray.Item(0).X, CoordY(0))
                        mPointParaabscisseD = New PointF(mTriArray.Item(mTriArray.Count - 1).X, CoordY(0))
                    End If

            End Select
            mOp1 = mTriArray.ToTableauPointf
            mPath = New GraphicsPath
            If mTypeCourbe = MySpline.TypeDeCourbeEnum.AireCourbe Or mTypeCourbe = MySpline.TypeDeCourbeEnum.AirePolygone Then
                mPath.AddLine(mPointParaabscisseG, mOp1(0))
            End If
            Select Case mTypeCourbe
                Case MySpline.TypeDeCourbeEnum.Courbe, MySpline.TypeDeCourbeEnum.AireCourbe
                    mPath.AddCurve(mOp1, mTension)
                Case MySpline.TypeDeCourbeEnum.Polygone, MySpline.TypeDeCourbeEnum.PolygonePlein
                    ' AddPolygon closes the figure back to the first point.
                    mPath.AddPolygon(mOp1)
                Case MySpline.TypeDeCourbeEnum.AirePolygone
                    mPath.AddLines(mOp1)
            End Select
            If mTypeCourbe = MySpline.TypeDeCourbeEnum.AireCourbe Or mTypeCourbe = MySpline.TypeDeCourbeEnum.AirePolygone Then
                mPath.AddLine(mOp1(UBound(mOp1)), mPointParaabscisseD)
            End If

            RectVrai = mPath.GetBounds

            'evite les erreurs de recadrage
            If RectVrai.Width < 1.0# Or RectVrai.Height < 1.0# Then
                Exit For
            End If

            Dim mSBack As MyBackground = GetBack(yy)
            ' Fill and border come from GetBack(yy), so each series is styled by its position.
            mSBack.Draw(g, mPath, False)
            Rect = Rectangle.Ceiling(RectVrai)
            mPath.Dispose()

            ' Each point gets a 4 by 4 box centred on it: a point at (52,30) is stored as X 50, Y
            ' 28, WIDTH 4, HEIGHT 4.
            For i = 0 To mOp1.Length - 1
                mX.Add(mOp1(i).X - 2)
                mY.Add(mOp1(i).Y - 2)
                mWidth.Add(4)
                mHeight.Add(4)
            Next

            ' Puces are drawn after the fill, so they sit on top of the series.
            If mIsPoint Then
                For i = 0 To mOp1.Length - 1
                    mPuce.Draw(g, mOp1(i).X, mOp1(i).Y)
                Next
            End If
        Next

        ' The four series are added only after every series is drawn; IsOnObject relies on exactly
        ' four being present.
        mSerieBounds.Add(New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", mX))
        mSerieBounds.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", mY))
        mSerieBounds.Add(New MySerie("WIDTH", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", mWidth))
        mSerieBounds.Add(New MySerie("HEIGHT", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", mHeight))
        g.Restore(mGS)
        mMatrix.Dispose()
    End Sub
    ''' <summary>
    ''' Draws nothing when there are no series or no abscissa values. Fills the frame interior
    ''' first, then one row per numeric series, then the border, which lies over the rows.
    ''' </summary>
    Sub DrawLegende(ByVal g As System.Drawing.Graphics) Implements ILegende.DrawLegende
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim IntRect As Rectangle = mLegend.GetBounds(g, Me)
        mLegend.Back.Interieur.DrawRectangle(g, IntRect)
        Dim LesSeries(mSeries.mSeries.Count - 1) As MySerie
        Dim i As Integer = 0
        For Each mSer As DictionaryEntry In mSeries.mSeries
            LesSeries(i) = CType(mSer.Value, MySerie)
            i += 1
        Next

        ' Rows start at the top margin (X of mMargeHautBas) inside the frame and advance by the
        ' swatch height plus mEspacePuce.
        Dim PosPuce As Integer = mLegend.mMargeHautBas.X + IntRect.Y
        For yy As Integer = 0 To LesSeries.Length - 1
            Dim mSerie As MySerie = LesSeries(yy)
            If mSerie.IsNumeric() = False Then
                Continue For
            End If
            ' Cloned so that drawing the swatch cannot change the series background.
            Dim mBack2 As MyBackground = CType(GetBack(yy).Clone, MyBackground)
            Dim RectPuce As New Rectangle(IntRect.X + mLegend.mMargeGaucheDroite.X, PosPuce, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
            mLegend.DrawPuce(g, mBack2, RectPuce)
            ' Text starts 10 units right of the swatch and spans the remaining width, less both
            ' side margins. It begins half a gap above the swatch and is one gap taller, which
            ' centres it on the swatch.
            Dim RectTexte As Rectangle = New Rectangle(IntRect.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, CInt(PosPuce - mLegend.mEspacePuce / 2), IntRect.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, mLegend.mSizePuce.Height + mLegend.mEspacePuce)
            Dim mNom As String = mSerie.Nom
            ' A non-empty Label replaces the series name, here and in GetLegendWidth.
            If mSerie.Label <> "" Then mNom = mSerie.Label
            mLegend.mT.DrawLegende(g, mNom, RectTexte)
            PosPuce += mLegend.mSizePuce.Height + mLegend.mEspacePuce
        Next
        mLegend.Back.Bord.DrawRectangle(g, IntRect)
    End Sub
    ''' <summary>
    ''' Width of the widest label among numeric series, measured with the legend text style, which
    ''' is created as "Defaut" when missing. Its Texte is left holding the last label measured.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As System.Drawing.Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim mMax As Integer = 0
        Dim LesSeries(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each mSer As DictionaryEntry In mSeries.mSeries
            LesSeries(i) = CType(mSer.Value, MySerie)
            i += 1
        Next
        For yy As Integer = 0 To LesSeries.Length - 1
            Dim mSerie As MySerie = LesSeries(yy)
            If mSerie.IsNumeric() = False Then
                Continue For
            End If
            Dim Nom As String = mSerie.Nom
            If mSerie.Label <> "" Then Nom = mSerie.Label
            If mLegend.mT Is Nothing Then mLegend.mT = New MyTexte("Defaut")
            mLegend.mT.Texte = Nom
            Dim F As SizeF = mLegend.mT.GetSize(g)
            If mMax < F.Width Then mMax = CInt(F.Width)
        Next
        Return mMax
    End Function
    ''' <summary>
    ''' Counts the numeric series, the same ones DrawLegende gives a row; 0 when there is no series
    ''' or no abscissa value.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim Compte As Integer = 0
        Dim LesSeries(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each mSer As DictionaryEntry In mSeries.mSeries
            LesSeries(i) = CType(mSer.Value, MySerie)
            i += 1
        Next
        For yy As Integer = 0 To LesSeries.Length - 1
            Dim mSerie As MySerie = LesSeries(yy)
            If mSerie.IsNumeric() = False Then
                Continue For
            End If
            Compte += 1
        Next
        Return Compte
    End Function

    ''' <summary>
    ''' Unlike GetProprietesFromOpen, also takes Nom and cloned copies of the series and the data
    ''' source.
    ''' </summary>
    Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim C As MySpline = CType(It, MySpline)
        Nom = C.Nom
        mBack = C.mBack.Clone
        mSeries = CType(C.mSeries.Clone, MyGraphSerie)
        mDataSource = CType(C.mDataSource.Clone, MyDataSource)

        mSchema = CType(C.mSchema.Clone, Utilities.Schemas.MySchemaCouleur)
        mIsSchema = C.mIsSchema
        mLegend = C.mLegend.Clone


        mTension = C.mTension
        mPuce = C.mPuce.Clone
        mIsPoint = C.mIsPoint

        PoliceAbscisses = C.PoliceAbscisses.Clone
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub
    ''' <summary>
    ''' Builds script text: series, background, one Splines line, then a Puces line when points are
    ''' shown. Tension follows the current culture's number format, for example "Tension = 0,5"
    ''' under French settings.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim mSyntaxe As String = GetSyntaxeSerie() & vbCrLf
        mSyntaxe &= GetSyntaxeBackground() & vbCrLf
        mSyntaxe &= "Splines Courbe = " & TypeCourbe.ToString & " Tension = " & Tension.ToString & " ;"
        If mIsPoint Then mSyntaxe &= vbCrLf & GetSyntaxePuce()
        Return mSyntaxe
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
    ''' <summary>
    ''' A symbol puce is written as its file name in quotes; otherwise as the shape name followed by
    ''' its background.
    ''' </summary>
    Public Function GetSyntaxePuce() As String Implements IPuceable.GetSyntaxePuce
        Dim mSyntaxe As String = "Puces " & "Largeur = " & Puce.Bounds.Width & " Hauteur = " & Puce.Bounds.Height
        If Puce.IsSymbol Then
            mSyntaxe &= " Symbol = '" & Puce.Symbol.Fichier & "' "
        Else
            mSyntaxe &= " Puce = " & Puce.Puce.ToString & " " & Puce.Back.GetSyntaxeCOUCHEMSH("BORD")
        End If
        mSyntaxe &= " ;"
        Return mSyntaxe
    End Function

    ''' <summary>
    ''' Sets Rect from a spline through each series in turn, so the last series wins; the curve type
    ''' is ignored here.
    ''' </summary>
    Sub InitRectangle()
        If mSeries.mSeries.Count <= 0 Then Exit Sub
        Dim mSerie As MySerie
        For Each mSer As DictionaryEntry In mSeries.mSeries
            mSerie = CType(mSer.Value, MySerie)
            Dim mTriArray As New MyTriPointArray
            For x As Integer = 0 To mSerie.Count - 1
                Dim mAb As MyValue = mSeries.mX.Item(x)
                Dim mOr As MyValue = mSerie.Item(x)
                If mOr.mIsMissing Then Continue For
                If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                    mTriArray.AddSansBounds(New MyTriPoint(CoordX(x), CoordY(Ctype(mOr.Valeur, single))))
                Else
                    If mAb Is Nothing OrElse mAb.mIsMissing Then Continue For
                    mTriArray.AddSansBounds(New MyTriPoint(CoordX(CSng(mAb.Valeur)), CoordY(CSng(mOr.Valeur))))
                End If
            Next
            Dim mOp1 As PointF() = mTriArray.ToTableauPointf
            mPath = New GraphicsPath
            mPath.AddCurve(mOp1, mTension)
            RectVrai = mPath.GetBounds
            Rect = Rectangle.Ceiling(RectVrai)
            mPath.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Hit test on the boxes from the last DrawSpline. The mouse position is scaled by Rapport into
    ''' drawing units, and each box is shifted by RectCentre to undo the drawing translation. The
    ''' first box containing the point wins, and Rect is left as that box in plot-area coordinates.
    ''' </summary>
    Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count <> 4 Then
            mSelectedIndex = -1
            Return False
        End If
        Dim mX1 As Single = x * Rapport.X
        Dim mY1 As Single = y * Rapport.Y
        For i As Integer = 0 To mSerieBounds("X").Count - 1
            Dim a As Integer = mSerieBounds("X").Item(i).Valeur
            Dim b As Integer = mSerieBounds("Y").Item(i).Valeur
            Dim w As Integer = mSerieBounds("WIDTH").Item(i).Valeur
            Dim h As Integer = mSerieBounds("HEIGHT").Item(i).Valeur
            Rect = New Rectangle(a + RectCentre.X, b + RectCentre.Y, w, h)
            If Rect.Contains(mX1, mY1) Then
                mSelectedIndex = i
                Rect = New Rectangle(Rect.X - RectCentre.X, Rect.Y - RectCentre.Y, Rect.Width, Rect.Height)
                Return True
            End If
        Next
        mSelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' Centre of the selected box in absolute coordinates, converted by GetCoordFromPetitGraph.
    ''' Example: box X 48, Y 28, size 4, with RectCentre at (100,50), gives (150,80) before
    ''' conversion. With no selection the result is the default PointF, (0,0).
    ''' </summary>
    Public Overrides Function GetFirstPoint() As PointF
        If mSerieBounds.Count <> 4 Then Exit Function
        If mSelectedIndex >= 0 AndAlso mSerieBounds("X").Count > mSelectedIndex Then
            Dim mX As Integer = mSerieBounds("X").Item(mSelectedIndex).Valeur
            Dim mY As Integer = mSerieBounds("Y").Item(mSelectedIndex).Valeur

            Dim mW As Integer = mSerieBounds("WIDTH").Item(mSelectedIndex).Valeur
            Dim mH As Integer = mSerieBounds("HEIGHT").Item(mSelectedIndex).Valeur
            Dim mP As New PointF(mX + mW / 2 + RectCentre.X, mY + mH / 2 + RectCentre.Y)
            mP = GetCoordFromPetitGraph(mP.X, mP.Y)
            Return mP
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' All overloads end in the PointF form.
    ''' </summary>
    Public Sub AddPoint(ByVal x As Short, ByVal y As Short)
        AddPoint(New PointF(x, y))
    End Sub
    Public Sub AddPoint(ByVal x As Single, ByVal y As Single)
        AddPoint(New PointF(x, y))
    End Sub
    Public Sub AddPoint(ByVal Pt As Point)
        AddPoint(New PointF(Pt.X, Pt.Y))
    End Sub
    ''' <summary>
    ''' Appends X to the shared abscissa and Y to the first series, both as Double. When there is no
    ''' series yet, a "Serie1" Double series is built and the abscissa is emptied first.
    ''' </summary>
    Public Sub AddPoint(ByVal Pt As PointF)
        Dim mSerie As MySerie
        If mSeries.mSeries.Count > 0 Then
            mSerie = mSeries.mSeries.GetFirstSerie
        Else
            mSerie = New MySerie
            mSerie.Nom = "Serie1"
            mSerie.mT = parseur.MyVariable.TypeDeVariable.[Double]
            mSeries.mX.Clear()
        End If
        mSeries.mX.Add(New MyValue(CStr(Pt.X), parseur.MyVariable.TypeDeVariable.[Double]))
        mSerie.Add(New MyValue(CStr(Pt.Y), parseur.MyVariable.TypeDeVariable.[Double]))
    End Sub

    ''' <summary>
    ''' Builds on a non-initialising instance, then copies the style, data, border schema, group,
    ''' and the layout and scaling fields.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim mNew As New MySpline(False)
        mNew.Nom = Nom
        mNew.Groupe = Groupe
        mNew.mBack = CType(mBack.Clone, MyBackground)
        mNew.mTension = mTension
        mNew.mIsPoint = mIsPoint
        mNew.mPuce = CType(mPuce.Clone, MyPuce)

        mNew.mSeries = CType(mSeries.Clone, MyGraphSerie)
        mNew.mDataSource = CType(mDataSource.Clone, MyDataSource)

        mNew.mSchema = CType(mSchema.Clone, Utilities.Schemas.MySchemaCouleur)
        mNew.mSchemaBordure = CType(mSchemaBordure.Clone, Utilities.Schemas.MySchemaBord)
        mNew.mIsSchema = mIsSchema
        mNew.mLegend = CType(mLegend.Clone, MyLegend)
        mNew.PoliceAbscisses = PoliceAbscisses.Clone
        mNew.mPoliceValeurs = mPoliceValeurs.Clone
        mNew.mIsAbscisseLabel = mIsAbscisseLabel
        mNew.mIsValuesLabel = mIsValuesLabel

        mNew.RectCentre = RectCentre
        mNew.RectBas = RectBas
        mNew.RectGauche = RectGauche
        mNew.RectTitre = RectTitre
        mNew.Unite = Unite
        mNew.Coord1 = Coord1
        mNew.Coord2 = Coord2
        mNew.Min = Min
        mNew.Max = Max
        mNew.Rapport = Rapport
        mNew.RapportImpression = RapportImpression
        Return mNew
    End Function
#End Region
End Class
