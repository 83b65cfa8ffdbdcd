' Reads track files in four XML layouts (GPX, FITLOG, TCX and the program's own MGP) into
' MyTraceGPS objects, and writes traces back out as GPX or MGP. Open stores the file path, the
' target collection and the format in shared fields, then calls one loader. Each loader parses the
' file through GetGpxDoc and queries it with LINQ to XML. For each track it fills the geometry in
' mOp and three index-aligned lists (altitude, time and a third numeric series) in
' mAttributeSeries, then adds the trace to the shared mTraces. A loader called without Open needs
' mTraces assigned beforehand. The two SaveAs overloads write commas in numbers as dots, and the
' loaders read numbers back with the invariant culture.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports Selrazo.Parseur.MyStrings
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Utilities

Namespace Formats.Externes
Partial Public Class MyMGP

    ''' <summary>
    ''' Open handles all four values. SaveAs has branches only for GPX and MGP, so passing FITLOG or
    ''' TCX to SaveAs writes no file.
    ''' </summary>
    Public Enum TypeFichier
        GPX = 0
        FITLOG = 1
        TCX = 2
        MGP = 3
    End Enum

    ''' <summary>
    ''' Path given to the last Open call. Open passes it to the chosen loader.
    ''' </summary>
    Private Shared mFicGPX As String

    ''' <summary>
    ''' Format given to the last Open call. It starts as GPX until Open is called.
    ''' </summary>
    Private Shared mType As TypeFichier = TypeFichier.GPX

    ''' <summary>
    ''' Collection that all four loaders add their traces to. It is shared and public, so it keeps
    ''' whatever collection was assigned last. If it was never assigned, the first Add in a loader
    ''' fails with NullReferenceException.
    ''' </summary>
    Public Shared mTraces As MyTracesGPS

    ''' <summary>
    ''' Assigns the three shared fields before it dispatches, because the loaders read mTraces while
    ''' they run. The loaders' String results are discarded, and loaded traces reach the caller only
    ''' through the Traces collection passed in.
    ''' </summary>
    Public Shared Sub Open(ByVal Traces As Couches.Traces.MyTracesGPS, ByVal FichierGPX As String, ByVal T As TypeFichier)
        mFicGPX = FichierGPX
        mTraces = Traces
        mType = T
        ' Each case calls exactly one loader. A T outside the four enum values matches no case and
        ' loads nothing.
        Select Case T
            Case TypeFichier.GPX : LoadGPXTrace(mFicGPX)
            Case TypeFichier.FITLOG : LoadFITLOGTrace(mFicGPX)
            Case TypeFichier.TCX : LoadTCXTrace(mFicGPX)
            Case TypeFichier.MGP : LoadMGPTrace(mFicGPX)
        End Select
    End Sub

    ''' <summary>
    ''' All four loaders use this reader, whatever the format. XDocument.Load reads the whole
    ''' document before the Using block disposes the reader, so the returned tree does not depend on
    ''' the closed file. A missing file or malformed XML raises an exception that propagates to the
    ''' caller of Open.
    ''' </summary>
    Private Shared Function GetGpxDoc(ByVal sFile As String) As XDocument
        Dim Settings As New XmlReaderSettings()
        ' With Ignore, a DOCTYPE declaration is skipped. The default setting, Prohibit, would
        ' raise an exception on such a file.
        Settings.DtdProcessing = DtdProcessing.Ignore
        ' With no resolver, no external entity or DTD reference is fetched while parsing.
        Settings.XmlResolver = Nothing
        ' Whitespace-only text nodes are dropped, so element values read later hold only their
        ' content.
        Settings.IgnoreWhitespace = True
        Using Reader As XmlReader = XmlReader.Create(sFile, Settings)
            Return XDocument.Load(Reader)
        End Using
    End Function

    ''' <summary>
    ''' Namespace used to write GPX in both SaveAs overloads. LoadGPXTrace tries it on its first
    ''' pass.
    ''' </summary>
    Private Shared Function GetGpxNameSpace() As XNamespace
        Return XNamespace.Get("http://www.topografix.com/GPX/1/1")
    End Function
    ''' <summary>
    ''' LoadGPXTrace switches to this older GPX namespace on its second pass, when the first pass
    ''' found no trk element.
    ''' </summary>
    Private Shared Function GetGpxNameSpace0() As XNamespace
        Return XNamespace.Get("http://www.topografix.com/GPX/1/0")
    End Function

    ''' <summary>
    ''' Namespace that LoadFITLOGTrace uses for every element name it queries.
    ''' </summary>
    Private Shared Function GetFitlogNameSpace() As XNamespace
        Return XNamespace.Get("http://www.zonefivesoftware.com/xmlschemas/FitnessLogbook/v2")
    End Function

    ''' <summary>
    ''' Namespace that LoadTCXTrace uses for every element name it queries.
    ''' </summary>
    Private Shared Function GetTCXNameSpace() As XNamespace
        Return XNamespace.Get("http://www.garmin.com/xmlschemas/TrainingCenterDatabase/v2")
    End Function

    ''' <summary>
    ''' Namespace that both SaveAs overloads use to write MGP and that LoadMGPTrace uses to read it.
    ''' The literal in GetMGPHeader must stay equal to it, or text built from the header would not
    ''' match these element names.
    ''' </summary>
    Private Shared Function GetMGPNameSpace() As XNamespace
        Return XNamespace.Get("http://www.cynorel.fr/xmlschemas/v1")
    End Function

    ''' <summary>
    ''' Returns only the opening of an MGP document: the XML declaration, the comment and an
    ''' unclosed Tracks start tag that declares the default namespace. A caller must append Track
    ''' elements and a closing Tracks tag to get a well-formed file.
    ''' </summary>
    Public Shared Function GetMGPHeader() As String
        Dim s As String
        s = "<?xml version='1.0' encoding='utf-8' standalone='yes'?>" & vbCrLf
        s &= "<!--Liste des traces-->" & vbCrLf
        s &= "<Tracks xmlns='http://www.cynorel.fr/xmlschemas/v1'>" & vbCrLf
        Return s
    End Function

    ''' <summary>
    ''' Writes every trace in Traces. GPX produces one file per trace, and MGP produces a single
    ''' file that holds all the traces.
    ''' </summary>
    Public Shared Sub SaveAs(ByVal Fichier As String, ByVal Traces As Couches.Traces.MyTracesGPS, ByVal T As TypeFichier)
        Dim xdoc As XDocument

        Select Case T
            Case TypeFichier.GPX
                Dim xGPXNamespace As XNamespace = GetGpxNameSpace()
                ' Drops the last four characters, on the expectation of an extension such as
                ' ".gpx". For "C:\a\run.gpx" this gives "C:\a\run". A path shorter than four
                ' characters makes Substring throw ArgumentOutOfRangeException.
                Dim FilName As String = Fichier.Substring(0, Fichier.Length - 4)
                ' Counts the traces written so far, which decides the file name of each document.
                Dim MonIndex As Integer = 0
                For Each xlist As Couches.Traces.MyTraceGPS In Traces
                    ' Builds one document per trace: a Trk root with a name element and one trkpt
                    ' per point, each holding lon, lat, time and ele as child elements. Replace
                    ' turns a culture-dependent comma decimal into a dot, so 45,125 is written as
                    ' 45.125.
                    xdoc = New XDocument(
                        New XDeclaration("1.0", "utf-8", "yes"),
                                    New Object() {
                                        New XElement(xGPXNamespace + "Trk",
                                                     New Object() {
                                                         New XElement(xGPXNamespace + "name", xlist.mLibelle),
                                                         From Trks In xlist.GetListeTrackPoints()
                                                         Select New XElement(xGPXNamespace + "trkpt",
                                                                             New XElement(xGPXNamespace + "lon", Trks.Longitude.ToString.Replace(",", ".")),
                                                                             New XElement(xGPXNamespace + "lat", Trks.Latitude.ToString.Replace(",", ".")),
                                                                             New XElement(xGPXNamespace + "time", Trks.Time),
                                                                             New XElement(xGPXNamespace + "ele", Trks.Altitude.ToString.Replace(",", ".")))})})

                    ' The first trace goes to the path as given, and later ones get a numbered
                    ' suffix. With three traces and "run.gpx", the files are run.gpx, run_1.gpx
                    ' and run_2.gpx. XDocument.Save overwrites existing files.
                    If MonIndex = 0 Then
                        xdoc.Save(Fichier)
                    Else
                        xdoc.Save(FilName & "_" & MonIndex.ToString & ".gpx")
                    End If
                    MonIndex += 1

                Next

                MsgBox("Non implémenté pour le moment", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "Traces")
            ' Builds all traces into one XDocument, so either the whole collection is saved or an
            ' exception leaves no new file.
            Case TypeFichier.MGP
                Dim xNamespace As XNamespace = GetMGPNameSpace()
                ' Tree layout: a comment, then a Tracks root with one Track per trace. Each Track
                ' holds Id, Libelle, Parametres, User, ProjecionSource, Projecion, Infos,
                ' Graphiques, ListeAnnotations, Attributs and then one Point per track point.
                ' LoadMGPTrace looks up these exact element names, spelling included. Enum values
                ' are written as their names through ToString, and the loader reads them back with
                ' Enum.TryParse. Date uses the "s" pattern yyyy-MM-ddTHH:mm:ss. The Index under
                ' each Annotations group comes from IndexOf, which returns the first position of
                ' that group object in mListeMarks.
                xdoc = New XDocument(
                    New XDeclaration("1.0", "utf-8", "yes"),
                    New Object() {
                        New XComment("Liste des traces"),
                        New XElement(xNamespace + "Tracks",
                            From xlist In Traces
                            Select New XElement(xNamespace + "Track",
                                New XElement(xNamespace + "Id", xlist.ID),
                                New XElement(xNamespace + "Libelle", xlist.mLibelle),
                                New XElement(xNamespace + "Parametres",
                                    New XElement(xNamespace + "IntervalleTemps", xlist.mMinIntervalleTemps.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "IntervalleDistance", xlist.mMinIntervalleDistance.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "IntervalleDistanceAltitude", xlist.mMinIntervalleDistanceAltitude.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Trait", xlist.mTrait),
                                    New XElement(xNamespace + "IsSchema", xlist.mIsSchema.ToString),
                                    New XElement(xNamespace + "Schema", xlist.mSchema),
                                    New XElement(xNamespace + "VarSchema", xlist.mVarSchema)),
                                New XElement(xNamespace + "User",
                                    New XElement(xNamespace + "Libelle", xlist.mParams.mLibelle),
                                    New XElement(xNamespace + "Observation", xlist.mParams.mObservation),
                                    New XElement(xNamespace + "Nom", xlist.mParams.mUser),
                                    New XElement(xNamespace + "Poids", xlist.mParams.mPoids.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Taille", xlist.mParams.mTaille.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Date", xlist.mParams.mDate.ToString("s")),
                                    New XElement(xNamespace + "Activite", xlist.mParams.mActivite.ToString)),
                                New XElement(xNamespace + "ProjecionSource",
                                    New XElement(xNamespace + "Id", xlist.mProjectionSource.ProjID.ToString),
                                    New XElement(xNamespace + "Unite", xlist.mProjectionSource.Unite.ToString),
                                    New XElement(xNamespace + "Angle", xlist.mProjectionSource.AngleUnite.ToString)),
                                New XElement(xNamespace + "Projecion",
                                    New XElement(xNamespace + "Id", xlist.mProjection.ProjID.ToString),
                                    New XElement(xNamespace + "Unite", xlist.mProjection.Unite.ToString),
                                    New XElement(xNamespace + "Angle", xlist.mProjection.AngleUnite.ToString)),
                                New XElement(xNamespace + "Infos",
                                    New XElement(xNamespace + "Bounds",
                                        New XElement(xNamespace + "X", xlist.mInfos.mBounds.X.ToString),
                                        New XElement(xNamespace + "Y", xlist.mInfos.mBounds.Y.ToString),
                                        New XElement(xNamespace + "Width", xlist.mInfos.mBounds.Width.ToString),
                                        New XElement(xNamespace + "Height", xlist.mInfos.mBounds.Height.ToString)),
                                    New XElement(xNamespace + "Texte", xlist.mInfos.mTexte),
                                    New XElement(xNamespace + "IsParcours", xlist.mInfos.IsParcours.ToString),
                                    New XElement(xNamespace + "IsVitesse", xlist.mInfos.IsVitesse.ToString),
                                    New XElement(xNamespace + "IsAffiche", xlist.mInfos.IsAffiche.ToString)),
                                New XElement(xNamespace + "Graphiques",
                                    From Gs In xlist.mGraphs
                                    Select New XElement(xNamespace + "Graphique",
                                        New XElement(xNamespace + "Type", Gs.mTypeGraph.ToString),
                                        New XElement(xNamespace + "VarX", Gs.mVarX),
                                        New XElement(xNamespace + "VarY", Gs.mVarY),
                                        New XElement(xNamespace + "Ancre", Gs.mAncre.ToString),
                                        New XElement(xNamespace + "Bounds",
                                            New XElement(xNamespace + "X", Gs.Bounds.X.ToString),
                                            New XElement(xNamespace + "Y", Gs.Bounds.Y.ToString),
                                            New XElement(xNamespace + "Width", Gs.Bounds.Width.ToString),
                                            New XElement(xNamespace + "Height", Gs.Bounds.Height.ToString)),
                                        New XElement(xNamespace + "BoundsReel",
                                            New XElement(xNamespace + "MinX", Gs.mMinX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MaxX", Gs.mMaxX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MinY", Gs.mMinY.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MaxY", Gs.mMaxY.ToString.Replace(",", "."))),
                                        New XElement(xNamespace + "Pas",
                                            New XElement(xNamespace + "X", Gs.mPasX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "Y", Gs.mPasY.ToString.Replace(",", "."))),
                                        New XElement(xNamespace + "Parametres",
                                            New XElement(xNamespace + "Spline", Gs.mSpline),
                                            New XElement(xNamespace + "TexteBas", Gs.mTexteBas),
                                            New XElement(xNamespace + "TexteGauche", Gs.mTexteGauche),
                                            New XElement(xNamespace + "TexteTitre", Gs.mTexteTitre),
                                            New XElement(xNamespace + "IsTitre", Gs.mIsTitre.ToString),
                                            New XElement(xNamespace + "Titre", Gs.mTitre),
                                            New XElement(xNamespace + "TitreBas", Gs.mTitreBas),
                                            New XElement(xNamespace + "TitreGauche", Gs.mTitreGauche),
                                            New XElement(xNamespace + "Barre", Gs.mBarre),
                                            New XElement(xNamespace + "Cadre", Gs.mCadre),
                                            New XElement(xNamespace + "IntervalleDistance", Gs.mIntervalleDistance.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "IntervalleTemps", Gs.mIntervalleTemps.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "IsAxeAuto", Gs.mIsAutoAxe.ToString),
                                            New XElement(xNamespace + "IntervalleType", Gs.mIntervalleType.ToString)))),
                                New XElement(xNamespace + "ListeAnnotations",
                                    From Marks In xlist.mListeMarks
                                    Select New XElement(xNamespace + "Annotations",
                                        New XElement(xNamespace + "Index", xlist.mListeMarks.IndexOf(Marks)),
                                        From Mark In Marks
                                        Select New XElement(xNamespace + "Annotation",
                                            New XAttribute("Index", Mark.mIndex.ToString),
                                            New XElement(xNamespace + "Texte", Mark.mMacrotexte),
                                            New XElement(xNamespace + "Format", Mark.mFormat),
                                            New XElement(xNamespace + "FormatTemps", Mark.mFormatTemps.ToString),
                                            New XElement(xNamespace + "IsUnite", Mark.mIsUnite.ToString),
                                            New XElement(xNamespace + "Police", Mark.mTexte),
                                            New XElement(xNamespace + "Puce", Mark.mPuce.ToString),
                                            New XElement(xNamespace + "PositionRelative",
                                                New XElement(xNamespace + "X", Mark.mPositionRelative.X.ToString),
                                                New XElement(xNamespace + "Y", Mark.mPositionRelative.Y.ToString))))),
                                New XElement(xNamespace + "Attributs",
                                    From At In xlist.mAttributeSeries.GetListe
                                    Select New XElement(xNamespace + "Attribut",
                                        New XAttribute("Nom", At.Nom),
                                        New XElement(xNamespace + "Libelle", At.mLibelle),
                                        New XElement(xNamespace + "Type", At.mT.ToString),
                                        New XElement(xNamespace + "Format", At.mFormat))),
                                From Tp In xlist.GetListeTrackPoints
                                Select New XElement(xNamespace + "Point",
                                    New XAttribute("Longitude", Tp.Longitude.ToString.Replace(",", ".")),
                                    New XAttribute("Latitude", Tp.Latitude.ToString.Replace(",", ".")),
                                    New XAttribute("Heure", Tp.Time),
                                    New XAttribute("Altitude", Tp.Altitude.ToString.Replace(",", ".")),
                                    New XAttribute("FrequenceCardiaque", Tp.HeartRateBpm.ToString.Replace(",", ".")))))
                    })
                ' Writes the document, replacing any existing file at that path.
                xdoc.Save(Fichier)

        End Select

    End Sub
    ''' <summary>
    ''' Single-trace variant. GPX writes exactly one file at Fichier with no numbered suffix. MGP
    ''' still wraps the trace in a Tracks root, so LoadMGPTrace reads it the same way as a file
    ''' holding many traces.
    ''' </summary>
    Public Shared Sub SaveAs(ByVal Fichier As String, ByVal Tr As Couches.Traces.MyTraceGPS, ByVal T As TypeFichier)
        Dim xdoc As XDocument

        Select Case T
            Case TypeFichier.GPX
                Dim xGPXNamespace As XNamespace = GetGpxNameSpace()
                Dim FilName As String = Fichier.Substring(0, Fichier.Length - 4)
                Dim MonIndex As Integer = 0
                ' Same Trk, name and trkpt layout as in the collection overload, with dots as
                ' decimal separators.
                xdoc = New XDocument(
                    New XDeclaration("1.0", "utf-8", "yes"),
                                New Object() {
                                    New XElement(xGPXNamespace + "Trk",
                                                 New Object() {
                                                     New XElement(xGPXNamespace + "name", Tr.mLibelle),
                                                     From Trks In Tr.GetListeTrackPoints()
                                                     Select New XElement(xGPXNamespace + "trkpt",
                                                                         New XElement(xGPXNamespace + "lon", Trks.Longitude.ToString.Replace(",", ".")),
                                                                         New XElement(xGPXNamespace + "lat", Trks.Latitude.ToString.Replace(",", ".")),
                                                                         New XElement(xGPXNamespace + "time", Trks.Time),
                                                                         New XElement(xGPXNamespace + "ele", Trks.Altitude.ToString.Replace(",", ".")))})})

                ' Saves to Fichier itself, overwriting any existing file.
                xdoc.Save(Fichier)
                MonIndex += 1

                MsgBox("Non implémenté pour le moment", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "Traces")
            ' Produces the same Track layout as the collection overload, so a file saved from one
            ' trace and a file saved from many load identically.
            Case TypeFichier.MGP
                Dim xNamespace As XNamespace = GetMGPNameSpace()
                ' The Tracks root holds exactly one Track element here. Its children and their
                ' order mirror the collection overload.
                xdoc = New XDocument(
                    New XDeclaration("1.0", "utf-8", "yes"),
                    New Object() {
                        New XComment("Liste des traces"),
                        New XElement(xNamespace + "Tracks",
                            New XElement(xNamespace + "Track",
                                New XElement(xNamespace + "Id", Tr.ID),
                                New XElement(xNamespace + "Libelle", Tr.mLibelle),
                                New XElement(xNamespace + "Parametres",
                                    New XElement(xNamespace + "IntervalleTemps", Tr.mMinIntervalleTemps.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "IntervalleDistance", Tr.mMinIntervalleDistance.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "IntervalleDistanceAltitude", Tr.mMinIntervalleDistanceAltitude.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Trait", Tr.mTrait),
                                    New XElement(xNamespace + "IsSchema", Tr.mIsSchema.ToString),
                                    New XElement(xNamespace + "Schema", Tr.mSchema),
                                    New XElement(xNamespace + "VarSchema", Tr.mVarSchema)),
                                New XElement(xNamespace + "User",
                                    New XElement(xNamespace + "Libelle", Tr.mParams.mLibelle),
                                    New XElement(xNamespace + "Observation", Tr.mParams.mObservation),
                                    New XElement(xNamespace + "Nom", Tr.mParams.mUser),
                                    New XElement(xNamespace + "Poids", Tr.mParams.mPoids.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Taille", Tr.mParams.mTaille.ToString.Replace(",", ".")),
                                    New XElement(xNamespace + "Date", Tr.mParams.mDate.ToString("s")),
                                    New XElement(xNamespace + "Activite", Tr.mParams.mActivite.ToString)),
                                New XElement(xNamespace + "ProjecionSource",
                                    New XElement(xNamespace + "Id", Tr.mProjectionSource.ProjID.ToString),
                                    New XElement(xNamespace + "Unite", Tr.mProjectionSource.Unite.ToString),
                                    New XElement(xNamespace + "Angle", Tr.mProjectionSource.AngleUnite.ToString)),
                                New XElement(xNamespace + "Projecion",
                                    New XElement(xNamespace + "Id", Tr.mProjection.ProjID.ToString),
                                    New XElement(xNamespace + "Unite", Tr.mProjection.Unite.ToString),
                                    New XElement(xNamespace + "Angle", Tr.mProjection.AngleUnite.ToString)),
                                New XElement(xNamespace + "Infos",
                                    New XElement(xNamespace + "Bounds",
                                        New XElement(xNamespace + "X", Tr.mInfos.mBounds.X.ToString),
                                        New XElement(xNamespace + "Y", Tr.mInfos.mBounds.Y.ToString),
                                        New XElement(xNamespace + "Width", Tr.mInfos.mBounds.Width.ToString),
                                        New XElement(xNamespace + "Height", Tr.mInfos.mBounds.Height.ToString)),
                                    New XElement(xNamespace + "Texte", Tr.mInfos.mTexte),
                                    New XElement(xNamespace + "IsParcours", Tr.mInfos.IsParcours.ToString),
                                    New XElement(xNamespace + "IsVitesse", Tr.mInfos.IsVitesse.ToString),
                                    New XElement(xNamespace + "IsAffiche", Tr.mInfos.IsAffiche.ToString)),
                                New XElement(xNamespace + "Graphiques",
                                    From Gs In Tr.mGraphs
                                    Select New XElement(xNamespace + "Graphique",
                                        New XElement(xNamespace + "Type", Gs.mTypeGraph.ToString),
                                        New XElement(xNamespace + "VarX", Gs.mVarX),
                                        New XElement(xNamespace + "VarY", Gs.mVarY),
                                        New XElement(xNamespace + "Ancre", Gs.mAncre.ToString),
                                        New XElement(xNamespace + "Bounds",
                                            New XElement(xNamespace + "X", Gs.Bounds.X.ToString),
                                            New XElement(xNamespace + "Y", Gs.Bounds.Y.ToString),
                                            New XElement(xNamespace + "Width", Gs.Bounds.Width.ToString),
                                            New XElement(xNamespace + "Height", Gs.Bounds.Height.ToString)),
                                        New XElement(xNamespace + "BoundsReel",
                                            New XElement(xNamespace + "MinX", Gs.mMinX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MaxX", Gs.mMaxX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MinY", Gs.mMinY.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "MaxY", Gs.mMaxY.ToString.Replace(",", "."))),
                                        New XElement(xNamespace + "Pas",
                                            New XElement(xNamespace + "X", Gs.mPasX.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "Y", Gs.mPasY.ToString.Replace(",", "."))),
                                        New XElement(xNamespace + "Parametres",
                                            New XElement(xNamespace + "Spline", Gs.mSpline),
                                            New XElement(xNamespace + "TexteBas", Gs.mTexteBas),
                                            New XElement(xNamespace + "TexteGauche", Gs.mTexteGauche),
                                            New XElement(xNamespace + "TexteTitre", Gs.mTexteTitre),
                                            New XElement(xNamespace + "IsTitre", Gs.mIsTitre.ToString),
                                            New XElement(xNamespace + "Titre", Gs.mTitre),
                                            New XElement(xNamespace + "TitreBas", Gs.mTitreBas),
                                            New XElement(xNamespace + "TitreGauche", Gs.mTitreGauche),
                                            New XElement(xNamespace + "Barre", Gs.mBarre),
                                            New XElement(xNamespace + "Cadre", Gs.mCadre),
                                            New XElement(xNamespace + "IntervalleDistance", Gs.mIntervalleDistance.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "IntervalleTemps", Gs.mIntervalleTemps.ToString.Replace(",", ".")),
                                            New XElement(xNamespace + "IsAxeAuto", Gs.mIsAutoAxe.ToString),
                                            New XElement(xNamespace + "IntervalleType", Gs.mIntervalleType.ToString)))),
                                New XElement(xNamespace + "ListeAnnotations",
                                    From Marks In Tr.mListeMarks
                                    Select New XElement(xNamespace + "Annotations",
                                        New XElement(xNamespace + "Index", Tr.mListeMarks.IndexOf(Marks)),
                                        From Mark In Marks
                                        Select New XElement(xNamespace + "Annotation",
                                            New XAttribute("Index", Mark.mIndex.ToString),
                                            New XElement(xNamespace + "Texte", Mark.mMacrotexte),
                                            New XElement(xNamespace + "Format", Mark.mFormat),
                                            New XElement(xNamespace + "FormatTemps", Mark.mFormatTemps.ToString),
                                            New XElement(xNamespace + "IsUnite", Mark.mIsUnite.ToString),
                                            New XElement(xNamespace + "Police", Mark.mTexte),
                                            New XElement(xNamespace + "Puce", Mark.mPuce.ToString),
                                            New XElement(xNamespace + "PositionRelative",
                                                New XElement(xNamespace + "X", Mark.mPositionRelative.X.ToString),
                                                New XElement(xNamespace + "Y", Mark.mPositionRelative.Y.ToString))))),
                                New XElement(xNamespace + "Attributs",
                                    From At In Tr.mAttributeSeries.GetListe
                                    Select New XElement(xNamespace + "Attribut",
                                        New XAttribute("Nom", At.Nom),
                                        New XElement(xNamespace + "Libelle", At.mLibelle),
                                        New XElement(xNamespace + "Type", At.mT.ToString),
                                        New XElement(xNamespace + "Format", At.mFormat))),
                                From Tp In Tr.GetListeTrackPoints
                                Select New XElement(xNamespace + "Point",
                                    New XAttribute("Longitude", Tp.Longitude.ToString.Replace(",", ".")),
                                    New XAttribute("Latitude", Tp.Latitude.ToString.Replace(",", ".")),
                                    New XAttribute("Heure", Tp.Time),
                                    New XAttribute("Altitude", Tp.Altitude.ToString.Replace(",", ".")),
                                    New XAttribute("FrequenceCardiaque", Tp.HeartRateBpm.ToString.Replace(",", ".")))))
                    })
                ' Writes the single-trace MGP document, replacing any existing file at that path.
                xdoc.Save(Fichier)
        End Select

    End Sub

    ''' <summary>
    ''' Selects the wpt elements in the first GPX namespace only. The older namespace and
    ''' no-namespace fallbacks of LoadGPXTrace are not tried here.
    ''' </summary>
    Public Shared Function LoadGPXWaypoints(ByVal sFile As String) As String
        Dim xdoc As XDocument = GetGpxDoc(sFile)
        Dim xGpxNamespace As XNamespace = GetGpxNameSpace()
        ' For each wpt, lat and lon are read as attributes, while ele, name and cmt are optional
        ' child elements that give Nothing when absent. The query is deferred, so attribute
        ' lookups run only when it is enumerated.
        Dim waypoints = From waypoint In xdoc.Descendants(xGpxNamespace + "wpt")
                        Select New With {
                            .Latitude = waypoint.Attribute("lat").Value,
                            .Longitude = waypoint.Attribute("lon").Value,
                            .Elevation = If(waypoint.Element(xGpxNamespace + "ele") IsNot Nothing, waypoint.Element(xGpxNamespace + "ele").Value, Nothing),
                            .Name = If(waypoint.Element(xGpxNamespace + "name") IsNot Nothing, waypoint.Element(xGpxNamespace + "name").Value, Nothing),
                            .Dt = If(waypoint.Element(xGpxNamespace + "cmt") IsNot Nothing, waypoint.Element(xGpxNamespace + "cmt").Value, Nothing)
                        }

        ' The returned text is the content of a new, empty StringBuilder, which is an empty
        ' string.
        Dim html As New System.Text.StringBuilder
        Return html.ToString

    End Function

    ''' <summary>
    ''' Reads GPX tracks, turning each trk element into one trace added to mTraces. It tries up to
    ''' three namespaces in turn and stops at the first one in which any trk element is found. The
    ''' return value is always Nothing.
    ''' </summary>
    Public Shared Function LoadGPXTrace(ByVal sFile As String) As String
        Dim xdoc As XDocument = GetGpxDoc(sFile)
        Dim xGpxNamespace As XNamespace = GetGpxNameSpace()

        ' FirstTest counts passes, and NS0 becomes True once the first namespace has failed.
        ' Together they end the loop after the third pass.
        Dim FirstTest As Integer = 0
        Dim NS0 = False
        Do
            FirstTest += 1
            ' The query is deferred and runs in the For Each below. Each trk yields its name, plus
            ' every trkpt found at any depth, so points of several trkseg elements merge into one
            ' sequence. A trkpt without a lat or lon attribute makes .Value throw
            ' NullReferenceException during enumeration.
            Dim trks = From track In xdoc.Descendants(xGpxNamespace + "trk")
                        Select New MyTracks() With {
                            .Name = If(track.Element(xGpxNamespace + "name") IsNot Nothing, track.Element(xGpxNamespace + "name").Value, Nothing),
                            .Segs = From trackpoint In track.Descendants(xGpxNamespace + "trkpt")
                                    Select New MyTrackSegment() With {
                                        .Latitude = trackpoint.Attribute("lat").Value,
                                        .Longitude = trackpoint.Attribute("lon").Value,
                                        .Elevation = If(trackpoint.Element(xGpxNamespace + "ele") IsNot Nothing, trackpoint.Element(xGpxNamespace + "ele").Value, Nothing),
                                        .Time = If(trackpoint.Element(xGpxNamespace + "time") IsNot Nothing, trackpoint.Element(xGpxNamespace + "time").Value, Nothing)
                                        }
                                }

            ' Counts trk elements found in this pass, including those whose points all fail to
            ' parse. The exit test at the end of the loop relies on this count.
            Dim i As Integer = 0
            For Each Trk As MyTracks In trks

                ' One trace per trk. mLap records the trk's position in the file, starting at 0.
                Dim xTrace As New Couches.Traces.MyTraceGPS
                xTrace.mLibelle = Trk.Name
                xTrace.mFileGPX = sFile
                xTrace.mLap = i
                i += 1

                ' Three lists kept index-aligned with mOp: altitude, time, and a third series
                ' filled with zeros for GPX.
                Dim ADEG As New ArrayList
                Dim ATPS As New ArrayList
                Dim AT As New ArrayList
                ' Fallback time, taken once per trk, for points whose time element is missing or
                ' unreadable.
                Dim t As DateTime = DateTime.Now
                For Each TrSegs As MyTrackSegment In Trk.Segs
                    Dim GeoX As Double = 0
                    Dim GeoY As Double = 0
                    Dim GeoA As Double = 0

                    ' Stays True only if both coordinates parse. A point failing either parse is
                    ' left out of the geometry and of all three lists.
                    Dim b As Boolean = True

                    ' Numbers are parsed with the invariant culture, so the dot is the decimal
                    ' separator whatever the current culture. The save methods write dots too.
                    If Double.TryParse(TrSegs.Longitude, NumberStyles.Float, CultureInfo.InvariantCulture, GeoX) = False Then b = False
                    If Double.TryParse(TrSegs.Latitude, NumberStyles.Float, CultureInfo.InvariantCulture, GeoY) = False Then b = False
                    Dim V As Double = 0
                    ' A trkpt without ele, or with an unreadable ele, keeps elevation 0.
                    If TrSegs.Elevation IsNot Nothing Then Double.TryParse(TrSegs.Elevation, NumberStyles.Float, CultureInfo.InvariantCulture, V)

                    ' Longitude goes into the first coordinate of MyTriPoint and latitude into the
                    ' second, matching the X and Y order of the point.
                    If b = True Then
                        ' Points are only appended inside the loop. Bounds are computed once, by
                        ' CalculBounds after the loop.
                        xTrace.mOp.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(GeoX, GeoY, V))
                    End If

                    Dim TP As DateTime
                    ' Parses with the current culture. An ISO 8601 value such as those in GPX time
                    ' elements is read regardless of that culture.
                    If DateTime.TryParse(TrSegs.Time, TP) = False Then
                        TP = t
                        b = False
                    End If

                    ' These three lists get an entry only for a trkpt kept above, so they stay the
                    ' same length as the geometry. A time that does not parse falls back to t, the
                    ' moment this trace started loading. The third list stays at zero because no
                    ' heart rate is read from GPX here.
                    If ATPS.Count < xTrace.mOp.Count Then
                        ATPS.Add(TP)
                        ADEG.Add(V)
                        AT.Add(0)
                    End If

                Next
                ' The three lists have equal length and follow the order of the points in mOp.
                xTrace.mAttributeSeries = New Couches.Traces.MyTraceAttributes(ADEG, ATPS, AT)

                ' Called once, after all points are added, since the adds inside the loop do not
                ' update the bounds.
                xTrace.mOp.CalculBounds()
                ' A trk that yielded no usable point is not added, but it was already counted in
                ' i. It therefore still ends the namespace search.
                If xTrace.mOp.Count > 0 Then
                    ' The trace is set as parent of its graphs before it joins mTraces, so the
                    ' graphs are tied to a trace that already holds its points and attribute
                    ' series.
                    xTrace.mGraphs.SetParent(xTrace, True)
                    mTraces.Add(xTrace, False, True)
                End If

            Next
            ' Trace of the exit test: a pass that finds any trk exits at once. Pass 1 (newer
            ' namespace) finding none switches to the older namespace. Pass 2 finding none
            ' switches to no namespace. Pass 3 exits whatever it finds, because FirstTest reaches
            ' 3 and NS0 is already True.
            If (i <> 0 Or (NS0 = True And FirstTest >= 3)) Then
                Exit Do
            End If
            ' The namespace change takes effect in the next pass, because the query is rebuilt at
            ' the top of the loop.
            If (FirstTest = 1) Then
                xGpxNamespace = GetGpxNameSpace0() 'ancien namespace
            Else
                ' Last resort for files whose GPX elements carry no namespace at all.
                xGpxNamespace = XNamespace.Get("")
            End If
            NS0 = True
        Loop
        ' Results are delivered only through mTraces.
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads back the tracks SaveAs writes in MGP: identifier, name, drawing and user settings,
    ''' projections, info box, annotations and the points with their time, altitude and heart
    ''' rate. The graphs are rebuilt from the trace as a loaded GPX trace gets them. Adds each
    ''' track to mTraces; the return value is always Nothing.
    ''' </summary>
    Public Shared Function LoadMGPTrace(ByVal sFile As String) As String
        ' Parsed with the same reader settings as the other formats. The MGP namespace below must
        ' match the one SaveAs writes.
        Dim xdoc As XDocument = GetGpxDoc(sFile)
        Dim ns As XNamespace = GetMGPNameSpace()
        ' SaveAs writes numbers with dots and dates with the "s" pattern, so both are read back
        ' with the invariant culture.
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ' Returns "" instead of Nothing when either the parent or the named child is absent. A
        ' missing section therefore yields empty values rather than an exception.
        Dim Val = Function(P As XElement, Nom As String) As String
                      Dim E As XElement = If(P Is Nothing, Nothing, P.Element(ns + Nom))
                      Return If(E Is Nothing, "", E.Value)
                  End Function
        ' TryParse leaves D at 0 on failure, so "" gives 0 and "12.5" gives 12.5. "12,5" also
        ' gives 0, because NumberStyles.Float does not allow a thousands separator.
        Dim Num = Function(S As String) As Double
                      Dim D As Double
                      Double.TryParse(S, Globalization.NumberStyles.Float, Inv, D)
                      Return D
                  End Function
        Dim i As Integer = 0
        ' Descendants finds Track elements at any depth. A file from either SaveAs overload has
        ' them directly under Tracks.
        For Each Tk As XElement In xdoc.Descendants(ns + "Track")
            Dim xTrace As New Couches.Traces.MyTraceGPS
            xTrace.ID = Val(Tk, "Id")
            xTrace.mLibelle = Val(Tk, "Libelle")
            xTrace.mFileGPX = sFile
            ' mLap numbers the Track elements in file order from 0, including Tracks that are
            ' later skipped for having no points.
            xTrace.mLap = i
            i += 1
            Dim Pa As XElement = Tk.Element(ns + "Parametres")
            If Pa IsNot Nothing Then
                ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4. A value beyond the
                ' Int32 range throws OverflowException.
                xTrace.mMinIntervalleTemps = CInt(Num(Val(Pa, "IntervalleTemps")))
                xTrace.mMinIntervalleDistance = CInt(Num(Val(Pa, "IntervalleDistance")))
                xTrace.mMinIntervalleDistanceAltitude = CInt(Num(Val(Pa, "IntervalleDistanceAltitude")))
                xTrace.mTrait = Val(Pa, "Trait")
                ' Boolean.TryParse accepts the "True" and "False" text that ToString wrote, in any
                ' case. Anything else leaves the field False.
                Boolean.TryParse(Val(Pa, "IsSchema"), xTrace.mIsSchema)
                xTrace.mSchema = Val(Pa, "Schema")
                xTrace.mVarSchema = Val(Pa, "VarSchema")
            End If
            Dim Us As XElement = Tk.Element(ns + "User")
            If Us IsNot Nothing Then
                xTrace.mParams.mLibelle = Val(Us, "Libelle")
                xTrace.mParams.mObservation = Val(Us, "Observation")
                xTrace.mParams.mUser = Val(Us, "Nom")
                ' Poids becomes a Single and Taille an Integer, each through Num, so a missing or
                ' unreadable value gives 0.
                xTrace.mParams.mPoids = CSng(Num(Val(Us, "Poids")))
                xTrace.mParams.mTaille = CInt(Num(Val(Us, "Taille")))
                ' On failure TryParse stores DateTime.MinValue in mDate rather than keeping the
                ' value it had.
                Date.TryParse(Val(Us, "Date"), Inv, Globalization.DateTimeStyles.None, xTrace.mParams.mDate)
                ' Matches the enum name written by ToString. On failure the field becomes the
                ' enum's zero value.
                [Enum].TryParse(Val(Us, "Activite"), xTrace.mParams.mActivite)
            End If
            ' Both projection blocks share one reading path, and the element name decides at the
            ' end which field receives the result.
            For Each Nom As String In {"ProjecionSource", "Projecion"}
                Dim Pr As XElement = Tk.Element(ns + Nom)
                If Pr Is Nothing Then Continue For
                ' The Id text goes through Num and CShort. An Id that ProjByID does not recognise
                ' returns Nothing, and the trace keeps whatever projection it already had for that
                ' role.
                Dim P As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(CShort(Num(Val(Pr, "Id"))))
                If P Is Nothing Then Continue For
                ' Unite and AngleUnite are then set on the clone, not on the object ProjByID
                ' returned.
                P = CType(P.Clone, Parseur.GeoProjections.IProjection)
                [Enum].TryParse(Val(Pr, "Unite"), P.Unite)
                [Enum].TryParse(Val(Pr, "Angle"), P.AngleUnite)
                ' "Projecion" fills mProjection, and the other name, "ProjecionSource", fills
                ' mProjectionSource.
                If Nom = "Projecion" Then xTrace.mProjection = P Else xTrace.mProjectionSource = P
            Next
            Dim Inf As XElement = Tk.Element(ns + "Infos")
            If Inf IsNot Nothing Then
                Dim Bo As XElement = Inf.Element(ns + "Bounds")
                ' If Infos has no Bounds child, Bo is Nothing and Val turns every field into "".
                ' The rectangle then becomes 0, 0, 0, 0.
                xTrace.mInfos.mBounds = New Rectangle(CInt(Num(Val(Bo, "X"))), CInt(Num(Val(Bo, "Y"))), CInt(Num(Val(Bo, "Width"))), CInt(Num(Val(Bo, "Height"))))
                xTrace.mInfos.mTexte = Val(Inf, "Texte")
                Boolean.TryParse(Val(Inf, "IsParcours"), xTrace.mInfos.IsParcours)
                Boolean.TryParse(Val(Inf, "IsVitesse"), xTrace.mInfos.IsVitesse)
                Boolean.TryParse(Val(Inf, "IsAffiche"), xTrace.mInfos.IsAffiche)
            End If

            Dim ADEG As New ArrayList
            Dim ATPS As New ArrayList
            Dim AT As New ArrayList
            ' Only Point elements directly under this Track are read. They are the points SaveAs
            ' wrote from GetListeTrackPoints.
            For Each Pt As XElement In Tk.Elements(ns + "Point")
                ' CStr of an absent attribute gives Nothing, which Num turns into 0. Unlike the
                ' GPX reader, every Point is kept, and unreadable coordinates place it at 0, 0.
                Dim Alt As Double = Num(CStr(Pt.Attribute("Altitude")))
                xTrace.mOp.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(Num(CStr(Pt.Attribute("Longitude"))), Num(CStr(Pt.Attribute("Latitude"))), Alt))
                Dim Tps As DateTime
                ' The Heure attribute is parsed with the current culture. A missing or unreadable
                ' value falls back to the moment this Point is read.
                If Not DateTime.TryParse(CStr(Pt.Attribute("Heure")), Tps) Then Tps = DateTime.Now
                ADEG.Add(Alt)
                ATPS.Add(Tps)
                ' The third list receives the FrequenceCardiaque value that SaveAs wrote from
                ' HeartRateBpm, keeping the three lists aligned with mOp.
                AT.Add(Num(CStr(Pt.Attribute("FrequenceCardiaque"))))
            Next
            xTrace.mAttributeSeries = New Couches.Traces.MyTraceAttributes(ADEG, ATPS, AT)
            ' Bounds are computed once, after all Points are added.
            xTrace.mOp.CalculBounds()

            Dim LA As XElement = Tk.Element(ns + "ListeAnnotations")
            If LA IsNot Nothing Then
                ' One MyAnnotations per Annotations element, taken in file order. The Index child
                ' that SaveAs wrote is not consulted, so the group order comes from element order
                ' alone.
                For Each Gr As XElement In LA.Elements(ns + "Annotations")
                    Dim Marks As New Couches.Traces.MyAnnotations
                    ' GetFreeCalque is asked before this group is added to mListeMarks, so each
                    ' group is given its value while the groups before it are already in the list.
                    Marks.mCalque = xTrace.mListeMarks.GetFreeCalque
                    For Each An As XElement In Gr.Elements(ns + "Annotation")
                        Dim M As New Couches.Traces.MyAnnotation
                        ' The Index attribute is read through Num and CInt, so a missing one gives
                        ' 0.
                        M.mIndex = CInt(Num(CStr(An.Attribute("Index"))))
                        M.mMacrotexte = Val(An, "Texte")
                        M.mFormat = Val(An, "Format")
                        M.mFormatTemps = Val(An, "FormatTemps")
                        Boolean.TryParse(Val(An, "IsUnite"), M.mIsUnite)
                        M.mTexte = Val(An, "Police")
                        M.mPuce = Val(An, "Puce")
                        Dim PR As XElement = An.Element(ns + "PositionRelative")
                        ' Val handles a missing PositionRelative, giving the point 0, 0.
                        M.mPositionRelative = New Point(CInt(Num(Val(PR, "X"))), CInt(Num(Val(PR, "Y"))))
                        Marks.Add(M)
                    Next
                    xTrace.mListeMarks.Add(Marks)
                Next
                ' Runs once, after every group is in mListeMarks, and only when a ListeAnnotations
                ' element exists.
                xTrace.mListeMarks.SetParent(xTrace)
            End If

            ' Same rule as the GPX reader: a Track with no Point is dropped. Its annotations and
            ' settings are dropped with it.
            If xTrace.mOp.Count > 0 Then
                xTrace.mGraphs.SetParent(xTrace, True)
                mTraces.Add(xTrace, False, True)
            End If
        Next
        ' Results are delivered only through mTraces.
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads FITLOG files, where each Track under AthleteLog, Activity becomes one trace. Point
    ''' times are offsets in seconds from the Track's StartTime. The return value is always Nothing.
    ''' </summary>
    Public Shared Function LoadFITLOGTrace(ByVal sFile As String) As String

        ' Parsed with the same shared reader settings as the other formats.
        Dim xdoc As XDocument = GetGpxDoc(sFile)
        Dim xGpxNamespace As XNamespace = GetFitlogNameSpace()

        ' NS0 is never set to True in this function, and the Do loop exits after its first pass.
        Dim NS0 = False
        Do
            ' Deferred query enumerated below. StartTime is required on each Track, and lat, lon,
            ' ele, tm and hr are required on each pt. A missing attribute makes .Value throw
            ' NullReferenceException during enumeration.
            Dim trks = From track In xdoc.Descendants(xGpxNamespace + "AthleteLog").Descendants(xGpxNamespace + "Activity").Descendants(xGpxNamespace + "Track")
                        Select New MyFitlogTracks() With {
                            .Name = "", 'aucun identifiant à mettre aux traces dans les fichiers fitnesslogbook
                            .StartTime = track.Attribute("StartTime").Value,
                            .Segs = From trackpoint In track.Descendants(xGpxNamespace + "pt")
                                    Select New MyFitlogTrackSegment() With {
                                        .Latitude = trackpoint.Attribute("lat").Value,
                                        .Longitude = trackpoint.Attribute("lon").Value,
                                        .Elevation = trackpoint.Attribute("ele").Value,
                                        .Time = trackpoint.Attribute("tm").Value,
                                        .HeartRate = trackpoint.Attribute("hr").Value
                                        }
                                }
            ' Counts Track elements, giving each trace its position in the file from 0.
            Dim i As Integer = 0
            For Each Trk As MyFitlogTracks In trks

                Dim xTrace As New Couches.Traces.MyTraceGPS
                ' Name is always "" in this reader, so every FITLOG trace gets an empty name.
                xTrace.mLibelle = Trk.Name
                xTrace.mFileGPX = sFile
                xTrace.mLap = i
                i += 1

                ' Fallback start when StartTime does not parse.
                Dim t As DateTime = DateTime.Now
                'le temps dans les pointages est en secondes relativement à l'heure de départ
                DateTime.TryParse(Trk.StartTime, t)

                ' Altitude, time and heart-rate lists, appended only for points that are kept, so
                ' they stay the same length as mOp.
                Dim AT As New ArrayList
                Dim ATPS As New ArrayList
                Dim ATFC As New ArrayList
                For Each TrSegs As MyFitlogTrackSegment In Trk.Segs
                    Dim GeoX As Double = 0
                    Dim GeoY As Double = 0
                    Dim GeoA As Double = 0

                    Dim b As Boolean = True

                    If Double.TryParse(TrSegs.Longitude, NumberStyles.Float, CultureInfo.InvariantCulture, GeoX) = False Then b = False
                    If Double.TryParse(TrSegs.Latitude, NumberStyles.Float, CultureInfo.InvariantCulture, GeoY) = False Then b = False
                    Dim V As Double = 0
                    ' An unreadable elevation leaves V at 0, and the point is still kept.
                    Double.TryParse(TrSegs.Elevation, NumberStyles.Float, CultureInfo.InvariantCulture, V)

                    If b = True Then
                        xTrace.mOp.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(GeoX, GeoY, V))

                        Dim tm As DateTime
                        Dim Hr As Double
                        Dim seconds As Double = 0
                        ' tm is parsed with the current culture, unlike the other numbers, which
                        ' are read with the invariant one. A value that does not parse counts as
                        ' 0 s, which gives the start time itself. Example: a tm of 90 gives a
                        ' point time 1 min 30 s after StartTime.
                        Double.TryParse(TrSegs.Time, seconds)
                        tm = t.AddSeconds(seconds)

                        Hr = 0
                        ' An unreadable hr gives 0 for that point.
                        Double.TryParse(TrSegs.HeartRate, NumberStyles.Float, CultureInfo.InvariantCulture, Hr)

                        AT.Add(V)
                        ATPS.Add(tm)
                        ATFC.Add(Hr)

                    End If


                Next
                ' Unlike the GPX reader, the third series carries the heart rate read from each
                ' point.
                xTrace.mAttributeSeries = New Couches.Traces.MyTraceAttributes(AT, ATPS, ATFC)


                ' Bounds are computed once, after all points are added.
                xTrace.mOp.CalculBounds()
                ' A Track that gave no point is skipped and the following Tracks are still read.
                ' If the FITLOG namespace matches no Track at all, the loop exits.
                If xTrace.mOp.Count = 0 And NS0 = False Then
                    Continue For
                End If
                ' Every Track with at least one point is added.
                mTraces.Add(xTrace, False, True)

            Next

            ' Leaves after a single pass over the FITLOG namespace. No other namespace is tried.
            Exit Do
        Loop

        ' Results are delivered only through mTraces.
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads TCX files. Every Track inside every Lap of every Activity becomes its own trace, with
    ''' altitude, time and heart rate per point. The return value is always Nothing.
    ''' </summary>
    Public Shared Function LoadTCXTrace(ByVal sFile As String) As String

        ' Parsed with the same shared reader settings as the other formats.
        Dim xdoc As XDocument = GetGpxDoc(sFile)
        Dim xGpxNamespace As XNamespace = GetTCXNameSpace()

        ' NS0 is never set to True here, and the loop exits after one pass.
        Dim NS0 = False
        Do
            ' Deferred query. Each Lap needs a StartTime attribute, or .Value throws during
            ' enumeration. Inside a Trackpoint, Time and AltitudeMeters are optional. HeartRateBpm
            ' and Position are read only when present, but then need their Value, LatitudeDegrees
            ' and LongitudeDegrees children.
            Dim trks = From track In xdoc.Descendants(xGpxNamespace + "Activities").Descendants(xGpxNamespace + "Activity").Descendants(xGpxNamespace + "Lap")
                        Select New MyTCXTracks() With {
                            .Name = "",
                            .StartTime = track.Attribute("StartTime").Value,
                            .Segs = From tr In track.Descendants(xGpxNamespace + "Track")
                                    Select New MyTCXTrack With {
                                        .Name = "",
                                        .Segs = From trseg In tr.Descendants(xGpxNamespace + "Trackpoint")
                                                Select New MyTCXTrackSegment() With {
                                                   .Time = If(trseg.Element(xGpxNamespace + "Time") IsNot Nothing, trseg.Element(xGpxNamespace + "Time").Value, Nothing),
                                                   .Elevation = If(trseg.Element(xGpxNamespace + "AltitudeMeters") IsNot Nothing, trseg.Element(xGpxNamespace + "AltitudeMeters").Value, Nothing),
                                                   .HeartRate = If(trseg.Element(xGpxNamespace + "HeartRateBpm") IsNot Nothing, (From pos In trseg.Descendants(xGpxNamespace + "HeartRateBpm")
                                                                                                                     Select New MyTCXHeart() With {
                                                                                                                        .Value = pos.Element(xGpxNamespace + "Value").Value
                                                                                                                      }), Nothing),
                                                  .Pos = If(trseg.Element(xGpxNamespace + "Position") IsNot Nothing, (From pos In trseg.Descendants(xGpxNamespace + "Position")
                                                                                                                     Select New MyTCXPosition() With {
                                                                                                                        .Latitude = pos.Element(xGpxNamespace + "LatitudeDegrees").Value,
                                                                                                                        .Longitude = pos.Element(xGpxNamespace + "LongitudeDegrees").Value
                                                                                                                      }), Nothing)
                                                }
                                     }
                                }
            ' Declared outside both loops, so numbering runs across laps. Two laps holding two
            ' Tracks each give mLap values 0, 1, 2 and 3.
            Dim i As Integer = 0
            For Each Trk As MyTCXTracks In trks

                For Each TcxTrack As MyTCXTrack In Trk.Segs


                    ' One trace per Track element, not per Lap. Its name comes from the Lap, which
                    ' this query always sets to "".
                    Dim xTrace As New Couches.Traces.MyTraceGPS
                    xTrace.mLibelle = Trk.Name
                    xTrace.mFileGPX = sFile
                    xTrace.mLap = i
                    i += 1

                    Dim AT As New ArrayList
                    Dim ATPS As New ArrayList
                    Dim ATFC As New ArrayList
                    ' TryParse below writes straight into t. A missing or unreadable Time
                    ' therefore gives DateTime.MinValue for that point, not this initial Now.
                    Dim t As DateTime = DateTime.Now

                    For Each TrSegs As MyTCXTrackSegment In TcxTrack.Segs
                        Dim GEOx As Double = 0
                        Dim GEOy As Double = 0
                        Dim GEOa As Double = 0

                        Dim b As Boolean = True

                        ' A Trackpoint without a Position element is left out, so time-only
                        ' Trackpoints add no point.
                        If TrSegs.Pos IsNot Nothing Then
                            If TrSegs.Pos.Count > 0 Then
                                ' Only the first Position of the Trackpoint is used, with
                                ' longitude as the first coordinate and latitude as the second.
                                If Double.TryParse(TrSegs.Pos(0).Longitude, NumberStyles.Float, CultureInfo.InvariantCulture, GEOx) = False Then b = False
                                If Double.TryParse(TrSegs.Pos(0).Latitude, NumberStyles.Float, CultureInfo.InvariantCulture, GEOy) = False Then b = False
                            End If
                        Else
                            b = False
                        End If


                        Dim V As Double = 0
                        ' A missing or unreadable AltitudeMeters gives 0.
                        If TrSegs.Elevation IsNot Nothing Then
                            Double.TryParse(TrSegs.Elevation, NumberStyles.Float, CultureInfo.InvariantCulture, V)
                        End If

                        If b = True Then
                            xTrace.mOp.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(GEOx, GEOy, V))

                            ' Parsed with the current culture. An ISO 8601 Time value is read
                            ' regardless of that culture.
                            DateTime.TryParse(TrSegs.Time, t)

                            Dim Hr As Double = 0
                            ' Takes the first HeartRateBpm Value. With none, or one that does not
                            ' parse, the point's heart rate is 0.
                            If TrSegs.HeartRate IsNot Nothing AndAlso TrSegs.HeartRate.Count > 0 Then Double.TryParse(TrSegs.HeartRate(0).Value, NumberStyles.Float, CultureInfo.InvariantCulture, Hr)

                            AT.Add(V)
                            ATPS.Add(t)
                            ATFC.Add(Hr)

                        End If


                    Next

                    ' The three lists hold one entry per kept point, aligned with mOp.
                    xTrace.mAttributeSeries = New Couches.Traces.MyTraceAttributes(AT, ATPS, ATFC)

                    ' Bounds are computed once per trace, after its last point.
                    xTrace.mOp.CalculBounds()
                    ' Same rule as the FITLOG reader: a Track that gave no point is skipped and
                    ' the following Tracks are still read.
                    If xTrace.mOp.Count = 0 And NS0 = False Then
                        Continue For
                    End If
                    ' Every Track with at least one point is added, in document order.
                    mTraces.Add(xTrace, False, True)

                Next
            Next

            ' Single pass over the TCX namespace. No fallback namespace is tried.
            Exit Do
        Loop
        ' Results are delivered only through mTraces.
        Return Nothing
    End Function

End Class

End Namespace
