' Builds isochrone zones around the points of a map layer and either turns them into a new polygon
' layer or tags an existing set of target zones with the level they fall in. Settings come from
' XML (SetXML, GetXML) or the properties dialog. OpenCouches then resolves the points, network and
' target layers of the parent map by their source file names, so SetParentCarte must run first.
' SetIsolines asks the isoline service for one outline per point and per limit in Bornes, keeps
' them in mIsolines and writes NIVEAU, MINI and MAXI rows to a temporary table that ends up as
' layer data. A grid path works on HCell: AppliquerIntervallesSansRedraw gives cells a level,
' DeleteVoisinsEquivalent marks border cells, CreatePolygones walks them into polygons and draw
' paints the cells.
#Region "Imports"
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Couches.Reseaux
Imports Selrazo.Carte.Formes.Dessin.Isochrones
Imports Selrazo.Carte.Programmes
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Geocodage
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms

#End Region

Namespace Couches.Isochrones
<Serializable()> Partial Public Class MyIsochrone
    Implements ISerializable, ICloneable
    ' Hashtable HCell
    Public Class HashtableMyCell
        Inherits Hashtable
        ''' <summary>
        ''' Indexer over the Hashtable. A missing key gives Nothing rather than an error, which the
        ''' neighbour lookups rely on to detect empty positions. Setting a key adds or replaces its
        ''' cell.
        ''' </summary>
        Default Property Seek(Cle As String) As MyCell
            Get
                Return CType(MyBase.Item(Cle), MyCell)
            End Get
            Set(value As MyCell)
                MyBase.Item(Cle) = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the indexer, Add throws if the key is already present, as Hashtable.Add does.
        ''' </summary>
        Public Sub Add(Cle As String, R As MyCell)
            MyBase.Add(Cle, R)
        End Sub
        ''' <summary>
        ''' Deep copy: each cell is cloned through MyCell.Clone, so changing a cell of the copy
        ''' leaves the original table untouched.
        ''' </summary>
        Public Function Clone() As Object
            Dim H As New HashtableMyCell
            For Each Entry As DictionaryEntry In Me
                Dim c As MyCell = CType(Entry.Value, MyCell)
                H.Add(CStr(Entry.Key), CType(c.Clone(), MyCell))
            Next
            Return H
        End Function


    End Class
    ''' <summary>
    ''' One grid cell: its pixel position, its computed value, and the level index and fill it
    ''' receives from Intervals.
    ''' </summary>
    Public Class MyCell
        Public Position As System.Drawing.Point
        Public Valeur As Double
        ''' <summary>
        ''' Index into Intervals, set by AppliquerIntervallesSansRedraw; neighbouring cells are
        ''' compared on this value.
        ''' </summary>
        Public Niveau As Int32
        Public Back As New MyInterieur

        ''' <summary>
        ''' True marks an interior cell. DeleteVoisinsEquivalent sets it to False for border cells,
        ''' and only False cells feed CreatePolygones. With the default of True, a cell counts as
        ''' interior until that pass runs.
        ''' </summary>
        Public IsSameAsVoisin As Boolean = True
        Public Visited As Boolean = False
        Public Removed As Boolean = False
        Public VisitedFrom As New HashtableMyCell


        Public Sub New(V As Double)
            Me.Valeur = V
        End Sub
        ''' <summary>
        ''' Copies every field except VisitedFrom, which the copy starts with empty. The fill is
        ''' cloned, so the two cells do not share it.
        ''' </summary>
        Public Function Clone() As Object
            Dim C As New MyCell(Valeur)
            C.Position = Position
            C.Niveau = Niveau
            C.Back = CType(Back.Clone, MyInterieur)
            C.IsSameAsVoisin = IsSameAsVoisin
            C.Visited = Visited
            C.Removed = Removed
            Return C
        End Function
    End Class

    ''' <summary>
    ''' Runtime state kept out of serialisation. HCell holds the grid cells keyed by position text.
    ''' The network lists are parallel arrays filled by PrepareDistancesReseau. The layer references
    ''' are resolved by OpenCouches from the file names below.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public HCell As New HashtableMyCell
    <NonSerialized()> <NonSerialisable()> Public AllAretesReseau As New MyDijkstra.MyAretes
    <NonSerialized()> <NonSerialisable()> Public AllPointsReseau As New MyTriPointArray
    <NonSerialized()> <NonSerialisable()> Public AllDistancesReseau As New ArrayList
    <NonSerialized()> <NonSerialisable()> Public AllVitessesReseau As New ArrayList
    <NonSerialized()> <NonSerialisable()> Public AllPointsReseauAll As New MyTriPointArray
    <NonSerialized()> <NonSerialisable()> Public AllIndexReseauAll As New ArrayList
    <NonSerialized()> <NonSerialisable()> Public Oc As MyCartes
    <NonSerialized()> <NonSerialisable()> Public mCoucheOri As MyVilles
    <NonSerialized()> <NonSerialisable()> Public mReseau As MyReseaux
    <NonSerialized()> <NonSerialisable()> Public mPolys As MyPolygones
    ''' <summary>
    ''' The target zones: the map itself or one of its polygon layers.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public mPolysCible As MyCoucheFactory


    ''' <summary>
    ''' Persisted settings. The file names pick layers of the parent map by their source file, and
    ''' Bornes holds the limits as a list separated by semicolons, commas or pipes.
    ''' </summary>
    Public ID As String
    Public FichierPolygones As String = ""
    Public FichierPoints As String = ""
    Public FichierReseau As String = ""
    Public FichierPolysCibles As String = ""
    Public mSchema As String = "defaut"
    Public IsReseau As Boolean = False
    Public IsPolysCible As Boolean = True
    Public IsDistance As Boolean = False
    Public IsVitesse As Boolean = False
    Public Vitesse As Double = 90
    Public VarPoids As String = ""
    Public VarVitesseReseau As String = ""
    Public Bornes As String = ""
    ''' <summary>
    ''' Levels of the grid path; a cell's Niveau and a grid polygon's Categorie are indices into
    ''' this list.
    ''' </summary>
    Public Intervals As New MyIntervals
    ''' <summary>
    ''' Size in pixels of the square that draw paints for each cell.
    ''' </summary>
    Public Pas As Int32 = 1

    ''' <summary>
    ''' Ti(k) and Tj(k) give the eight neighbour offsets, filled by the constructor.
    ''' </summary>
    Private Ti(7) As Int32
    Private Tj(7) As Int32
    Private Dij As MyDijkstra
    ''' <summary>
    ''' One outline per point and per limit, in the order SetIsolines requested them, empty outlines
    ''' included.
    ''' </summary>
    Private mIsolines As New List(Of MyTriPointArray)

    ''' <summary>
    ''' Offsets k = 0 to 3 are the four side neighbours (-1,0), (0,-1), (1,0), (0,1); k = 4 to 7 are
    ''' the diagonals (-1,-1), (1,-1), (1,1), (-1,1). The serialisation constructor calls this one,
    ''' so every instance has the tables.
    ''' </summary>
    Public Sub New()
        Ti(0) = -1
        Ti(1) = 0
        Ti(2) = 1
        Ti(3) = 0
        Ti(4) = -1
        Ti(5) = 1
        Ti(6) = 1
        Ti(7) = -1
        Tj(0) = 0
        Tj(1) = -1
        Tj(2) = 0
        Tj(3) = 1
        Tj(4) = -1
        Tj(5) = -1
        Tj(6) = 1
        Tj(7) = 1
    End Sub
    ''' <summary>
    ''' Each tag is optional, and a missing tag keeps the current value. Boolean.Parse and
    ''' Double.Parse throw on text they cannot read. Double.Parse follows the current culture, as
    ''' does Vitesse.ToString in GetXML.
    ''' </summary>
    Public Sub SetXML(It As XPathNodeIterator)
        Dim Xp As XPathNodeIterator
        Xp = It.Current.Select("Schema")
        If Xp.MoveNext Then
            Me.mSchema = Xp.Current.Value
        End If
        Xp = It.Current.Select("IsVitesse")
        If Xp.MoveNext Then
            Me.IsVitesse = Boolean.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("Vitesse")
        If Xp.MoveNext Then
            Me.Vitesse = Double.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("VariablePoids")
        If Xp.MoveNext Then
            Me.VarPoids = Xp.Current.Value
        End If
        Xp = It.Current.Select("VarVitesseReseau")
        If Xp.MoveNext Then
            Me.VarVitesseReseau = Xp.Current.Value
        End If
        Xp = It.Current.Select("IsReseau")
        If Xp.MoveNext Then
            Me.IsReseau = Boolean.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("IsPolysCible")
        If Xp.MoveNext Then
            Me.IsPolysCible = Boolean.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("IsDistance")
        If Xp.MoveNext Then
            Me.IsDistance = Boolean.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("Bornes")
        If Xp.MoveNext Then
            Me.Bornes = Xp.Current.Value
        End If
        Xp = It.Current.Select("FichierPoints")
        If Xp.MoveNext Then
            Me.FichierPoints = Xp.Current.Value
        End If
        Xp = It.Current.Select("FichierReseau")
        If Xp.MoveNext Then
            Me.FichierReseau = Xp.Current.Value
        End If
        Xp = It.Current.Select("FichierPolysCibles")
        If Xp.MoveNext Then
            Me.FichierPolysCibles = Xp.Current.Value
        End If
        ' The FichierIsochrones tag fills FichierPolygones, the output layer's file.
        Xp = It.Current.Select("FichierIsochrones")
        If Xp.MoveNext Then
            Me.FichierPolygones = Xp.Current.Value
        End If


        ' Layers are resolved only if the parent map was already set through SetParentCarte.
        OpenCouches()
    End Sub
    ''' <summary>
    ''' Reads only the display settings (schema, speed and limits) and resolves no layers.
    ''' </summary>
    Public Sub SetXMLStyle(It As XPathNodeIterator)
        Dim Xp As XPathNodeIterator
        Xp = It.Current.Select("Schema")
        If Xp.MoveNext Then
            Me.mSchema = Xp.Current.Value
        End If
        Xp = It.Current.Select("IsVitesse")
        If Xp.MoveNext Then
            Me.IsVitesse = Boolean.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("Vitesse")
        If Xp.MoveNext Then
            Me.Vitesse = Double.Parse(Xp.Current.Value)
        End If
        Xp = It.Current.Select("Bornes")
        If Xp.MoveNext Then
            Me.Bornes = Xp.Current.Value
        End If
    End Sub
    ''' <summary>
    ''' Writes the tags SetXML reads, indented by niveau tabs, with an optional XML declaration in
    ''' front. File names go through Get_Librairie_Dot_Nom_FromFile before they are written.
    ''' </summary>
    Public Function GetXML(IsHeader As Boolean, niveau As Int32) As String
        Dim t As String
        Dim t1 As String
        Dim S As New Text.StringBuilder

        t = ""
        For i As Int32 = 1 To niveau
            t &= vbTab
        Next
        t1 = t & vbTab

        If IsHeader Then
            S.Append("<?xml version='1.0' encoding='UTF-8'?>")
            S.Append(vbCrLf)
            S.Append(vbCrLf)
        End If

        S.Append(t)
        S.Append("<Isochrone Nom='")
        S.Append(Me.ID)
        S.Append("'>")
        S.Append(vbCrLf)

        MyXML.SetBalise(S, niveau + 1, "Schema", Me.mSchema)
        MyXML.SetBalise(S, niveau + 1, "IsVitesse", Me.IsVitesse.ToString)
        MyXML.SetBalise(S, niveau + 1, "Vitesse", Me.Vitesse.ToString)
        MyXML.SetBalise(S, niveau + 1, "VariablePoids", Me.VarPoids)
        MyXML.SetBalise(S, niveau + 1, "VarVitesseReseau", Me.VarVitesseReseau)
        MyXML.SetBalise(S, niveau + 1, "IsReseau", Me.IsReseau.ToString)
        MyXML.SetBalise(S, niveau + 1, "IsPolysCible", Me.IsPolysCible.ToString)
        MyXML.SetBalise(S, niveau + 1, "IsDistance", Me.IsDistance.ToString)
        MyXML.SetBalise(S, niveau + 1, "Bornes", MyXML.GetXMLString(Me.Bornes))
        MyXML.SetBalise(S, niveau + 1, "FichierPoints", MyXML.GetXMLString(Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierPoints)))
        MyXML.SetBalise(S, niveau + 1, "FichierReseau", MyXML.GetXMLString(Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierReseau)))
        MyXML.SetBalise(S, niveau + 1, "FichierPolysCibles", MyXML.GetXMLString(Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierPolysCibles)))
        MyXML.SetBalise(S, niveau + 1, "FichierIsochrones", MyXML.GetXMLString(Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierPolygones)))

        MyXML.SetBaliseFerme(S, niveau, "Isochrone")
        Return S.ToString
    End Function

    ''' <summary>
    ''' Shows the properties dialog for this isochrone. On OK, the settings edited in the dialog's
    ''' copy are taken over and the layers reopened. Any other result returns False and leaves the
    ''' settings unchanged.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Using D As New DessinIsochrone(Me)
            If CType(D, System.Windows.Forms.Form).ShowDialog = System.Windows.Forms.DialogResult.OK Then
                GetProprietesFrom(D.mIso)
                Return True
            End If
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Copies the settings but not ID, Oc, Intervals, Pas or any computed grid, then resolves the
    ''' layers again from the copied file names.
    ''' </summary>
    Public Sub GetProprietesFrom(C As MyIsochrone)
        Me.mSchema = C.mSchema
        Me.IsPolysCible = C.IsPolysCible
        Me.IsReseau = C.IsReseau
        Me.IsVitesse = C.IsVitesse
        Me.Vitesse = C.Vitesse
        Me.IsDistance = C.IsDistance
        Me.Bornes = C.Bornes
        Me.VarPoids = C.VarPoids
        Me.VarVitesseReseau = C.VarVitesseReseau

        Me.FichierPolygones = C.FichierPolygones
        Me.FichierPoints = C.FichierPoints
        Me.FichierReseau = C.FichierReseau
        Me.FichierPolysCibles = C.FichierPolysCibles
        Me.OpenCouches()
    End Sub
    ''' <summary>
    ''' Each search compares file names without regard to case and keeps the last matching layer,
    ''' because the loops do not stop at the first match. When nothing matches, the previous
    ''' reference is left as it was.
    ''' </summary>
    Private Sub OpenCouches()
        Dim IsFind As Boolean
        If Me.Oc IsNot Nothing Then
            For Each D As DictionaryEntry In Me.Oc.Points
                Dim Vs As MyVilles = CType(D.Value, MyVilles)
                If Vs.FichierSourceMSH.ToUpper = Me.FichierPoints.ToUpper Then
                    Me.mCoucheOri = Vs
                End If
            Next
            For Each D As DictionaryEntry In Me.Oc.Reseaux
                Dim Rx As MyReseaux = CType(D.Value, MyReseaux)
                If Rx.FichierSourceMSH.ToUpper = Me.FichierReseau.ToUpper Then
                    Me.mReseau = Rx
                End If
            Next
            IsFind = False
            ' The map itself takes priority as target: the polygon layers are searched only if its
            ' own source file does not match.
            If Me.Oc.FichierSourceMSH IsNot Nothing Then
                If Me.Oc.FichierSourceMSH.ToUpper = Me.FichierPolysCibles.ToUpper Then
                    Me.mPolysCible = Oc
                    IsFind = True
                End If
            End If
            If Not IsFind Then
                For Each D As DictionaryEntry In Me.Oc.Polygones
                    Dim Pss As MyPolygones = CType(D.Value, MyPolygones)
                    If Pss.FichierSourceMSH.ToUpper = Me.FichierPolysCibles.ToUpper Then
                        Me.mPolysCible = Pss
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must come before SetXML or GetProprietesFrom, as OpenCouches does nothing while Oc is
    ''' Nothing.
    ''' </summary>
    Public Sub SetParentCarte(Cs As MyCartes)
        Oc = Cs
    End Sub
    ''' <summary>
    ''' Needs mCoucheOri and Oc resolved, and in target mode mPolysCible too. For each point and
    ''' each limit it fetches one outline and writes one row per non-empty outline to a temporary
    ''' table.
    ''' </summary>
    Public Sub SetIsolines()
        Me.mIsolines.Clear()
        ' Separators are unified and the field itself is rewritten. For example, "10,20|30"
        ' becomes "10;20;30". An empty Bornes gives one empty field, which Double.Parse rejects.
        Bornes = Me.Bornes.Replace(",", ";").Replace("|", ";")
        Dim Ss() As String = Bornes.Split(";")
        ' The array holds one more slot than there are limits, and slot 0 stays 0.
        Dim Valeurs(Ss.Length) As Double
        Valeurs(0) = 0.0
        ' The registered bounds are 0, each limit, then the highest limit plus one. For "10;20;30"
        ' they are 0, 10, 20, 30 and 31.
        Dim B As New MyBorne(False)
        B.TypeIntervalle = MyBorne.TypeIntervalleEnum.Valeur
        B.Add(New MyBorneValue(0.0, 0.0))
        For ib As Int32 = 0 To Ss.Length - 1
            Valeurs(ib + 1) = Double.Parse(Ss(ib))
            B.Add(New MyBorneValue(Double.Parse(Ss(ib)), 0.0))
        Next
        B.Add(New MyBorneValue(Stats.Max(Valeurs) + 1.0, 0.0))
        MyBornes.Instance.Add("ISOCHRONES", B)

        ' The service works in longitudes and latitudes, so points go out through this projection
        ' and outlines come back into the map's projection.
        Dim Pr2 As GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1019)
        Pr2.TypeCoord = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        Dim IG As MyNetIsolineFactory = MyNetIsolineFactory.GetInstance(Geocodage.MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST)
        ' The weight column is used only if the variable exists and is numeric; otherwise every
        ' point keeps weight 1.
        Dim iPoids As Int32 = -1
        If mCoucheOri.TableSELRAZO IsNot Nothing Then
            If mCoucheOri.TableSELRAZO.VariablesAttributs.VariableExiste(Me.VarPoids) Then
                If MyVariable.IsTypeNumeric(CType(mCoucheOri.TableSELRAZO.VariablesAttributs.Variable(Me.VarPoids), MyVariable).mType) Then
                    iPoids = mCoucheOri.TableSELRAZO.VariablesAttributs.IndiceVariable(Me.VarPoids)
                End If
            End If
        End If
        Dim Nom As String = Selrazo.Config.Fonctions.GetValideNomFichier(Me.ID)
        ' Output mode: any layer with the same name is removed from the map before a fresh polygon
        ' layer is set up.
        If Not Me.IsPolysCible Then
            Oc.mListeCouches.Remove(Nom)
            Me.mPolys = New Couches.MyPolygones
            mPolys.SchemaDeCouleurs = Me.mSchema
            mPolys.Projection = CType(Oc.Projection.Clone, GeoProjections.IProjection)
            mPolys.SetParentCarte(Me.Oc)
            mPolys.ValueType = Fonctions.TypeValeur.Categorielle
            mPolys.NomCouche = Nom
        End If
        Oc.onDemarreProgress()
        ' One progress step per point and limit.
        Oc.onInitialiseProgressBar(Ss.Length * mCoucheOri.Count)
        Oc.onProgressInfoText("Construction des courbes de niveau")
        ' The temporary table has the points table's variables plus NIVEAU, MINI and MAXI.
        ' DeltaIndexVar counts only the ones that were added (0 to 3), which is how far each
        ' source row must grow.
        Dim mVarCat As MyVariables = CType(mCoucheOri.TableSELRAZO.VariablesAttributs.Clone, MyVariables)
        Dim IndexExistVar As Int32 = mVarCat.Count

        If Not mVarCat.VariableExiste("NIVEAU") Then mVarCat.Add("NIVEAU", MyVariable.TypeDeVariable.Int32, "0", "")
        If Not mVarCat.VariableExiste("MINI") Then mVarCat.Add("MINI", MyVariable.TypeDeVariable.Numeric, "0 mn", "")
        If Not mVarCat.VariableExiste("MAXI") Then mVarCat.Add("MAXI", MyVariable.TypeDeVariable.Numeric, "0 mn", "")
        Dim IndexMaxVar As Int32 = mVarCat.Count
        Dim DeltaIndexVar As Int32 = IndexMaxVar - IndexExistVar


        Dim pvN As Int32 = mVarCat.IndiceVariable("NIVEAU")
        Dim pvMi As Int32 = mVarCat.IndiceVariable("MINI")
        Dim pvMa As Int32 = mVarCat.IndiceVariable("MAXI")
        Dim T As New MyTable
        Dim VarCat As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
        T.NouveauFichier = VarCat
        T.InitTab(mVarCat)

        For i As Int32 = 0 To Me.mCoucheOri.Count - 1
            Dim V As MyVille = CType(Me.mCoucheOri.Item(i), MyVille)
            Dim PVille As MyTriPoint = V.GetPosition
            PVille = PVille.GetTransfromProjection(Me.Oc.Projection, Pr2)
            Dim Poids As Double = 1
            If iPoids > -1 Then
                ' Cell columns are numbered from 1, hence iPoids + 1. A non-numeric cell leaves
                ' the weight at 1.
                Dim sPoids As String = CStr(Me.mCoucheOri.TableSELRAZO.Cell(V.IndexPostionDansFichier, iPoids + 1))
                If IsNumeric(sPoids) Then
                    Poids = CDbl(sPoids)
                End If
            End If
            ' Limits are taken from last to first. With ascending limits, the widest outline comes
            ' first, and each smaller one can be cut out of the polygon built just before.
            For n As Int32 = Ss.Length - 1 To 0 Step -1
                Dim lim As Int32 = 30
                ' TryParse replaces lim with the parsed value, and with 0 when the text is not an
                ' integer.
                Int32.TryParse(Ss(n), lim)
                ' The limit is scaled by the point's weight: a limit of 20 with weight 1.5 asks
                ' for 30. CInt rounds halves to even.
                Dim mLimit As Int32 = CInt(lim * Poids)
                Try
                    ' Latitude (Y) is passed before longitude (X). On failure, the temporary file
                    ' is deleted, the points table closed and the progress ended before the error
                    ' is rethrown.
                    IG.ChercheIsoline(PVille.Y.ToString, PVille.X.ToString, mLimit, Me.IsDistance)
                Catch ex As Exception
                    T.EffaceFichier()
                    mCoucheOri.TableSELRAZO.CloseTable()
                    Oc.onFinProgress()
                    Throw ex
                End Try

                Dim mIso As New MyTriPointArray
                ' Each returned point is taken back into the map's projection, and the bounds are
                ' computed once after all points are added.
                For j As Int32 = 0 To IG.Isoline.Count - 1
                    Dim PtPoly As MyTriPoint = IG.Isoline(j).GetTransfromProjection(Pr2, Oc.Projection)
                    mIso.AddSansBounds(PtPoly)
                Next
                mIso.CalculBounds()

                Me.mIsolines.Add(mIso)


                Dim mPoly As MyPolygone
                Dim pFlush As MyPolygone
                ' Polygons are built only in output mode, and never for an empty outline.
                If Not Me.IsPolysCible And mIso.Count > 0 Then
                    mPoly = New MyPolygone
                    mPoly.ParentCarte = Me.Oc
                    mPoly.Parent = Me.mPolys
                    mPoly.Identifiant = "Item " & Me.mPolys.Count.ToString
                    mPoly.IsDessine = True
                    mPoly.Categorie = Ss(n)

                    'Trace Polygone
                    For j As Int32 = 0 To mIso.Count - 1
                        mPoly.mPts("1").AddPointSansRedim(mIso(j), -1, False)
                    Next
                    mPoly.mPts("1").CalculCentre()

                    'Trace Flush
                    If n < Ss.Length - 1 Then
                        ' A local declared without an initialiser in VB keeps its value between
                        ' loop passes, so pFlush is still the polygon built for the previous
                        ' limit. The current outline is added to it as part 2, flagged as excluded
                        ' and reversed if clockwise. The first limit of each point has no previous
                        ' polygon and skips this.
                        For j As Int32 = 0 To mIso.Count - 1
                            pFlush.mPts("2").AddPointSansRedim(mIso(j), -1, False)
                        Next
                        pFlush.mPts("2").CalculCentre()
                        With pFlush.mPts("2")
                            .IsExclude = True
                            .mOp.ClockWise = .mOp.IsOrientedClockwise
                            If .mOp.ClockWise Then
                                .mOp.Reverse()
                                .mOp.ClockWise = Not .mOp.ClockWise
                            End If
                        End With
                    End If

                    Dim T1 As MyTriPointArray = mIso.Clone
                    mPolys.Add(mPoly)
                    ' Keeps this polygon for the next, smaller limit.
                    pFlush = mPoly
                    Me.Oc.onPerformStep()
                Else
                    Dim T1 As MyTriPointArray = Nothing

                End If
                ' NIVEAU gets the limit's index, MINI that limit, and MAXI the limit before it, or
                ' "0" for the first. For limits "10;20;30" and n = 1, the row gets 1, 20 and 10.
                If mIso.Count > 0 Then
                    Dim R As String()
                    R = Me.mCoucheOri.TableSELRAZO.RecupLigneTexte(V.IndexPostionDansFichier)
                    ' Widens the source row by the added variables so the indices from mVarCat
                    ' fit.
                    ReDim Preserve R(R.Length + DeltaIndexVar - 1)
                    R(pvN) = CStr(n)
                    R(pvMi) = Ss(n)
                    If n > 0 Then
                        R(pvMa) = Ss(n - 1)
                    Else
                        R(pvMa) = "0"
                    End If
                    mVarCat.SetValues(R)
                    T.RempliTab(mVarCat, True)
                End If
            Next
        Next
        T.RempliFin()
        T.CloseTable()
        mCoucheOri.TableSELRAZO.CloseTable()
        Oc.onFinProgress()
        ' Output mode: the layer is saved, the temporary table is copied beside its file and
        ' attached, and categories are built on MINI.
        If Not Me.IsPolysCible Then
            Dim NF As String
            NF = Selrazo.Config.Fonctions.RenvoiFichier(Me.FichierPolygones, ".selrazo", False)
            Oc.mListeCouches.Add(mPolys.NomCouche, mPolys)
            mPolys.SauverMSH(NF)

            mPolys.SetParentCarte(Me.Oc)
            If System.IO.File.Exists(NF) Then
                ' The last four characters of NF, a dot and a three-letter extension, are
                ' replaced. For example, "zones.msh" becomes "zones.selrazo".
                Dim vNF As String = NF.Remove(NF.Length - 4) & ".selrazo"
                System.IO.File.Copy(VarCat, vNF, True)
                mPolys.TableSELRAZO = New MyTable
                mPolys.TableSELRAZO.Fichier = vNF
                mPolys.Variables.AddImport(mPolys.TableSELRAZO.VariablesAttributs)
                mPolys.SetCategorieVar("MINI", False, False)
                CType(mPolys, IDiscretisable).SchemaDeCouleurs = mSchema
                mPolys.AppliquerCategoriesSansRedraw()
                mPolys.ReBuildSpatialIndex()
            End If
            mPolys.ReDrawIA()
            Me.Oc.RedrawBMPFinal()
            Me.Oc.Invalidate()
        Else
            ' Target mode: each target zone gets the level of the smallest limit whose outline
            ' contains its centroid.
            Dim VarCat1 As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_PolyCible", "selrazo")

            Dim T1 As New MyTable
            T1.NouveauFichier = VarCat1
            mVarCat = CType(mPolysCible.TableSELRAZO.VariablesAttributs.Clone, MyVariables)
            IndexExistVar = mVarCat.Count
            If Not mVarCat.VariableExiste("NIVEAU") Then mVarCat.Add("NIVEAU", MyVariable.TypeDeVariable.Int32, "0", "")
            If Not mVarCat.VariableExiste("MINI") Then mVarCat.Add("MINI", MyVariable.TypeDeVariable.Numeric, "0 mn", "")
            If Not mVarCat.VariableExiste("MAXI") Then mVarCat.Add("MAXI", MyVariable.TypeDeVariable.Numeric, "0 mn", "")
            IndexMaxVar = mVarCat.Count
            DeltaIndexVar = IndexMaxVar - IndexExistVar
            T1.InitTab(mVarCat)
            pvN = mVarCat.IndiceVariable("NIVEAU")
            pvMi = mVarCat.IndiceVariable("MINI")
            pvMa = mVarCat.IndiceVariable("MAXI")

            For ip As Int32 = 0 To Me.mPolysCible.Count - 1
                Dim mX As Double = 0
                Dim mY As Double = 0
                Dim Cg As GeoProjections.MyTriPoint
                ' The target is either the map itself or a polygon layer, whose items have
                ' different types. Both open their points on demand and take the centroid of the
                ' part chosen by GetMajeurPointsIndex.
                If TypeOf (mPolysCible) Is Base.MyCartes Then
                    Dim My1 As Carte.Base.MyCarte = CType(mPolysCible.Item(ip), Base.MyCarte)
                    If Not My1.IsOpenPTS Then My1.OpenPTS()
                    If My1.mPts.Count > 0 Then
                        Cg = My1.mPts(My1.GetMajeurPointsIndex).mOp.Centroid
                    End If
                Else
                    Dim My1 As Couches.MyPolygone = CType(mPolysCible.Item(ip), Couches.MyPolygone)
                    If Not My1.IsOpenPTS Then My1.OpenPTS()
                    If My1.mPts.Count > 0 Then
                        Cg = My1.mPts(My1.GetMajeurPointsIndex).mOp.Centroid
                    End If
                End If

                Dim Ls() As String
                ' Table rows are numbered from 1, items from 0.
                Ls = Me.mPolysCible.TableSELRAZO.RecupLigneTexte(ip + 1)
                ReDim Preserve Ls(Ls.Length + DeltaIndexVar - 1)

                ' Starts above every real level, with empty MINI and MAXI, so a zone reached by no
                ' outline keeps NIVEAU equal to the number of limits. With three limits, that is
                ' 3.
                Ls(pvN) = Ss.Length.ToString
                Ls(pvMi) = ""
                Ls(pvMa) = ""

                ' Column indices come from the points table T, shifted to 0-based for the arrays
                ' RecupLigneTexte returns.
                Dim [iN] As Int32 = T.IndiceVar("NIVEAU") - 1
                Dim iMi As Int32 = T.IndiceVar("MINI") - 1
                Dim iMa As Int32 = T.IndiceVar("MAXI") - 1
                If Cg IsNot Nothing Then
                    ' Of the isolines of every point that contain the centroid, the one of the
                    ' smallest level gives the polygon its row values (rows numbered from 1).
                    For ix As Int32 = Me.mIsolines.Count - 1 To 0 Step -1
                        If Me.mIsolines(ix).IsVisible(Cg) Then
                            Dim Li() As String = T.RecupLigneTexte(ix + 1)
                            ' Only a strictly smaller level replaces the current one. With three
                            ' limits, a centroid inside outlines of levels 2 and 0 ends at 0,
                            ' whatever order they are met in.
                            If CInt(Li([iN])) >= CInt(Ls(pvN)) Then Continue For
                            Ls(pvN) = Li([iN])
                            Ls(pvMi) = Li(iMi)
                            Ls(pvMa) = Li(iMa)
                        End If
                    Next
                End If

                mVarCat.SetValues(Ls)
                T1.RempliTab(mVarCat, True)

            Next

            T1.RempliFin()
            T1.CloseTable()
            mPolysCible.TableSELRAZO.CloseTable()

            ' The new table replaces the target's data file. Its variables are then re-imported
            ' and categories rebuilt on MINI with the chosen schema.
            System.IO.File.Copy(VarCat1, Me.mPolysCible.TableSELRAZO.Fichier, True)
            mPolysCible.TableSELRAZO.Fichier = mPolysCible.TableSELRAZO.Fichier
            Me.mPolysCible.Variables.AddImport(mPolysCible.TableSELRAZO.VariablesAttributs)
            mPolysCible.SetCategorieVar("MINI", False, False)
            CType(mPolysCible, IDiscretisable).SchemaDeCouleurs = mSchema
            mPolysCible.AppliquerCategoriesSansRedraw()
            mPolysCible.ReDrawIA()
            Oc.RedrawBMPFinal()
            Oc.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Target mode writes each cell's value into a CHALANDISE column of the map's table. Otherwise,
    ''' each cell gets the level and fill of the interval its value falls in.
    ''' </summary>
    Public Sub AppliquerIntervallesSansRedraw()
        If Me.IsPolysCible Then
            Dim Nom As String = "CHALANDISE"
            Dim Alias1 As String = "Variable de calcul de la zone de chalandise"
            Dim tmp As String = Selrazo.Config.Fonctions.RenvoiFichier("TEMP.Isochrones.selrazo", ".selrazo", False)
            ' The temporary file is deleted first so the new table starts empty.
            System.IO.File.Delete(tmp)
            Dim T As New MyTable
            T.NouveauFichier = tmp
            Dim V As MyVariables = Oc.TableSELRAZO.VariablesAttributs
            If V.IsNouvelleVariable(Nom) Then
                V.Add(Nom, MyVariable.TypeDeVariable.Numeric, "# ##0", Alias1)
            End If
            Dim Index As Int32 = V.IndiceVariable(Nom)
            T.InitTab(V)
            Dim x0 As Int32 = Oc.IDIndex
            Dim Ls() As String
            ' Table rows are numbered from 1 and looked up in HCell under the row number as text
            ' ("1", "2" and so on). A row shorter than the variable list is padded.
            For i As Int32 = 1 To Oc.TableSELRAZO.N
                Ls = Oc.TableSELRAZO.RecupLigneTexte(i)
                If Ls.Length < V.Count Then
                    ReDim Preserve Ls(V.Count - 1)
                End If
                Ls(Index) = CStr(Me.HCell(CStr(i)).Valeur)
                V.SetValues(Ls)
                T.RempliTab(V, True)
            Next
            Oc.TableSELRAZO.CloseTable()
            T.RempliFin()
            T.CloseTable()
            ' The rebuilt table is copied over the map's data file, shown and rebound, and
            ' CHALANDISE becomes the map's value variable.
            Oc.CarteControl.onCopieFicSansDecomp(tmp, Oc.TableSELRAZO.Fichier, "")
            Oc.CarteControl.onAfficheDonnees(Me, Oc.TableSELRAZO.Fichier)
            Oc.CarteControl.DCBind()
            Oc.CarteControl.DataBind(False)
            Oc.SetValeurVar(Nom, True, False)
        Else
            For Each Entry As DictionaryEntry In Me.HCell
                Dim Cel As MyCell = CType(Entry.Value, MyCell)
                ' The first interval with VraiMin <= Valeur < VraiMax wins. A value equal to the
                ' top bound of the last interval, or outside every interval, matches none and
                ' keeps its previous fill and level.
                For Nv As Int32 = 0 To Me.Intervals.Count - 1
                    Dim XMin As Double = Me.Intervals(Nv).Stat.VraiMin
                    Dim XMax As Double = Me.Intervals(Nv).Stat.VraiMax
                    If Cel.Valeur >= XMin And Cel.Valeur < XMax Then
                        Cel.Back = CType(Me.Intervals.mLegends(Nv).mLeg.Back.Interieur.Clone, MyInterieur)
                        Cel.Niveau = Nv
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Drops the grid and the network arrays; AllPointsReseauAll and AllIndexReseauAll are not
    ''' cleared.
    ''' </summary>
    Public Sub ClearGrille()
        Me.HCell.Clear()
        Me.AllAretesReseau.Clear()
        Me.AllPointsReseau.Clear()
        Me.AllDistancesReseau.Clear()
        Me.AllVitessesReseau.Clear()
        GC.Collect()
    End Sub
    Public Sub ConstruitZoneChalandise()
    End Sub
    Public Sub ConstruireGrille()


    End Sub
    ''' <summary>
    ''' Result: AllDistancesReseau(j) is the smallest value, over all points, of the access distance
    ''' to the nearest node plus the network path to node j.
    ''' </summary>
    Public Sub PrepareDistancesReseau()
        Dij = New MyDijkstra(Me.mReseau, False)
        Dij.SetValeurs(Me.mReseau, -1, -1)

        mReseau.OpenPTS()
        mReseau.OpenPTSItems()


        Me.AllAretesReseau.Clear()
        Me.AllPointsReseau.Clear()
        Me.AllDistancesReseau.Clear()
        Me.AllVitessesReseau.Clear()
        ' Each network item becomes one edge from the first to the last vertex of its first part.
        ' Endpoints are added once, and AllPointsReseau, AllDistancesReseau and AllVitessesReseau
        ' stay index-aligned, each node starting at Double.MaxValue and speed 90.
        For Each Re As MyReseau In Me.mReseau
            Dim T As MyTriPointArray = Re.mPts(0).mOp
            If T IsNot Nothing Then
                Me.AllAretesReseau.Add(New MyDijkstra.MyArete(Me.AllAretesReseau.Count, T.Item(0), T.Item(T.Count - 1)))

                If Not Me.AllPointsReseau.Contains(T.Item(0)) Then
                    Me.AllPointsReseau.Add(T.Item(0))
                    Me.AllDistancesReseau.Add(Double.MaxValue)
                    Me.AllVitessesReseau.Add(90)
                End If
                If Not Me.AllPointsReseau.Contains(T.Item(T.Count - 1)) Then
                    Me.AllPointsReseau.Add(T.Item(T.Count - 1))
                    Me.AllDistancesReseau.Add(Double.MaxValue)
                    Me.AllVitessesReseau.Add(90)
                End If
            End If
        Next

        ' The speed column is used only if the variable exists and is numeric; otherwise the index
        ' stays -1.
        Dim iVit As Int32 = -1
        If mReseau.TableSELRAZO IsNot Nothing Then
            If mReseau.TableSELRAZO.VariablesAttributs.VariableExiste(Me.VarVitesseReseau) Then
                If MyVariable.IsTypeNumeric(CType(mReseau.TableSELRAZO.VariablesAttributs.Variable(Me.VarVitesseReseau), MyVariable).mType) Then
                    iVit = mReseau.TableSELRAZO.VariablesAttributs.IndiceVariable(Me.VarVitesseReseau)
                End If
            End If
        End If

        For i As Int32 = 0 To Me.mCoucheOri.Count - 1
            Dim V As MyVille = CType(Me.mCoucheOri(i), MyVille)
            Dim PVille As MyTriPoint = V.GetPosition
            Me.mReseau.OpenPTS()
            ' Access leg: from the point to the nearest node, converted by DistanceReelleFromPTBox
            ' with Vitesse and IsVitesse.
            Dim PV As MyTriPoint = Carte.Base.MyIntersection.GetNearestPoint(PVille, Me.AllPointsReseau)
            Dim Dist1 As Double = Carte.Base.MyIntersection.DistanceReelleFromPTBox(PVille, PV, Me.Vitesse, Me.IsVitesse, Me.Oc)
            ' Runs Dijkstra from that node. Afterwards, each node's sommet, looked up by the
            ' point's text, holds its path.
            Dij.SetCheminDijkstra(PV, Me.AllPointsReseau(0), -1, iVit, False, False, True)
            For j As Int32 = 0 To Me.AllPointsReseau.Count - 1
                Dij.SommetMinimum = CType(Dij.mSommets.Item(Me.AllPointsReseau(j).ToString), MyDijkstra.MySommet)
                Dim Dist2ptchemin As Double = Dij.GetValeurChemin(Dij.SommetMinimum.Chemin) + Dist1
                ' Keeps the minimum over points: a node at 12 from the first point and 8 from the
                ' second ends at 8.
                If Me.AllDistancesReseau(j) > Dist2ptchemin Then
                    Me.AllDistancesReseau(j) = Dist2ptchemin
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Cell values in the hashtable's enumeration order, which does not follow the keys.
    ''' </summary>
    Private Function GetTableau() As Double()

        Dim Ls As New Collections.ArrayList
        For Each Ent As DictionaryEntry In Me.HCell
            Dim mcell As MyCell = CType(Ent.Value, MyCell)
            Ls.Add(mcell.Valeur)
        Next

        Dim Ts(Ls.Count - 1) As Double
        For i As Int32 = 0 To Ls.Count - 1
            Ts(i) = CDbl(Ls.Item(i))
        Next
        Return Ts
    End Function
    ''' <summary>
    ''' Marks border cells whose keys are "i,j". A cell is a border cell when a neighbour has a
    ''' different level, or when a neighbour position missing from HCell falls outside the map's
    ''' outline. A missing neighbour inside the map does not count.
    ''' </summary>
    Public Sub DeleteVoisinsEquivalent()
        Dim mPts As MyTriPointArray = Oc.GetAllPoints
        For Each Ent As DictionaryEntry In Me.HCell
            Dim cellule As MyCell = CType(Ent.Value, MyCell)
            Dim Cle As String = CStr(Ent.Key)
            Dim sCle() As String = Cle.Split(",")
            Dim i, j As Int32
            i = CInt(sCle(0))
            j = CInt(sCle(1))
            Dim IsNotVoisin As Boolean = True
            For k As Int32 = 0 To 7
                If IsNotVoisin Then
                    Dim cj As MyCell
                    cj = Me.HCell(CStr(i + Ti(k)) & "," & CStr(j + Tj(k)))
                    If cj IsNot Nothing Then
                        If cj.Niveau = cellule.Niveau Then
                        Else
                            IsNotVoisin = False
                            Exit For
                        End If
                    Else
                        ' The pixel position is converted to map coordinates so it can be tested
                        ' against the map outline.
                        Dim ptr As MyTriPoint = Oc.GetReelCoordonneesFromPTPBox(New PointF(i + Ti(k), j + Tj(k)))
                        If Not mPts.IsVisible(ptr) Then
                            IsNotVoisin = False
                            Exit For
                        End If
                    End If
                End If
            Next

            cellule.IsSameAsVoisin = IsNotVoisin

            ' A border cell with exactly one neighbour of its own level is marked interior again,
            ' so it stays out of the contour walk. The counter counts same-level neighbours.
            If Not cellule.IsSameAsVoisin Then

                Dim NbVoisinNiveauSup As Int32 = 0
                For k As Int32 = 0 To 7
                    Dim cj As MyCell = Me.HCell(CStr(i + Ti(k)) & "," & CStr(j + Tj(k)))
                    If cj IsNot Nothing Then
                        If cj.Niveau = cellule.Niveau Then
                            NbVoisinNiveauSup += 1
                        End If
                    End If
                Next
                If NbVoisinNiveauSup = 1 Then cellule.IsSameAsVoisin = True


            End If
        Next


    End Sub
    ''' <summary>
    ''' Returns True as soon as one of the eight positions around C has no cell. Keys are built from
    ''' Position here, not from the hashtable key.
    ''' </summary>
    Private Function HasVoisinVierge(C As MyCell) As Boolean
        For k As Int32 = 0 To 7
            Dim cj As MyCell
            Dim Cle As String
            Cle = (C.Position.X + Ti(k)).ToString & "," & (C.Position.Y + Tj(k)).ToString
            cj = Me.HCell(Cle)
            If cj Is Nothing Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Empty when C touches an empty position; otherwise, the border neighbours one level above C.
    ''' </summary>
    Private Function GetVoisinNiveauSuperieur(C As MyCell) As HashtableMyCell
        Dim Res As New HashtableMyCell
        If HasVoisinVierge(C) Then
            Return Res
        Else
            For k As Int32 = 0 To 7
                Dim cj As MyCell
                Dim Cle As String
                Cle = (C.Position.X + Ti(k)).ToString & "," & (C.Position.Y + Tj(k)).ToString
                cj = Me.HCell(Cle)
                If cj IsNot Nothing Then
                    If cj.Niveau = C.Niveau + 1 And Not cj.IsSameAsVoisin Then
                        Res.Add(Cle, cj)
                    End If
                End If
            Next
        End If
        Return Res

    End Function
    ''' <summary>
    ''' Replaces any layer of the same name with a new one and adds one polygon per level, from the
    ''' highest index down. It then saves the layer, adds NIVEAU, MINI and MAXI, and categorises on
    ''' NIVEAU. Depends on DeleteVoisinsEquivalent having set IsSameAsVoisin.
    ''' </summary>
    Public Sub CreatePolygones()

        Dim Nom As String = Selrazo.Config.Fonctions.GetValideNomFichier(Me.ID)
        Oc.mListeCouches.Remove(Nom)
        Me.mPolys = New Couches.MyPolygones
        mPolys.SchemaDeCouleurs = Me.mSchema
        mPolys.Projection = CType(Oc.Projection.Clone, GeoProjections.IProjection)
        mPolys.SetParentCarte(Me.Oc)
        mPolys.ValueType = Fonctions.TypeValeur.Categorielle

        mPolys.NomCouche = Nom


        For i As Int32 = Intervals.Count - 1 To 0 Step -1
            Me.CreatePolygones(i)
        Next

        Oc.mListeCouches.Add(mPolys.NomCouche, mPolys)
        mPolys.SauverMSH(Selrazo.Config.Fonctions.RenvoiFichier(Me.FichierPolygones, ".selrazo", False))
        mPolys.SetParentCarte(Me.Oc)
        AddVariablesPolygones()
        Dim index As Int32 = mPolys.TableSELRAZO.VariablesAttributs.IndiceVariable("NIVEAU")
        mPolys.SetCategorieVar("NIVEAU", False, False)
        mPolys.AppliquerCategoriesSansRedraw()
        Oc.RedrawPolygones(False)
        Oc.RedrawBMPFinal()
        Me.Oc.Invalidate()

    End Sub
    ''' <summary>
    ''' The cells of one level, under their "x,y" keys.
    ''' </summary>
    Public Function GetHCell(Niveau As Int32) As HashtableMyCell
        ' A new table sharing the cell objects: removing keys from it, as NettoyeContour does,
        ' leaves HCell as it was.
        Dim H As New HashtableMyCell
        For Each Ent As DictionaryEntry In Me.HCell
            If CType(Ent.Value, MyCell).Niveau = Niveau Then H.Add(CStr(Ent.Key), CType(Ent.Value, MyCell))
        Next
        Return H
    End Function
    ''' <summary>
    ''' One polygon of mPolys for a level: its border cells (those not IsSameAsVoisin), walked from
    ''' neighbour to nearest neighbour, cleaned by NettoyeContour and taken back to map coordinates.
    ''' </summary>
    Public Sub CreatePolygones(Niveau As Int32)
        Dim HCellNiveau As HashtableMyCell = Me.GetHCell(Niveau)
        Dim Bord As New List(Of MyCell)
        For Each Ent As DictionaryEntry In HCellNiveau
            If Not CType(Ent.Value, MyCell).IsSameAsVoisin Then Bord.Add(CType(Ent.Value, MyCell))
        Next
        ' Fewer than three border cells cannot form a polygon.
        If Bord.Count < 3 Then Exit Sub
        Dim Contour As New ArrayList
        Dim C As MyCell = Bord(0)
        Bord.RemoveAt(0)
        Contour.Add(C)
        ' Greedy walk: from the current cell, go to the nearest unused border cell by squared
        ' distance, taking the first one on ties. The starting cell follows hashtable enumeration
        ' order, and the cost grows with the square of the border size.
        While Bord.Count > 0
            Dim iMin As Int32 = 0
            Dim dMin As Double = Double.MaxValue
            For i As Int32 = 0 To Bord.Count - 1
                Dim d As Double = (Bord(i).Position.X - C.Position.X) ^ 2 + (Bord(i).Position.Y - C.Position.Y) ^ 2
                If d < dMin Then dMin = d : iMin = i
            Next
            C = Bord(iMin)
            Bord.RemoveAt(iMin)
            Contour.Add(C)
        End While
        Contour = NettoyeContour(Contour, HCellNiveau)
        Dim mPoly As New MyPolygone
        mPoly.ParentCarte = Me.Oc
        mPoly.Parent = Me.mPolys
        mPoly.Identifiant = "Item " & Me.mPolys.Count.ToString
        mPoly.IsDessine = True
        mPoly.Categorie = Niveau.ToString
        For Each Cell As MyCell In Contour
            ' Cell positions are pixel positions, converted here to map coordinates.
            mPoly.mPts("1").AddPointSansRedim(Oc.GetReelCoordonneesFromPTPBox(New PointF(Cell.Position.X, Cell.Position.Y)), -1, False)
        Next
        mPoly.mPts("1").CalculCentre()
        mPolys.Add(mPoly)
    End Sub
    ''' <summary>
    ''' Adds NIVEAU, MINI and MAXI to the new layer's table. The MINI and MAXI format shows minutes
    ''' when IsVitesse is set and kilometres otherwise.
    ''' </summary>
    Private Sub AddVariablesPolygones()

        Dim mMaxi As String

        With CType(Me.mPolys, MyCoucheFactory)
            Dim mVar As MyVariables = CType(.TableSELRAZO.VariablesAttributs, MyVariables)

            mVar.Add("NIVEAU", MyVariable.TypeDeVariable.C, "", "", 2)
            If Me.IsVitesse Then
                mMaxi = "0 mn"
            Else
                mMaxi = "0 Km"
            End If

            mVar.Add("MINI", MyVariable.TypeDeVariable.Numeric, mMaxi, "")
            mVar.Add("MAXI", MyVariable.TypeDeVariable.Numeric, mMaxi, "")

            Dim iNiv As Int32 = mVar.IndiceVariable("NIVEAU")
            Dim iMini As Int32 = mVar.IndiceVariable("MINI")
            Dim iMaxi As Int32 = mVar.IndiceVariable("MAXI")
            Dim T As New MyTable
            Dim VarCat As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
            T.NouveauFichier = VarCat
            T.InitTab(mVar)

            For i As Int32 = 1 To .TableSELRAZO.N
                ' Each row's polygon, found by its position in the file, carries in Categorie the
                ' level that CreatePolygones(Niveau) set, and that level selects the interval
                ' bounds.
                Dim P As MyPolygone = CType(.ItemByPositionDansFichier(i), MyPolygone)
                Dim Ls() As String
                Ls = .TableSELRAZO.RecupLigneTexte(i)
                ' Rows grow by exactly three fields, one for each variable added above.
                ReDim Preserve Ls(Ls.Length + 2)
                Dim n As Int32
                n = Int32.Parse(P.Categorie)
                Ls(iNiv) = P.Categorie
                Ls(iMini) = CStr(Intervals(n).Stat.VraiMin)
                Ls(iMaxi) = CStr(Intervals(n).Stat.VraiMax)
                mVar.SetValues(Ls)
                T.RempliTab(mVar, True)
            Next

            T.RempliFin()
            T.CloseTable()
            .TableSELRAZO.CloseTable()
            ' The temporary table replaces the layer's data file and is then deleted. The layer is
            ' reactivated and the data view reopened on it.
            System.IO.File.Copy(VarCat, .TableSELRAZO.Fichier, True)
            System.IO.File.Delete(VarCat)

            .TableSELRAZO.Fichier = .TableSELRAZO.Fichier
            .Variables.AddImport(.TableSELRAZO.VariablesAttributs)
            .ActiverCouche()
            Oc.CarteControl.DataBind(False)
            Oc.CarteControl.mDC.OuvreDonnees(.TableSELRAZO.Fichier)
        End With
    End Sub
    ''' <summary>
    ''' Two passes run from the end of the list backwards. Removal at i - 1 shifts only the items
    ''' above, so the next step checks the same first cell with the next two. Removed cells also
    ''' leave HCellNiveau.
    ''' </summary>
    Public Function NettoyeContour(A As ArrayList, HCellNiveau As HashtableMyCell) As ArrayList
        Dim c1, c2, c3 As MyCell
        Dim d1, d2 As Double
        Dim i As Int32
        For i = A.Count - 1 To 2 Step -1
            c1 = CType(A.Item(i), MyCell)
            c2 = CType(A.Item(i - 1), MyCell)
            c3 = CType(A.Item(i - 2), MyCell)
            d1 = Me.GetDistancePixelsVoisins(c1, c2)
            d2 = Me.GetDistancePixelsVoisins(c2, c3)
            ' First pass: two side steps forming a corner whose ends touch diagonally lose the
            ' corner cell. For (0,0), (1,0), (1,1), cell (1,0) goes.
            If d1 = 1 And d2 = 1 Then
                If Math.Abs(c1.Position.X - c3.Position.X) <= 1 And Math.Abs(c1.Position.Y - c3.Position.Y) <= 1 Then
                    A.RemoveAt(i - 1)
                    HCellNiveau.Remove(CStr(c2.Position.X) & "," & CStr(c2.Position.Y))
                End If
            End If
        Next

        Dim dir1, dir2 As Int32
        For i = A.Count - 1 To 2 Step -1
            c1 = CType(A.Item(i), MyCell)
            c2 = CType(A.Item(i - 1), MyCell)
            c3 = CType(A.Item(i - 2), MyCell)
            dir1 = Me.GetDirection(c1, c2)
            dir2 = Me.GetDirection(c2, c3)
            ' Second pass: a middle cell on a straight run goes. For (0,0), (1,0), (2,0), both
            ' steps have direction 2, so (1,0) goes.
            If dir1 = dir2 Then
                A.RemoveAt(i - 1)
                HCellNiveau.Remove(CStr(c2.Position.X) & "," & CStr(c2.Position.Y))
            End If
        Next
        Return A
    End Function
    ''' <summary>
    ''' Returns 1 when both cells share a row or a column, at any distance, and the square root of 2
    ''' otherwise, so it fits neighbouring cells.
    ''' </summary>
    Public Function GetDistancePixelsVoisins(C1 As MyCell, C2 As MyCell) As Double
        If C1.Position.X - C2.Position.X = 0 Or C1.Position.Y - C2.Position.Y = 0 Then
            Return 1
        Else
            Return Math.Sqrt(2.0#)
        End If
    End Function
    ''' <summary>
    ''' Codes the step between two cells as 1 to 8 from the differences C1 - C2 in X and Y. For C1
    ''' (0,0) and C2 (1,0), dx = -1 and dy = 0 give 2. Non-adjacent or equal cells match no case and
    ''' get 0, the default of Int32.
    ''' </summary>
    Public Function GetDirection(C1 As MyCell, C2 As MyCell) As Int32
        Select Case C1.Position.X - C2.Position.X
            Case -1

                Select Case C1.Position.Y - C2.Position.Y
                    Case -1
                        Return 1
                    Case 0
                        Return 2
                    Case 1
                        Return 3

                End Select

            Case 0
                Select Case C1.Position.Y - C2.Position.Y
                    Case -1
                        Return 4

                    Case 1

                        Return 5

                End Select
            Case 1
                Select Case C1.Position.Y - C2.Position.Y
                    Case -1
                        Return 6
                    Case 0
                        Return 7
                    Case 1
                        Return 8

                End Select
        End Select


    End Function
    ''' <summary>
    ''' Paints each cell as a Pas by Pas square filled by its Back, from the highest level index
    ''' down, so lower levels are painted last. Does nothing without a parent map.
    ''' </summary>
    Public Sub draw(g As System.Drawing.Graphics)
        If Me.Oc Is Nothing Then Exit Sub

        For k As Int32 = Me.Intervals.Count - 1 To 0 Step -1
            Dim HCellNiveau As HashtableMyCell = Me.GetHCell(k)
            For Each ent As DictionaryEntry In HCellNiveau
                Dim Cle As String = CStr(ent.Key)
                Dim cellule As MyCell = CType(ent.Value, MyCell)
                Dim a() As String = Cle.Split(",")
                Dim i, j As Int32
                i = CInt(a(0))
                j = CInt(a(1))
                Dim Empreinte As Rectangle
                ' Squares larger than one pixel are centred on the cell. For Pas = 4 and i = 10,
                ' the left edge is 8; for Pas = 3, CInt(8.5) rounds to even and also gives 8.
                If Me.Pas > 1 Then
                    Empreinte = New Rectangle(CInt(i - Me.Pas / 2), CInt(j - Me.Pas / 2), Me.Pas, Me.Pas)
                Else
                    Empreinte = New Rectangle(i, j, Me.Pas, Me.Pas)
                End If
                With cellule.Back
                    .DrawRectangle(g, Empreinte)
                End With
            Next
        Next

    End Sub
    Public Sub Redraw()
    End Sub
    ''' <summary>
    ''' A new instance with the same ID and map, whose settings come from GetProprietesFrom, which
    ''' also resolves its layers. The grid, isolines and intervals are not copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim Me1 As New MyIsochrone
        Me1.ID = Me.ID
        Me1.Oc = Me.Oc
        Me1.GetProprietesFrom(Me)
        Return Me1
    End Function

    ''' <summary>
    ''' Runs the default constructor first so the neighbour tables are filled before MySerialiseur
    ''' restores the values.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
End Class

End Namespace
