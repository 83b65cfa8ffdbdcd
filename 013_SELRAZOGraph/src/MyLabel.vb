' Defines a chart item that writes a text label next to each point of the chart's numeric series,
' and loads and saves named label styles as XML. A style is looked up first as an XML resource
' embedded in the running assembly, named assembly name + "Graph.Label." + style name + ".xml",
' and otherwise as a file with the "Graph.Label." prefix in the folder registered under the
' "COULEURS" library key. The Open overloads, NomExist and GetListe share that lookup, and
' GetListe caches the sorted style names in shared state along with one preview bitmap per name.
' At draw time DrawNormal skips any label that would overlap one already drawn. It stores the
' boxes of the labels it drew in BoundsLabels, and IsOnObject and GetFirstPoint use those boxes
' for hit testing and selection, so they only work after a draw.
Imports System.IO
Imports Selrazo.Config.MyXML
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.TypeConverters
Imports Selrazo.Config
Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection
Imports Selrazo.Utilities
Imports Selrazo.Config.Fonctions
Imports System.ComponentModel
Imports System.Drawing

<Serializable()> _
Partial Public Class MyLabel
    Inherits MyGraphItemSerie
    Implements ILabel

    ''' <summary>
    ''' Four parallel series named X, Y, WIDTH and HEIGHT, rebuilt on every DrawNormal. Entry i is
    ''' the box of the i-th label actually drawn, in coordinates relative to the top-left corner of
    ''' RectCentre.
    ''' </summary>
    Private mSerieBounds As New MySeries()
    ''' <summary>
    ''' Index into mSerieBounds of the label last hit by IsOnObject, or -1 when the last test hit
    ''' nothing.
    ''' </summary>
    Private mSelectedIndex As Integer = -1

#Region "Constructeurs"
    ''' <summary>
    ''' With HasInit set, the style named in the graph configuration is applied when it exists.
    ''' Otherwise the embedded "Defaut" style is applied, and if there is none the current settings
    ''' are written out as the "Defaut" user file. Loaders pass False so that reading a style does
    ''' not start this lookup again.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        PoliceValeurs = New MyTexte("Label")
        mSeries.SetDefaultSerie(Type)
        If HasInit Then
            ' NomExist accepts both embedded and user styles, so the configured name may point to
            ' either source.
            If NomExist(Déclarations.CONFIG.GRAPH.Label) Then
                Dim G As MyLabel = MyLabel.Open(Déclarations.CONFIG.GRAPH.Label)
                If G IsNot Nothing Then
                    Me.Nom = G.Nom
                    GetProprietesFromOpen(G)
                End If
            Else
                If Me.IsAssembly("Defaut") Then
                    Dim G As MyLabel = Open("Defaut")
                    If G IsNot Nothing Then
                        Me.Nom = G.Nom
                        GetProprietesFromOpen(G)
                    End If
                Else
                    ' SaveXML sets Nom to "Defaut" as well. For that name it skips the list
                    ' refresh, so the cached list and previews are left unchanged.
                    SaveXML("Defaut")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The parameterless form always applies the default style lookup.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Applies only the text style of the named style. When the name is unknown, the base class
    ''' defaults stay in place.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim G As MyLabel = Open(Nom)
            If G IsNot Nothing Then
                Me.Nom = G.Nom
                GetProprietesFromOpen(G)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds a full label from a byte buffer at Index. GetProprietesFrom copies series, data
    ''' source and schemas, not only the text style.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim I As MyLabel = Open(B, Index)
        If I IsNot Nothing Then
            GetProprietesFrom(I)
        End If
    End Sub
#End Region

#Region "Shared"
    ''' <summary>
    ''' Prefix shared by embedded resource names and user file names. For example, style "Bleu" is
    ''' looked up as "Graph.Label.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Label."
    End Function
#End Region

#Region "Propriétés"
#Region "Shared"
    ''' <summary>
    ''' Cached style names, filled and sorted by GetListe and read by DrawListe. ImageListeImages is
    ''' kept in the same order.
    ''' </summary>
    Public Shared Liste As ArrayList
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Image de la liste des styles
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared ImageListeImages As ArrayList
#End Region

#Region "Public"
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Label
        End Get
    End Property
    ''' <summary>
    ''' Exposes the label itself as its style for the property grid. Assigning a style copies that
    ''' style's text settings and adopts its name, and leaves the series and position untouched.
    ''' </summary>
    <TypeConverter(GetType(TypeConverters.MyLabelConverter)), _
      Description("Style des labels"), Category("Apparence"), _
      Editor(GetType(TypeConverters.MyLabelConverterEditor), GetType(Drawing.Design.UITypeEditor))> _
    Public Property Style() As MyLabel
        Get
            Return Me
        End Get
        Set(ByVal Value As MyLabel)
            If Value IsNot Nothing Then
                GetProprietesFromOpen(Value)
                Me.Nom = Value.Nom
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read by IsOnObject and GetFirstPoint. Values are only meaningful after the last DrawNormal.
    ''' </summary>
    <Category("Données"), Browsable(False), Description("Bounds des labels"), _
      Editor(GetType(MySerieUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
      TypeConverter(GetType(MySeriesConverter))> _
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal Value As MySeries)
            mSerieBounds = Value
        End Set
    End Property
    ''' <summary>
    ''' Texte and PoliceValeurs read and write the same field. Offset, Marge, Back and Bord below
    ''' are stored inside that same text object too, so copying the text style carries all of them.
    ''' </summary>
    <Category("Texte"), _
      Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
      TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteConverter)), _
      Description("Texte du label")> _
    Public Property Texte() As MyTexte Implements ILabel.Texte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property PoliceValeurs() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property PoliceAbscisses() As MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceAbscisses = Value
        End Set
    End Property
    ''' <summary>
    ''' The anchor point is kept in Coord1. Clone copies it along with the other layout fields.
    ''' </summary>
    Public Property Position() As PointF
        Get
            Return Coord1
        End Get
        Set(ByVal Value As PointF)
            Coord1 = Value
        End Set
    End Property
    <Description("Décalage du label"), Category("Coordonnées")> _
    Public Property Offset() As Point Implements ILabel.Offset
        Get
            Return mPoliceValeurs.mOffset
        End Get
        Set(ByVal Value As Point)
            mPoliceValeurs.mOffset = Value
        End Set
    End Property
    <Description("Marge du cadre du label"), Category("Coordonnées")> _
    Public Property Marge() As Size Implements ILabel.Marge
        Get
            Return mPoliceValeurs.mMarge
        End Get
        Set(ByVal Value As Size)
            mPoliceValeurs.mMarge = Value
        End Set
    End Property
    ''' <summary>
    ''' The X, Y, Width and Height setters discard the value, so position can only be changed
    ''' through Position.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property X() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Y() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Width() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Height() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property
    <Description("Intérieur"), Category("Apparence"), _
      Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
      TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackConverter))> _
    Public Overrides Property Back() As MyInterieur
        Get
            Return mPoliceValeurs.Back.Interieur
        End Get
        Set(ByVal Value As MyInterieur)
            mPoliceValeurs.Back.Interieur = Value
        End Set
    End Property
    <TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBordReseauConverter)), _
      Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
      Description("Bordure"), Category("Apparence")> _
    Public Overrides Property Bord() As MyBord
        Get
            Return mPoliceValeurs.Back.Bord
        End Get
        Set(ByVal Value As MyBord)
            mPoliceValeurs.Back.Bord = Value
        End Set
    End Property
#End Region
#End Region

#Region "Méthodes"
#Region "Shared"
    ''' <summary>
    ''' Returns Nothing when the file is missing or the XML cannot be read or applied. It uses an
    ''' instance built with HasInit False, so opening never triggers the default style lookup.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabel
        Dim L As New MyLabel(False)
        If System.IO.File.Exists(Path) Then
            Dim FileStr As New System.IO.FileStream(Path, System.IO.FileMode.Open)
            Dim Reglages As New XmlReaderSettings()
            ' DTD processing is refused and no external resolver is set, so the reader does not
            ' fetch or expand external content while loading.
            Reglages.DtdProcessing = DtdProcessing.Prohibit
            Reglages.XmlResolver = Nothing
            Try
                Dim xPathDoc As New XPathDocument(XmlReader.Create(FileStr, Reglages))
                L.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                FileStr.Close()
                Return Nothing
            End Try
            FileStr.Close()
            Return L
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Built with the parameterless constructor, so the default style is applied first and then
    ''' overwritten by GetFromBytes. Any exception yields Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabel
        Dim L As New MyLabel()
        Try
            L.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return L
    End Function
    ''' <summary>
    ''' Embedded resources take precedence. A user file with the same name is only read when no
    ''' embedded resource matches.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyLabel
        If IsAssembly(Nom) Then
            Dim Reflexion As [Assembly] = Reflection.Assembly.GetExecutingAssembly()
            Dim L As MyLabel
            ' GetAssemblyName returns the exact resource name, including its original casing,
            ' which the lookup requires.
            Using Flux As Stream = Reflexion.GetManifestResourceStream(GetAssemblyName(Nom))
                L = MyLabel.Open(Flux, Nom)
            End Using
            L.Nom = Nom
            Return L
        Else
            Dim L As MyLabel
            ' RenvoiFichier turns the library-qualified key into a path, and ".xml" is appended to
            ' form the file name.
            Dim FichierName As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            FichierName &= ".xml"
            L = OpenPath(FichierName, Nom)
            If L IsNot Nothing Then
                L.Nom = Nom
                Return L
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyLabel
        Dim Reglages As New XmlReaderSettings()
        Reglages.DtdProcessing = DtdProcessing.Prohibit
        Reglages.XmlResolver = Nothing
        Dim xPathDoc As XPathDocument
        Using Lecteur As XmlReader = XmlReader.Create(IOStream, Reglages)
            xPathDoc = New XPathDocument(Lecteur)
        End Using
        Dim L As New MyLabel(False)
        Try
            L.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return L
    End Function
    ''' <summary>
    ''' True when either source has the name. User files only count if they actually open.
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
    ''' Scans the user folder for a matching "Graph.Label.&lt;name&gt;.xml" file, ignoring case. The
    ''' match only counts if OpenPath can read that file.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim DossierInfo As IO.DirectoryInfo = New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim fichiers() As IO.FileInfo = DossierInfo.GetFiles("*.xml")
                If fichiers.Length > 0 Then
                    For Each f As IO.FileInfo In fichiers
                        ' The text before the last dot is taken as the base name. For
                        ' "Graph.Label.Vert.xml" that gives "Graph.Label.Vert", and after the
                        ' prefix is removed, "Vert".
                        Dim NomTemp As String = f.Name.Substring(0, f.Name.LastIndexOf("."))
                        If NomTemp.ToUpper.StartsWith(GetNameSpace.ToUpper()) Then
                            NomTemp = NomTemp.Substring(GetNameSpace.Length)
                            If NomTemp.ToUpper() = Nom.ToUpper() Then
                                ' Rebuilds the path through RenvoiFichier instead of using the
                                ' file found in the scan, so the file that gets opened is the one
                                ' Open would later use.
                                Dim FichierName As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                                FichierName &= ".xml"
                                Dim L As MyLabel = OpenPath(FichierName, Nom)
                                If L IsNot Nothing Then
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
    ''' Compares names without case. The last four characters of each resource name are dropped as
    ''' its extension, and that name must also end in ".XML".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim Reflexion As [Assembly] = Reflection.Assembly.GetExecutingAssembly()
        Dim listeRes() As String = Reflexion.GetManifestResourceNames()
        For Each res As String In listeRes
            Dim NomFic As String = res.Remove(res.Length - 4, 4)
            If NomFic.ToUpper() = Reflexion.GetName.Name.ToUpper() & "." & GetNameSpace.ToUpper & Nom.ToUpper And res.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same matching as IsAssembly, but returns the real resource name, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim Reflexion As [Assembly] = Reflection.Assembly.GetExecutingAssembly()
        Dim listeRes() As String = Reflexion.GetManifestResourceNames()
        For Each res As String In listeRes
            Dim NomFic As String = res.Remove(res.Length - 4, 4)
            If NomFic.ToUpper() = Reflexion.GetName.Name.ToUpper() & "." & GetNameSpace.ToUpper & Nom.ToUpper And res.ToUpper.EndsWith(".XML") Then
                Return res
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' The list is only rebuilt when Reinit is set or on the first call. Otherwise the cached names
    ''' are returned, and the preview images are left as they are.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim Reflexion As [Assembly] = Reflection.Assembly.GetExecutingAssembly()
            Dim listeRes() As String = Reflexion.GetManifestResourceNames()
            For Each res As String In listeRes
                ' Only resources whose names start with assembly name + "." + "Graph.Label." are
                ' kept. The prefix and the four-character extension are then cut off to leave the
                ' bare style name.
                If res.ToUpper.StartsWith(Reflexion.GetName.Name.ToUpper() & "." & GetNameSpace.ToUpper) And res.ToUpper.EndsWith(".XML") Then
                    Dim NomFic As String = res.Remove(res.Length - 4, 4)
                    NomFic = NomFic.Remove(0, Reflexion.GetName.Name.Length + 1 + GetNameSpace().Length)
                    Liste.Add(NomFic)
                End If
            Next
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim DossierInfo As IO.DirectoryInfo = New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    Dim fichiers() As IO.FileInfo = DossierInfo.GetFiles("*.xml")
                    If fichiers.Length > 0 Then
                        For Each f As IO.FileInfo In fichiers
                            Dim Extension As String = f.Extension.ToUpper
                            If Extension = ".XML" Then
                                If f.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                    ' User files add names that embedded resources do not already
                                    ' give. ArrayList.Contains compares strings exactly, so a name
                                    ' differing only in case is added again.
                                    If Not Liste.Contains(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
                                        Liste.Add(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' Sorting happens before DrawListe, so each preview lines up with its name by index.
            Liste.Sort()
            DrawListe()
        End If
        ' Returns a new list, so callers cannot change the shared cache.
        Dim retour As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1 Step 1
            retour.Add(Liste(i))
        Next
        Return retour
    End Function
    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New ArrayList
        For Each N As String In Liste
            ImageListeImages.Add(New MyLabel(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Clones each bitmap so callers can dispose of them freely. ImageListeImages is only set once
    ''' GetListe has rebuilt the list.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim liste As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1 Step 1
            liste.Add(ImageListeImages(i).Clone())
        Next
        Return liste
    End Function
#End Region

#Region "Public"
    ''' <summary>
    ''' Copies only the text style, which includes background, border, offset and margin. Series,
    ''' data source and schemas are kept.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLabel)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone(), MyTexte)
    End Sub

    ''' <summary>
    ''' A node with a Nom attribute is a reference: the named style is opened and applied, and data
    ''' is read only when WithData is set. If that style cannot be opened, nothing is applied. A
    ''' node without the attribute carries the style inline under "Texte", with its series.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim MT As MyLabel = MyLabel.Open(Me.Nom)
            If MT IsNot Nothing Then
                GetProprietesFromOpen(MT)
                If WithData Then
                    SetXMLData(It)
                End If
            End If
        Else
            Dim ITT As XPathNodeIterator = It.Current.Select("Texte")
            If ITT.MoveNext() Then
                PoliceValeurs.SetXMLAll(ITT)
            End If
            SetXMLISerie(It, WithData)
        End If
    End Sub
    ''' <summary>
    ''' With Root "", the path "/Label" selects a document element named Label. Each matching node
    ''' is applied in turn, so later ones override earlier ones.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim xNav As XPathNavigator = xPathDoc.CreateNavigator()
        Dim It As XPathNodeIterator = xNav.Select(Root & "/Label")
        Do While It.MoveNext
            Me.SetXML(It, WithData)
        Loop
    End Sub
    ''' <summary>
    ''' Writes the text style, the group and, when WithData is set, the series. This is the inline
    ''' form that SetXML reads back when no Nom attribute is present.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim b As New System.Text.StringBuilder
        If IsHeader Then
            b.Append("<?xml version='1.0' encoding='UTF-8'?>")
            b.Append(vbCrLf)
            b.Append(vbCrLf)
        End If
        SetBaliseOuvre(b, niveau, "Label")
        b.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))
        SetBalise(b, niveau, "Groupe", Me.Groupe.ToString)
        If WithData Then
            b.Append(mSeries.GetXML(niveau + 1))
        End If
        SetBaliseFerme(b, niveau, "Label")
        Return b.ToString()
    End Function
    ''' <summary>
    ''' Writes the reference form that SetXML resolves through Open. The name is XML-escaped, and
    ''' the element is self-closing when there is no data.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim b As New System.Text.StringBuilder
        Dim t As String = ""
        Dim i As Integer = 1
        ' One tab for each level. With niveau 2 the line starts with two tabs.
        Do While i <= niveau
            t &= vbTab
            i += 1
        Loop
        If WithData Then
            b.Append(t & "<Label Nom=""" & System.Security.SecurityElement.Escape(Me.Nom) & """>" & vbCrLf)
            b.Append(GetXMLData(niveau + 1))
            SetBaliseFerme(b, niveau, "Label")
        Else
            b.Append(t & "<Label Nom=""" & System.Security.SecurityElement.Escape(Me.Nom) & """/>" & vbCrLf)
        End If
        Return b.ToString()
    End Function
    ''' <summary>
    ''' FileMode.Create overwrites any existing file of that name. Only the style is saved, without
    ''' series data.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim FichierName As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        FichierName &= ".xml"
        Dim IOStream As New System.IO.FileStream(FichierName, System.IO.FileMode.Create)
        Dim IOSW As New System.IO.StreamWriter(IOStream)
        IOSW.Write(Me.GetXML(True, 0, False))
        IOSW.Close()
        IOStream.Close()
        Me.Nom = Nom
        ' The comparison ignores case, so "DEFAUT" also skips the list refresh.
        If Nom.ToLower() = "defaut" Then
            Exit Sub
        End If
        ' Rebuilding the list also redraws every preview, because new styles must appear in
        ' GetListe.
        GetListe(True)
    End Sub
    ''' <summary>
    ''' Raises the draw notification before drawing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        OnDrawItem(Me)
        DrawNormal(g)
    End Sub
    ''' <summary>
    ''' Labels are placed in order, series by series and point by point. A label is drawn only when
    ''' its region does not overlap any label already drawn, so earlier series and points win.
    ''' Graphics state is saved and restored around all of this.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As Graphics)
        Dim ListeHeight, ListeWidth, ListeX, ListeY As ArrayList
        Dim Visible As RectangleF
        Dim Index As Integer
        Dim Etat As Drawing2D.GraphicsState = g.Save()
        ExcludeMarge(g)
        Dim Mat As New Drawing2D.Matrix()
        ' After this translation, the drawing coordinates and the recorded boxes are relative to
        ' the top-left corner of RectCentre.
        Mat.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(Mat)
        Dim RegionTotale As New Region()
        RegionTotale.MakeEmpty()
        Visible = g.VisibleClipBounds
        ' Copies the series in dictionary order into an array, so each one can be reached by index
        ' n.
        Dim TabSeries(mSeries.mSeries.Count - 1) As MySerie
        Index = 0
        Dim Fond As MyBackground
        Dim n As Integer
        Dim Serie As MySerie
        Dim p As Integer
        Dim ValY, ValLabel, ValX As MyValue
        Dim PosX, PosY As Single
        Dim TexteLabel As String
        Dim Intersection As RectangleF
        Dim RegionLabel, RegionCommune As Region
        Dim Bornes As RectangleF
        For Each Entree As DictionaryEntry In mSeries.mSeries
            TabSeries(Index) = CType(Entree.Value, MySerie)
            Index += 1
        Next
        ' Clearing here means a draw that places no label leaves four empty series, not stale
        ' boxes.
        mSerieBounds.Clear()
        ListeX = New ArrayList
        ListeY = New ArrayList
        ListeWidth = New ArrayList
        ListeHeight = New ArrayList
        For n = 0 To TabSeries.Length - 1
            Fond = GetBack(n)
            Serie = TabSeries(n)
            ' Only series whose values and X values are numeric get labels, since both have to
            ' become coordinates.
            If Serie.IsNumeric() And mSeries.mX.IsNumeric() Then
                For p = 0 To Serie.Count() - 1
                    ValX = mSeries.mX(p)
                    ValLabel = mSeries.mLabel(p)
                    ValY = Serie(p)
                    ' A point is skipped when its label entry or X value is absent, or when its Y
                    ' value is flagged missing.
                    If Not (ValLabel Is Nothing Or ValX Is Nothing) AndAlso Not ValY.mIsMissing Then
                        PosX = CoordX(CSng(ValX.Valeur))
                        PosY = CoordY(CSng(ValY.Valeur))
                        ' Points outside the visible clip bounds produce no label and no box.
                        If Visible.Contains(PosX, PosY) Then
                            TexteLabel = mSeries.mLabel.GetLabel(p)
                            If TexteLabel <> "" Then
                                ' The label's text is set as the macro text before its region is
                                ' measured, because the region depends on that text.
                                PoliceValeurs.MacroTexte = TexteLabel
                                RegionLabel = PoliceValeurs.GetRegion(g, CInt(PosX), CInt(PosY))
                                ' The running union is cloned so that intersecting does not alter
                                ' it.
                                RegionCommune = RegionTotale.Clone()
                                RegionCommune.Intersect(RegionLabel)
                                Intersection = RegionCommune.GetBounds(g)
                                RegionCommune.Dispose()
                                ' A label is rejected only when the overlap has positive area. A
                                ' box at (10,10) sized 40 by 12 and a next one at (30,15) overlap
                                ' by 20 by 7, so the second is dropped. Boxes that only touch
                                ' along an edge are both drawn.
                                If Not (Intersection.Width > 0 And Intersection.Height > 0) Then
                                    Bornes = RegionLabel.GetBounds(g)
                                    ListeX.Add(Bornes.X)
                                    ListeY.Add(Bornes.Y)
                                    ListeWidth.Add(Bornes.Width)
                                    ListeHeight.Add(Bornes.Height)
                                    ' The box is recorded before drawing, so list index i always
                                    ' matches the i-th drawn label.
                                    PoliceValeurs.Draw(g, PosX, PosY)
                                    RegionTotale.Union(RegionLabel)
                                End If
                                RegionLabel.Dispose()
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' The four lists are stored under fixed names, which IsOnObject and GetFirstPoint read
        ' back.
        mSerieBounds.Add(New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ListeX))
        mSerieBounds.Add(New MySerie("Y", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ListeY))
        mSerieBounds.Add(New MySerie("WIDTH", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ListeWidth))
        mSerieBounds.Add(New MySerie("HEIGHT", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ListeHeight))
        Mat.Dispose()
        RegionTotale.Dispose()
        g.Restore(Etat)
    End Sub
    ''' <summary>
    ''' The point is scaled by Rapport, and each recorded box is shifted by RectCentre back to
    ''' absolute coordinates. The first box containing the point wins and becomes the selection.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then
            ' For example, with Rapport (2,2) a click at (50,30) becomes (100,60).
            Dim PosX As Single = x * Rapport.X
            Dim PosY As Single = y * Rapport.Y
            Dim i, H, W, BX, BY As Integer
            For i = 0 To mSerieBounds("X").Count() - 1
                BX = CInt(mSerieBounds("X")(i).Valeur)
                BY = CInt(mSerieBounds("Y")(i).Valeur)
                W = CInt(mSerieBounds("WIDTH")(i).Valeur)
                H = CInt(mSerieBounds("HEIGHT")(i).Valeur)
                ' Continuing the example, RectCentre at (40,20) and box (50,35) sized 30 by 10
                ' give the rectangle (90,55,30,10), which contains (100,60).
                Rect = New Rectangle(CInt(BX + RectCentre.X), CInt(BY + RectCentre.Y), W, H)
                If Rect.Contains(CInt(PosX), CInt(PosY)) Then
                    mSelectedIndex = i
                    ' Rect is stored back in coordinates relative to RectCentre, which for that
                    ' example gives (50,35,30,10).
                    Rect = New Rectangle(CInt(Rect.X - RectCentre.X), CInt(Rect.Y - RectCentre.Y), Rect.Width, Rect.Height)
                    Return True
                End If
            Next
        End If
        ' A miss clears the selection, so GetFirstPoint then returns an empty point.
        mSelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' Returns the centre of the selected label's box after conversion by GetCoordFromPetitGraph.
    ''' With no valid selection, it returns an empty point.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As PointF
        If mSerieBounds.Count = 4 AndAlso mSelectedIndex >= 0 AndAlso mSerieBounds("X").Count() > mSelectedIndex Then
            Dim P As PointF
            Dim H, W As Integer
            Dim BX As Integer = CInt(mSerieBounds("X")(mSelectedIndex).Valeur)
            Dim BY As Integer = CInt(mSerieBounds("Y")(mSelectedIndex).Valeur)
            W = CInt(mSerieBounds("WIDTH")(mSelectedIndex).Valeur)
            H = CInt(mSerieBounds("HEIGHT")(mSelectedIndex).Valeur)
            ' Box (50,35) sized 30 by 10 with RectCentre (40,20) gives the centre (105,60).
            P = New PointF(CSng(BX + W / 2 + RectCentre.X), CSng(BY + H / 2 + RectCentre.Y))
            P = GetCoordFromPetitGraph(P.X, P.Y)
            Return P
        End If
        Return New PointF()
    End Function
    ''' <summary>
    ''' Copies everything that defines the label, cloning reference members so the two items share
    ''' no objects. The item must be a MyLabel, or the cast throws.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim L As MyLabel = CType(It, MyLabel)
        Nom = L.Nom
        mBack = DirectCast(L.mBack.Clone(), MyBackground)
        mSeries = L.mSeries.Clone()
        mDataSource = DirectCast(L.mDataSource.Clone(), MyDataSource)
        mSchema = DirectCast(L.mSchema.Clone(), Utilities.Schemas.MySchemaCouleur)
        mIsSchema = L.mIsSchema
        PoliceAbscisses = DirectCast(L.PoliceAbscisses.Clone(), MyTexte)
        mPoliceValeurs = DirectCast(L.mPoliceValeurs.Clone(), MyTexte)
        mIsAbscisseLabel = L.mIsAbscisseLabel
        mIsValuesLabel = L.mIsValuesLabel
    End Sub
    ''' <summary>
    ''' Series syntax, text syntax and background syntax are joined in that order, one per line.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim S As String = GetSyntaxeSerie() & vbCrLf
        S = S & GetSyntaxeTexte() & vbCrLf
        S &= GetSyntaxeBackground()
        Return S
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        ' The background syntax comes from the text object, because the background is stored
        ' there.
        Return Texte.GetSyntaxeGRAPHTEXTEBACK("")
    End Function
    Public Function GetSyntaxeTexte() As String Implements ILabel.GetSyntaxeTexte
        Dim S As String = ""
        S = S & "Texte " & Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"
        Return S
    End Function
    ''' <summary>
    ''' Built with HasInit False so no style is loaded before the copy. The layout rectangles and
    ''' scales are copied so the clone draws in the same place. Label boxes and the selection are
    ''' not copied, so the clone has no hit areas until it is drawn.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim L As New MyLabel(False)
        L.Nom = Nom
        L.Groupe = Me.Groupe
        L.mSeries = mSeries.Clone
        L.mDataSource = mDataSource.Clone()
        L.mSchema = DirectCast(mSchema.Clone(), Utilities.Schemas.MySchemaCouleur)
        L.mSchemaBordure = DirectCast(mSchemaBordure.Clone(), Utilities.Schemas.MySchemaBord)
        L.mIsSchema = mIsSchema

        L.PoliceAbscisses = DirectCast(Me.PoliceAbscisses.Clone(), MyTexte)
        L.mPoliceValeurs = DirectCast(mPoliceValeurs.Clone(), MyTexte)
        L.mIsAbscisseLabel = mIsAbscisseLabel
        L.mIsValuesLabel = mIsValuesLabel

        L.RectCentre = Me.RectCentre
        L.RectBas = RectBas
        L.RectGauche = RectGauche
        L.RectTitre = RectTitre
        L.Unite = Unite
        L.Coord1 = Me.Coord1
        L.Coord2 = Me.Coord2
        L.Min = Min
        L.Max = Max
        L.Rapport = Rapport
        L.RapportImpression = Me.RapportImpression
        Return L
    End Function
    ''' <summary>
    ''' True only when the name exists and the stored style compares equal to this label under
    ''' Egale. Unsaved edits to a named style therefore count as unnamed.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim r As Boolean = False
        If Me.Nom <> "" Then
            If MyLabel.NomExist(Nom) Then
                Dim L As MyLabel = MyLabel.Open(Nom)
                If L.Egale(Me) Then
                    r = True
                End If
            End If
        End If
        Return r
    End Function
    ''' <summary>
    ''' Compares the schema flag and schema, the legend, both text styles and the two label flags.
    ''' Series data and position are not compared, so labels with different data can still be equal.
    ''' </summary>
    Public Function Egale(ByVal B As MyLabel) As Boolean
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
#End Region
#End Region
End Class
