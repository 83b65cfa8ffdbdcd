' Holds a map's layers (MyCoucheFactory) under upper-cased names, together with one group legend.
' SetXML builds the layers from XML, creating each through the factory from its Type attribute,
' and GetXML writes them back. Most other members pass an operation on to every layer in
' dictionary order: drawing, projection, spatial index, bounds and saving. RedrawLegende registers
' DrawLegende with the parent map's dock manager, and each draw rebuilds the legend entries from
' the visible layers while keeping their old positions. The parent map oC should be set through
' SetParentCarte or Parent, since Add gives it to every new layer and several members do nothing
' while it is Nothing.
Imports System.Xml
Imports SELRAZO.Config
Imports SELRAZO.Config.Constantes
Imports Selrazo.Graph.XForm
Imports SELRAZO
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches.ConstantesCouches
Imports SELRAZO.Carte.Legendes
Imports Selrazo.Parseur
Imports Selrazo.Graph.GraphData
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Databases.DBase.MSSGBD

Namespace Couches


Public Class MyListeCouches
    Inherits Generic.Dictionary(Of String, MyCoucheFactory)
    Implements ICoucheGroupeMSH, Base.Divers.ILegendable

    ''' <summary>
    ''' Parent map. Add and SetXML hand it to each new layer; while it is Nothing, Remove skips the
    ''' layer and legend cleanup, and RedrawLegende, SetProprietes and OuvreCouche do nothing.
    ''' </summary>
    Private oC As MyCartes
    Private mIsLegend As Boolean
    Private mIsDrawOnlyIntersect As Boolean
    ''' <summary>
    ''' Group legend, rebuilt from the layers by ReinitialisationLegende; its Calque name links it
    ''' to the map's dock manager and bitmap cache.
    ''' </summary>
    Private mLegend As New MyLegends
    Private mLabelCouche As String

    ''' <summary>
    ''' All three legend macro texts are "&amp;label", so every entry shows its own label; the
    ''' legend starts enabled and intersect-only drawing starts disabled.
    ''' </summary>
    Sub New()
        mLegend.mType = Legendes.MyLegends.TypeDeLegende.Couches
        mLegend.LastMacroTexte = "&label"
        mLegend.FirstMacroTexte = "&label"
        mLegend.MacroTexte = "&label"

        mIsLegend = True

        mIsDrawOnlyIntersect = False
    End Sub

    ''' <summary>
    ''' Reads the Legendes, IsLegende and Libelle child elements, then one Couche element per layer.
    ''' Each element is looked up by name with Select, so the order of the child elements in the XML
    ''' does not matter.
    ''' </summary>
    Public Sub SetXML(ByVal It2 As XPath.XPathNodeIterator)
        Dim It1 As XPath.XPathNodeIterator
        Dim g As MyCoucheFactory
        Dim nom As String
        Dim Type As Fonctions.TypeDeParent

        'Legende
        It1 = It2.Current.Select("Legendes")
        If It1.MoveNext Then
            mLegend.SetXML(It1)
        End If

        'Visible Certaines couches peuvent ne pas être visibles;
        It1 = It2.Current.Select("IsLegende")
        If It1.MoveNext Then
            ' VB copies a property passed ByRef back after the call, and TryParse yields False on
            ' failure, so an unreadable value such as "oui" turns the legend off.
            Boolean.TryParse(It1.Current.Value, IsLegend)
        End If

        'Libelle
        It1 = It2.Current.Select("Libelle")
        If It1.MoveNext Then
            mLabelCouche = It1.Current.Value
        End If


        It1 = It2.Current.Select("Couche")
        While It1.MoveNext
            nom = It1.Current.GetAttribute("Nom", "")
            ' The Type attribute is parsed case-insensitively, so "POLYGONE" gives
            ' TypeDeParent.Polygone; a missing or unknown value makes Enum.Parse throw, which ends
            ' the load but keeps the layers already added.
            Type = System.Enum.Parse(GetType(Fonctions.TypeDeParent), It1.Current.GetAttribute("Type", ""), True)
            g = MyCoucheFactory.GetNewCouche(Type)
            ' The layer gets the map before its own SetXML runs, so its loading can already reach
            ' it.
            g.Carte = oC
            g.SetXML(It1)
            ' Add upper-cases the name, and a name already present (ignoring case) leaves the
            ' earlier layer in place and drops this one.
            Me.Add(nom, g)
        End While

    End Sub

    ''' <summary>
    ''' Applies only the style part (legend style, legend flag, label) without touching the layers,
    ''' so it can run on a group that is already loaded.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It2 As XPath.XPathNodeIterator)
        Dim It1 As XPath.XPathNodeIterator

        'Legende
        It1 = It2.Current.Select("Legendes")
        If It1.MoveNext Then
            mLegend.SetXMLStyle(It1)
        End If

        'Visible
        It1 = It2.Current.Select("IsLegende")
        If It1.MoveNext Then
            Boolean.TryParse(It1.Current.Value, IsLegend)
        End If

        'Libelle
        It1 = It2.Current.Select("Libelle")
        If It1.MoveNext Then
            mLabelCouche = It1.Current.Value
        End If

    End Sub

    ''' <summary>
    ''' Indents with niveau tabs, so niveau 1 writes "\t&lt;Couches&gt;" with children at level 2.
    ''' It writes Libelle, the legend, IsLegende, then each layer in enumeration order, which SetXML
    ''' can read back.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim k As System.Text.StringBuilder
        k = New System.Text.StringBuilder
        Dim nv2 As String
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        Dim i As Integer
        Dim tab As String
        tab = ""
        For i = 1 To niveau
            tab &= vbTab
        Next
        nv2 = tab & vbTab

        If IsHeader Then
            k.Append("<?xml version='1.0' encoding='UTF-8'?>")
            k.Append(vbCrLf)
            k.Append(vbCrLf)
        End If
        k.Append(tab & "<Couches>" & vbCrLf)
        Call MyXML.SetBalise(k, niveau + 1, "Libelle", MyXML.GetXMLString(mLabelCouche))
        'Legende
        k.Append(Me.mLegend.GetXML(False, niveau + 1))
        Call MyXML.SetBalise(k, niveau + 1, "IsLegende", mIsLegend.ToString)

        For Each s In Me
            k.Append(s.Value.GetXML(False, niveau + 1))
        Next

        Call MyXML.SetBaliseFerme(k, niveau, "Couches")
        Return k.ToString

    End Function

    ''' <summary>
    ''' Lookup ignores case by upper-casing the key and returns Nothing for an absent or Nothing key
    ''' instead of throwing. The setter only replaces an existing entry and never adds one.
    ''' </summary>
    Default Public Overloads Property Item(ByVal Key As String) As MyCoucheFactory
        Get
            If CleExiste(Key) Then
                Return MyBase.Item(Key.ToUpper)
            End If
            Return Nothing
        End Get
        Set(ByVal value As MyCoucheFactory)
            If CleExiste(Key) Then
                MyBase.Item(Key.ToUpper) = value
            End If

        End Set
    End Property

    Public Property IsDrawOnlyIntersect As Boolean
        Get
            Return mIsDrawOnlyIntersect
        End Get
        Set(ByVal value As Boolean)
            mIsDrawOnlyIntersect = value
        End Set
    End Property

    Public Property IsLegend As Boolean
        Get
            Return mIsLegend
        End Get
        Set(ByVal value As Boolean)
            mIsLegend = value
        End Set
    End Property

    Public Property Parent() As MyCartes
        Get
            Return oC
        End Get
        Set(ByVal value As MyCartes)
            oC = value
        End Set
    End Property


    Public Property Legende() As MyLegends Implements Base.Divers.ILegendable.Legende
        Get
            Return mLegend
        End Get
        Set(ByVal Value As MyLegends)
            mLegend = Value
        End Set
    End Property

    ''' <summary>Nom Couche</summary>
    ''' <remarks>GET & SET</remarks>
    Public Property LabelCouche() As String Implements Base.Divers.ILegendable.LabelCouche
        Get
            Return mLabelCouche
        End Get
        Set(ByVal Value As String)
            mLabelCouche = Value
        End Set
    End Property


    ''' <summary>Nom de la couche</summary>
    ''' <remarks>GET & SET</remarks>
    Public Property NomCouche() As String Implements Base.Divers.ILegendable.NomCouche
        Get
            ' Always "COUCHES"; assigned values are discarded, so the group's name cannot be
            ' changed.
            Return "COUCHES"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property


    ''' <summary>Type de Parent de la couche</summary>
    ''' <remarks>GET</remarks>
    Public ReadOnly Property TypeParent() As Fonctions.TypeDeParent Implements Base.Divers.ILegendable.TypeParent
        Get
            ' The group itself has no layer type, unlike its members.
            Return Fonctions.TypeDeParent.Aucun
        End Get
    End Property

    ''' <summary>
    ''' First layer in the dictionary's enumeration order, or Nothing when empty.
    ''' </summary>
    Public ReadOnly Property FirstOrNothing() As MyCoucheFactory
        Get

            If Me.Count > 0 Then
                For Each item As KeyValuePair(Of String, MyCoucheFactory) In Me
                    Return item.Value
                Next
            End If
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' First layer whose TypeParent equals TP, or Nothing if none matches.
    ''' </summary>
    Public ReadOnly Property FirstOrNothing(ByVal TP As Fonctions.TypeDeParent) As MyCoucheFactory
        Get

            If Me.Count > 0 Then
                For Each item As KeyValuePair(Of String, MyCoucheFactory) In Me
                    If item.Value.TypeParent = TP Then
                        Return item.Value
                    End If
                Next
            End If
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each call, so changing the list does not add or remove layers.
    ''' </summary>
    Public ReadOnly Property ToList() As Generic.List(Of MyCoucheFactory)
        Get
            Dim k As New Generic.List(Of MyCoucheFactory)


            For Each item As KeyValuePair(Of String, MyCoucheFactory) In Me
                k.Add(item.Value)
            Next
            Return k
        End Get
    End Property

    Public ReadOnly Property ToList(ByVal TP As Fonctions.TypeDeParent) As Generic.List(Of MyCoucheFactory)
        Get
            Dim k As New Generic.List(Of MyCoucheFactory)

            For Each item As KeyValuePair(Of String, MyCoucheFactory) In Me
                If item.Value.TypeParent = TP Then
                    k.Add(item.Value)
                End If
            Next
            Return k

        End Get
    End Property

    ''' <summary>
    ''' Cle must not be Nothing. "Communes" is stored as "COMMUNES", and the layer's NomCouche and
    ''' Carte are set to match. For a duplicate key nothing happens, and V is not modified.
    ''' </summary>
    Public Overloads Function Add(ByVal Cle As String, ByVal V As MyCoucheFactory)

        If Not ContainsKey(Cle.ToUpper) Then
            V.Carte = oC
            V.NomCouche = Cle.ToUpper
            MyBase.Add(Cle.ToUpper, V)
        End If

    End Function

    ''' <summary>
    ''' Removes the entry only; unlike Remove, it does not remove calques, dispose the layer or
    ''' clear the legend.
    ''' </summary>
    Public Sub RemoveCarte(ByVal idCarte As String)
        If CleExiste(idCarte) Then
            MyBase.Remove(idCarte.ToUpper)
        End If

    End Sub

    ''' <summary>
    ''' Calques are removed and the layer disposed before the base removal, because Item(Cle)
    ''' returns Nothing once the key is gone. When the last layer leaves, the group legend is
    ''' removed from the dock manager, redrawn, dropped from the bitmap cache and cleared.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Cle As String) Implements ICoucheGroupeMSH.Remove

        If ContainsKey(Cle.ToUpper) Then
            If oC IsNot Nothing Then Me.Item(Cle).RemoveCalques()

            Item(Cle).Dispose()
            MyBase.Remove(Cle.ToUpper)

            If Count = 0 Then

                If oC IsNot Nothing Then

                    ' VB compares a String with Nothing as with "", so an empty calque name also
                    ' skips the removal.
                    If mLegend.Calque <> Nothing Then
                        'Nécessaire 
                        oC.mDockManager.Remove(mLegend.Calque)
                    End If
                    oC.mDockManager.Redraw(oC, mLegend)
                    If oC.ListeBMP.Contains("LEGENDE DES COUCHES") Then
                        oC.ListeBMP.Remove("LEGENDE DES COUCHES")
                    End If
                End If
                mLegend.Clear()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Passes the map to the legend and to every layer already held, including layers added before
    ''' oC was set.
    ''' </summary>
    Public Sub SetParentCarte(ByVal Cs As MyCartes)
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        oC = Cs

        mLegend.SetParent(Cs, Me)

        For Each s In Me
            s.Value.SetParentCarte(Cs)
        Next
    End Sub


    ''' <summary>
    ''' Each layer rebuilds its own index for the given visible bounds; IsAsync is passed on
    ''' unchanged.
    ''' </summary>
    Public Sub ReBuildSpatialIndex(ByVal Cs As MyCartes, ByVal VisibleReelBounds As GeoProjections.MyRectangleF, ByVal IsAsync As Boolean)
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        For Each s In Me
            s.Value.ReBuildSpatialIndex(Cs, VisibleReelBounds, IsAsync)
        Next
    End Sub

    Public Sub GetTreeQuadIndex(ByVal Cs As Base.Divers.ICarte)
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        For Each s In Me
            s.Value.GetTreeQuadIndex(Cs)
        Next
    End Sub

    ''' <summary>
    ''' Returns False for Nothing or "", since VB compares "" equal to Nothing; otherwise it looks
    ''' up the upper-cased key.
    ''' </summary>
    Public Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
        If Cle = Nothing Then Return False
        Return ContainsKey(Cle.ToUpper)
    End Function

    ''' <summary>
    ''' Each layer receives its own key as its name.
    ''' </summary>
    Friend Sub OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
        Dim k As KeyValuePair(Of String, MyCoucheFactory)
        For Each k In Me
            Call k.Value.OpenPathMIGetMSH(k.Key)
        Next


    End Sub

    Friend Sub SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
        Dim k As KeyValuePair(Of String, MyCoucheFactory)
        For Each k In Me
            Call k.Value.SavePathSELRAZO()
        Next

    End Sub

    ''' <summary>
    ''' Each layer is saved under its key with the same map and flags.
    ''' </summary>
    Friend Sub SaveAs(ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        Dim k As KeyValuePair(Of String, MyCoucheFactory)
        For Each k In Me
            Call k.Value.SaveAs(k.Key, ParentCarte, IsOpenPTS, IsReInitialise)
        Next

    End Sub

    ''' <summary>
    ''' Returns True after a confirmed save and False on cancel. An unknown name shows warning
    ''' Carte.131 and returns False; an entry holding Nothing shows the same warning but returns
    ''' True.
    ''' </summary>
    Friend Function EnregistrerGroupeSous(ByVal NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous
        If CleExiste(NomGr) Then
            Dim couche As MyCoucheFactory
            couche = Me(NomGr)
            If couche IsNot Nothing Then

                Dim F1 As New Windows.Forms.Librairies.SaveFile
                Dim Stemp As String
                F1.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
                F1.IsValideNameCouche = True
                If F1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Stemp = F1.FileNameWithoutExtension
                    Call couche.SauverMSH(F1.FileName)
                    F1 = Nothing
                    Return True
                Else
                    Return False
                End If
            Else
                Call LANGMESSAGES.GetAvertissement("Carte.131")
                Return True
            End If
        Else
            Call LANGMESSAGES.GetAvertissement("Carte.131")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each layer recomputes its own bounds; the group keeps no bounds of its own.
    ''' </summary>
    Public Sub RecalculBounds()
        Dim k As KeyValuePair(Of String, MyCoucheFactory)
        For Each k In Me
            k.Value.RecalculBounds()
        Next
    End Sub

    ''' <summary>
    ''' The projection is given to every layer before any projecting is done.
    ''' </summary>
    Public Sub SetProjectionBeforeProjecting(ByVal Pr As GeoProjections.IProjection)
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        For Each s In Me
            s.Value.SetProjectionBeforeProjecting(Pr)
        Next
    End Sub

    ''' <summary>
    ''' The Hashtable is keyed by the upper-cased layer key and, like Item, ignores case. The same
    ''' holds for Points, Reseaux, Cercles and Flux.
    ''' </summary>
    Public ReadOnly Property Polygones() As Hashtable
        Get
            Dim H As New Hashtable(StringComparer.OrdinalIgnoreCase)

            For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
                ' Layers of other types are left out, and each call builds a new table, so adding
                ' to it adds no layer.
                If s.Value.TypeParent = Fonctions.TypeDeParent.Polygone Then
                    H.Add(s.Key, s.Value)
                End If
            Next
            Return H
        End Get
    End Property

    Public ReadOnly Property Points() As Hashtable
        Get
            Dim H As New Hashtable(StringComparer.OrdinalIgnoreCase)

            For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
                If s.Value.TypeParent = Fonctions.TypeDeParent.Point Then
                    H.Add(s.Key, s.Value)
                End If
            Next
            Return H
        End Get
    End Property

    Public ReadOnly Property Reseaux() As Hashtable
        Get
            Dim H As New Hashtable(StringComparer.OrdinalIgnoreCase)

            For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
                If s.Value.TypeParent = Fonctions.TypeDeParent.Reseau Then
                    H.Add(s.Key, s.Value)
                End If
            Next
            Return H
        End Get
    End Property

    Public ReadOnly Property Cercles() As Hashtable
        Get
            Dim H As New Hashtable(StringComparer.OrdinalIgnoreCase)

            For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
                If s.Value.TypeParent = Fonctions.TypeDeParent.Cercle Then
                    H.Add(s.Key, s.Value)
                End If
            Next
            Return H
        End Get
    End Property
    Public ReadOnly Property Flux() As Hashtable
        Get
            Dim H As New Hashtable(StringComparer.OrdinalIgnoreCase)

            For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
                If s.Value.TypeParent = Fonctions.TypeDeParent.Flux Then
                    H.Add(s.Key, s.Value)
                End If
            Next
            Return H
        End Get
    End Property


    ''' <summary>
    ''' Numbering starts at 1 and ignores case. With "ZONES" and "ZONES1" held, "Zones" tries Zones1
    ''' (taken), then Zones2, and returns "Zones2" in the caller's casing.
    ''' </summary>
    Public Function GetFreeGroupe(ByVal Suffixe As String) As String
        Dim i As Integer = 1
        If Not CleExiste(Suffixe) Then Return Suffixe

        While CleExiste(Suffixe & i.ToString)
            i += 1
        End While
        Return Suffixe & i.ToString

    End Function

    ''' <summary>
    ''' Opens the layer-management dialog modally, only when a map is attached.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        If oC IsNot Nothing Then

            Dim f As New Formes.Dessin.CouchesFactory.GestionCouches(Me)
            f.ShowDialog()
            Return True
        End If

        Return False
    End Function

    Public Function SetLegende() As Boolean
        Return mLegend.SetProprietes()
    End Function

    ''' <summary>
    ''' The map control loads the chosen file as a layer and rebinds the group names; this needs oC
    ''' and returns Nothing on cancel.
    ''' </summary>
    Public Function OuvreCouche() As MyCoucheFactory
        Dim OPF As New Windows.Forms.Librairies.OpenFile
        OPF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")

        If OPF.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim c As MyCoucheFactory
            c = oC.CarteControl.AjouteMSH(OPF.FileName, "", True)
            oC.CarteControl.BindNomGroupes()
            Return c
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Given to the dock manager with DrawLegende, so the calque can reach the legend object.
    ''' </summary>
    Private Function GetCalqueLegendeObject() As Object
        Return mLegend
    End Function

    ''' <summary>
    ''' When layers exist, the cached bitmap is dropped so the legend is painted again. If the
    ''' legend is on, the calque is registered with DrawLegende as its draw callback and redrawn.
    ''' With no layers or the legend off, the calque is removed instead.
    ''' </summary>
    Friend Sub RedrawLegende() Implements Base.Divers.ILegendable.RedrawLegende
        If oC Is Nothing Then Exit Sub

        Dim NomCalque = "LEGENDE DES COUCHES".ToUpper
        If Me.Count > 0 Then

            oC.ListeBMP.Remove(NomCalque)

            If Me.IsLegend Then
                mLegend.Calque = NomCalque
                oC.mDockManager.Add(mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                ReinitialisationLegende()
                oC.mDockManager.Redraw(oC, mLegend)
                Exit Sub
            End If

        End If

        oC.mDockManager.Remove(NomCalque)
        oC.mDockManager.Redraw(oC, mLegend)

    End Sub

    Sub RedrawLegendeDiagrammes() Implements Base.Divers.ILegendable.RedrawLegendeDiagrammes

    End Sub

    ''' <summary>
    ''' Draws the layers in the dictionary's enumeration order.
    ''' </summary>
    Public Sub Draw(ByVal g As Drawing.Graphics) Implements ICoucheGroupeMSH.Draw
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        For Each s In Me
            s.Value.Draw(g)
        Next

    End Sub

    ''' <summary>
    ''' The old legend is cloned before clearing so positions can be carried over. Only layers with
    ''' items that are visible and legendable get an entry, labelled by LabelCouche or else by key.
    ''' With A visible, B hidden and C visible, A takes old entry 0's position and C takes old entry
    ''' 1's.
    ''' </summary>
    Public Sub ReinitialisationLegende()

        If IsLegend = False Then Exit Sub
        Dim i As Integer
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        Dim L As MyCoucheFactory
        Dim NewL As MyLegend
        Dim LTMP As MyLegend
        Dim OldGroup As MyLegends = DirectCast(mLegend.Clone(), MyLegends)
        i = 0
        mLegend.Clear()

        For Each s In Me

            L = s.Value

            If L.Count > 0 And L.mIsCoucheVisible And L.Legendable Then
                NewL = New MyLegend
                If L.LabelCouche <> "" Then
                    NewL.LabelValeur = L.LabelCouche
                Else
                    NewL.LabelValeur = s.Key
                End If

                ' A clone of the layer's first item serves as the legend sample, and its Parent is
                ' pointed back at the layer.
                NewL.mCoucheItem = s.Value.Item(0).Clone
                NewL.mCoucheItem.Parent = s.Value

                ' The index i advances only for layers kept in the legend, so a kept position
                ' comes from the old legend entry whose index equals this entry's position
                ' among the rebuilt entries.
                LTMP = OldGroup.Item(i)
                ' When the old legend has no entry at i, the new entry keeps its default position.
                If LTMP IsNot Nothing Then NewL.PositionRelative = LTMP.PositionRelative
                mLegend.Add(NewL)
                i += 1
            End If
        Next
        ' The drawing order follows the rebuilt entries.
        mLegend.TriDessin()

    End Sub

    ''' <summary>
    ''' Dock-manager callback set up by RedrawLegende; rebuilding on each draw keeps the entries in
    ''' line with current layer visibility.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Drawing.Graphics) Implements ICoucheGroupeMSH.DrawLegende

        If IsLegend = False Then Exit Sub

        Call ReinitialisationLegende() 'Pour affecter le parent

        If mLegend.Count > 0 Then
            mLegend.Draw(g)
        End If

    End Sub

    ''' <summary>
    ''' Returns the graph legend of the first layer whose IsOnLegend reports a hit, or Nothing when
    ''' the legend is off or nothing is hit.
    ''' </summary>
    Public Function GetLegende(ByVal x As Integer, ByVal y As Integer) As MyLegends

        If Not IsLegend Then Return Nothing

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.IsOnLegend(x, y) Then Return k.Value.Graphs.Legend

        Next

        Return Nothing

    End Function


    ''' <summary>resoud seulement le pb du clignotement. Pour obtenir plus de résultats, enlever les IF dans l'algo, et à chaque condition trouvée rendre le résultat p
    ''' ex: if IsPointInClipBounds(Pos, ptrad) then Return true
    '''</summary>
    Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Layers with an empty graph legend are skipped, and the first hit returns True.
        If Not IsLegend Then Return False

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Graphs.Legend.Count > 0 AndAlso k.Value.Graphs.Legend.IsOnObject(x, y) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Same test against the graph legend of layers that have graphs.
    ''' </summary>
    Public Function IsOnGraphLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Not IsLegend Then Return False

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Graphs.HasGraphs AndAlso k.Value.Graphs.GraphLegend.IsOnGraph(x, y) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Unlike IsOnGraphLegend, this does not check IsLegend; it returns the first layer whose
    ''' non-empty graph legend contains the point.
    ''' </summary>
    Public Function GetGraphLegende(ByVal x As Integer, ByVal y As Integer) As MyCoucheFactory

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Graphs.Legend.Count > 0 AndAlso k.Value.Graphs.Legend.IsOnObject(x, y) Then Return k.Value
        Next

        Return Nothing

    End Function

    Public Function GetGraph2Legende(ByVal x As Integer, ByVal y As Integer) As MyCoucheFactory

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Graphs.HasGraphs AndAlso k.Value.Graphs.GraphLegend.IsOnGraph(x, y) Then Return k.Value
        Next

        Return Nothing

    End Function

    Public Function GetCoucheGraphLegendeBounds(ByVal x As Integer, ByVal y As Integer) As Drawing.Rectangle

        ' The result of GetGraphLegende is used directly, so callers need a point that resolves to
        ' a layer.
        Return GetGraphLegende(x, y).Graphs.Legend.GetBounds

    End Function

    Public Function GetCoucheGraph2LegendeBounds(ByVal x As Integer, ByVal y As Integer) As Drawing.Rectangle
        Dim couche As MyCoucheFactory = GetGraph2Legende(x, y)
        If couche IsNot Nothing Then
            Return couche.Graphs.GraphLegend.GetBounds()
        End If

        ' Empty rectangle when no layer's graph legend is under the point.
        Dim q As New Drawing.Rectangle(0, 0, 0, 0)
        Return q

    End Function

    ''' <summary>
    ''' Tests the interval legends of layers that have intervals; IsLegend is not checked.
    ''' </summary>
    Public Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Intervals.Count > 0 AndAlso k.Value.Intervals.mLegends.IsOnObject(x, y) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the interval legend of the first layer hit, or Nothing.
    ''' </summary>
    Public Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As MyLegends

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Intervals.Count > 0 AndAlso k.Value.Intervals.mLegends.IsOnObject(x, y) Then Return k.Value.Intervals.mLegends

        Next

        Return Nothing

    End Function

    Public Function GetCoucheLegende2(ByVal x As Integer, ByVal y As Integer) As MyCoucheFactory

        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            If k.Value.Intervals.Count > 0 AndAlso k.Value.Intervals.mLegends.IsOnObject(x, y) Then Return k.Value

        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Bounds of the hit layer's interval legend, or an empty rectangle when nothing is hit.
    ''' </summary>
    Public Function GetCoucheLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Drawing.Rectangle
        Dim l = GetCoucheLegende2(x, y)
        If l IsNot Nothing AndAlso l.Intervals.Count > 0 Then
            Return l.Intervals.mLegends.GetBounds

        End If
        Dim q As New Drawing.Rectangle(0, 0, 0, 0)
        Return q

    End Function

    ''' <summary>
    ''' Scans every statistical report of every layer; the first hit decides.
    ''' </summary>
    Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            For Each r As Rapports.MyRapportStatistique In k.Value.RapportStatistiques
                If r.IsOnRapport(x, y) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first report under the point, in layer order and then report order.
    ''' </summary>
    Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Rapports.MyRapportStatistique
        For Each k As KeyValuePair(Of String, MyCoucheFactory) In Me
            For Each r As Rapports.MyRapportStatistique In k.Value.RapportStatistiques
                If r.IsOnRapport(x, y) Then Return r
            Next
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Cloned layers go through Add, so keys are upper-cased again and each clone's NomCouche and
    ''' Carte are set. The legend is cloned, but the map reference is shared.
    ''' </summary>
    Public Function Clone() As Object Implements ICoucheGroupeMSH.Clone
        Dim n As New MyListeCouches


        n.mLegend = mLegend.Clone
        n.oC = oC
        n.IsLegend = IsLegend
        n.mLabelCouche = mLabelCouche
        n.IsDrawOnlyIntersect = IsDrawOnlyIntersect
        For Each s As KeyValuePair(Of String, MyCoucheFactory) In Me
            n.Add(s.Key, s.Value.Clone)
        Next

        Return n

    End Function


    ''' <summary>
    ''' Disposes each layer, then empties the dictionary; unlike Remove, it leaves calques and the
    ''' legend alone.
    ''' </summary>
    Public Sub Dispose() Implements ICoucheGroupeMSH.Dispose
        Dim s As KeyValuePair(Of String, MyCoucheFactory)
        For Each s In Me
            s.Value.Dispose()
        Next
        Me.Clear()
    End Sub


End Class
End Namespace
