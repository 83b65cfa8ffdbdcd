Imports Selrazo.Utilities
Imports Selrazo.Config
Imports System.Xml
Imports System.Text
Imports Selrazo.Utilities.Dessin
Imports System.Drawing.Drawing2D
''' <summary>
''' Classe permettant de tracer le cadre dans lequel le graphique sera placé au prorata de la précision en m 
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class MyCadre
    Inherits MyGraphItemFactory
#Region "Propriétés"
    ''' <summary>
    ''' Le cadre de la bordure exterieure de l'objet
    ''' </summary>
    ''' <remarks></remarks>
    Public mBackGround As New MyBackground
    ''' <summary>
    ''' La liste 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Liste As ArrayList
    ''' <summary>
    ''' Dessin de la liste
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ImageListeImages As ArrayList
    Friend oParent As MyGraph
#End Region
#Region "New"
    ''' <summary>
    ''' Constructeur par copie de l'objet cadre
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="HasInit"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal G As MyGraph, ByVal HasInit As Boolean)
        oParent = G
        ' Lookup order: first the preset named in the configuration, then the embedded "Defaut"
        ' resource. Only if neither exists are the current default values written to a user file
        ' named "Defaut". Passing False skips all of this, which the loaders below rely on to get
        ' a bare frame.
        If HasInit Then
            'Intérieur du cadre
            If NomExist(G, Déclarations.CONFIG.GRAPH.Cadre) = True Then
                'si la config est initialisé
                Dim K As MyCadre = Open(G, Déclarations.CONFIG.GRAPH.Cadre)
                If K IsNot Nothing Then
                    Nom = K.Nom
                    GetProprietesFromOpen(K)
                End If
            ElseIf IsAssembly("Defaut") = True Then
                'si la config n'a pas été initialisé on passe par le fichier dans le projet
                Dim K As MyCadre = Open(G, "Defaut")
                If K IsNot Nothing Then
                    Nom = K.Nom
                    GetProprietesFromOpen(K)
                End If
            Else
                'on crée le fichier par défaut dans le projet
                'on utilise le constructeur par default avec les propriétés par défaults
                SaveXML("Defaut")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Constructeur par default permetant de récupéré les propriétés par defaults de config 
    ''' </summary>
    ''' <param name="G"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal G As MyGraph)
        Me.New(G, True)
    End Sub
    ''' <summary>
    ''' Constructeur par copie, permet de récupéré les propriétés d'un cadre surligné dans la linstbox
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="Nom"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal G As MyGraph, ByVal Nom As String)
        oParent = G
        ' An unknown name leaves the default field values and does not fall back to any preset.
        If NomExist(G, Nom) Then
            Dim C As MyCadre = Open(G, Nom)
            If C IsNot Nothing Then
                Me.Nom = C.Nom
                GetProprietesFromOpen(C)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Constructeur par copie de l'objet en byte
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="B"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal G As MyGraph, ByVal B() As Byte, ByVal Index As Integer)
        oParent = G
        Dim K As MyCadre = Open(G, B, Index)
        If K IsNot Nothing Then
            ' Unlike the named constructors, this also copies Nom, through GetProprietesFrom.
            GetProprietesFrom(K)
        End If
    End Sub
#End Region
#Region "Méthodes propres au cadre"
    ''' <summary>
    ''' This is the prefix of embedded resource names (after the assembly name) and of user file
    ''' names. Changing it hides every existing preset.
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Cadre."
    End Function
    ''' <summary>
    ''' Initialise les propriétés en récupérant les propriétés d'un cadre
    ''' </summary>
    ''' <param name="C"></param>
    ''' <remarks></remarks>
    Public Sub GetProprietesFromOpen(ByVal C As MyCadre)
        ' Backgrounds are cloned so that later edits to this frame never reach the preset it came
        ' from. Nom is not copied here; callers set it themselves.
        mBack = CType(C.mBack.Clone, MyBackground)
        mBackGround = CType(C.mBackGround.Clone, MyBackground)
        Marge = C.Marge
        MargeBas = C.MargeBas
        MargeHaut = C.MargeHaut
        MargeGauche = C.MargeGauche
        MargeDroite = C.MargeDroite
    End Sub
    ''' <summary>
    ''' Overload par copie
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsNamed() As Boolean
        ' Presets are looked up through a fresh MyGraph rather than through oParent.
        Return IsNamed(New MyGraph)
    End Function
    ''' <summary>
    ''' Renvoi True si le style de ce cadre est nommé dans une base de données de couleur
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function IsNamed(ByVal G As MyGraph) As Boolean
        ' This is True only when the name is not empty, the preset still exists and its content
        ' equals this frame. A frame edited after loading a preset counts as unnamed even though
        ' Nom still holds the preset name.
        Dim Bool As Boolean = False
        If Nom <> "" Then
            If NomExist(G, Nom) Then
                Dim D As MyCadre = Open(G, Nom)
                If D.Egale(Me) Then
                    Bool = True
                End If
            End If
        End If
        Return Bool
    End Function
    ''' <summary>
    ''' Renvoi true si l'objet B est égal à cet objet
    ''' </summary>
    ''' <param name="B"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Egale(ByVal B As MyCadre) As Boolean
        'background et background du cadre
        If mBack.Egale(B.mBack) = False Then
            Return False
        End If
        If mBackGround.Egale(B.mBackGround) = False Then
            Return False
        End If
        'Les marges
        If Marge <> B.Marge Then
            Return False
        End If
        If MargeBas <> B.MargeBas Then
            Return False
        End If
        If MargeHaut <> B.MargeHaut Then
            Return False
        End If
        If MargeGauche <> B.MargeGauche Then
            Return False
        End If
        If MargeDroite <> B.MargeDroite Then
            Return False
        End If
        ' Only backgrounds and margins are compared. Nom, rectangles and coordinates are ignored,
        ' so frames with different names can be equal.
        Return True
    End Function
#End Region
#Region "Méthodes héritées de MyObjetFactory"
    ''' <summary>
    ''' Renseignement de l'objet à partir d'un fichier xml
    ''' </summary>
    ''' <param name="It"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' A Nom attribute marks a reference written by GetXMLNamed. The content is then taken from
        ' that preset, and the element's own children are ignored.
        Dim Str As String = It.Current.GetAttribute("Nom", "")
        If Str <> "" Then
            'si le cadre est basé sur un fichier, on va le récupérer dans le fichier
            Nom = Str
            ' If the referenced preset is missing, O keeps its default values and those are
            ' copied.
            Dim O As MyCadre = New MyCadre(oParent, Nom)
            GetProprietesFromOpen(O)
        Else
            'Sinon on parse l'objet
            Dim rIt As XPath.XPathNodeIterator
            '***Marge du cadre
            rIt = It.Current.Select("IsMarge")
            rIt.MoveNext()
            ' IsMarge holds Boolean.ToString output ("True" or "False"), and each margin element
            ' must hold an integer. Otherwise Parse throws, and OpenPath or Open from a stream
            ' returns Nothing.
            Marge = Boolean.Parse(rIt.Current.Value)
            'MargeBas
            rIt = It.Current.Select("MargeBas")
            rIt.MoveNext()
            MargeBas = Integer.Parse(rIt.Current.Value)
            'MargeHaut
            rIt = It.Current.Select("MargeHaut")
            rIt.MoveNext()
            MargeHaut = Integer.Parse(rIt.Current.Value)
            'MargeGauche
            rIt = It.Current.Select("MargeGauche")
            rIt.MoveNext()
            MargeGauche = Integer.Parse(rIt.Current.Value)
            'MargeDroite
            rIt = It.Current.Select("MargeDroite")
            rIt.MoveNext()
            MargeDroite = Integer.Parse(rIt.Current.Value)
            '*****************
            rIt = It.Current.Select("Background")
            ' Both backgrounds are optional; when one is absent, the current value stays.
            If rIt.MoveNext() Then
                mBack.SetXMLAll(rIt)
            End If
            ' The inner background is the direct Background child. The outer one is nested in a
            ' second Cadre element, matching the layout GetXML writes.
            rIt = It.Current.Select("Cadre/Background")
            If rIt.MoveNext() Then
                mBackGround.SetXMLAll(rIt)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renseignement de l'objet à partir d'un fichier xml
    ''' </summary>
    ''' <param name="xPathDoc"></param>
    ''' <param name="Root">Racine du XPathDocument</param>
    ''' <param name="Nom">Nom du cadre</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        'on renseigne le nom
        Me.Nom = Nom
        Dim rIt As XPath.XPathNodeIterator
        Dim rXPathNav As XPath.XPathNavigator = xPathDoc.CreateNavigator
        ' With Root "" this selects the document element Cadre. If several elements match, the
        ' last one wins.
        rIt = rXPathNav.Select(Root & "/Cadre")
        While rIt.MoveNext
            SetXML(rIt, WithData)
        End While
    End Sub
    ''' <summary>
    ''' Renvoi le XML généré pour cet objet
    ''' </summary>
    ''' <param name="IsHeader"></param>
    ''' <param name="niveau"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Withdata As Boolean) As String
        Dim b As New StringBuilder
        If IsHeader Then
            b.Append("<?xml version='1.0' encoding='UTF-8'?>")
            b.Append(vbNewLine)
            b.Append(vbNewLine)
        End If
        'marge
        Config.MyXML.SetBaliseOuvre(b, niveau, "Cadre")
        ' Element names and nesting here must match what SetXML reads back.
        Config.MyXML.SetBalise(b, niveau + 1, "IsMarge", Marge.ToString)
        Config.MyXML.SetBalise(b, niveau + 1, "MargeBas", MargeBas.ToString)
        Config.MyXML.SetBalise(b, niveau + 1, "MargeHaut", MargeHaut.ToString)
        Config.MyXML.SetBalise(b, niveau + 1, "MargeGauche", MargeGauche.ToString)
        Config.MyXML.SetBalise(b, niveau + 1, "MargeDroite", MargeDroite.ToString)
        'le background du Cadre
        b.Append(mBack.GetXML(False, niveau + 1))
        ' The nested Cadre element is what lets SetXML tell the outer background from the inner
        ' one.
        Config.MyXML.SetBaliseOuvre(b, niveau + 1, "Cadre")
        'background du bord
        b.Append(Me.mBackGround.GetXML(False, niveau + 2))
        Config.MyXML.SetBaliseFerme(b, niveau + 1, "Cadre")
        Config.MyXML.SetBaliseFerme(b, niveau, "Cadre")
        Return b.ToString
    End Function
    ''' <summary>
    ''' Renvoi le bout de Xml qui renvoi à cet objet par son nom
    ''' </summary>
    ''' <param name="niveau"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As String = ""
        Dim tbl As String = ""
        Dim i As Integer
        For i = 1 To niveau
            tbl &= vbTab
        Next
        ' Only a name reference is written, so reading it back requires the preset to exist.
        ' Example: niveau 2 gives two tabs followed by <Cadre Nom="X"/>.
        s &= tbl & "<Cadre Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & vbCrLf
        Return s
    End Function
    ''' <summary>
    ''' Sauvegarde en xml
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveXML(ByVal Nom As String)
        ' The same name scheme is built in Open and IsUserFile; all three must change together.
        Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        Path &= ".xml"
        ' FileMode.Create overwrites an existing preset of the same name.
        Dim stream As New System.IO.FileStream(Path, IO.FileMode.Create)
        Dim m_XmlW As New System.IO.StreamWriter(stream)
        m_XmlW.Write(GetXML(True, 0, False))
        m_XmlW.Close()
        stream.Close()
        Me.Nom = Nom
        ' This rescans the list and redraws all previews, so saving costs one chart render per
        ' preset.
        GetListe(True)
    End Sub
    ''' <summary>
    ''' Ouvre un cadre sauvegardé en xml 
    ''' </summary>
    ''' <param name="Path">Chemin du fichier</param>
    ''' <param name="Nom">nom du cadre à ouvrir</param>
    ''' <remarks></remarks>
    Public Shared Function OpenPath(ByVal G As MyGraph, ByVal Path As String, ByVal Nom As String) As MyCadre
        ' False keeps the constructor from loading the default preset before the file is read.
        Dim O As New MyCadre(G, False)
        If IO.File.Exists(Path) Then
            Dim stream As New System.IO.FileStream(Path, IO.FileMode.Open)
            Try
                ' DTDs are refused and no resolver is set, so the file cannot pull in external
                ' content.
                Dim XPathDoc As New XPath.XPathDocument(XmlReader.Create(stream, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
                ' Errors raised by SetXML produce Nothing rather than an exception.
                O.SetXML(XPathDoc, "", Nom, False)
            Catch ex As Exception
                stream.Close()
                Return Nothing
            End Try
            stream.Close()
            Return O
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Ouvre un cadre à partir d'une chaine de cadre sauvegardée
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="B"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Open(ByVal G As MyGraph, ByVal B() As Byte, ByVal Index As Integer) As MyCadre
        Dim M As New MyCadre(G, False)
        Try
            M.GetFromBytes(B, Index)
        Catch ex As Exception
            ' Any error while decoding the bytes produces Nothing.
            Return Nothing
        End Try
        Return M
    End Function
    ''' <summary>
    ''' Ouvre un cadre par son nom
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="Nom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Open(ByVal G As MyGraph, ByVal Nom As String) As MyCadre
        'on regarde si le fichier est un fichier inclus
        If IsAssembly(Nom) Then
            ' Embedded presets take priority over a user file with the same name.
            Dim O As MyCadre
            Dim Assem As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Using RS As IO.Stream = Assem.GetManifestResourceStream(GetAssemblyName(Nom))
                O = Open(G, RS, Nom)
            End Using
            ' Nom is set again because a file holding a name reference replaces Nom with the
            ' referenced name while it is read.
            O.Nom = Nom
            Return O
        Else
            'On test le fichier utilisateur
            'Le chemin vers le cadre à ouvrir
            Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            Path &= ".xml"
            Dim O As MyCadre = OpenPath(G, Path, Nom)
            If O IsNot Nothing Then
                O.Nom = Nom
                Return O
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Ouvre les proprietes du cadre xml à partir d'un Stream - ex: Assembly
    ''' </summary>
    ''' <param name="IOStream"></param>
    ''' <param name="Nom">Nom du cadre</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Open(ByVal G As MyGraph, ByVal IOStream As IO.Stream, ByVal Nom As String) As MyCadre
        Dim XPathDoc As New XPath.XPathDocument(XmlReader.Create(IOStream, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
        Dim O As New MyCadre(G, False)
        Try
            O.SetXML(XPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return O
    End Function
    ''' <summary>
    ''' renvoi True si le nom du cadre existe
    ''' </summary>
    ''' <param name="G"></param>
    ''' <param name="Nom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NomExist(ByVal G As MyGraph, ByVal Nom As String) As Boolean
        ' Embedded resources count as existing without being parsed, while user files must also
        ' parse (see IsUserFile).
        If IsAssembly(Nom) Then Return True
        If IsUserFile(G, Nom) Then Return True
        Return False
    End Function
    Public Shared Function IsUserFile(ByVal G As MyGraph, ByVal Nom As String) As Boolean
        'User
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim dirInfo As New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim Ar As IO.FileInfo() = dirInfo.GetFiles("*.xml")
            If Ar.Length > 0 Then
                Dim F As IO.FileInfo
                For Each F In Ar
                    ' File names are matched without case after the extension and the
                    ' "Graph.Cadre." prefix are removed. A matching file that fails to parse is
                    ' skipped, and the search goes on.
                    Dim FName As String = F.Name.Substring(0, F.Name.LastIndexOf("."))
                    If FName.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        FName = FName.Substring(GetNameSpace.Length)
                        If FName.ToUpper = Nom.ToUpper Then
                            Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                            Path &= ".xml"
                            Dim O As MyCadre = OpenPath(G, Path, Nom)
                            If O IsNot Nothing Then Return True
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Renvoi true si le fichier est un fichier admissible pour les cadres.
    ''' Premère condition : Le fichier est dans l'assembly
    ''' </summary>
    ''' <param name="Nom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        'Document XML
        Dim Assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim L As String() = Assem.GetManifestResourceNames
        For Each S As String In L
            Dim SCopy As String = S.Remove(S.Length - 4, 4)
            ' A match requires the full resource name, made of the assembly name, ".",
            ' "Graph.Cadre.", Nom and ".xml", compared without case.
            If SCopy.ToUpper = Assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        'Document XML
        Dim Assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim L As String() = Assem.GetManifestResourceNames
        For Each S As String In L
            Dim SCopy As String = S.Remove(S.Length - 4, 4)
            ' This uses the same rule as IsAssembly and returns "" when no resource matches.
            If SCopy.ToUpper = Assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And S.ToUpper.EndsWith(".XML") Then
                Return S
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Initialise la base de données des cadres 
    ''' </summary>
    ''' <param name="Reinit">Indique si le programme doit chercher les cadres dans le disque</param>
    ''' <remarks></remarks>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        'si cela n'a pas déjà été fait
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList
            'Fichiers inclus dans le programme
            Dim Assem As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim L As String() = Assem.GetManifestResourceNames

            For Each S As String In L
                ' Embedded presets go in first, so a user file with the same name is not added a
                ' second time.
                If S.ToUpper.StartsWith(Assem.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And S.ToUpper.EndsWith(".XML") Then
                    Dim SCopy As String = S.Remove(S.Length - 4, 4)
                    SCopy = SCopy.Remove(0, Assem.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(SCopy)
                End If
            Next
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim dirInfo As New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim Ar As IO.FileInfo() = dirInfo.GetFiles("*.xml")
                If Ar.Length > 0 Then
                    Dim F As IO.FileInfo
                    For Each F In Ar
                        Dim Ext As String = F.Extension.ToUpper
                        If Ext = ".XML" Then
                            If F.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                ' Contains compares with case, while the lookups compare without
                                ' case. A user file that differs from another entry only in case
                                ' is therefore listed twice.
                                If Liste.Contains(F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                                    Liste.Add(F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            ' Sorting before DrawListe keeps ImageListeImages in the same order as Liste, so the
            ' image at index i previews the preset at index i.
            Liste.Sort()
            DrawListe()
        End If
        ' A copy is returned so callers cannot change the shared list.
        Dim Ls As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            Ls.Add(CStr(Liste.Item(i)))
        Next
        Return Ls
    End Function
    ''' <summary>
    ''' Renvoi les images de la liste des cadres 
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim Ls As New List(Of Bitmap)
        ' GetListe must have run first, since until then ImageListeImages is Nothing. Each bitmap
        ' is cloned so callers may dispose what they receive.
        For i As Integer = 0 To ImageListeImages.Count - 1
            Ls.Add(CType(ImageListeImages.Item(i).Clone, Bitmap))
        Next
        Return Ls

    End Function
    ''' <summary>
    ''' Dessin des images de la liste
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub DrawListe()
        'on va dessiner chaque cadre dans un Bitmap de 100*100
        ImageListeImages = New ArrayList
        ImageListeImages.Clear()
        For i As Integer = 0 To Liste.Count - 1
            ' Each preview is a 100 x 100 render of a throwaway MyGraph whose frame takes the
            ' preset's properties.
            Dim Bmp As New Bitmap(100, 100)
            Dim G As Graphics = Graphics.FromImage(Bmp)
            G.DrawRectangle(Pens.Gray, New Rectangle(0, 0, 99, 99))
            Dim GrAPH As New MyGraph
            Dim Cadre As MyCadre = CType(GrAPH.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre), MyCadre)
            Dim K As MyCadre = Open(GrAPH, CStr(Liste(i)))
            If K IsNot Nothing Then Cadre.GetProprietesFromOpen(K)
            GrAPH.ReDraw(100, 100)
            GrAPH.Draw(G)
            GrAPH.Clear()
            GrAPH.Dispose()
            G.Dispose()
            ImageListeImages.Add(Bmp)
        Next

    End Sub
#End Region
#Region "Héritage de MyGraphItemFactory"
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Cadre
        End Get
    End Property
#Region "Style général"
    <System.ComponentModel.Editor(GetType(Selrazo.Graph.TypeConverters.MyCadreConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Category("Apparence"), System.ComponentModel.TypeConverter(GetType(Selrazo.Graph.TypeConverters.MyCadreConverter)), System.ComponentModel.Description("Style du cadre")> _
   Public Property Style() As MyCadre
        Get
            ' The property grid edits the frame itself. Setting a value copies the chosen preset's
            ' content and name, and Nothing is ignored.
            Return Me
        End Get
        Set(ByVal value As MyCadre)
            If value IsNot Nothing Then
                GetProprietesFromOpen(value)
                Me.Nom = value.Nom
            End If
        End Set
    End Property
#End Region
#Region "Background Style"
    <System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Category("Apparence"), System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackConverter)), _
    System.ComponentModel.Description("Extérieur du cadre")> _
   Public Overridable Property BackGround() As MyInterieur
        Get
            ' This exposes the outer background, mBackGround, not the inner mBack.
            Return mBackGround.Interieur
        End Get
        Set(ByVal value As MyInterieur)
            mBackGround.Interieur = value
        End Set
    End Property
#End Region
#Region "Marge"
    ''' <summary>
    ''' Marge du cadre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Marge"), System.ComponentModel.Description("Marge du cadre")> _
    Public Property Marge() As Boolean
        Get
            ' Margin state is not stored in the frame. It lives on the parent graph, so every
            ' frame sharing oParent reads and writes the same values, and copying Marge from
            ' another frame changes the graph itself.
            Return oParent.HasMarge
        End Get
        Set(ByVal value As Boolean)
            oParent.HasMarge = value
        End Set
    End Property
    ''' <summary>
    ''' Marge du cadre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Marge"), System.ComponentModel.Description("Marge à gauche")> _
    Public Property MargeGauche() As Integer
        Get
            ' MargeGaucheDroite holds two margins in one pair: X is the left margin and Y the
            ' right one.
            Return oParent.MargeGaucheDroite.X
        End Get
        Set(ByVal value As Integer)
            oParent.MargeGaucheDroite = New Point(value, oParent.MargeGaucheDroite.Y)
        End Set
    End Property
    ''' <summary>
    ''' Marge du cadre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Marge"), System.ComponentModel.Description("Marge à droite")> _
    Public Property MargeDroite() As Integer
        Get
            Return oParent.MargeGaucheDroite.Y
        End Get
        Set(ByVal value As Integer)
            oParent.MargeGaucheDroite = New Point(oParent.MargeGaucheDroite.X, value)
        End Set
    End Property
    ''' <summary>
    ''' Marge du cadre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Marge"), System.ComponentModel.Description("Marge du haut")> _
    Public Property MargeHaut() As Integer
        Get
            ' MargeHautBas holds two margins in one pair: X is the top margin and Y the bottom
            ' one.
            Return oParent.MargeHautBas.X
        End Get
        Set(ByVal value As Integer)
            oParent.MargeHautBas = New Point(value, oParent.MargeHautBas.Y)
        End Set

    End Property
    ''' <summary>
    ''' Marge du cadre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Marge"), System.ComponentModel.Description("Marge du bas")> _
    Public Property MargeBas() As Integer
        Get
            Return oParent.MargeHautBas.Y
        End Get
        Set(ByVal value As Integer)
            oParent.MargeHautBas = New Point(oParent.MargeHautBas.X, value)
        End Set
    End Property
#End Region
#Region "Coordonnées"
    ''' <summary>
    ''' Coordonnées X du minimum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Système de coordonnées"), System.ComponentModel.Description("Coordonnées X du minimum")> _
    Public Property MinimumX() As Single
        Get
            Return Min.X
        End Get
        Set(ByVal value As Single)
            ' Each coordinate setter rebuilds its point and passes all four bounds to the parent.
            ' Example: with Min (0, 0) and Max (10, 10), setting MinimumX to 5 calls InitMinMax(5,
            ' 0, 10, 10).
            Min = New PointF(value, Min.Y)
            oParent.InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
        End Set
    End Property
    ''' <summary>
    ''' Coordonnées Y du minimum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Système de coordonnées"), System.ComponentModel.Description("Coordonnées Y du minimum")> _
    Public Property MinimumY() As Single
        Get
            Return Min.Y
        End Get
        Set(ByVal value As Single)
            Min = New PointF(Min.X, value)
            oParent.InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
        End Set
    End Property
    ''' <summary>
    ''' Coordonnées X du maximum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Système de coordonnées"), System.ComponentModel.Description("Coordonnées X du maximum")> _
    Public Property MaximumX() As Single
        Get
            Return Max.X
        End Get
        Set(ByVal value As Single)
            Max = New PointF(value, Max.Y)
            oParent.InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
        End Set
    End Property
    ''' <summary>
    ''' Coordonnées Y du maximum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Système de coordonnées"), System.ComponentModel.Description("Coordonnées Y du maximum")> _
    Public Property MaximumY() As Single
        Get
            Return Max.Y
        End Get
        Set(ByVal value As Single)
            Max = New PointF(Max.X, value)
            oParent.InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property X() As Single
        Get
            ' Hidden from the property grid. The setter ignores values, and the position comes
            ' from Coord1.
            Return Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Y() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Width() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Height() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property
#End Region
#Region "Dessin"
    ''' <summary>
    ''' Dessine le cadre
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        InitRectangle()
        ' Order matters: the outer background fills the whole visible clip first, then the inner
        ' background is drawn inside RectCentre on top of it.
        mBackGround.Interieur.DrawRectangle(g, Rectangle.Round(g.VisibleClipBounds))
        Dim gp As New GraphicsPath
        gp.AddRectangle(Me.RectCentre)
        mBack.Draw(g, gp, True)
        gp.Dispose()
    End Sub
    Public Sub DrawBorder(ByVal g As System.Drawing.Graphics)
        ' The exclusion stays on g after return, so callers that later draw inside RectCentre must
        ' reset the clip themselves.
        g.ExcludeClip(Rectangle.Round(Me.RectCentre))
        mBackGround.Interieur.DrawRectangle(g, Rectangle.Round(g.VisibleClipBounds))
        mBack.Bord.DrawRectangle(g, Rectangle.Round(Me.RectCentre))
    End Sub
    ''' <summary>
    ''' Initialise les rectangles du cadre
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitRectangle()
        ' RectVrai runs from the origin to the bottom-right corner of RectBas, and Rect is
        ' RectVrai divided by Rapport. Example: RectBas (10, 20, 300, 50) with Rapport (2, 2)
        ' gives RectVrai (0, 0, 310, 70) and Rect (0, 0, 155, 35). CInt rounds halves to even.
        RectVrai = New RectangleF(0, 0, Me.RectBas.Left + Me.RectBas.Width, Me.RectBas.Top + Me.RectBas.Height)
        Rect = New Rectangle(CInt(RectVrai.X / Rapport.X), CInt(RectVrai.Y / Rapport.Y), CInt(RectVrai.Width / Rapport.X), CInt(RectVrai.Height / Rapport.Y))
    End Sub
#End Region
#Region "Copie"
    ''' <summary>
    ''' Récupère les propriétés d'un item
    ''' </summary>
    ''' <param name="It"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim K As MyCadre = CType(It, MyCadre)
        ' This copies Nom as well as the content. The cast throws if It is not a MyCadre.
        Nom = K.Nom
        mBack = CType(K.mBack.Clone, MyBackground)
        mBackGround = CType(K.mBackGround.Clone, MyBackground)
        Marge = K.Marge
        MargeBas = K.MargeBas
        MargeHaut = K.MargeHaut
        MargeGauche = K.MargeGauche
        MargeDroite = K.MargeDroite
    End Sub
#End Region
#Region "Sauvegarde des données"
    ''' <summary>
    ''' Donne la syntaxe à écrire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSyntaxe() As String
        ' This produces two statements: the frame line from GetSyntaxeBackground, then an
        ' ArrierePlan line for the outer background.
        Dim Str As String = GetSyntaxeBackground() & vbNewLine
        Str &= "ArrierePlan " & BackGround.GetSyntaxeCOUCHEMSH & vbNewLine
        Return Str
    End Function
    ''' <summary>
    ''' Donne la syntaxe à écrire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSyntaxeBackground() As String
        Dim Str As String = "Cadre "
        ' Margins appear only when Marge is True, in the order left, right, top, bottom. Example:
        ' 10, 20, 5 and 15 give "Cadre Marge LeftMarge = 10 RightMarge = 20 TopMarge = 5
        ' BottomMarge = 15 ", followed by the border part and the closing " ;".
        If Marge Then Str &= "Marge LeftMarge = " & MargeGauche.ToString & " RightMarge = " & MargeDroite.ToString & " TopMarge = " & MargeHaut.ToString & " BottomMarge = " & MargeBas.ToString & " "
        Str &= ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
        Return Str
    End Function

#End Region
#Region "Est sur"
    ''' <summary>
    ''' Teste si le point x,y est sur l'objet
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) = True Then Return False
        ' The point is scaled by Rapport into RectCentre's units, and the strict comparisons leave
        ' the edges out. Example: Rapport (2, 2) turns (50, 40) into (100, 80).
        x = x * Rapport.X
        y = y * Rapport.Y
        If x > RectCentre.X And x < RectCentre.X + RectCentre.Width Then
            If y > RectCentre.Y And y < RectCentre.Y + RectCentre.Height Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region
#Region "Clone"
    ''' <summary>
    ''' Crée une copie de l'objet
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' Unlike GetProprietesFrom, this also copies geometry. Margins are not copied, since they
        ' live on the shared oParent.
        Dim O As New MyCadre(oParent, False)
        O.Nom = Nom
        O.mBack = CType(Me.mBack.Clone, MyBackground)
        O.mBackGround = CType(Me.mBackGround.Clone, MyBackground)
        O.RectCentre = Me.RectCentre
        O.RectBas = Me.RectBas
        O.RectGauche = Me.RectGauche
        O.RectTitre = Me.RectTitre
        O.Unite = Me.Unite
        O.Min = Me.Min
        O.Max = Me.Max
        O.Rapport = Me.Rapport
        O.RapportImpression = Me.RapportImpression
        Return O
    End Function
#End Region
#End Region
End Class
