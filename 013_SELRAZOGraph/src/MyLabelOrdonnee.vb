' Draws the value labels of a graph's Y axis and stores their styles as XML. Each label sits at
' the X position of mRefValue and at the Y position of one entry of Values. DrawNormal skips any
' label that would overlap one already drawn, and records the rectangles it keeps in mSerieBounds.
' IsOnObject picks a label from those rectangles and sets mSelectedIndex, which GetFirstPoint
' reads, so both depend on a prior draw. Named styles (text format plus reference value) come from
' XML resources embedded in the executing assembly or from user files in the directory registered
' under "COULEURS". A shared cache holds their sorted names with one preview each.
Imports Selrazo.Config
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Drawing
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin

''' <summary>
''' Classe des labels situés sur l'axe des ordonnées
''' Cette classe hérite de MyGraphItemSerie afin de pouvoir lier
''' les données de ces séries aux labels
''' </summary>
<Serializable()> _
Partial Public Class MyLabelOrdonnee
    Inherits MyGraphItemSerie
    Implements ILabel
    Implements ILabelAxe

    ''' <summary>
    ''' Valeur du label
    ''' </summary>
    Public mRefValue As Double = 0

    ''' <summary>
    ''' Bounds des labels
    ''' </summary>
    Private mSerieBounds As New MySeries

    ''' <summary>
    ''' Index du label sélectionné lors de la vérification 
    ''' d'appartenance d'un point à un des labels
    ''' </summary>
    Private mSelectedIndex As Integer = -1

    ''' <summary>
    ''' With HasInit True, a style is loaded into the new label: the configured default name if it
    ''' exists, else the embedded "Defaut" resource. If neither exists, the current settings are
    ''' written out as the "Defaut" user file. Open(Stream), OpenPath and Clone pass False. The
    ''' loading path itself calls Open, which would otherwise construct another initialising label
    ''' and recurse.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()

        'Police des ordonnées
        PoliceValeurs = New MyTexte("LabelAxe")
        ' The text object created here is the one that Texte, PoliceValeurs, Offset, Marge, Back
        ' and Bord all read and write.
        mPoliceValeurs.mPosText = MyTexte.TypePositionTexte.BasGauche

        mRefValue = 0

        'Valeurs par défaut de MySeries
        mSeries.SetDefaultSerie(Type)

        If HasInit Then
            ' The configured name wins over the embedded "Defaut". NomExist accepts either an
            ' embedded resource or a user file that parses.
            If NomExist(Déclarations.CONFIG.GRAPH.LabelAxe) Then
                Dim Axe As MyLabelOrdonnee = Open(Déclarations.CONFIG.GRAPH.LabelAxe)
                If Axe IsNot Nothing Then
                    ' Open sets the loaded object's Nom to the requested name, so this copies the
                    ' name that was looked up. GetProprietesFromOpen then takes only the text
                    ' style and the reference value.
                    Nom = Axe.Nom
                    GetProprietesFromOpen(Axe)
                End If

            ElseIf IsAssembly("Defaut") Then
                ' Reached only when the configured style is missing but the embedded "Defaut"
                ' resource exists.
                Dim Axe As MyLabelOrdonnee = Open("Defaut")
                If Axe IsNot Nothing Then
                    Nom = Axe.Nom
                    GetProprietesFromOpen(Axe)
                End If
            Else
                'Sauvegarde du format par défaut
                SaveXML("Defaut")
            End If
        End If
    End Sub

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Loads the named style if NomExist finds it. An unknown name leaves the label with only what
    ''' the base constructor set up, and no "Defaut" file is written.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        MyBase.New()
        'On charge le format
        If NomExist(Nom) Then
            Dim Axe As MyLabelOrdonnee = Open(Nom)
            If Axe IsNot Nothing Then
                Me.Nom = Axe.Nom
                GetProprietesFromOpen(Axe)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a label from serialized bytes. Unlike the style loaders, it copies series, data
    ''' source and name as well, through GetProprietesFrom. If Open fails it returns Nothing, and
    ''' this instance stays as the base constructor made it.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        MyBase.New()
        Dim Notice As MyLabelOrdonnee = Open(B, Index)
        If Notice IsNot Nothing Then
            GetProprietesFrom(Notice)
        End If
    End Sub

    ''' <summary>
    ''' Prefix shared by embedded resource names (after the assembly name) and by user style file
    ''' names, e.g. a user file "Graph.LabelAxe.Bleu.xml" holds the style "Bleu".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.LabelAxe."
    End Function

    ''' <summary>
    ''' Copies only what a saved style carries: a clone of the value text rather than the same
    ''' object, and the reference value. Series, data source, position and Nom are left alone;
    ''' callers set Nom themselves.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLabelOrdonnee)
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mRefValue = C.mRefValue
    End Sub

    ''' <summary>
    ''' True only when Nom is set, a style of that name exists, and the stored style matches this
    ''' label under Egale. An empty or unknown Nom gives False.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim _bRet As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim Notice As MyLabelOrdonnee
                Notice = MyLabelOrdonnee.Open(Nom)
                If Notice.Egale(Me) = True Then
                    _bRet = True
                End If
            End If
        End If
        Return _bRet
    End Function


    ''' <summary>
    ''' Renvoie True si le label passé en paramètre est égal à celui-ci
    ''' </summary>
    Public Function Egale(ByVal B As MyLabelOrdonnee) As Boolean

        ' Comparison stops at the first difference. It covers the reference value, the schema flag
        ' and name, the legend, both text objects and the two label display flags, but not the
        ' series values or the position.
        If mRefValue <> B.mRefValue Then Return False

        If mIsSchema <> B.mIsSchema Then Return False
        If Not mSchema = B.mSchema Then Return False

        If mLegend.Egale(B.mLegend) = False Then Return False 'Legendes

        'Police des abscisses
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False

        'Police des valeurs
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False

        'Affichage des labels des abscisses?
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False

        'Affichage des labels de données?
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False

        Return True
    End Function

    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' An element carrying a Nom attribute is a reference written by GetXMLNamed. The named
        ' style is loaded and, when WithData, the data stored under the same element is read.
        ' Without the attribute, the style is stored inline.
        Dim IsName As String = It.Current.GetAttribute("Nom", "")
        If IsName <> "" Then

            'C'est un schéma?
            Nom = IsName

            ' If the named style cannot be opened, only Nom changes and the current text and
            ' reference value stay.
            Dim schem As MyLabelOrdonnee = MyLabelOrdonnee.Open(Nom)
            If schem IsNot Nothing Then
                GetProprietesFromOpen(schem)
                If WithData Then
                    SetXMLData(It)
                End If
            End If
        Else
            Dim Node As XPathNodeIterator = It.Current.Select("RefValue")
            Node.MoveNext()
            ' RefValue is parsed with the current culture, the same one ToString uses in GetXML,
            ' so a file reads back as written only under the same number format.
            mRefValue = Double.Parse(Node.Current.Value)

            Node = It.Current.Select("Texte")
            ' The Texte child is optional; when it is absent, the current value text is kept.
            If Node.MoveNext Then
                mPoliceValeurs.SetXMLAll(Node)
            End If

            'Chargement de la série
            SetXMLISerie(It, WithData)
        End If
    End Sub

    ''' <summary>
    ''' With Root = "" the path is "/LabelAxe", which matches the document element only if it is
    ''' named LabelAxe; otherwise nothing is read and only Nom changes.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim Navig As XPathNavigator = xPathDoc.CreateNavigator
        Dim It As XPathNodeIterator = Navig.Select(Root & "/LabelAxe")
        While It.MoveNext
            SetXML(It, WithData)
        End While
    End Sub

    ''' <summary>
    ''' Writes the inline form read by SetXML: RefValue, the value text, Groupe and, when WithData,
    ''' the series. IsHeader adds the XML declaration, as used for the standalone file that SaveXML
    ''' writes.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New System.Text.StringBuilder
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If

        'Balise ouvre de description
        MyXML.SetBaliseOuvre(sb, niveau, "LabelAxe")

        'Valeur de référence
        MyXML.SetBalise(sb, niveau + 1, "RefValue", mRefValue.ToString)

        'Police des valeurs
        sb.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))

        'Groupe
        MyXML.SetBalise(sb, niveau, "Groupe", Groupe.ToString)

        'Données
        If WithData = True Then
            sb.Append(mSeries.GetXML(niveau + 1))
        End If


        'Balise ferme de description
        MyXML.SetBaliseFerme(sb, niveau, "LabelAxe")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Writes only a reference to the style by its name, escaped for the attribute, so the reader
    ''' must be able to open that style by name. With WithData, the element also wraps GetXMLData.
    ''' Indentation is one tab per level, e.g. niveau 2 gives two tabs.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New System.Text.StringBuilder
        Dim tabs As String = ""
        For i As Integer = 1 To niveau
            tabs = tabs & vbTab
        Next
        If WithData = True Then
            sb.Append(tabs & "<LabelAxe Nom=" & Chr(34) & System.Security.SecurityElement.Escape(Nom) & Chr(34) & ">" & vbCrLf)
            sb.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(sb, niveau, "LabelAxe")
        Else
            sb.Append(tabs & "<LabelAxe Nom=" & Chr(34) & System.Security.SecurityElement.Escape(Nom) & Chr(34) & "/>" & vbCrLf)
        End If
        Return sb.ToString
    End Function

    Public Sub SaveXML(ByVal Nom As String)
        Dim fs As FileStream
        ' The path comes from Config.RenvoiFichier for "COULEURS." plus the prefix and the name,
        ' with ".xml" appended. FileMode.Create replaces any existing file of that name.
        Dim NomFichier As String = Config.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        NomFichier = NomFichier & ".xml"

        fs = New FileStream(NomFichier, FileMode.Create)
        Dim F As New StreamWriter(fs)
        ' The file is saved without data, so it holds only the style.
        F.Write(GetXML(True, 0, False))  'ici on met True car c'est la racine (par défaut)
        F.Close()
        fs.Close()

        Me.Nom = Nom
        ' The comparison ignores case. Returning here for "defaut" means the save made by the
        ' constructor does not trigger GetListe, whose preview step constructs further labels.
        If Nom.ToLower = "defaut" Then Exit Sub

        'L'axe est donc enregistré : on met à jour la liste
        GetListe(True)
    End Sub

#Region "Opérations sur le fichier + liste"

#Region "Ouverture/Chargement"

    ''' <summary>
    ''' Reads a style file into a label built with New(False), so constructing it loads nothing.
    ''' Returns Nothing when the file is missing or reading it throws; the stream is closed on both
    ''' paths.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabelOrdonnee
        Dim Schema As New MyLabelOrdonnee(False)
        If File.Exists(Path) Then
            'On le sérialise
            Dim fs As FileStream
            fs = New FileStream(Path, FileMode.Open)
            Try
                Dim xPathDoc As New XPathDocument(fs)
                Schema.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                fs.Close()
                Return Nothing
            End Try
            fs.Close()
            Return Schema
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses New(), so the configured style is loaded first and GetFromBytes then fills the object.
    ''' Any exception gives Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabelOrdonnee
        Dim Schema As New MyLabelOrdonnee()
        Try
            Schema.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Schema
    End Function

    Public Shared Function Open(ByVal Nom As String) As MyLabelOrdonnee
        ' An embedded resource takes precedence over a user file of the same name. GetAssemblyName
        ' supplies the resource's exact spelling: the match is case-insensitive, but
        ' GetManifestResourceStream needs the real name.
        If IsAssembly(Nom) Then
            Dim thisExe As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Using rs As Stream = thisExe.GetManifestResourceStream(GetAssemblyName(Nom))
                Dim Schema As MyLabelOrdonnee = Open(rs, Nom)
                Schema.Nom = Nom
                Return Schema
            End Using
        End If

        Dim Axe As MyLabelOrdonnee
        ' User style file, located the same way SaveXML builds its path. The result is Nothing if
        ' the file is absent or unreadable.
        Dim NomFichier As String = Config.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        NomFichier = NomFichier & ".xml"

        Axe = OpenPath(NomFichier, Nom)
        If Axe IsNot Nothing Then
            Axe.Nom = Nom
            Return Axe
        End If

        Return Nothing
    End Function

    Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyLabelOrdonnee
        ' The XPathDocument is built outside the Try, so a stream that is not well-formed XML
        ' throws to the caller. Only errors from SetXML become Nothing.
        Dim xPathDoc As New XPathDocument(IOStream)
        Dim Schema As New MyLabelOrdonnee(False)
        Try
            Schema.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return Schema
    End Function

    ''' <summary>
    ''' A name exists if it is either an embedded resource or a readable user file.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True

        Return False
    End Function

    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        ' Scans the registered directory for *.xml files whose name, minus its extension, starts
        ' with the prefix (ignoring case), then compares the rest to Nom ignoring case. For
        ' example, "graph.labelaxe.Bleu.xml" matches Nom "BLEU". A match counts only if the file
        ' built from Nom itself opens through OpenPath.
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim di As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim tFiles() As System.IO.FileInfo
            tFiles = di.GetFiles("*.xml")

            If tFiles.Length > 0 Then
                For Each f As System.IO.FileInfo In tFiles
                    ' Every name returned by the *.xml filter contains a dot, so LastIndexOf finds
                    ' one here.
                    Dim FileName As String = f.Name.Substring(0, f.Name.LastIndexOf("."))
                    If FileName.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        'Le fichier commence par le préfixe + le nom de l'objet
                        'On enlève donc le préfixe
                        FileName = FileName.Substring(GetNameSpace.Length)
                        'On vérifie si le nom est le bon car il peut y avoir
                        'une erreur de casse    
                        If FileName.ToUpper = Nom.ToUpper Then
                            'On essaye de l'ouvrir (c'est peut être une erreur de casse)
                            'On cherche un fichier avec la bonne casse
                            Dim NomFichier As String = Config.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                            NomFichier = NomFichier & ".xml"
                            ' The path is built from Nom rather than from f, so True means the
                            ' style can be reached under the requested spelling and parses.
                            Dim schema As MyLabelOrdonnee = OpenPath(NomFichier, Nom)
                            If schema IsNot Nothing Then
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
    ''' Resource names have the form "&lt;assembly&gt;.Graph.LabelAxe.&lt;Nom&gt;.xml". The last
    ''' four characters are dropped and the rest compared ignoring case. For example, assembly "App"
    ''' with Nom "Defaut" matches "App.Graph.LabelAxe.defaut.xml".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim thisExe As System.Reflection.Assembly
        thisExe = System.Reflection.Assembly.GetExecutingAssembly()
        Dim res() As String = thisExe.GetManifestResourceNames()
        For Each object_name As String In res
            Dim IsFolder As String = object_name.Remove(object_name.Length - 4, 4)
            If IsFolder.ToUpper = thisExe.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper _
                And object_name.ToUpper.EndsWith(".XML") = True Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same match as IsAssembly, but returns the resource's own spelling, or "" when none matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim thisExe As System.Reflection.Assembly
        thisExe = System.Reflection.Assembly.GetExecutingAssembly()
        Dim res() As String = thisExe.GetManifestResourceNames()
        For Each object_name As String In res
            Dim IsFolder As String = object_name.Remove(object_name.Length - 4, 4)
            If IsFolder.ToUpper = thisExe.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper _
                And object_name.ToUpper.EndsWith(".XML") = True Then
                Return object_name
            End If
        Next
        Return ""
    End Function

#End Region

#Region "Gestion de la liste"

    ''' <summary>
    ''' Shared cache of style names, kept sorted. ImageListeImages holds one preview per entry in
    ''' the same order, and GetListe rebuilds both together.
    ''' </summary>
    Private Shared Liste As List(Of String)
    Private Shared ImageListeImages As List(Of Bitmap)

    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        ' Rebuilt on first use or when Reinit is True, as SaveXML requests after storing a named
        ' style.
        If Reinit Or Liste Is Nothing Then
            'On initialise la liste
            Liste = New List(Of String)
            'Les types enregistrés dans l'exe
            Dim thisExe As System.Reflection.Assembly
            thisExe = System.Reflection.Assembly.GetExecutingAssembly()
            Dim res() As String = thisExe.GetManifestResourceNames()
            For Each object_name As String In res
                If object_name.ToUpper.StartsWith(thisExe.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) _
                And object_name.ToUpper.EndsWith(".XML") = True Then
                    'Il part dans l'assembly, à partir du répertoire enregistré
                    'dans la variable thisExe.GetName.Name ---> Nom complet de l'assembly
                    Dim IsName As String = object_name.Remove(object_name.Length - 4, 4)
                    ' Strips the assembly name, its dot and the prefix:
                    ' "App.Graph.LabelAxe.Defaut" loses 4 + 15 = 19 characters, leaving "Defaut".
                    IsName = IsName.Remove(0, thisExe.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(IsName)
                End If
            Next

            'Les fichiers utilisateurs?

            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim di As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim tFiles() As System.IO.FileInfo
                tFiles = di.GetFiles("*.xml")
                'Recherche d'un fichier
                If tFiles.Length > 0 Then
                    Dim Extension As String
                    For Each f As System.IO.FileInfo In tFiles
                        Extension = f.Extension.ToUpper
                        If Extension = ".XML" Then
                            If f.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                'Le fichier commence par le préfixe + le nom de l'objet
                                'On enlève donc le préfixe et le suffixe
                                If Liste.Contains(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                                    Liste.Add(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'Tri alphabétique de la liste
            Liste.Sort()

            'On met à jour la liste des images
            DrawListe()
        End If

        ' Callers get a copy, so changing it does not alter the cache.
        Dim L As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            L.Add(Liste.Item(i))
        Next
        Return L
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ' Each preview opens its style again through New(N). The images are rebuilt only from
        ' GetListe.
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ImageListeImages.Add(New MyLabelOrdonnee(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones so callers can dispose of or change them without touching the cache.
    ''' ImageListeImages exists only once GetListe has run.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim L As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1
            L.Add(CType(ImageListeImages.Item(i).Clone, Bitmap))
        Next
        Return L
    End Function

#End Region

#End Region

#Region "Proprietes"

    Public Overrides ReadOnly Property Type() As Graph.IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.LabelOrdonnee
        End Get
    End Property

    '***************************************************'
    '       GESTION DES PROPRIETES POUR LE MODIFIER     '
    '***************************************************'
    '---ETAT DU MODIFIER---'
    <ComponentModel.Description("Style des labels des ordonnées"), _
    ComponentModel.TypeConverter(GetType(TypeConverters.MyLabelOrdonneeConverter)), _
    ComponentModel.Category("Apparence"), _
    ComponentModel.Editor(GetType(TypeConverters.MyLabelOrdonneeConverterEditor), _
    GetType(Drawing.Design.UITypeEditor))> _
    Public Property Style() As MyLabelOrdonnee
        Get
            ' The getter returns this label itself. The setter applies a chosen style by copying
            ' its text and reference value and adopting its name; Nothing is ignored.
            Return Me
        End Get
        Set(ByVal Value As MyLabelOrdonnee)
            If Value IsNot Nothing Then
                GetProprietesFromOpen(Value)
                Nom = Value.Nom
            End If
        End Set
    End Property

    '---Propriétés listes series---'
    <ComponentModel.Description("Bounds des labels"), _
    ComponentModel.Category("Données"), _
    ComponentModel.Browsable(False), _
    ComponentModel.TypeConverter(GetType(Utilities.TypeConverters.MySeriesConverter)), _
    ComponentModel.Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), _
                          GetType(Drawing.Design.UITypeEditor))> _
    Public Property BoundsLabels() As MySeries
        Get
            ' Filled by DrawNormal with four series, X, Y, WIDTH and HEIGHT, holding one entry per
            ' drawn label, relative to RectCentre.
            Return mSerieBounds
        End Get
        Set(ByVal Value As MySeries)
            mSerieBounds = Value
        End Set
    End Property

    '---LABELS---'
    <System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Description("Texte du label"), _
    System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteConverter)), _
    System.ComponentModel.Category("Texte")> _
    Public Shadows Property Texte() As MyTexte Implements ILabel.Texte
        Get
            ' Texte and PoliceValeurs both read and write mPoliceValeurs, so setting either one
            ' replaces the same object.
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property
    ' Redéfinit la propriété de texte pour ne 
    ' pas la faire apparaitre
    <ComponentModel.Browsable(False)> _
    Public Overrides Property PoliceValeurs() As MyTexte
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceValeurs = Value
        End Set
    End Property

    ' Redéfinit la propriété de texte pour ne pas la faire apparaitre
    <ComponentModel.Browsable(False)> _
    Public Overrides Property PoliceAbscisses() As MyTexte
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal Value As MyTexte)
            mPoliceAbscisses = Value
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property Series() As MyGraphSerie
        Get
            Return mSeries
        End Get
        Set(ByVal Value As MyGraphSerie)
            mSeries = Value
        End Set
    End Property

    <ComponentModel.TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter)), _
    ComponentModel.Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
    ComponentModel.Description("Valeurs des ordonnées"), ComponentModel.Category("Données")> Public Shadows Property Values() As MySerie Implements ILabelAxe.Values
        Get
            ' The Y-axis values are kept in the series' mX member, and DrawNormal maps each one to
            ' a vertical position.
            Return mSeries.mX
        End Get
        Set(ByVal Value As MySerie)
            mSeries.mX = Value
        End Set
    End Property

    Public Shadows Property Position() As System.Drawing.PointF
        Get
            Return Coord1
        End Get
        Set(ByVal Value As System.Drawing.PointF)
            Coord1 = Value
        End Set
    End Property
    <ComponentModel.Category("Coordonnées"), _
     ComponentModel.Description("Décalage du label")> _
    Public Shadows Property Offset() As System.Drawing.Point Implements ILabel.Offset
        Get
            ' Offset and Marge live in the value text, so they are saved with the style and copied
            ' by GetProprietesFromOpen.
            Return mPoliceValeurs.mOffset
        End Get
        Set(ByVal Value As System.Drawing.Point)
            mPoliceValeurs.mOffset = Value
        End Set
    End Property

    <ComponentModel.Category("Coordonnées"), _
     ComponentModel.Description("Marge du cadre du label")> _
    Public Shadows Property Marge() As System.Drawing.Size Implements ILabel.Marge
        Get
            Return mPoliceValeurs.mMarge
        End Get
        Set(ByVal Value As System.Drawing.Size)
            mPoliceValeurs.mMarge = Value
        End Set
    End Property

    <ComponentModel.Category("Coordonnées"), _
    ComponentModel.Description("Valeur de référence des ordonnées")> _
    Public Property RefValue() As Double Implements ILabelAxe.RefValue
        Get
            Return mRefValue
        End Get
        Set(ByVal Value As Double)
            mRefValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The X, Y, Width and Height setters discard the value. Width and Height report Coord1's X and
    ''' Y, the same as X and Y.
    ''' </summary>
    <ComponentModel.Browsable(False)> Public Overrides Property X() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property Y() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property Width() As Single
        Get
            Return Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property Height() As Single
        Get
            Return Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBackConverter)), _
    System.ComponentModel.Description("Intérieur")> _
    Public Overrides Property Back() As MyInterieur
        Get
            ' Back and Bord edit the value text's background, so they too are part of the saved
            ' style.
            Return mPoliceValeurs.Back.Interieur
        End Get
        Set(ByVal value As MyInterieur)
            mPoliceValeurs.Back.Interieur = value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.Category("Apparence"), _
    System.ComponentModel.TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBordReseauConverter)), _
    System.ComponentModel.Description("Bordure")> _
    Public Overrides Property Bord() As MyBord
        Get
            Return mPoliceValeurs.Back.Bord
        End Get
        Set(ByVal value As MyBord)
            mPoliceValeurs.Back.Bord = value
        End Set
    End Property

#End Region

#Region "Méthodes de dessins"

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        'Avant chaque draw
        OnDrawItem(Me)

        'Impression normale (non image)
        DrawNormal(g)
    End Sub

    ''' <summary>
    ''' Saves the graphics state, narrows drawing through the margin helpers, shifts the origin to
    ''' RectCentre and draws the labels in value order. It then restores the state, so the caller's
    ''' transform and clip are unchanged. mSerieBounds is rebuilt on every call, even when nothing
    ''' is drawn.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As System.Drawing.Graphics)
        'On sauvegarde l'état du graphique
        Dim InitialState As System.Drawing.Drawing2D.GraphicsState = g.Save


        'On traite donc les cas spéciaux où il y a
        'une marge Haut et Bas des ordonnées
        ExcludeMargeHaut(g)
        ExcludeMargeBas(g)


        Dim LayOut As New Drawing2D.Matrix
        ' After this translation, the visible clip read below and the label rectangles are
        ' relative to RectCentre's corner, which is why the stored bounds are too.
        LayOut.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(LayOut)

        'Region qui contiendra la zone déjà dessinée
        Dim ZoneDL As New Region
        ZoneDL.MakeEmpty()
        Dim Rect As RectangleF = g.VisibleClipBounds

        'Dessins des labels
        Dim Backg As MyBackground = GetBack(0)

        mSerieBounds.Clear()

        Dim XBounds As New ArrayList
        Dim YBounds As New ArrayList
        Dim WBounds As New ArrayList
        Dim HBounds As New ArrayList

        ' Non-numeric values draw nothing, but mSerieBounds still receives four empty series.
        If Values.IsNumeric Then
            Dim v As MyValue
            Dim x, y As Single
            For i As Integer = 0 To Values.Count - 1
                v = Values.Item(i)
                If v IsNot Nothing Then
                    ' Every label shares the x of mRefValue; only y follows the value. A value
                    ' outside the visible area or with an empty label is skipped and gets no
                    ' bounds entry.
                    x = CoordX(mRefValue)
                    y = CoordY(v.Valeur)
                    If Rect.Contains(x, y) Then
                        Dim Label As String = Values.GetLabel(i)
                        If Label <> "" Then
                            ' MacroTexte is set before GetRegion and Draw, so the measured region
                            ' and the drawn text belong to this label.
                            PoliceValeurs.MacroTexte = Label

                            'Récupération de la zone à dessiner
                            Dim rTexte As Region = PoliceValeurs.GetRegion(g, x, y)

                            'La zone est-elle déjà dessinée?
                            Dim rTemp As Region = ZoneDL.Clone
                            ' The intersection is taken on a clone, so ZoneDL, the union of all
                            ' labels drawn so far, is not reduced.
                            rTemp.Intersect(rTexte)

                            ' An overlap counts only when both its width and height are positive,
                            ' so a label merely touching a drawn one is still drawn. An
                            ' overlapping label is dropped and earlier values win: of two labels
                            ' on the same row, only the first in Values is shown.
                            Dim rectTemp As RectangleF = rTemp.GetBounds(g)
                            rTemp.Dispose()

                            'Condition pour l'effacement des labels
                            If rectTemp.Width > 0 And rectTemp.Height > 0 Then
                                'Avant ce cas là les labels qui avait une intersection avec 
                                'un label déjà dessiné étaient tous adaptés et déplacés
                                '-> le problème étant que parfois il y avait des mouvements
                                'en chaine et qu'un label très loin pouvait être déplacé ou
                                'effacé (s'il ne rentrait pas entièrement dans la zone graphique ou
                                'si une intersection était trop grande ou n'était plus possible)
                            Else
                                ' Bounds are recorded only for drawn labels, so index i of
                                ' mSerieBounds need not match index i of Values.
                                Dim rectLabel As RectangleF = rTexte.GetBounds(g)
                                XBounds.Add(rectLabel.X)
                                YBounds.Add(rectLabel.Y)
                                WBounds.Add(rectLabel.Width)
                                HBounds.Add(rectLabel.Height)

                                PoliceValeurs.Draw(g, x, y)

                                ZoneDL.Union(rTexte)
                            End If
                            rTexte.Dispose()
                        End If
                    End If
                End If
            Next
        End If

        ' The four series always have equal length, which IsOnObject and GetFirstPoint rely on
        ' when they read the same index from each.
        mSerieBounds.Add(New MySerie("X", 8, "0", "", XBounds))
        mSerieBounds.Add(New MySerie("Y", 8, "0", "", YBounds))
        mSerieBounds.Add(New MySerie("WIDTH", 8, "0", "", WBounds))
        mSerieBounds.Add(New MySerie("HEIGHT", 8, "0", "", HBounds))


        'On se met dans le cas normal
        LayOut.Dispose()
        ZoneDL.Dispose()

        'On remet l'état du graphique
        g.Restore(InitialState)
    End Sub

#End Region

#Region "Méthodes de mouvements et de sélection"

    ''' <summary>
    ''' The point is scaled by Rapport and compared with each recorded rectangle shifted by
    ''' RectCentre; the first hit in drawing order wins. For example, bounds (10, 20, 30, 12) with
    ''' RectCentre at (50, 40) give a test rectangle (60, 60, 30, 12), so a scaled point (70, 65)
    ''' hits. Rect then keeps the hit in RectCentre-relative form, and a miss resets mSelectedIndex
    ''' to -1.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        ' Before any DrawNormal, mSerieBounds is empty, so nothing is hit.
        If mSerieBounds.Count = 4 Then
            Dim xT As Single = x * Rapport.X
            Dim yT As Single = y * Rapport.Y
            For i As Integer = 0 To mSerieBounds.Item("X").Count - 1
                ' Bound values are converted to Integer, so the rectangles lose their fractional
                ' part to rounding.
                Dim Xi As Integer = mSerieBounds.Item("X").Item(i).Valeur
                Dim Yi As Integer = mSerieBounds.Item("Y").Item(i).Valeur
                Dim Wi As Integer = mSerieBounds.Item("WIDTH").Item(i).Valeur
                Dim Hi As Integer = mSerieBounds.Item("HEIGHT").Item(i).Valeur
                Rect = New Rectangle(Xi + RectCentre.X, Yi + RectCentre.Y, Wi, Hi)
                If Rect.Contains(xT, yT) Then
                    mSelectedIndex = i
                    Rect = New Rectangle(Rect.X - RectCentre.X, Rect.Y - RectCentre.Y, Rect.Width, Rect.Height)
                    Return True
                End If
            Next
        End If
        mSelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' Récupère un point appartenant à la courbe
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        ' Returns the centre of the selected label, moved back to absolute coordinates and passed
        ' through GetCoordFromPetitGraph. For example, x 10, w 30 and RectCentre.X 50 give 75
        ' before that call. Without a valid selection it returns Nothing, which for PointF is (0,
        ' 0).
        If mSerieBounds.Count = 4 Then
            If mSelectedIndex >= 0 AndAlso mSerieBounds.Item("X").Count > mSelectedIndex Then
                Dim x, y, w, h As Integer
                x = mSerieBounds.Item("X").Item(mSelectedIndex).Valeur
                y = mSerieBounds.Item("Y").Item(mSelectedIndex).Valeur
                w = mSerieBounds.Item("WIDTH").Item(mSelectedIndex).Valeur
                h = mSerieBounds.Item("HEIGHT").Item(mSelectedIndex).Valeur
                Dim pt1 As PointF
                pt1 = New PointF((x + w / 2) + RectCentre.X, (y + h / 2) + RectCentre.Y)
                pt1 = GetCoordFromPetitGraph(pt1.X, pt1.Y)
                Return pt1
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only Trans.Y is used, added directly to each non-missing value. The horizontal place is
    ''' fixed by mRefValue, so the X component is ignored.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        'Translation des valeurs de l'axes des ordonnées
        If Values.IsNumeric Then
            'Affectation d'un déplacement à la série de données (point par point)
            For i As Integer = 0 To Values.Count - 1
                Dim v As MyValue = Values.Item(i)
                If v.mIsMissing = False Then
                    v.mValeur += Trans.Y
                End If
            Next
        End If
    End Sub

#End Region

#Region "Clonage/Copie"

    ''' <summary>
    ''' Copies name, series, data source, reference value and text from another label, cloning the
    ''' objects; position, layout rectangles and Groupe stay as they are. It must be given a
    ''' MyLabelOrdonnee, since CType throws for other item types.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As Graph.IGraphItem)
        'On ne copie pas la position du Label

        Dim Label As MyLabelOrdonnee = CType(It, MyLabelOrdonnee)
        Nom = Label.Nom

        mSeries = CType(Label.mSeries.Clone, MyGraphSerie)

        mDataSource = CType(Label.mDataSource.Clone, MyDataSource)

        mRefValue = Label.mRefValue

        'Police de valeurs
        mPoliceValeurs = CType(Label.mPoliceValeurs.Clone, MyTexte)
    End Sub

#End Region

#Region "Sytaxe graph"

    ''' <summary>
    ''' Three parts joined by CRLF: the axis, text and background syntax.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim Syntaxe As String
        Syntaxe = GetSyntaxeLabelAxe() & vbCrLf
        Syntaxe = Syntaxe & GetSyntaxeTexte() & vbCrLf
        Syntaxe = Syntaxe & GetSyntaxeBackground()
        Return Syntaxe
    End Function

    Public Function GetSyntaxeLabelAxe() As String Implements ILabelAxe.GetSyntaxeLabelAxe
        ' The result reads like LabelAxe Type = LabelOrdonnee RefValue = 0 Format = '...' YValues
        ' = '...' ;, with the format and the value list taken from mSeries.mX and quoted.
        Dim Syntaxe As String = "LabelAxe" & " Type = " & Type.ToString
        Syntaxe = Syntaxe & " RefValue = " & RefValue.ToString
        Syntaxe = Syntaxe & " Format = '" & mSeries.mX.mFormat
        Syntaxe = Syntaxe & "' YValues = '" & mSeries.mX.GetListeValues & "'"
        Syntaxe = Syntaxe & " ;"
        Return Syntaxe
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        Return Texte.GetSyntaxeGraphTexteBack("")
    End Function

    Public Function GetSyntaxeTexte() As String Implements ILabel.GetSyntaxeTexte
        Dim Syntaxe As String = ""

        'Infos Texte
        Syntaxe = Syntaxe & "Texte " & Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"
        Return Syntaxe
    End Function

#End Region

#Region "Interface Clonable"

    ''' <summary>
    ''' Built with New(False), so no style is loaded, then every setting is copied, including layout
    ''' rectangles, coordinates, range and ratios. mSerieBounds and mSelectedIndex are not copied,
    ''' so the clone has no hit areas until it is drawn.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim CLTS As New MyLabelOrdonnee(False)
        CLTS.Nom = Nom
        CLTS.Groupe = Groupe

        CLTS.mSeries = CType(mSeries.Clone, MyGraphSerie)
        CLTS.mDataSource = CType(mDataSource.Clone, MyDataSource)
        'Police de valeurs
        CLTS.mPoliceValeurs = CType(mPoliceValeurs.Clone, MyTexte)

        CLTS.mRefValue = mRefValue

        CLTS.RectCentre = RectCentre
        CLTS.RectBas = RectBas
        CLTS.RectGauche = RectGauche
        CLTS.RectTitre = RectTitre

        CLTS.Unite = Unite
        CLTS.Coord1 = Coord1
        CLTS.Coord2 = Coord2

        CLTS.Min = Min
        CLTS.Max = Max

        CLTS.Rapport = Rapport
        CLTS.RapportImpression = RapportImpression

        Return CLTS

    End Function
#End Region


End Class
