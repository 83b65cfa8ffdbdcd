' Manages a map layer of flow items (MyFlu): adding, removing and looking them up, pushing the
' layer's drawing, label and origin/destination settings down to every item, and mapping
' statistical variables onto item appearance. Items keep a reference back to the layer and read
' their values from it, so layer settings are changed first and then propagated with the
' ChangeProprietesItems family or the SetValeurIndex / SetCategorieIndex loops. The discretisation
' path runs from SetValeurIndex or SetCategorieIndex, which choose the variable and value type, to
' AppliquerIntervallesSansRedraw or AppliquerCategoriesSansRedraw, which give each item the
' background of its matching legend entry. The map reference oC, set by SetParentCarte, must be
' present before label, selection, dialog or redraw methods are used.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports SELRAZO.Config.Constantes
Imports SELRAZO.Config.Index
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Formes.Dessin.Flux
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base.Operations.Statistiques
Imports SELRAZO.Parseur.GeoProjections
Imports System.Math
Imports System.Drawing
Imports SELRAZO.Utilities.Graphiques

Namespace Couches.Flux
Partial Public Class MyFlux
    Inherits CollectionBase
    Implements ICloneable
    Implements IDisposable
    Implements System.Runtime.Serialization.ISerializable
    Implements ICalque
    Implements IDiscretisable
    Implements IAttributable
    Implements ILegendable
    Implements IEtiquettable
    Implements IRapportable
    Implements ICoucheMSH
    Implements IProjectable
    Implements IRequetable

#Region "Declarations Propriétés"

    ''' <summary>
    ''' Excluded from serialization and read by GetVecteurValeur(MyVariable) through CellCol, so it
    ''' has to be reassigned after the layer is deserialized.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public TaSELRAZO As MyTable
    ''' <summary>
    ''' Owning map, also excluded from serialization; SetParentCarte assigns it, and the label
    ''' methods, SelectRegion, SetProprietes and ClearValeurs(True) all dereference it.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

#End Region

#Region "Propriétés"

    Public Property NomCouche() As String
        Get
            Return mNom
        End Get
        Set(ByVal Value As String)
            mNom = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Flux and the setter discards the assigned value.
    ''' </summary>
    Public Property TypeParent() As Fonctions.TypeDeParent
        Get
            Return Fonctions.TypeDeParent.Flux
        End Get
        Set(ByVal value As Fonctions.TypeDeParent)

        End Set
    End Property

    ''' <summary>
    ''' Labels are stored in the map's shared label collection, keyed by ID, and not in the layer
    ''' itself.
    ''' </summary>
    Public Property Etiquette(ByVal ID As String) As IEtiquettes
        Get
            Return oC.mEtiquettes(ID)
        End Get
        Set(ByVal Value As IEtiquettes)
            oC.mEtiquettes(ID) = Value
        End Set
    End Property

    Public Property RapportStatistiques() As MyRapportStatistiques
        Get
            Return mRapportStat
        End Get
        Set(ByVal Value As MyRapportStatistiques)
            mRapportStat = Value
        End Set
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Items whose ID is already present are silently ignored; an accepted item first takes the
    ''' layer's drawing settings.
    ''' </summary>
    Public Overloads Sub Add(ByVal Lig As MyFlu)
        If Not FluExiste(Lig.ID) Then
            SetProprietesTo(Lig)
            List.Add(Lig)
        End If
    End Sub

    ''' <summary>
    ''' Unlike Add, this can replace an item with the same ID: Remove(String) deletes the first
    ''' match before the new item is appended. With TestSuppression False a duplicate ID can end up
    ''' in the list.
    ''' </summary>
    Public Overloads Sub AddMSH(ByVal Lig As MyFlu, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
        If TestSuppression Then Remove(Lig.ID)
        If SetProp Then SetProprietesTo(Lig)
        List.Add(Lig)
    End Sub

    ''' <summary>
    ''' Copies only the line drawing settings; values, categories and labels on the item stay as
    ''' they are.
    ''' </summary>
    Public Sub SetProprietesTo(ByRef R As MyFlu)
        ' Each item receives its own object returned by mBack.Clone instead of the layer's
        ' instance, so later per-item changes from discretisation do not touch the layer's
        ' background.
        R.mBack = mBack.Clone

        R.StartCap = StartCap
        R.EndCap = EndCap
        R.DashCap = DashCap
        R.DashStyle = DashStyle
        R.LineJoin = LineJoin
        R.TypeDeLigne = TypeDeLigne
        R.Tension = Tension

        R.VitesseRetrecissement = VitesseRetrecissement

    End Sub

    ''' <summary>
    ''' Used after the properties dialog to take on the settings of the edited layer R, including
    ''' zoom limits, analysis type and origin/destination types and groups.
    ''' </summary>
    Public Sub GetProprietesFromFlux(ByRef R As MyFlux)

        LabelCouche = R.LabelCouche

        mZoomLimiteInf = R.mZoomLimiteInf
        mZoomLimiteSup = R.mZoomLimiteSup

        mBack = R.mBack.Clone
        mTypeAnalyse = R.mTypeAnalyse

        StartCap = R.StartCap
        EndCap = R.EndCap
        DashCap = R.DashCap
        DashStyle = R.DashStyle
        LineJoin = R.LineJoin
        TypeDeLigne = R.TypeDeLigne
        Tension = R.Tension

        VitesseRetrecissement = R.VitesseRetrecissement

        TypeDeFluORI = R.TypeDeFluORI
        TypeDeFluDEST = R.TypeDeFluDEST
        GRORI = R.GRORI
        GRDEST = R.GRDEST

        ' Pushes the new drawing settings to all items before any analysis is rebuilt, because the
        ' rebuild then replaces the item backgrounds for discretised values.
        ChangeProprietesItems()

        ' Only the two discretised analysis types need the intervals reapplied; other analysis
        ' types keep the freshly copied backgrounds.
        If mTypeAnalyse = TypeAnalyse.Discret_et_Proportionnelle Or mTypeAnalyse = TypeAnalyse.Discretisation Then RecreerAnalyse()

    End Sub

    ''' <summary>
    ''' Reapplies the current variable only when the index is a valid position in Variables and both
    ''' a table and variables are present; otherwise nothing happens.
    ''' </summary>
    Private Sub RecreerAnalyse()
        If mValeurIndex > -1 AndAlso Not TableSELRAZO Is Nothing AndAlso Not Variables Is Nothing AndAlso mValeurIndex < Variables.Count Then
            SetValeurVar(Variables(mValeurIndex).Nom, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Overwrites every item's drawing settings, including any background that was set by a
    ''' discretisation.
    ''' </summary>
    Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
        For i As Integer = 0 To List.Count - 1
            SetProprietesTo(Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Updates only the border part of each item's background, leaving fills that come from a
    ''' discretisation untouched.
    ''' </summary>
    Public Sub ChangeProprietesItemsBordures()
        For i As Integer = 0 To List.Count - 1
            Item(i).mBack.Bord.GetProprietesFromBord(mBack.Bord)
        Next
    End Sub

    Public Sub ChangeProprietesItemsInterieur()
        For i As Integer = 0 To List.Count - 1
            Item(i).mBack.Back.GetProprietesFromBackground(mBack.Back)
        Next
    End Sub

    ''' <summary>
    ''' Only label sets owned by this layer are propagated; an unknown ID or a set owned by another
    ''' layer leaves the items unchanged.
    ''' </summary>
    Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettes
        If oC.mEtiquettes.CleExiste(ID) Then
            Dim LG As IEtiquettes = oC.mEtiquettes(ID)

            If LG.ParentObjet Is Me Then
                For Each i As MyFlu In List
                    ' Each item gets a copy of the layer template built from its own current
                    ' label, so that label's relative position is carried over.
                    i.mEtiquettes(ID) = LG.CloneAvecPositionsRelative(i.mEtiquettes(ID))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the template's settings except the text into each item's label for this ID.
    ''' </summary>
    Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
        If oC.mEtiquettes.CleExiste(ID) Then
            Dim LG As IEtiquettes = oC.mEtiquettes(ID)

            If LG.ParentObjet Is Me Then
                For Each i As MyFlu In List
                    i.mEtiquettes(ID).GetProprietesFromSansTexte(LG)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives every item the layer's macro text for this label set and turns its display on.
    ''' </summary>
    Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
        If oC.mEtiquettes.CleExiste(ID) Then
            Dim LG As IEtiquettes = oC.mEtiquettes(ID)

            If LG.ParentObjet Is Me Then
                For Each i As MyFlu In List
                    Dim Leg As IEtiquettes = i.mEtiquettes(ID)
                    Leg.MacroTexte = LG.MacroTexte
                    ' Display is forced on even if the item's label had been hidden.
                    Leg.IsAffiche = True
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Removes the label set from the map only when this layer owns it, clearing the labels bound
    ''' to this ID before the entry itself is deleted.
    ''' </summary>
    Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
        If oC.mEtiquettes.CleExiste(ID) Then
            Dim LG As IEtiquettes = oC.mEtiquettes(ID)

            If LG.ParentObjet Is Me Then
                ' Clearing happens first because the entry is no longer reachable by ID once
                ' Remove has run.
                oC.mEtiquettes.ClearEtiquettesCouche(ID)
                oC.mEtiquettes.Remove(ID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Index is a position in the item list, not an ID.
    ''' </summary>
    Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
        Item(Index).mEtiquettes.RemoveSimple(ID)
    End Sub

    ''' <summary>
    ''' The item stores a clone, so later edits to Et do not reach it.
    ''' </summary>
    Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
        Item(Index).mEtiquettes.AddSimple(Et.ID, Et.Clone)
    End Sub

    ''' <summary>
    ''' Out-of-range indexes, including negative ones, return without error, and any exception
    ''' thrown by RemoveAt is swallowed.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer) Implements ICoucheMSH.Remove
        If Index > Count - 1 Or Index < 0 Then Exit Sub

        Try
            List.RemoveAt(Index)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes only the first item whose ID equals Nom; the comparison is case-sensitive.
    ''' </summary>
    Public Sub Remove(ByVal Nom As String) Implements ICoucheMSH.Remove
        Dim L As MyFlu

        For i As Integer = 0 To List.Count - 1
            L = List(i)
            If Nom = L.ID Then
                Remove(i)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear scan with exact, case-sensitive ID matching; ItemExiste below performs the same test
    ''' for the interface.
    ''' </summary>
    Public Function FluExiste(ByVal ID As String) As Boolean
        For Each i As MyFlu In List
            If i.ID = ID Then Return True
        Next
        Return False
    End Function

    Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
        For Each i As MyFlu In List
            If i.ID = ID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Must run after deserialization or reparenting: it sets oC, the map bounds, the legend parent
    ''' and the back reference on every item.
    ''' </summary>
    Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheMSH.SetParentCarte
        CBounds = Cs.Bounds
        oC = Cs
        mInterval.mLegends.SetParent(oC, Me)
        Dim L As MyFlu
        For Each L In List
            L.oFs = Me
        Next

        ' Objects held in the quadtree also get the back reference, since SelectRegion reads its
        ' candidates from the tree when one exists.
        If mTreeQuad IsNot Nothing Then
            For Each obj As IQuadObject In mTreeQuad.GetAllObjects
                CType(obj, MyFlu).oFs = Me
            Next
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns the first unused name of the form Suffixe plus a counter starting at 1; for example,
    ''' with "F1" and "F2" taken, "F" gives "F3".
    ''' </summary>
    Public Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
        Dim i As Integer = 1
        While FluExiste(Suffixe + i.ToString)
            i = i + 1
        End While
        Return Suffixe + i.ToString
    End Function

    ''' <summary>
    ''' Stores the origin index together with the parent type and group name, then has each item
    ''' update its own origin from that index.
    ''' </summary>
    Public Sub SetIDOriIndex(ByVal Index As Integer, ByVal Parent As Fonctions.TypeDeParent, ByVal NomGroupe As String)
        mIDOriIndex = Index
        TypeDeFluORI = Parent
        GRORI = NomGroupe
        For Each i As MyFlu In List
            i.SetIDOriIndex(Index)
        Next
    End Sub

    Public Sub SetIDDestIndex(ByVal Index As Integer, ByVal Parent As Fonctions.TypeDeParent, ByVal NomGroupe As String)
        mIDDestIndex = Index
        TypeDeFluDEST = Parent
        GRDEST = NomGroupe
        For Each i As MyFlu In List
            i.SetIDDestIndex(Index)
        Next
    End Sub

    ''' <summary>
    ''' Returns positions 0 to Count-1; an empty layer gives an empty array.
    ''' </summary>
    Public Function SelectALL() As MyRowIDArray Implements IAttributable.SelectALL
        Dim LesindexS As New MyRowIDArray
        For i As Integer = 0 To Count - 1
            LesindexS.Add(i)
        Next
        Return LesindexS
    End Function

    ''' <summary>
    ''' Converts the region to its bounding rectangle, narrows the candidates with the quadtree when
    ''' present, and then applies the exact test chosen by Inter to each candidate.
    ''' </summary>
    Public Function SelectRegion(ByVal R As Region, ByVal Inter As Fonctions.TypeIntersection) As MyRowIDArray Implements IAttributable.SelectRegion
        Dim SearchList As List(Of IQuadObject)
        Dim Lesindexs As New MyRowIDArray
        ' A Graphics object from the map's control is needed only to measure the region's bounds,
        ' so it is disposed right after.
        Dim g As Graphics = oC.mP.CreateGraphics
        Dim MRect = R.GetBounds(g)
        g.Dispose()
        Dim Rect = New MyRectangleF(MRect.X, MRect.Y, MRect.Width, MRect.Height)

        'First we search candidates in quadtree if available
        If mTreeQuad IsNot Nothing Then
            ' The quadtree query tests bounding rectangles only, so candidates still go through
            ' the exact region tests below.
            SearchList = mTreeQuad.Query(Rect)
        Else 'Else all objects are candidates
            SearchList = New List(Of IQuadObject)
            For i As Integer = 0 To Count - 1
                SearchList.Add(Item(i))
            Next
        End If

        ' Centroid mode tests only the midpoint of each flow, while Inclusion and Intersection
        ' test the whole drawn path.
        If Inter = Fonctions.TypeIntersection.Centroid Then
            For i As Integer = 0 To SearchList.Count - 1
                Dim L As MyFlu = SearchList(i)
                Dim M As MyTriPoint = L.GetPointMilieu
                If SELRAZO.Carte.Base.MyIntersection.IsCentroid(R, M.ToPointF) Then
                    Lesindexs.Add(SearchList(i).Row)
                End If
            Next
            Return Lesindexs

        ElseIf Inter = Fonctions.TypeIntersection.Inclusion Then
            For i As Integer = 0 To SearchList.Count - 1
                Dim L As MyFlu = SearchList(i)
                If SELRAZO.Carte.Base.MyIntersection.IsInclus(R, L.GetPath) Then
                    Lesindexs.Add(SearchList(i).Row)
                End If
            Next
            Return Lesindexs


        ElseIf Inter = Fonctions.TypeIntersection.Intersection Then
            For i As Integer = 0 To SearchList.Count - 1
                Dim L As MyFlu = SearchList(i)
                If SELRAZO.Carte.Base.MyIntersection.IsIntersect(R, L.GetPath) Then
                    Lesindexs.Add(SearchList(i).Row)
                End If
            Next
            Return Lesindexs
        End If

        ' Any other intersection mode yields an empty array.
        Return Lesindexs
    End Function

#Region "Propriétés Statistiques"

    ''' <summary>
    ''' Builds a new statistics object for each numeric variable from its table column; an empty
    ''' layer leaves the existing statistics unchanged.
    ''' </summary>
    Public Sub CalculeSTATS() Implements IDiscretisable.CalculeSTATS, ICoucheMSH.CalculeSTATS

        If Count = 0 Then Exit Sub
        Dim i As IDictionaryEnumerator = Vars.GetEnumerator
        Dim dict As DictionaryEntry
        While i.MoveNext
            dict = i.Current
            Dim V As MyVariable = dict.Value
            ' Non-numeric variables get no statistics.
            If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                Dim Stat As New MyStat
                Stat.AddValue(GetVecteurValeur(V))
                Vars.Variable(V.Nom).Stat = Stat.Clone
            End If
        End While
    End Sub

    ''' <summary>
    ''' Reads the raw cell text of the variable's column for each item, using the item's position in
    ''' the source file as the row; with no table the result is empty.
    ''' </summary>
    Public Function GetVecteurValeur(ByVal Var As MyVariable) As ArrayList Implements IDiscretisable.GetVecteurValeur, ICoucheMSH.GetVecteurValeur
        Dim R As New ArrayList
        Dim V As MyVariable
        Dim m As String
        If TaSELRAZO IsNot Nothing Then
            For Each i As MyFlu In List
                V = Me.Vars.Variable(Var.Nom)
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    m = TaSELRAZO.CellCol(Var.Nom, i.IndexPostionDansFichier)
                    ' Cells whose text is a single comma are not collected.
                    If m <> "," Then R.Add(m)
                End If
            Next
        End If
        Return R
    End Function

    ''' <summary>
    ''' The maximum starts at 0, so the result is never below 0; for values -5 and -2 it returns 0.
    ''' </summary>
    Public Function GetValMax() As Single
        Dim B As Single = 0
        For Each i As MyFlu In List
            If i.mValeur > B Then B = i.mValeur
        Next
        Return B
    End Function

    ''' <summary>
    ''' An empty layer exits early and returns the Single default of 0.
    ''' </summary>
    Public Function GetValMin() As Single
        Dim B As Single
        If Count = 0 Then Exit Function
        B = Item(0).mValeur
        For Each i As MyFlu In List
            If i.mValeur < B Then B = i.mValeur
        Next
        Return B
    End Function

    ''' <summary>
    ''' Fills the layer statistics from the current values of non-missing items, then gives each
    ''' item its own clone of them.
    ''' </summary>
    Public Sub CalculSTAT() ' Calcul et applique les stats pour tous les objets
        Stat.Clear()
        Stat.AddValue(GetVecteurValeur)
        For Each i As MyFlu In List
            i.Stat = Stat.Clone
        Next
    End Sub

#End Region

#Region "Proprietes"

    ''' <summary>
    ''' Opens the properties dialog on this layer; OK applies the edited copy through
    ''' GetProprietesFromFlux and returns True, Cancel returns False.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        If oC IsNot Nothing Then
            Dim prop As New DessinFluxProprietes(oC, Me)
            If prop.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                GetProprietesFromFlux(prop.mFlux)
                prop.Close()
                Return True
            Else
                prop.Close()
                Return False
            End If
        End If
        ' Nothing converts to False for a Boolean, so without a map the result is False.
        Return Nothing
    End Function

#End Region

#Region "Propriétés Interface Legendable et Discretisable"

    ''' <summary>
    ''' Marks the legends as flow legends; called whenever the variable changes or the intervals are
    ''' recreated.
    ''' </summary>
    Friend Sub SetLegendeType()
        mInterval.mLegends.mType = MyLegends.TypeDeLegende.Flux
    End Sub

    Public Property Intervals() As MyIntervals
        Get
            Return mInterval
        End Get
        Set(ByVal Value As MyIntervals)
            mInterval = Value
        End Set
    End Property

    Public Property ValeurIndex() As Integer
        Get
            Return mValeurIndex
        End Get
        Set(ByVal Value As Integer)
            mValeurIndex = Value
        End Set
    End Property

    Public Property Variables() As MyVariables
        Get
            Return Me.Vars
        End Get
        Set(ByVal value As MyVariables)
            Me.Vars = value
        End Set
    End Property

    Public Property ShemaDeCouleurs() As String
        Get
            Return Me.mSchemaCouleur
        End Get
        Set(ByVal value As String)
            Me.mSchemaCouleur = value
        End Set
    End Property

    Public Property ShemaDePuces() As String
        Get
            Return Me.mSchemaPuce
        End Get
        Set(ByVal value As String)
            Me.mSchemaPuce = value
        End Set
    End Property

    Public Property ShemaDeBordures() As String
        Get
            Return Me.mSchemaBordure
        End Get
        Set(ByVal value As String)
            Me.mSchemaBordure = value
        End Set
    End Property

    Public Property TypeDeSchema() As TypeDeSchemaEnum
        Get
            Return Me.mTypeDeSchema
        End Get
        Set(ByVal value As TypeDeSchemaEnum)
            Me.mTypeDeSchema = value
        End Set
    End Property

    ''' <summary>
    ''' Selects the variable at Index, sets the value type from its data type and has every item
    ''' reload its value.
    ''' </summary>
    Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
        Dim p As MyVariable
        p = Vars.item(Index)
        Dim pp As MyVariable
        ' The previous variable is read before mValeurIndex is overwritten, since its type decides
        ' whether the legend texts are reset.
        pp = Vars.item(CInt(mValeurIndex))
        ' The legend type is reset only when a different variable is chosen.
        If mValeurIndex <> Index Then
            SetLegendeType()
        End If
        mValeurIndex = Index
        If p IsNot Nothing Then
            If SELRAZO.Parseur.MyVariable.IsTypeNumeric(p.mType) Then
                ValueType = Fonctions.TypeValeur.Numerique
                If pp IsNot Nothing Then
                    ' Switching from a variable of type C to a numeric one restores the legend
                    ' texts from configuration, replacing the category macro that
                    ' AppliquerCategoriesSansRedraw sets.
                    If pp.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                        mInterval.mLegends.FirstMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                        mInterval.mLegends.MacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
                        mInterval.mLegends.LastMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
                        mInterval.mLegends.ChangeProprietesItems()
                    End If
                End If
            Else
                ValueType = Fonctions.TypeValeur.Categorielle
            End If
        End If


        ' Items read the new index from the layer, so this loop must follow the assignment of
        ' mValeurIndex and ValueType.
        For Each i As MyFlu In List
            i.SetValeurIndex()
        Next
    End Sub

    ''' <summary>
    ''' Categorical counterpart of SetValeurIndex; when Vars has no variable at Index, the index is
    ''' still stored but the items are not updated.
    ''' </summary>
    Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
        Dim p As MyVariable
        p = Vars.item(Index)
        Dim pp As MyVariable
        pp = Vars.item(CInt(mValeurIndex))
        mValeurIndex = Index

        If p IsNot Nothing Then
            ValueType = Fonctions.TypeValeur.Categorielle

            For Each i As MyFlu In List
                i.SetCategorieIndex()
            Next
        End If
    End Sub

    ''' <summary>
    ''' True for an empty layer as well as when every item is missing.
    ''' </summary>
    Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
        For Each i As MyFlu In List
            If i.mIsMissing = False Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Resets the analysis: fresh intervals, no selected variable and every item marked missing
    ''' with the layer's background. The map is redrawn only on request.
    ''' </summary>
    Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
        If mInterval IsNot Nothing Then
            mInterval.Dispose()
            mInterval = Nothing
            ' A new intervals object replaces the disposed one so later code still finds one; its
            ' legends lose their flow type, hence SetLegendeType.
            mInterval = New MyIntervals
            SetLegendeType()
        End If
        ' -1 marks that no variable is selected, which RecreerAnalyse also checks.
        mValeurIndex = -1
        ValueType = Fonctions.TypeValeur.Numerique
        For Each i As MyFlu In List
            i.SetValeurIndex()
            i.mValeur = Nothing
            i.mCategorie = ""
            i.mIsMissing = True
            i.mBack.GetProprietesFromBackground(mBack)
        Next
        If Redessine Then
            Redraw()
            oC.RedrawBMPFinal()
            oC.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Gives each non-missing item the legend style of the first interval whose range contains its
    ''' value; missing items take the missing-value background.
    ''' </summary>
    Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
        Dim BMin, BMax As Double
        Dim Interv As Integer
        mInterval.mIsGraphDrawable = True

        For Each i As MyFlu In List
            If Not i.mIsMissing Then
                For Interv = 0 To mInterval.Count - 1

                    BMin = mInterval(Interv).Stat.VraiMin

                    BMax = mInterval(Interv).Stat.VraiMax

                    ' Intervals are half-open, lower bound included and upper bound excluded: with
                    ' bounds 0-10 and 10-20, a value of 10 falls into the second. Items matching
                    ' no interval keep their current background.
                    If i.mValeur >= BMin And i.mValeur < BMax Then
                        i.mBack.GetProprietesFrom(mInterval.mLegends(Interv))
                        Exit For
                    End If

                Next
            Else
                ' Missing items are styled regardless of the intervals.
                i.mBack.GetProprietesFromBackground(mInterval.BackManquant)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matching ignores case, so "Nord" and "NORD" select the same items; missing items are never
    ''' returned.
    ''' </summary>
    Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
        Dim R As New ArrayList
        For Each i As MyFlu In List
            If Not i.mIsMissing Then
                ' Calls ToUpper on mCategorie, so every non-missing item is expected to have a
                ' non-Nothing category.
                If i.mCategorie.ToUpper = Categorie.ToUpper Then
                    R.Add(i.ID)
                End If
            End If
        Next
        Return R
    End Function

    ''' <summary>
    ''' Colours items by category: for each interval the items with that category get a clone of its
    ''' legend background, and the counts are collected into the interval statistics.
    ''' </summary>
    Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
        Dim Val(), Ij() As Double
        Dim j, i As Integer
        mInterval.mIsGraphDrawable = True
        mInterval.Stat.Clear()
        For i = 0 To mInterval.Count - 1
            mInterval.mLegends(i).Stat.Clear()
        Next i
        ' Legends switch to showing the category name, which SetValeurIndex restores when a
        ' numeric variable is chosen again.
        mInterval.mLegends.FirstMacroTexte = ""
        mInterval.mLegends.MacroTexte = "&categorie"
        mInterval.mLegends.LastMacroTexte = ""
        mInterval.mLegends.ChangeProprietesItems()
        For i = 0 To mInterval.Count - 1

            ' Intervals with an empty category or a single comma are skipped, so their items keep
            ' their earlier background and are not counted.
            If mInterval(i).Categorie = "" Or mInterval(i).Categorie = "," Then GoTo UnSeul
            Dim di As ArrayList = GetIDByCategorie(mInterval(i).Categorie)
            ' With no matching items, di.Count - 1 is -1 and ReDim yields empty arrays, so nothing
            ' is added for that interval.
            ReDim Ij(di.Count - 1)
            ReDim Val(di.Count - 1)
            For j = 0 To di.Count - 1
                ' The overall statistics receive the interval number once per item, while each
                ' legend receives 1 per item; for three items in interval 2 these are {2,2,2} and
                ' {1,1,1}.
                Ij(j) = i
                Val(j) = 1
                Dim leF As MyFlu = Me.Item(di(j))
                ' Each ID from GetIDByCategorie is used to look up its item, which receives its
                ' own clone of the legend background.
                leF.mBack = mInterval.mLegends(i).mLeg.mBack.Clone
            Next
            mInterval.Stat.AddValue(Ij)
            mInterval.mLegends(i).Stat.AddValue(Val)
UnSeul:
        Next
        ' Done after the category loop so missing items always end with the missing-value style.
        For Each F As MyFlu In List
            If F.mIsMissing Then
                F.mBack.GetProprietesFromBackground(mInterval.BackManquant)
            End If
        Next
        ' The interval table is taken from the statistics gathered above, so it must come last.
        mInterval.Tableau = mInterval.Stat.TVal
    End Sub

    ''' <summary>
    ''' Returns the values of non-missing items in list order.
    ''' </summary>
    Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
        Dim n As Integer = GetNbNonMissing()
        Dim k As Integer
        Dim R() As Double
        If n > 0 Then
            ReDim R(n - 1)
        Else
            ' With no non-missing item the array still has one element holding 0.0, so callers
            ' receive a non-empty array.
            ReDim R(0)
        End If
        k = 0
        For Each i As MyFlu In List
            If Not i.mIsMissing Then
                R(k) = i.mValeur
                k = k + 1
            End If
        Next
        Return R
    End Function

    ''' <summary>
    ''' Counts items not marked missing; GetVecteurValeur uses it to size its array.
    ''' </summary>
    Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
        Dim n As Integer = 0
        For Each i As MyFlu In List
            If Not i.mIsMissing Then
                n = n + 1
            End If
        Next
        Return n
    End Function

#End Region

End Class
End Namespace
