' Defines a chart item that draws one vertical line for each non-missing numeric value of its X
' serie and keeps a hit box for each line, used for picking and anchoring. Appearance styles are
' named and come from XML resources embedded in the executing assembly under the "Graph.Axe."
' prefix, or from user .xml files in the "COULEURS" library folder; constructors and the Style
' property copy a style's appearance onto the item. GetListe builds a shared, sorted cache of
' style names, and DrawListe renders a matching preview for each name. Draw fills the bounds that
' IsOnObject and GetFirstPoint read, and IsOnObject sets the selection that GetFirstPoint uses, so
' the calls must run in that order.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Parseur.MyVariable
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyXML
Imports System.Drawing.Drawing2D
Imports Selrazo.Graph.TypeConverters
Imports System.ComponentModel

<Serializable()> _
Partial Public Class MyOrdonnee
    Inherits MyGraphItemSerie

    ''' <summary>
    ''' Four parallel series named X, Y, WIDTH and HEIGHT, with one entry per line drawn, in
    ''' coordinates relative to the top-left of RectCentre. Draw clears and refills them. IsOnObject
    ''' and GetFirstPoint treat a count of 4 as the sign that Draw has run.
    ''' </summary>
    Private mSerieBounds As MySeries = New MySeries
    ''' <summary>
    ''' Index in mSerieBounds of the line last hit by IsOnObject; -1 means no line is selected.
    ''' </summary>
    Private mSelectedIndex As Integer = -1

#Region "Constructeurs"

    ''' <summary>
    ''' Sets the default serie for the Ordonnee type, then, when HasInit is true, copies appearance
    ''' from the configured axis style, or else from the embedded "Defaut" resource, or else saves
    ''' the current state as user style "Defaut". Passing False skips all of this; OpenPath,
    ''' Open(stream) and Clone rely on that, since loading a style with True would look up a style
    ''' again and recurse.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        mSeries.SetDefaultSerie(Me.Type)
        If HasInit Then
            ' JE recherche dans lobjet si cest le defaut , alors je met la config du defaut si le defaut mest donné par la config
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Axe) Then
                ' Only appearance is copied from the loaded style; the default serie set above is
                ' kept.
                Dim MTemp As MyOrdonnee = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Axe)
                If MTemp IsNot Nothing Then
                    Me.Nom = MTemp.Nom
                    GetProprietesFromOpen(MTemp)
                End If
                ' Returning here keeps the configured style from being overridden by the "Defaut"
                ' fallback below.
                Return
            End If
            If IsAssembly("Defaut") Then
                Dim MTemp As MyOrdonnee = Open("Defaut")
                If MTemp IsNot Nothing Then
                    Me.Nom = MTemp.Nom
                    GetProprietesFromOpen(MTemp)
                End If
                Return
            End If
            ' Neither the configured style nor an embedded "Defaut" exists, so the current default
            ' state is written to disk as "Defaut"; SaveXML also rebuilds the shared name list and
            ' previews.
            SaveXML("Defaut")
        End If
    End Sub
    ''' <summary>
    ''' Same as New(True): default serie plus the configured or default style.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Applies a named style's appearance but, unlike New(HasInit), does not call SetDefaultSerie.
    ''' If the name is unknown or fails to load, the instance keeps its base defaults and Nom stays
    ''' unset. DrawListe uses this constructor to build previews.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim MTemp As MyOrdonnee = Open(Nom)
            If MTemp IsNot Nothing Then
                Me.Nom = MTemp.Nom
                GetProprietesFromOpen(MTemp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores from bytes through GetProprietesFrom, so series, data source and schema are copied
    ''' as well as appearance. If the bytes cannot be read, the instance stays as constructed.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim MTemp As MyOrdonnee = MyOrdonnee.Open(B, Index)
        If MTemp IsNot Nothing Then
            GetProprietesFrom(MTemp)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Prefix shared by embedded resource names (after the assembly name) and user file names, for
    ''' example "Graph.Axe.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Axe."
    End Function

    ''' <summary>
    ''' Copies only the background, both fonts and the two label flags, leaving series, data source,
    ''' schema and legend untouched, so applying a style never replaces the data.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyOrdonnee)
        mBack = C.mBack.Clone
        PoliceAbscisses = C.PoliceAbscisses.Clone
        mPoliceValeurs = C.mPoliceValeurs.Clone
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub
    ''' <summary>
    ''' Returns true only when Nom is non-empty, a style by that name exists, and that saved style
    ''' still equals this item by Egale; once the appearance is edited away from the saved style,
    ''' the item no longer counts as named.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim b As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim Mx As MyOrdonnee = Open(Nom)
                If Mx.Egale(Me) Then
                    b = True
                End If
            End If
        End If
        Return b
    End Function
    ''' <summary>
    ''' Compares appearance only (background, schema flag and schema, border schema, legend, both
    ''' fonts, label flags), never series or data. Schema, border schema and legend are compared
    ''' here although GetProprietesFromOpen does not copy them.
    ''' </summary>
    Public Function Egale(ByVal B As MyOrdonnee) As Boolean
        If mBack.Egale(B.mBack) = False Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If Not (mSchema = B.mSchema) Then Return False
        If mSchemaBordure.Egale(B.mSchemaBordure) = False Then Return False
        If mLegend.Egale(B.mLegend) = False Then Return False
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function
    ''' <summary>
    ''' An element with a Nom attribute is a reference: the named style is loaded and its appearance
    ''' applied, then, if asked, the data is read from the element. If that style cannot be opened,
    ''' nothing is read. An element without Nom carries everything inline: a Background child plus
    ''' the serie content. This mirrors GetXMLNamed and GetXML.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
            Dim TempF As MyOrdonnee = Open(Me.Nom)
            If TempF IsNot Nothing Then
                GetProprietesFromOpen(TempF)
                If WithData Then
                    SetXMLData(It)
                End If
            End If
        Else
            Dim It1 As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Background")
            If It1.MoveNext Then
                mBack.SetXMLAll(It1)
            End If
            SetXMLISerie(It, WithData)
        End If
    End Sub

    ''' <summary>
    ''' Every Axe element under Root is applied in turn, so when there are several, the last one
    ''' wins. OpenPath and Open pass "" for Root, giving the path "/Axe", which is the document's
    ''' root element.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim xPathIt As System.Xml.XPath.XPathNodeIterator
        Dim xPathNav As System.Xml.XPath.XPathNavigator

        xPathNav = xPathDoc.CreateNavigator
        xPathIt = xPathNav.Select(Root & "/Axe")
        While (xPathIt.MoveNext)
            SetXML(xPathIt, WithData)
        End While
    End Sub
    ''' <summary>
    ''' Writes the complete inline form: an optional XML declaration followed by a blank line, then
    ''' an Axe element holding the background and the serie content, indented by niveau tabs.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim XML As New System.Text.StringBuilder
        Dim Start As String = ""
        Dim i As Integer
        For i = 1 To niveau
            Start &= vbTab
        Next
        Dim mStart As String = Start & vbTab
        If IsHeader Then
            XML.Append("<?xml version='1.0' encoding='UTF-8'?>")
            XML.Append(vbCrLf)
            XML.Append(vbCrLf)
        End If
        SetBaliseOuvre(XML, niveau, "Axe")
        XML.Append(mBack.GetXML(False, niveau + 1))
        XML.Append(GetXMLISerie(niveau + 1, WithData))
        SetBaliseFerme(XML, niveau, "Axe")
        Return XML.ToString
    End Function
    ''' <summary>
    ''' Writes the reference form that SetXML resolves by name. Without data it is an empty Axe
    ''' element; with data, the series sit inside it. Escape turns quotes, ampersands and angle
    ''' brackets in the name into entities so the attribute stays valid.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim XML As New System.Text.StringBuilder
        Dim Start As String = ""
        Dim i As Integer
        For i = 1 To niveau
            Start &= vbTab
        Next
        If WithData Then
            XML.Append(Start & "<Axe Nom=""" & System.Security.SecurityElement.Escape(Nom) & """>" & vbCrLf)
            XML.Append(mSeries.GetXML(niveau + 1))
            SetBaliseFerme(XML, niveau, "Axe")
        Else
            XML.Append(Start & "<Axe Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & vbCrLf)
        End If
        Return XML.ToString
    End Function
    ''' <summary>
    ''' Writes the inline form without data to the file for key "COULEURS.Graph.Axe." plus Nom, with
    ''' ".xml" appended. FileMode.Create overwrites an existing style of the same name. The item
    ''' then takes that name, and the cached name list and previews are rebuilt so the new style
    ''' appears.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        Path &= ".xml"
        Dim FStream As New System.IO.FileStream(Path, IO.FileMode.Create)
        Dim SWriter As New System.IO.StreamWriter(FStream)
        SWriter.Write(Me.GetXML(True, 0, False))
        SWriter.Close()
        FStream.Close()
        Me.Nom = Nom
        GetListe(True)
    End Sub

#Region "Shared"

    ''' <summary>
    ''' Returns Nothing when the file is missing or its content cannot be parsed or applied; the
    ''' stream is closed on both the success and failure paths. HasInit is False so that loading
    ''' does not trigger another style lookup.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyOrdonnee
        Dim TempF As New MyOrdonnee(False)
        If System.IO.File.Exists(Path) Then
            Dim FileStream As New System.IO.FileStream(Path, IO.FileMode.Open)
            Try
                Dim xPathDoc As System.Xml.XPath.XPathDocument = New System.Xml.XPath.XPathDocument(FileStream)
                TempF.SetXML(xPathDoc, "", Nom, False)
            Catch ex As Exception
                FileStream.Close()
                Return Nothing
            End Try
            FileStream.Close()
            Return TempF
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Any exception from GetFromBytes yields Nothing. The instance is created with HasInit true,
    ''' so the configured style is applied before the bytes are read over it.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyOrdonnee
        Dim TempF As New MyOrdonnee

        Try
            TempF.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return TempF
    End Function
    ''' <summary>
    ''' An embedded resource takes priority over a user file with the same name. The returned item
    ''' carries the requested name in the caller's casing.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyOrdonnee
        If IsAssembly(Nom) Then
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim TempF As MyOrdonnee = Open(assembly.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
            TempF.Nom = Nom
            Return TempF
        End If

        Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        Path &= ".xml"
        Dim F2 As MyOrdonnee = OpenPath(Path, Nom)
        If F2 IsNot Nothing Then F2.Nom = Nom
        Return F2
    End Function
    ''' <summary>
    ''' Reads a style document from any stream, used here for manifest resource streams; an
    ''' exception raised while applying it yields Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyOrdonnee
        Dim xPathDoc As System.Xml.XPath.XPathDocument = New System.Xml.XPath.XPathDocument(IOStream)
        Dim TempF As New MyOrdonnee(False)
        Try
            TempF.SetXML(xPathDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return TempF
    End Function

    ''' <summary>
    ''' True when the name matches an embedded resource or a readable user file.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Scans the "COULEURS" folder for .xml files whose names, without extension, start with
    ''' "Graph.Axe." in any case, and compares the rest of the name case-insensitively. A match
    ''' counts only if the style actually opens, so a file that fails to parse counts as absent. For
    ''' example, "graph.axe.Rouge.xml" matches Nom "ROUGE".
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                Dim Dir As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim FichiersXML() As System.IO.FileInfo
                FichiersXML = Dir.GetFiles("*.xml")
                If FichiersXML.Length > 0 Then
                    For Each f As System.IO.FileInfo In FichiersXML
                        ' Strips the last extension: "Graph.Axe.Bleu.xml" becomes
                        ' "Graph.Axe.Bleu", then removing the 10-character prefix leaves "Bleu".
                        Dim mNom As String = f.Name.Substring(0, f.Name.LastIndexOf("."))
                        If mNom.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                            mNom = mNom.Substring(GetNameSpace.Length)
                            If mNom.ToUpper = Nom.ToUpper Then
                                Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                                Path &= ".xml"
                                Dim F2 As MyOrdonnee = OpenPath(Path, Nom)
                                If F2 IsNot Nothing Then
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
    ''' Each resource name loses its last four characters (".xml"), and the result is compared
    ''' case-insensitively with the assembly name, a dot, "Graph.Axe." and Nom. For an assembly
    ''' named App, the resource "App.Graph.Axe.Defaut.xml" matches Nom "defaut".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resources() As String = assembly.GetManifestResourceNames


        For Each nomressource As String In resources
            Dim NomProp As String = nomressource.Remove(nomressource.Length - 4, 4)
            If NomProp.ToUpper = assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And nomressource.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same test as IsAssembly but returns the resource name in its exact case, as
    ''' GetManifestResourceStream needs, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resources() As String = assembly.GetManifestResourceNames


        For Each nomressource As String In resources
            Dim NomProp As String = nomressource.Remove(nomressource.Length - 4, 4)
            If NomProp.ToUpper = assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And nomressource.ToUpper.EndsWith(".XML") Then
                Return nomressource
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Style names shared by all instances; Nothing until the first GetListe call.
    ''' </summary>
    Private Shared Liste As List(Of String)
    ''' <summary>
    ''' Rebuilds the cache on request or on first use: embedded names first, then user file names
    ''' not already present, then sorted, and the previews are redrawn. Contains is case-sensitive,
    ''' so "Defaut" and "defaut" can both appear. A copy is returned, so callers cannot alter the
    ''' cache.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Or Liste Is Nothing Then
            Liste = New List(Of String)

            Dim Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim resources() As String = Assembly.GetManifestResourceNames
            For Each nomressource As String In resources
                Dim NomProp As String
                If nomressource.ToUpper.StartsWith(Assembly.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And nomressource.ToUpper.EndsWith(".XML") Then
                    NomProp = nomressource.Remove(nomressource.Length - 4, 4)
                    ' For "App.Graph.Axe.Defaut.xml": removing 4 characters gives
                    ' "App.Graph.Axe.Defaut", then removing 3 + 1 + 10 = 14 leading characters
                    ' leaves "Defaut".
                    NomProp = NomProp.Remove(0, (Assembly.GetName.Name.Length + 1 + GetNameSpace.Length))
                    Liste.Add(NomProp)
                End If
            Next

            ' JE complete par les propriétés de lutil
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim Dir As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))

                    Dim FichiersXML() As System.IO.FileInfo
                    FichiersXML = Dir.GetFiles("*.xml")
                    If FichiersXML.Length > 0 Then
                        Dim Extension As String

                        For Each f As System.IO.FileInfo In FichiersXML
                            Extension = f.Extension.ToUpper
                            If Extension = ".XML" Then
                                ' The prefix test ignores case, but the extracted name keeps the
                                ' file's own casing.
                                If f.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                                    ' "Graph.Axe.Bleu.xml" has its last dot at 14, so this takes
                                    ' Substring(10, 4), which is "Bleu".
                                    If Liste.Contains(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                                        Liste.Add(f.Name.Substring(GetNameSpace.Length, f.Name.LastIndexOf(".") - GetNameSpace.Length))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Liste.Sort()
            ' Redrawing here keeps ImageListeImages index-aligned with Liste after every rebuild.
            DrawListe()
        End If

        Dim newlist As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            newlist.Add(Liste(i))
        Next
        Return newlist
    End Function
    ''' <summary>
    ''' Nothing until DrawListe first runs, which happens only through a GetListe rebuild.
    ''' </summary>
    Private Shared ImageListeImages As List(Of Bitmap)
    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ' Each preview builds a fresh item by name, which reloads that style from its resource or
        ' file.
        ImageListeImages = New List(Of Bitmap)
        For Each N As String In Liste
            ImageListeImages.Add(New MyOrdonnee(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Returns clones of the cached bitmaps, so callers may dispose them freely. GetListe must have
    ''' run first, since the cache is filled only there.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim newlist As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1
            newlist.Add(ImageListeImages(i).Clone)
        Next
        Return newlist
    End Function
#End Region

#Region "Proprietes"

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Ordonnee
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the item itself so the converter and editor can present it as a style.
    ''' The setter applies the chosen style's appearance and name, leaves data unchanged, and
    ''' ignores Nothing.
    ''' </summary>
    <CategoryAttribute("Apparence"), _
    DescriptionAttribute("Style des ordonnées"), _
    TypeConverter(GetType(MyOrdonneeConverter)), _
    Editor(GetType(MyOrdonneeConverterEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Style() As MyOrdonnee
        Get
            Return Me
        End Get
        Set(ByVal Value As MyOrdonnee)
            If Value IsNot Nothing Then
                GetProprietesFromOpen(Value)
                Me.Nom = Value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the hit boxes recorded by Draw; a value assigned here is cleared and refilled on the
    ''' next Draw.
    ''' </summary>
    <CategoryAttribute("Données"), _
    DescriptionAttribute("Bounds des labels"), _
    TypeConverter(GetType(Selrazo.Utilities.TypeConverters.MySeriesConverter)), _
    Editor(GetType(Selrazo.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Browsable(False)> _
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal Value As MySeries)
            mSerieBounds = Value
        End Set
    End Property


    ''' <summary>
    ''' These X values set where Draw places each vertical line and are what Translate shifts.
    ''' </summary>
    <CategoryAttribute("Données"), _
    DescriptionAttribute("Valeurs des ordonnées"), _
    TypeConverter(GetType(Selrazo.Utilities.TypeConverters.MySerieConverter)), _
    Editor(GetType(Selrazo.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property OrdonneesValues() As MySerie
        Get
            Return mSeries.mX
        End Get
        Set(ByVal value As MySerie)
            mSeries.mX = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Interieur of mBack rather than replacing mBack itself.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Back() As MyInterieur
        Get
            Return mBack.Interieur
        End Get
        Set(ByVal Value As MyInterieur)
            mBack.Interieur = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Schema() As MySchemaCouleur
        Get
            Return mSchema
        End Get
        Set(ByVal Value As MySchemaCouleur)
            mSchema = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property SchemaPuce() As MySchemaPuce
        Get
            Return mSchemaPuce
        End Get
        Set(ByVal Value As MySchemaPuce)
            mSchemaPuce = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Series() As MyGraphSerie
        Get
            Return mSeries
        End Get

        Set(ByVal Value As MyGraphSerie)
            mSeries = Value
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
    Public Overrides Property IsAbscisseLabel() As Boolean
        Get
            Return mIsAbscisseLabel
        End Get
        Set(ByVal Value As Boolean)
            mIsAbscisseLabel = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property IsValuesLabel() As Boolean
        Get
            Return mIsValuesLabel
        End Get
        Set(ByVal Value As Boolean)
            mIsValuesLabel = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property IsSchema() As Boolean
        Get
            Return mIsSchema
        End Get
        Set(ByVal Value As Boolean)
            mIsSchema = Value
        End Set
    End Property
#End Region

#Region "MyGraphItem"
    ''' <summary>
    ''' Raises OnDrawItem, saves the graphics state, excludes the margins and moves the origin to
    ''' the top-left of RectCentre, so both drawing and recorded bounds are relative to that corner.
    ''' For a non-numeric serie no line is drawn, but four empty bound series are still added, so
    ''' the count of 4 still holds.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        Dim G0 As GraphicsState = g.Save
        ExcludeMarge(g)

        Dim NewTranslate As New Drawing2D.Matrix
        NewTranslate.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(NewTranslate)

        g.SmoothingMode = SmoothingMode.HighQuality

        'Clear la seriesbounds 

        mSerieBounds.Clear()

        Dim Xx As New ArrayList
        Dim Yy As New ArrayList
        Dim Width As New ArrayList
        Dim Height As New ArrayList
        Dim PtMin As New PointF
        Dim PtMax As New PointF

        ' Only a numeric serie can be mapped through CoordX; missing values produce neither a line
        ' nor a bound.
        With mSeries.mX
            If .IsNumeric Then
                For i As Integer = 0 To .Count - 1
                    Dim V As MyValue = .Item(i)
                    If V.mIsMissing = False Then
                        ' Each line runs from CoordY(Min.Y) to CoordY(Max.Y) at CoordX of the
                        ' value. With CoordX = 50, CoordY(Min.Y) = 200 and CoordY(Max.Y) = 20, the
                        ' recorded box is X 50, Y 19, width 2, height 180.
                        PtMin = New PointF(CoordX(CType(V.Valeur, Single)), CoordY(Me.Min.Y))
                        PtMax = New PointF(CoordX(CType(V.Valeur, Single)), CoordY(Me.Max.Y))
                        Xx.Add(PtMin.X)
                        Yy.Add(PtMax.Y - 1)
                        Width.Add(2)
                        Height.Add(PtMin.Y - PtMax.Y)
                        With Bord
                            .DrawLine(g, PtMin.X, PtMin.Y, PtMax.X, PtMax.Y)
                        End With
                    End If
                Next
            End If
        End With
        ' The names matter: IsOnObject and GetFirstPoint look the series up by "X", "Y", "WIDTH"
        ' and "HEIGHT".
        mSerieBounds.Add(New MySerie("X", TypeDeVariable.[Double], "0", "", Xx))
        mSerieBounds.Add(New MySerie("Y", TypeDeVariable.[Double], "0", "", Yy))
        mSerieBounds.Add(New MySerie("WIDTH", TypeDeVariable.[Double], "0", "", Width))
        mSerieBounds.Add(New MySerie("HEIGHT", TypeDeVariable.[Double], "0", "", Height))

        ' Restoring undoes the margin exclusion and the translation for whatever is drawn next.
        g.Restore(G0)
        NewTranslate.Dispose()
    End Sub


    ''' <summary>
    ''' Scales the point by Rapport into drawing coordinates and adds RectCentre back to each box,
    ''' since Draw recorded the boxes relative to it. The first box containing the point wins:
    ''' mSelectedIndex is set and Rect is left relative to RectCentre. Rect is reassigned for every
    ''' box tested, so after a miss it holds the last box tested.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then
            Dim myX As Single = x * Rapport.X
            Dim myy As Single = y * Rapport.Y
            For i As Integer = 0 To mSerieBounds("X").Count - 1
                ' CInt rounds half to even, so a position of 50.5 becomes 50 and 51.5 becomes 52.
                Dim Right As Integer = CInt(mSerieBounds("X")(i).Valeur)
                Dim Top As Integer = CInt(mSerieBounds("Y")(i).Valeur)
                Dim Width As Integer = CInt(mSerieBounds("WIDTH")(i).Valeur)
                Dim Height As Integer = CInt(mSerieBounds("HEIGHT")(i).Valeur)
                ' With box (50, 19, 2, 180) and RectCentre at (30, 40), Rect is (80, 59, 2, 180),
                ' so the scaled point (81, 100) hits it.
                Rect = New Rectangle(Right + RectCentre.X, Top + RectCentre.Y, Width, Height)
                If Rect.Contains(CInt(myX), CInt(myy)) Then
                    mSelectedIndex = i
                    Me.Rect = New Rectangle(Rect.X - RectCentre.X, Rect.Y - RectCentre.Y, Rect.Width, Rect.Height)
                    Return True
                End If
            Next
        End If
        mSelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' Returns the centre of the selected box converted by GetCoordFromPetitGraph; with box (50,
    ''' 19, 2, 180) and RectCentre at (30, 40), the centre before conversion is (81, 149). Without a
    ''' valid selection, Nothing yields the default PointF (0, 0).
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        If mSerieBounds.Count = 4 AndAlso mSelectedIndex >= 0 AndAlso mSerieBounds("X").Count > mSelectedIndex Then
            Dim Right As Integer = CInt(mSerieBounds("X")(mSelectedIndex).Valeur)
            Dim Top As Integer = CInt(mSerieBounds("Y")(mSelectedIndex).Valeur)
            Dim Width As Integer = CInt(mSerieBounds("WIDTH")(mSelectedIndex).Valeur)
            Dim Height As Integer = CInt(mSerieBounds("HEIGHT")(mSelectedIndex).Valeur)
            Dim pt As New System.Drawing.PointF(Right + Width / 2 + RectCentre.X, Top + Height / 2 + RectCentre.Y)
            pt = GetCoordFromPetitGraph(pt.X, pt.Y)
            Return pt
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds only Trans.X to each non-missing value; Trans.Y is ignored because each line spans from
    ''' Min.Y to Max.Y. A non-numeric serie is left unchanged.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        If OrdonneesValues.IsNumeric Then
            For i As Integer = 0 To OrdonneesValues.Count - 1
                Dim V As MyValue = OrdonneesValues.Item(i)
                If V.mIsMissing = False Then
                    V.mValeur += Trans.X
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Full copy including name, series, data source and schema, unlike GetProprietesFromOpen,
    ''' which copies appearance only. The implicit conversion from IGraphItem throws
    ''' InvalidCastException at run time when It is not a MyOrdonnee.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim mMTemp As MyOrdonnee = It

        Me.Nom = mMTemp.Nom
        mBack = mMTemp.mBack.Clone
        mSeries = mMTemp.mSeries.Clone
        Me.mDataSource = mMTemp.mDataSource.Clone
        mSchema = mMTemp.mSchema.Clone
        mIsSchema = mMTemp.mIsSchema

        PoliceAbscisses = mMTemp.PoliceAbscisses.Clone
        mPoliceValeurs = mMTemp.mPoliceValeurs.Clone
        mIsAbscisseLabel = mMTemp.mIsAbscisseLabel
        mIsValuesLabel = mMTemp.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Emits a script line of the form "Series Type = Ordonnee XValues = '…' ;" followed by the
    ''' background line.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim Syntaxe As String
        Syntaxe = "Series Type = " & Type.ToString & " XValues = '" & mSeries.mX.GetListeValues & "' ;" & vbCrLf
        Syntaxe &= GetSyntaxeBackground()
        Return Syntaxe
    End Function
    ''' <summary>
    ''' Only the Bord layer is described, under the key "BORD".
    ''' </summary>
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & Bord.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
#End Region

    ''' <summary>
    ''' Starts from New(False), so cloning never looks up a style or writes a file. Object members
    ''' are cloned and layout and scale values are assigned. mSerieBounds and mSelectedIndex are not
    ''' copied, so the clone must be drawn before IsOnObject can hit anything.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim LeClone As MyOrdonnee = New MyOrdonnee(False)
        LeClone.Nom = Nom
        LeClone.Groupe = Groupe
        LeClone.mBack = mBack.Clone
        LeClone.mSeries = mSeries.Clone
        LeClone.mDataSource = mDataSource.Clone
        LeClone.mSchema = mSchema.Clone
        LeClone.mSchemaBordure = mSchemaBordure.Clone
        LeClone.mIsSchema = mIsSchema
        LeClone.PoliceAbscisses = PoliceAbscisses.Clone
        LeClone.mPoliceValeurs = mPoliceValeurs.Clone
        LeClone.mIsAbscisseLabel = mIsAbscisseLabel
        LeClone.mIsValuesLabel = mIsValuesLabel
        LeClone.RectCentre = RectCentre
        LeClone.RectBas = RectBas
        LeClone.RectGauche = RectGauche
        LeClone.RectTitre = RectTitre
        LeClone.Unite = Unite
        LeClone.Coord1 = Coord1
        LeClone.Coord2 = Coord2
        LeClone.Min = Min
        LeClone.Max = Max
        LeClone.Rapport = Rapport
        LeClone.RapportImpression = RapportImpression
        Return LeClone
    End Function
End Class
