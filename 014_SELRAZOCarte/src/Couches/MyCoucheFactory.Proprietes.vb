' Holds a map layer's label, group, property and data-binding logic; the layer is itself the list
' of its items. Label definitions keyed by ID sit in the layer's Etiquettes, and changes made at
' layer level are copied onto each item's label of the same ID. GetTriArrayEtiquette gives a
' drawing order, the quad builders turn each item's label region into a spatial index, and mouse
' hit tests search the per-ID indexes in LQE before asking an item for the exact answer. DataBind
' finds column positions again by name in the attached TableSELRAZO, rebuilds Variables from that
' table and reapplies intervals or categories. Statistics reports, stored queries and TriMSH read
' rows from that same table.
Option Strict Off
Imports System.Collections.Generic
Imports Selrazo.Carte.Couches
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Data
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base.Divers

Namespace Couches


    ''' <summary>Usine de Couches MSH générique. A la base de toutes les couches de la carte.</summary>
    Partial Public MustInherit Class MyCoucheFactory
        Inherits List(Of MyCoucheItemFactory)
        Implements ICoucheMSH
        Implements IAttributable
        Implements IRequetable
        Implements IEtiquettable

#Region "Etiquettes"

#Region "De base"

        Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
            ' Nothing happens unless the label ID is defined on this layer and the layer owns it.
            ' Labels owned by another object are left alone.
            If (Etiquettes.CleExiste(ID)) Then
                Dim ET As IEtiquettes = Etiquettes.Item(ID)
                If (ET.ParentObjet Is Me) Then 'MODIF DE LA COUCHE ?
                    For Each CI As ICoucheItemMSH In Me
                        ' Every item is assumed to already hold a label under the same ID. The
                        ' item copies everything except the text from the layer's definition, so
                        ' any text set on a single item is kept.
                        CI.Etiquettes(ID).GetProprietesFromSansTexte(ET)
                    Next
                End If
            End If
        End Sub

        ' CREE / CHANGE LES PROPRIETES ET ECRASE LE MACOTEXTE
        Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
            ' Same ownership check as above. Here the layer's text replaces each item's own text,
            ' and each item's label is also forced visible, even if it was hidden on that item.
            If (Etiquettes.CleExiste(ID)) Then
                Dim ET As IEtiquettes = Etiquettes.Item(ID)
                If (ET.ParentObjet Is Me) Then 'MODIF DE LA COUCHE ?
                    For Each CI As ICoucheItemMSH In Me
                        Dim ETi As IEtiquettes = CI.Etiquettes(ID)
                        ETi.MacroTexte = ET.MacroTexte
                        ETi.IsAffiche = True
                    Next
                End If
            End If
        End Sub

        Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
            If (Etiquettes.CleExiste(ID)) Then
                Dim ET As IEtiquettes = Etiquettes.Item(ID)
                If (ET.ParentObjet Is Me) Then 'MODIF DE LA COUCHE ?
                    ' The items' copies are cleared while the layer's entry still exists, and only
                    ' then is the layer's entry removed.
                    Etiquettes.ClearEtiquettesCouche(ID)
                    Etiquettes.Remove(ID)
                End If
            End If
        End Sub

        Public Sub RemoveEtiquette(ID As String, Index As Integer) Implements IEtiquettable.RemoveEtiquette
            ' Index is a position in this list, not a file position. An index at or past Count is
            ' ignored.
            If (Me.Count > Index) Then
                CType(Me.Item(Index), IItemDiscretisable).Etiquettes.RemoveSimple(ID)
            End If
        End Sub

        Public Sub AddEtiquette(Et As MyEtiquette, Index As Integer) Implements IEtiquettable.AddEtiquette
            If (Me.Count > Index) Then
                ' A clone is stored, so the item and the caller do not share one label object and
                ' can be edited separately.
                CType(Me.Item(Index), IItemDiscretisable).Etiquettes.AddSimple(Et.ID, Et.Clone())
            End If
        End Sub

        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            Dim i As Integer
            ' Returns True on the first item whose label of this ID is both shown and has
            ' non-empty text. A layer with no items, or with only hidden or empty labels, gives
            ' False.
            For i = 0 To Me.Count - 1
                Dim ci As ICoucheItemMSH = Me.Item(i)
                If (ci.Etiquettes.CleExiste(ID)) Then
                    If (ci.Etiquettes.Item(ID).IsAffiche AndAlso ci.Etiquettes.Item(ID).MacroTexte <> "") Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function


#End Region

#Region "TRI"

        ''' <summary>Retourne un tableau de l'ordre de tri</summary>
        ''' <param name="ID">ID de la légende</param>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer) Implements IEtiquettable.GetTriArrayEtiquette
            Dim Tmp As New List(Of Integer)
            ' The script-based sort runs only if the label has a sort column (TriIndex not -1),
            ' the layer has a table, and that column exists in the table. Otherwise the method
            ' skips to the natural order at the end.
            If (Etiquettes(ID).TriIndex > -1 AndAlso TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.mVariables.Count > Etiquettes.Item(ID).TriIndex) Then
                Dim TriFichier As String
                Dim TriVar As String
                ' The sort writes to a free temporary file, which is read back and deleted below.
                TriFichier = Config.Fonctions.GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                TriVar = TableSELRAZO.mVariables(Etiquettes.Item(ID).TriIndex).Nom
                Dim scp As String = ""
                ' The script builds a temporary table that keeps only the sort variable and a Tri
                ' column set to _N_ - 1. It then sorts that table by the variable, descending when
                ' the label asks for it.
                scp &= "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(TriFichier) & " ;" & vbCrLf
                scp &= "  Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(TableSELRAZO.Fichier) & " ;" & vbCrLf
                scp &= "  Tri = _N_ - 1 ;" & vbCrLf
                scp &= "  Keep " & TriVar & " Tri ;" & vbCrLf
                scp &= "Fintab ;"
                scp &= "Proc TRI ;" & vbCrLf
                scp &= "  Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(TriFichier) & " ;" & vbCrLf
                scp &= "  By " & TriVar & " ;" & vbCrLf
                If Not Etiquettes(ID).IsTriAscendant Then
                    scp &= "  Descendant ;" & vbCrLf
                End If
                scp &= "Finproc ;"
                ' The script is compiled and run straight away. If it produces no file, the method
                ' falls back to the natural order below.
                Selrazo.Utilities.Fonctions.EventRaiser.onCompile(scp, True, True)
                If IO.File.Exists(TriFichier) Then
                    Dim TaTemp As New MyTable
                    Dim IndexVariable As Integer
                    Dim i As Integer
                    Dim TabT As String()
                    TaTemp.Fichier = TriFichier
                    IndexVariable = TaTemp.VariablesAttributs.IndiceVariable("TRI")
                    ' Rows are read from 1 to N. The Tri value of each sorted row is parsed as an
                    ' Integer and appended, so the list holds the Tri values in the sorted order
                    ' of the variable.
                    For i = 1 To TaTemp.N
                        TabT = TaTemp.RecupLigneTexte(i)
                        Tmp.Add(Integer.Parse(TabT(IndexVariable)))
                    Next
                    ' The temporary table is closed before its file is deleted.
                    TaTemp.CloseTable()
                    TaTemp.EffaceFichier()
                    Return Tmp
                End If
            End If
            ' Fallback: natural list order. For example, a layer with 3 items gives [0, 1, 2].
            Dim cpt As Integer
            For cpt = 0 To Me.Count - 1
                Tmp.Add(cpt)
            Next
            Return Tmp
        End Function

#End Region

#Region "Recherches Quads"

        ''' <summary>Retourne un quad de la légende</summary>
        ''' <param name="ID">ID de la légende</param>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject) Implements IEtiquettable.GetQuadEtiquette
            ' When overlap is not allowed, a label whose bounds hit a label already indexed is
            ' left out. Because items are visited in the order given by LTE, earlier items in that
            ' order win.
            Dim chev As Boolean = Etiquettes(ID).IsChevauchement()
            ' The small bitmap only supplies a Graphics object, so label regions can be measured
            ' and their bounds taken. Both objects are disposed at the end.
            Dim Tmp As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Dim bmp As New Bitmap(100, 100)
            Dim g As Graphics = Graphics.FromImage(bmp)
            Dim TriArray As List(Of Integer) = LTE(ID)
            Dim i As Integer
            ' The layer's points, and each item's points, are opened only if they were closed, and
            ' closed again afterwards. This leaves the open or closed state as the caller had it.
            Dim b As Boolean = IsOpenPTS
            If Not b Then
                OpenPTS()
            End If
            For i = 0 To Me.Count - 1
                Dim ci As ICoucheItemMSH = Me(TriArray(i))
                Dim bci As Boolean = ci.IsOpenPTS
                If Not bci Then
                    ci.OpenPTS()
                End If
                ' Items whose label region is empty take up no space and are not indexed.
                Dim r As Region = ci.GetRegionEtiquette(g, ID)
                If Not r.IsEmpty(g) Then
                    Dim rf As RectangleF = r.GetBounds(g)
                    ' The stored row is IndexPostionDansFichier - 1. For example, an item at file
                    ' position 5 is indexed under row 4.
                    Dim objr As New MyRectangleF(New MyTriPoint(rf.X, rf.Y), New MyTriPoint(rf.Right, rf.Bottom), ci.IndexPostionDansFichier - 1)
                    If Not chev Then
                        ' Worked case: with the order [2, 0, 1], item 2's rectangle goes in first.
                        ' If item 0's rectangle overlaps it, Query returns one hit and item 0 is
                        ' skipped. Item 1 is kept only if it hits neither.
                        Dim re As List(Of IQuadObject) = Tmp.Query(objr)
                        If re.Count = 0 Then
                            Tmp.Insert(objr)
                        End If
                    Else
                        Tmp.Insert(objr)
                    End If
                End If
                If Not bci Then
                    ci.ClosePTS()
                End If
            Next
            If Not b Then
                ClosePTS()
            End If
            g.Dispose()
            bmp.Dispose()
            Return Tmp
        End Function

        ''' <summary>Retourne un quad de la légende</summary>
        ''' <param name="ID">ID de la légende</param>
        Friend Function GetQuadEtiquetteDraw(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            ' Same process as GetQuadEtiquette, except that each item's region comes from
            ' GetRegionEtiquetteFull.
            Dim chev As Boolean = Etiquettes(ID).IsChevauchement()
            Dim Tmp As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Dim bmp As New Bitmap(100, 100)
            Dim g As Graphics = Graphics.FromImage(bmp)
            Dim TriArray As List(Of Integer) = LTE(ID)
            Dim i As Integer
            Dim b As Boolean = IsOpenPTS
            If Not b Then
                OpenPTS()
            End If
            For i = 0 To Me.Count - 1
                Dim ci As MyCoucheItemFactory = Me(TriArray(i))
                Dim bci As Boolean = ci.IsOpenPTS
                If Not bci Then
                    ci.OpenPTS()
                End If


                ' The full label region is used here. Overlap tests therefore use whatever extra
                ' area that call includes beyond GetRegionEtiquette.
                Dim r As Region = ci.GetRegionEtiquetteFull(g, ID)
                If Not r.IsEmpty(g) Then
                    Dim rf As RectangleF = r.GetBounds(g)
                    Dim objr As New MyRectangleF(New MyTriPoint(rf.X, rf.Y), New MyTriPoint(rf.Right, rf.Bottom), ci.IndexPostionDansFichier - 1)

                    If Not chev Then
                        Dim re As List(Of IQuadObject) = Tmp.Query(objr)
                        If re.Count = 0 Then
                            Tmp.Insert(objr)
                        End If
                    Else
                        Tmp.Insert(objr)
                    End If
                End If
                If Not bci Then
                    ci.ClosePTS()
                End If
            Next
            If Not b Then
                ClosePTS()
            End If
            g.Dispose()
            bmp.Dispose()
            Return Tmp
        End Function

        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            ' Hit tests are done only at zooms where the layer can be drawn. Otherwise the result
            ' is always False.
            If IsDrawableZoom() Then
                For Each c As DictionaryEntry In LQE
                    Dim ID As String = c.Key
                    ' The quad is searched with a 1×1 square centred on the pixel (x - 0.5 to x +
                    ' 0.5), which gives candidate rows cheaply. The item then confirms the exact
                    ' hit on its own label shape.
                    Dim r As List(Of IQuadObject) = LQE(ID).Query(New Selrazo.Parseur.GeoProjections.MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To r.Count - 1
                        ' The row stored in the quad is used directly as the list index, and an
                        ' index that gives Nothing is skipped.
                        Dim ci As ICoucheItemMSH = Me.Item(r(i).Row)
                        If ci IsNot Nothing AndAlso ci.IsOnEtiquette(ID, New Point(x, y)) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements IEtiquettable.IsOnEtiquette
            ' Same test as the Short overload, with a Point. It stops at the first label found
            ' across the IDs, in LQE's enumeration order.
            If IsDrawableZoom() Then
                For Each c As DictionaryEntry In LQE
                    Dim ID As String = c.Key
                    Dim r As List(Of IQuadObject) = LQE(ID).Query(New Selrazo.Parseur.GeoProjections.MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To r.Count - 1
                        Dim ci As ICoucheItemMSH = Me.Item(r(i).Row)
                        If ci IsNot Nothing AndAlso ci.IsOnEtiquette(ID, PositionSouris) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements IEtiquettable.GetEtiquette
            ' Uses the same search as IsOnEtiquette, but returns the label the item reports under
            ' the mouse. It returns Nothing when there is no hit or when the layer is not drawable
            ' at this zoom.
            If IsDrawableZoom() Then
                For Each c As DictionaryEntry In LQE
                    Dim ID As String = c.Key
                    Dim r As List(Of IQuadObject) = LQE(ID).Query(New Selrazo.Parseur.GeoProjections.MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To r.Count - 1
                        Dim ci As ICoucheItemMSH = Me.Item(r(i).Row)
                        If ci IsNot Nothing AndAlso ci.IsOnEtiquette(ID, PositionSouris) Then
                            Return ci.GetEtiquette(ID, PositionSouris)
                        End If
                    Next
                Next
            End If
            Return Nothing
        End Function

#End Region

#End Region

#Region "Groupes"

        Public Sub ClearGroupes()
            For Each ci As MyCoucheItemFactory In Me
                ' Only the items' group memberships are cleared. The items themselves stay in the
                ' layer.
                ci.Groupes.Clear()
            Next
        End Sub
        Public Function GRExiste(ByVal GR As String) As Boolean
            For Each ci As MyCoucheItemFactory In Me
                ' True as soon as any item belongs to group GR. An empty layer gives False.
                If ci.Groupes.Contains(GR) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetListeGroupes() As MyStringArray
            Dim Tmp As New MyStringArray
            For Each ci As MyCoucheItemFactory In Me
                Dim i As Integer
                For i = 0 To ci.Groupes.Count - 1
                    ' Each group name is added once, in the order it is first met across items.
                    If Not Tmp.Contains(ci.Groupes.Item(i)) Then
                        Tmp.Add(ci.Groupes.Item(i))
                    End If
                Next
            Next
            Return Tmp
        End Function

        ''' <summary>
        ''' Maps each group name to the list positions (not file positions or identifiers) of its
        ''' members. For example, items 0 and 2 in group "A" give "A" → [0, 2].
        ''' </summary>
        Public Function GetListeGroupesWithIDs() As Hashtable
            Dim Tmp As New Hashtable
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Dim ci As MyCoucheItemFactory = Me.Item(i)
                Dim j As Integer
                For j = 0 To ci.Groupes.Count - 1
                    Dim l As String = ci.Groupes.Item(j)
                    If Not Tmp.Contains(l) Then
                        Tmp.Add(l, New MyRowIDArray)
                    End If
                    Dim x As MyRowIDArray = Tmp.Item(l)
                    x.Add(i)
                Next
            Next
            Return Tmp
        End Function

        Public Function GetListeIDZonesDansGroupe(ByVal GR As String) As ArrayList
            Dim Tmp As New ArrayList
            Dim cpt As Integer
            For cpt = 0 To Me.Count - 1
                Dim ci As MyCoucheItemFactory = Me.Item(cpt)
                If ci.Groupes.Contains(GR) Then
                    ' Collects item identifiers, unlike GetListeGroupesWithIDs, which collects
                    ' list positions.
                    Tmp.Add(ci.Identifiant)
                End If
            Next
            Return Tmp
        End Function

#End Region

#Region "Propriétés"

        Public Overrides Function ToString() As String
            ' Produces text such as "<type>, <name>, 12 items". In VB a string compared with
            ' Nothing counts as empty, so an empty name is left out as well as a missing one.
            Dim T As String = TypeParent.ToString
            If NomCouche <> Nothing Then
                T &= ", " & NomCouche
            End If
            T &= ", " & Count.ToString & " items"
            Return T
        End Function

        ''' <summary>Type d'analyse toute ou partie des objets</summary>
        Public Property TypeAnalyse As TypeAnalyseEnum
            Get
                Return mTypeAnalyse
            End Get
            Set(ByVal value As TypeAnalyseEnum)
                mTypeAnalyse = value
            End Set
        End Property

        ''' <summary>Largeur maximum préférée des objets</summary>
        Public Property MaxWidthObjects As Single
            Get
                Return mMaxWidthObjects
            End Get
            Set(ByVal value As Single)
                mMaxWidthObjects = value
            End Set
        End Property
        ''' <summary>Largeur minimum préférée des objets</summary>
        Public Property MinWidthObjects As Single
            Get
                Return mMinWidthObjects
            End Get
            Set(ByVal value As Single)
                mMinWidthObjects = value
            End Set
        End Property

        ''' <summary>
        ''' Scales both preferred widths by the same ratio. For example, Rapport 2 turns max 10 and
        ''' min 2 into 20 and 4.
        ''' </summary>
        Public Function Inflate(ByVal Rapport As Single)
            MaxWidthObjects *= Rapport
            MinWidthObjects *= Rapport
        End Function

        Public ReadOnly Property ItemByPositionDansFichier(ByVal Index As Integer) As MyCoucheItemFactory Implements Selrazo.Carte.Base.Divers.IAttributable.ItemByPositionDansFichier
            Get
                ' A linear search by file position that returns the first match. If no item
                ' matches, or the search throws, the result is Nothing.
                Try
                    For i As Integer = 0 To Me.Count - 1
                        If (Me.Item(i).IndexPostionDansFichier = Index) Then
                            Return Me.Item(i)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
        End Property

        ''' <summary>Identifiant de la première sélection</summary>
        Public Property IDIndex As Integer Implements IRapportable.IDIndex
            Get
                Return mIDIndex
            End Get
            Set(ByVal Value As Integer)
                mIDIndex = Value
            End Set
        End Property

        ''' <summary>Index des identifiants/Adresses des objets dans le fichier de données</summary>
        Public Property IDIndexIndex As Config.Index.MyIndex
            Get
                Return mIDIndexIndex
            End Get
            Set(ByVal value As Config.Index.MyIndex)
                mIDIndexIndex = value
            End Set
        End Property

        ''' <summary>Table SELRAZO de la couche</summary>
        Public Property TableSELRAZO As MyTable Implements IRapportable.TableSELRAZO
            Get
                Return mTaSELRAZO
            End Get
            Set(ByVal Value As MyTable)
                mTaSELRAZO = Value
            End Set
        End Property
        ''' <summary>Nom du fichier TableSELRAZO</summary>
        Public Property NomFicTableSELRAZO As String
            Get
                Return mNomFicTaSELRAZO
            End Get
            Set(ByVal value As String)
                mNomFicTaSELRAZO = value
            End Set
        End Property
        ''' <summary>Répertoire du fichier TableSELRAZO</summary>
        Public Property PathTableSELRAZO As String
            Get
                Return mPathTaSELRAZO
            End Get
            Set(ByVal value As String)
                mPathTaSELRAZO = value
            End Set
        End Property
        ''' <summary>Nom de la TableSELRAZO de la couche</summary>
        Public Property LibTableSELRAZO As String
            Get
                Return mLibTaSELRAZO
            End Get
            Set(ByVal value As String)
                mLibTaSELRAZO = value
            End Set
        End Property

        ''' <summary>Graphs des regroupements attribués à cette couche</summary>
        Public Property Graphs() As Diagrammes.MyGraphs Implements IAttributable.Graphs
            Get
                Return mGraphs
            End Get
            Set(ByVal Value As Diagrammes.MyGraphs)
                mGraphs = Value
            End Set
        End Property

        ''' <summary>Type de valeur de l'indice</summary>
        Public Property ValueType() As Fonctions.TypeValeur Implements IDiscretisable.ValueType
            Get
                Return mValueType
            End Get
            Set(ByVal Value As Fonctions.TypeValeur)
                mValueType = Value
            End Set
        End Property

        ''' <summary>Projection de la couche</summary>
        Public Overridable Property Projection() As IProjection Implements IAttributable.Projection
            Get
                Return mProjection
            End Get
            Set(ByVal value As IProjection)
                mProjection = value
            End Set
        End Property

        ''' <summary>
        ''' The spatial index of the layer's objects. It can be replaced by a derived layer.
        ''' </summary>
        Public Overridable Property TreeQuadIndex As MyQuadTripointIndex(Of IQuadObject) Implements IAttributable.TreeQuadIndex
            Get
                Return mTreeQuad
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                mTreeQuad = value
            End Set
        End Property

        ''' <summary>Index des étiquettes par intervalle</summary>
        Public Property EtiquetteInterval As String
            Get
                Return mEtiquetteInterval
            End Get
            Set(ByVal value As String)
                mEtiquetteInterval = value
            End Set
        End Property

        ''' <summary>Intervals attribués à cette couche</summary>
        Public Property Intervals() As Base.Discretisation.MyIntervals Implements IDiscretisable.Intervals
            Get
                Return mInterval
            End Get
            Set(ByVal Value As Base.Discretisation.MyIntervals)
                mInterval = Value
            End Set
        End Property

        ''' <summary>Index de la valeur prise pour l'analyse thématique de la couche</summary>
        Public Property ValeurIndex() As Integer Implements IDiscretisable.ValeurIndex
            Get
                Return mValeurIndex
            End Get
            Set(ByVal value As Integer)
                mValeurIndex = value
            End Set
        End Property

        ''' <summary>Variable associées avec pour chaque variable ses mots codes de la rubrique</summary>
        Public Property Variables() As Base.Variables.MyVariables Implements IDiscretisable.Variables
            Get
                Return mVars
            End Get
            Set(ByVal Value As Base.Variables.MyVariables)
                mVars = Value
            End Set
        End Property

        ''' <summary>Schéma de bordure de la couche</summary>
        Public Property SchemaDeBordures() As String Implements IDiscretisable.SchemaDeBordures
            Get
                Return mSchemaBordure
            End Get
            Set(ByVal Value As String)
                mSchemaBordure = Value
            End Set
        End Property
        ''' <summary>Schéma de fleche de la couche</summary>
        Public Property SchemaDeFleches() As String Implements IDiscretisable.SchemaDeFleches
            Get
                Return mSchemaFleche
            End Get
            Set(ByVal Value As String)
                mSchemaFleche = Value
            End Set
        End Property
        ''' <summary>Schéma de couleur de la couche</summary>
        Public Property SchemaDeCouleurs() As String Implements IDiscretisable.SchemaDeCouleurs
            Get
                Return mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                mSchemaCouleur = Value
            End Set
        End Property
        ''' <summary>Schéma de puce de la couche</summary>
        Public Property SchemaDePuces() As String Implements IDiscretisable.SchemaDePuces
            Get
                Return mSchemaPuce
            End Get
            Set(ByVal Value As String)
                mSchemaPuce = Value
            End Set
        End Property

        ''' <summary>Type de schéma affecter à cette couche</summary>
        Public Property TypeDeSchema() As TypeDeSchemaEnum Implements IDiscretisable.TypeDeSchema
            Get
                Return mTypeDeSchema
            End Get
            Set(ByVal Value As TypeDeSchemaEnum)
                mTypeDeSchema = Value
            End Set
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>Effectue la liaison de toutes les tables de données et remplit les index des colonne attributaires de sélection</summary>
        ''' <param name="Redessine">Si TRUE -> Force redessin</param>
        Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind
            ' Binding needs a table. Without one, nothing changes, not even the redraw.
            If TableSELRAZO IsNot Nothing Then
                TableSELRAZO.CloseTable()
                ' Assigning Fichier its own value runs its setter again on the same path, after
                ' the close and before columns are looked up by name.
                TableSELRAZO.Fichier = TableSELRAZO.Fichier
                With Me
                    ' IDIndex and ValeurIndex point into the layer's current Variables. They are
                    ' read as names here, before Variables is rebuilt, because the old positions
                    ' no longer hold afterwards.
                    Dim IDCol As Integer = .IDIndex
                    Dim ValueCol As Integer = .ValeurIndex
                    Dim Typ As Fonctions.TypeValeur = .ValueType

                    Dim TL As String = ""
                    Dim TC As String = ""
                    If IDCol >= 0 And Variables.Count > IDCol Then
                        TL = Variables(IDCol).Nom
                        Try
                            ' The change notice is best-effort. A failure in it is ignored so the
                            ' binding still completes.
                            Carte.mP.onChangeID(TL)
                        Catch ex As Exception
                        End Try
                        ' Translates the position through the name. For example, if IDIndex 3
                        ' names "CODE" and "CODE" is column 0 of the table, IDIndex becomes 0.
                        .IDIndex = TableSELRAZO.mVariables.IndiceVariable(TL)
                    End If
                    If ValueCol >= 0 Then
                        TC = Variables(ValueCol).Nom
                        Try
                            Carte.mP.onChangeValeur(TC)
                        Catch ex As Exception
                        End Try
                        .ValeurIndex = TableSELRAZO.mVariables.IndiceVariable(TC)
                    End If

                    ' Variables is rebuilt from the table's attribute columns. Properties set on
                    ' the old variables are then copied back from a clone taken first, so the
                    ' variables follow the table's columns while keeping those settings.
                    Dim TableVars As Base.Variables.MyVariables = .Variables.Clone
                    .Variables.Clear()
                    .Variables = New Base.Variables.MyVariables
                    .Variables.AddImport(TableSELRAZO.VariablesAttributs)
                    .Variables.SetProprietes(TableVars)
                    TableVars.Dispose()

                    .SetIDIndex(.IDIndex)
                    ' A numeric value column sets a value index and any other type sets a category
                    ' index. A value index of -1 still goes through SetValeurIndex.
                    If .ValeurIndex > -1 Then
                        If Typ = Fonctions.TypeValeur.Numerique Then
                            .SetValeurIndex(.ValeurIndex)
                        Else
                            .SetCategorieIndex(.ValeurIndex)
                        End If
                    Else
                        .SetValeurIndex(.ValeurIndex)
                    End If

                    ' Existing intervals or categories are reapplied to the rebound data without
                    ' drawing. The redraw happens, if asked for, after the table is closed again.
                    If .Intervals.Count > 0 Then
                        If .ValueType = Fonctions.TypeValeur.Numerique Then
                            .AppliquerIntervallesSansRedraw()
                        ElseIf .ValueType = Fonctions.TypeValeur.Categorielle Then
                            .AppliquerCategoriesSansRedraw()
                        End If
                    End If
                End With
                TableSELRAZO.CloseTable()
                If Redessine Then
                    ReDrawIA()
                    Carte.RedrawBMPFinal()
                End If
                ' The map is invalidated even when Redessine is False, so the control repaints at
                ' least from what it already has.
                Carte.Invalidate()
            End If

        End Sub

        ''' <summary>Met à jour les diagrammes si la variable indiquée existe (Devient ou non supplémentaire)</summary>
        ''' <param name="NomVar">Nom de la variable</param>
        ''' <param name="Forced">Si True, Variable de compléments ajoutée coûte que coûte</param>
        ''' <param name="Redessine">Redessinage réel de la carte</param>
        Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
            ' Acts only when the table has rows and the variable exists in the layer's Variables.
            ' Otherwise the call does nothing.
            If TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.N > 0 AndAlso Variables.VariableExiste(NomVar) Then
                Dim V As MyVariable = Variables.Variable(NomVar)
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    ' Forced always marks the variable as supplementary. Without Forced the flag
                    ' is toggled, so two calls in a row restore it.
                    If Forced Then
                        V.IsVariableSupplementaire = True
                    Else
                        V.IsVariableSupplementaire = Not V.IsVariableSupplementaire
                    End If
                    ' Statistics are recalculated after the flag changes, before any redraw, so
                    ' diagrams and their legend use the new set of variables.
                    CalculeSTATS()
                    If Redessine Then
                        RedrawDiagrammes()
                        RedrawLegendeDiagrammes()
                        Carte.RedrawBMPFinal()
                        Carte.Invalidate()
                    End If
                Else
                    ' Only numeric variables can feed diagrams. Any other type gets warning
                    ' message Carte.174, with the variable's name in place of VAR.
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.174", "VAR", NomVar)
                End If
            End If
        End Sub

        ''' <param name="R">Rapport des anciennes dimensions par rapport au nouvelles</param>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements IAttributable.ChangeRapportObjectsNonMovable
            ' At this level, resizing objects that cannot move does the same as
            ' ChangeRapportObjects.
            ChangeRapportObjects(R)
        End Sub

        ''' <summary>Rapport des stats utilisés pour les groupes types des stats</summary>
        Public Property RapportStatistiques() As Rapports.MyRapportStatistiques Implements IRapportable.RapportStatistiques
            Get
                Return mRapportStat
            End Get
            Set(ByVal Value As Rapports.MyRapportStatistiques)
                mRapportStat = Value
            End Set
        End Property

        ''' <summary>Créer un Rapport de stats basique : tous les onglets simple et nouveaux (Nouveau rapport)</summary>
        ''' <param name="V">Variable qui sera analysée</param>
        ''' <param name="x">Colonne où sera placé le rapport</param>
        ''' <param name="y">Ligne de début du dessin</param>
        Public Sub SetRapportStatistique(ByVal V As Selrazo.Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            Dim GS As New ArrayList
            ' Each entry reads "label:key:decimals". For example, "Moyenne:moyenne:1" later
            ' becomes the text "Moyenne : %format(&moyenne,0.0)".
            GS.Add("Somme:somme:1")
            GS.Add("N:n:0")
            GS.Add("Minimum:min:1")
            GS.Add("Maximum:max:1")
            GS.Add("Moyenne:moyenne:1")
            GS.Add("Ecart-type:std:1")
            GS.Add("Variance:variance:1")
            SetRapportStatistique("", V, GS, x, y, Redessine)
        End Sub

        ''' <summary>
        ''' Adds the statistics report ID (a free one named after V when ID is empty) for V, centred
        ''' at (x, y): one line per entry "label:key:decimals" of A, showing the label and the
        ''' statistic &amp;key with that many decimals.
        ''' </summary>
        Public Sub SetRapportStatistique(ByVal ID As String, ByVal V As Selrazo.Parseur.MyVariable, ByVal A As ArrayList, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            If TableSELRAZO Is Nothing OrElse V Is Nothing Then Exit Sub
            Dim RS As New Rapports.MyRapportStatistique
            ' An empty ID asks the report collection for a free ID based on the variable's name,
            ' so repeated reports on one variable do not collide.
            If ID = "" Then ID = RapportStatistiques.GetFreeID(V.Nom)
            RS.ID = ID
            RS.Fichier = TableSELRAZO.Fichier
            RS.Var = V.Nom
            RS.Position = New Point(x, y)
            ' SetStat is called before the lines are laid out, and the layout below uses RS.Size.
            RS.SetStat()
            For i As Integer = 0 To A.Count - 1
                Dim T() As String = CStr(A(i)).Split(":"c)
                Dim It As New Rapports.MyRapportStatistique.MyItem
                It.ID = T(1)
                ' The decimals field becomes a format mask. For example, 3 gives "0.000" and 0
                ' gives "0".
                It.MacroTexte = T(0) & " : %format(&" & T(1) & "," & If(CInt(T(2)) > 0, "0." & New String("0"c, CInt(T(2))), "0") & ")"
                It.F = New Font("Arial", 8)
                It.ColNom = Color.Black
                It.mBack = New Utilities.Dessin.MyBackground(False)
                It.Aligne = StringAlignment.Near
                ' Relative is the line's top-left corner, 5 pixels inside the box.
                It.mTypPositionRelative = Rapports.MyRapportStatistique.MyItem.TypePositionRelative.TopLeft
                ' Each line is 10 pixels narrower than the box, 5 pixels on each side, and 14
                ' pixels high on a 16-pixel step, which leaves a 2-pixel gap between lines.
                It.Bounds = New Rectangle(0, 0, RS.Size.Width - 10, 14)
                It.Relative = New Point(5 - RS.Size.Width \ 2, 5 - RS.Size.Height \ 2 + 16 * i)
                RS.Items.Add(It)
            Next
            RapportStatistiques.Add(RS)
            If Redessine Then
                RedrawRapports()
                Carte.RedrawBMPFinal()
            End If
        End Sub

        ''' <summary>
        ''' Scales the layer's and its items' border widths by R; R = 0.5 turns a width of 2 into 1.
        ''' </summary>
        Public Overridable Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            ' A missing background on the layer or on an item is skipped rather than scaled.
            If Back IsNot Nothing Then Back.Bord.DWidth1 *= R
            For Each It As MyCoucheItemFactory In Me
                If It.Back IsNot Nothing Then It.Back.Bord.DWidth1 *= R
            Next
        End Sub

        ''' <summary>
        ''' Runs the stored query numbered Index on the layer's database, with no values, with the
        ''' attribute values of file row RowID, or with the lists of values of the rows RowIDs
        ''' (each variable then reads "(v1,v2...)", which the query turns into IN), and shows the
        ''' result in a data window.
        ''' </summary>
        Public Sub ExecuteQueury(ByVal Index As Integer) Implements IRequetable.ExecuteQueury
            ExecuteQueury(Index, New Selrazo.Parseur.MyVariables)
        End Sub
        Public Sub ExecuteQueury(ByVal Index As Integer, ByVal RowID As Integer) Implements IRequetable.ExecuteQueury
            ' The row's text values are set on TableSELRAZO.VariablesAttributs and passed to the
            ' query.
            Dim Vs As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            Vs.SetValues(TableSELRAZO.RecupLigneTexte(RowID))
            ExecuteQueury(Index, Vs)
        End Sub
        Public Sub ExecuteQueury(ByVal Index As Integer, ByVal RowIDs As Config.Index.MyRowIDArray) Implements IRequetable.ExecuteQueury
            Dim Vs As Selrazo.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            ' One list is built per attribute variable, filled column by column from each selected
            ' row.
            Dim Listes(Vs.Count - 1) As List(Of String)
            For j As Integer = 0 To Vs.Count - 1
                Listes(j) = New List(Of String)
            Next
            For i As Integer = 0 To RowIDs.Count - 1
                Dim L() As String = TableSELRAZO.RecupLigneTexte(RowIDs(i))
                For j As Integer = 0 To Vs.Count - 1
                    ' Numeric values go in bare and other values in single quotes. For example,
                    ' rows with POP 10 and 20 and NOM A and B give POP = "(10,20)" and NOM =
                    ' "('A','B')".
                    If Selrazo.Parseur.MyVariable.IsTypeNumeric(Vs.Item(j).mType) Then Listes(j).Add(L(j)) Else Listes(j).Add("'" & L(j) & "'")
                Next
            Next
            For j As Integer = 0 To Vs.Count - 1
                Vs.Item(j).Valeur = "(" & String.Join(",", Listes(j)) & ")"
            Next
            ExecuteQueury(Index, Vs)
        End Sub
        Private Sub ExecuteQueury(ByVal Index As Integer, ByVal Vs As Selrazo.Parseur.MyVariables)
            ' With no database, or no stored query under Index, nothing runs and no window opens.
            If Database Is Nothing OrElse Not Requetes.KeyExiste(Index) Then Exit Sub
            Dim Requete As Data.Database.MyDatabaseRequete = Requetes.Item(Index)
            Dim DT As Data.Database.MyDatabaseTable = Requete.ExecuteQueury(Database, Vs)
            If DT IsNot Nothing Then
                ' The result opens in a new data window keyed by the query's key name. A query
                ' that returns no table shows nothing.
                Dim F As New Data.Formes.Database.DatabaseDonnees(DT, Requete.KeyName)
                F.Show()
            End If
        End Sub
        Public Sub CloseDonneesView() Implements IRequetable.CloseDonneesView
            If DonneesView IsNot Nothing Then
                DonneesView.Close()
                ' The reference is cleared, so a second call does nothing.
                DonneesView = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Writes the layer sorted by the variables ByVars under Path (a prefix without extension):
        ''' the data table is sorted keeping each row's former place (MyFichier.TriKeepOrder), the
        ''' items are written to Path.msh in the new order and the sorted table beside them as
        ''' Path.selrazo. PROC TRIMSH calls this, so the sort is done here, not through the TriMSH
        ''' script, which runs PROC TRIMSH.
        ''' </summary>
        Public Sub TriMSH(ByVal Path As String, ByVal ByVars As String, ByVal TableSELRAZO As MyTable, ByVal IDIndex As Integer) Implements ICoucheMSH.TriMSH
            If TableSELRAZO Is Nothing Then Exit Sub
            Dim CC As CartesControl = CarteControl
            ' The map control is attached to the file routines only for the duration of the sort.
            ' The Finally block detaches it even if the sort throws.
            If CC IsNot Nothing Then Base.MyFichier.SetHandle(CC)
            Dim PathOut As String
            Try
                PathOut = Base.MyFichier.TriKeepOrder(TableSELRAZO.Fichier, ByVars, True)
            Finally
                If CC IsNot Nothing Then Base.MyFichier.RemoveHandle(CC)
            End Try
            Dim TaOut As New MyTable
            ' The sort's output path is resolved through RenvoiFichier before the table is opened
            ' on it. The resolved name is kept so the file can be copied and deleted afterwards.
            TaOut.Fichier = Config.Fonctions.RenvoiFichier(PathOut)
            Dim Fichier As String = TaOut.Fichier
            Dim Bounds As MyRectangleF = Nothing
            ' Bounds stays Nothing when the layer has no map.
            If Carte IsNot Nothing Then Bounds = Carte.OrigineBounds
            Dim M As New Formats.MSH.MyMIGtoMSH
            ' The write depends on the layer's parent type. Carte writes from ToCartes without
            ' bounds, the other types cast the layer to their own class, and any other parent type
            ' writes no items.
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte
                    M.SaveSansSELRAZO(Path, ToCartes, TaOut)
                Case Fonctions.TypeDeParent.Point
                    M.SaveSansSELRAZO(Path, CType(Me, MyVilles), Bounds, TaOut)
                Case Fonctions.TypeDeParent.Polygone
                    M.SaveSansSELRAZO(Path, CType(Me, MyPolygones), Bounds, TaOut)
                Case Fonctions.TypeDeParent.Cercle
                    M.SaveSansSELRAZO(Path, CType(Me, MyCercles), Bounds, TaOut)
                Case Fonctions.TypeDeParent.Reseau
                    M.SaveSansSELRAZO(Path, CType(Me, MyReseaux), Bounds, TaOut)
                Case Fonctions.TypeDeParent.Flux
                    M.SaveSansSELRAZO(Path, CType(Me, MyFlux), Bounds, TaOut)
            End Select
            ' The sorted table goes beside the written items; the sort's temporary table goes.
            IO.File.Copy(Fichier, Path & ".selrazo", True)
            IO.File.Delete(Fichier)
        End Sub

        ''' <summary>Légende des intervals associés à la couche</summary>
        Public Property Legende() As Legendes.MyLegends Implements ILegendable.Legende
            Get
                ' The legend is kept on the intervals object, so assigning a new Intervals also
                ' replaces the legend that this property returns.
                Return mInterval.mLegends
            End Get
            Set(ByVal Value As Legendes.MyLegends)
                mInterval.mLegends = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
