' Holds a set of polygon layers (MyPolygones) keyed by upper-cased name, plus one legend shared by
' the whole set. Most members simply fan out over every layer: attaching the map, rebuilding
' spatial indexes, saving, recomputing bounds, setting projections and drawing. The shared legend
' is rebuilt from the first polygon of each non-empty layer and registered with the map's dock
' manager under the key "LEGENDE DES POLYGONES". The hit-test functions search each layer's graph,
' interval and report legends for a screen point. Map-side work in Remove and RedrawLegende only
' happens after SetParentCarte has supplied the map.
Imports SELRAZO.Parseur.GeoProjections

Namespace Couches.Polygones
<Serializable()> _
Public Class MyGroupesPolygones
    Inherits System.Collections.DictionaryBase
    Implements ICoucheGroupeMSH, SELRAZO.Carte.Base.Divers.ILegendable, System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' Parent map, kept out of both binary serialization and the project's own serializer. It is
    ''' Nothing until SetParentCarte runs, and Remove and RedrawLegende skip their map-side steps
    ''' while it is Nothing.
    ''' </summary>
    <NonSerialized(), Base.NonSerialisable()> Public oC As SELRAZO.Carte.Base.MyCartes


    ''' <summary>
    ''' Group label, stored in the "Libelle" XML element by GetXML and read back by SetXML and
    ''' SetXMLStyle.
    ''' </summary>
    Public mLabelCouche As String

    ''' <summary>
    ''' Legend shared by all layers, holding one entry per non-empty layer; ReinitialisationLegende
    ''' repopulates it.
    ''' </summary>
    Public mLegend As New SELRAZO.Carte.Legendes.MyLegends
    ''' <summary>
    ''' When False, ReinitialisationLegende, DrawLegende, GetLegende and both IsOnGraphLegend
    ''' functions do nothing, and RedrawLegende removes the legend panel instead of showing it.
    ''' </summary>
    Public IsLegend As Boolean = True
    Public IsDrawOnlyIntersect As Boolean = False

#Region "Constructeur & XML"
    ''' <summary>
    ''' All three macro texts use the same "&amp;label" template, so first, last and middle legend
    ''' entries are formatted alike.
    ''' </summary>
    Sub New()
        mLegend.mType = SELRAZO.Carte.Legendes.MyLegends.TypeDeLegende.Polygones
        mLegend.LastMacroTexte = "&label"
        mLegend.FirstMacroTexte = "&label"
        mLegend.MacroTexte = "&label"
    End Sub

    ''' <summary>
    ''' Reads the children of the iterator's current node. A missing "Legendes" or "Libelle" element
    ''' leaves that value unchanged. IsLegende is not guarded: Boolean.TryParse writes False when
    ''' the text does not parse, so a bad or absent value turns the legend off.
    ''' </summary>
    Public Sub SetXML(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
        '<Polygones>
        Dim It As System.Xml.XPath.XPathNodeIterator = It2.Current.Select("Legendes")
        If It.MoveNext = True Then mLegend.SetXML(It)

        It = It2.Current.Select("IsLegende")
        It.MoveNext()
        Boolean.TryParse(It.Current.Value, IsLegend)

        It = It2.Current.Select("Libelle")
        If It.MoveNext = True Then
            Me.mLabelCouche = It.Current.Value
        End If
    End Sub

    ''' <summary>
    ''' Same steps as SetXML, except that the legend part goes through mLegend.SetXMLStyle.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
        Dim It As System.Xml.XPath.XPathNodeIterator = It2.Current.Select("Legendes")
        If It.MoveNext = True Then mLegend.SetXMLStyle(It)

        It = It2.Current.Select("IsLegende")
        It.MoveNext()
        Boolean.TryParse(It.Current.Value, IsLegend)

        It = It2.Current.Select("Libelle")
        If It.MoveNext = True Then
            Me.mLabelCouche = It.Current.Value
        End If
    End Sub

    ''' <summary>
    ''' Writes only group-level settings (label, legend, IsLegende), never the layers themselves.
    ''' niveau sets the indentation: with niveau = 1 the opening tag gets one tab, and the children
    ''' are written at level 2. IsHeader prepends the XML declaration for a standalone document.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sb As New System.Text.StringBuilder

        Dim col As String = ""
        For i As Integer = 1 To niveau
            col &= vbTab
        Next
        Dim col2 As String = col & vbTab

        If IsHeader = True Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbNewLine)
            sb.Append(vbNewLine)
        End If

        sb.Append(col & "<Polygones>" & vbNewLine)
        ' The label passes through MyXML.GetXMLString before it is written. Child order is
        ' Libelle, Legendes, IsLegende, and the readers look each one up by name.
        SELRAZO.Config.MyXML.SetBalise(sb, niveau + 1, "Libelle", SELRAZO.Config.MyXML.GetXMLString(Me.mLabelCouche))
        sb.Append(mLegend.GetXML(False, niveau + 1))
        SELRAZO.Config.MyXML.SetBalise(sb, niveau + 1, "IsLegende", Me.IsLegend.ToString)
        SELRAZO.Config.MyXML.SetBaliseFerme(sb, niveau, "Polygones")

        Return sb.ToString
    End Function
#End Region

#Region "Legendes"

    ''' <summary>
    ''' The setter only assigns the field. A replacement legend gets its map and owner only when
    ''' SetParentCarte runs next.
    ''' </summary>
    Public Property Legende As SELRAZO.Carte.Legendes.MyLegends
        Get
            Return mLegend
        End Get
        Set(Value As SELRAZO.Carte.Legendes.MyLegends)
            mLegend = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Keys are upper-cased on both get and set, so "Routes" and "ROUTES" address the same layer.
    ''' Unknown keys return Nothing. A Nothing key throws on ToUpper. Unlike Add, the setter can
    ''' replace an existing entry, and it does not set NomCouche.
    ''' </summary>
    Default Public Property Item(ByVal Cle As String) As MyPolygones
        Get
            If Dictionary.Contains(Cle.ToUpper) Then Return CType(Dictionary.Item(Cle.ToUpper), MyPolygones)
            Return Nothing
        End Get
        Set(ByVal V As MyPolygones)
            Dictionary.Item(Cle.ToUpper) = V
        End Set
    End Property

    Public Property LabelCouche As String
        Get
            Return mLabelCouche
        End Get
        Set(ByVal Value As String)
            Me.mLabelCouche = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports "POLYGONES", whatever is assigned.
    ''' </summary>
    Public Property NomCouche() As String
        Get
            Return "POLYGONES"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public ReadOnly Property TypeParent() As Fonctions.TypeDeParent
        Get
            Return Fonctions.TypeDeParent.Polygone
        End Get
    End Property

    ''' <summary>
    ''' A duplicate key is ignored, and the existing layer is kept untouched. Otherwise the layer's
    ''' NomCouche is stamped with the upper-cased key. The function always returns Nothing.
    ''' </summary>
    Function Add(ByVal Cle As String, ByVal V As MyPolygones) As Object
        If Dictionary.Contains(Cle.ToUpper) = False Then
            V.NomCouche = Cle.ToUpper
            Dictionary.Add(Cle.ToUpper, V)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Unknown keys are ignored. The layer's calques are removed from the map only when one is
    ''' attached, then the layer is disposed and its entry deleted. When the last layer goes, the
    ''' legend panel and its cached bitmap are dropped and the legend entries are cleared.
    ''' </summary>
    Sub Remove(ByVal Cle As String) Implements ICoucheGroupeMSH.Remove
        If Dictionary.Contains(Cle.ToUpper) = False Then Exit Sub
        If Me.oC IsNot Nothing Then
            Item(Cle).RemoveCalques()
        End If
        Item(Cle).Dispose()
        Dictionary.Remove(Cle.ToUpper)

        If Count = 0 Then
            If Me.oC IsNot Nothing Then
                ' mLegend.Calque holds the key RedrawLegende assigned, so this removes the same
                ' panel that RedrawLegende registered.
                oC.mDockManager.Remove(mLegend.Calque)
                If oC.ListeBMP.Contains("LEGENDE DES POLYGONES") = True Then
                    oC.ListeBMP.Remove("LEGENDE DES POLYGONES")
                End If
            End If
            mLegend.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Stores the map, gives the legend both the map and this group as its owner, then passes the
    ''' map to every layer.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As SELRAZO.Carte.Base.MyCartes) Implements ICoucheGroupeMSH.SetParentCarte
        oC = Cs
        mLegend.SetParent(Cs, Me)
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).SetParentCarte(Cs)
        Next
    End Sub

    Sub ReBuildSpatialIndex(ByVal Cs As SELRAZO.Carte.Base.MyCartes, ByVal VisibleReelBounds As MyRectangleF)
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).ReBuildSpatialIndex(Cs, VisibleReelBounds)
        Next
    End Sub


    ''' <summary>
    ''' In VB, comparing a string with = Nothing is also True for "", so both Nothing and an empty
    ''' key return False instead of throwing.
    ''' </summary>
    Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
        If Cle = Nothing Then Return False
        Return Dictionary.Contains(Cle.ToUpper)
    End Function

#Region "Import & Export"
    ''' <summary>
    ''' Each layer receives its own dictionary key, which is already upper-case.
    ''' </summary>
    Friend Sub OpenPathMIGetMSH()
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).OpenPathMIGetMSH(CStr(KVP.Key))
        Next
    End Sub
    ''' <summary>
    ''' The interface members are implemented by private wrappers, so interface callers and code
    ''' inside the assembly reach the same Friend method.
    ''' </summary>
    Private Sub MyIGroupesPolygones_OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
        Call OpenPathMIGetMSH()
    End Sub

    Friend Sub SavePathSELRAZO()
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).SavePathSELRAZO()
        Next
    End Sub
    Private Sub MyIGroupesPolygones_SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
        Call SavePathSELRAZO()
    End Sub

    ''' <summary>
    ''' Forwards each layer's key with the map and the two flags unchanged.
    ''' </summary>
    Friend Sub SaveAs(ByVal ParentCarte As SELRAZO.Carte.Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).SaveAs(CStr(KVP.Key), ParentCarte, IsOpenPTS, IsReInitialise)
        Next
    End Sub
    Private Sub MyIGroupesPolygones_SaveAs(ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheGroupeMSH.SaveAs
        Call SaveAs(ParentCarte, IsOpenPTS, IsReInitialise)
    End Sub

    ''' <summary>
    ''' Saves a single layer to a .msh file. A missing group shows a message box and returns False.
    ''' Cancelling the dialog returns False, and only a confirmed dialog writes the file through
    ''' SauverMSH and returns True.
    ''' </summary>
    Friend Function EnregistrerGroupeSous(ByVal NomGr As String) As Boolean
        If CleExiste(NomGr) = False Then
            MsgBox("Le groupe sélectionné n'existe pas", MsgBoxStyle.Information, "Avertissement")
        Else
            Dim Item As MyPolygones = Me.Item(NomGr)
            ' The key can exist with a Nothing value, because the Item setter stores whatever it
            ' is given, so the value is checked again here.
            If Item Is Nothing = False Then
                Dim F As New SELRAZO.Windows.Forms.Librairies.SaveFile
                F.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                F.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
                F.IsValideNameCouche = True
                If F.ShowDialog() = DialogResult.OK Then
                    Dim NomCgr As String = F.FileName.Substring(0, F.FileName.LastIndexOf("."))
                    Item.SauverMSH(F.FileName)
                    Return True
                End If
                Return False
            Else
                MsgBox("Le groupe sélectionné n'existe pas", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
        End If
        Return False
    End Function
    Private Function MyIGroupesPolygones_EnregistrerGroupeSous(ByVal NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous
        Return EnregistrerGroupeSous(NomGr)
    End Function

#End Region

    Public Sub RecalculBounds()
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).RecalculBounds()
        Next
    End Sub

    Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection)
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).SetProjectionBeforeProjecting(Pr)
        Next
    End Sub


    ''' <summary>
    ''' Copies styles from the layers of Ps onto the layers here with the same key. Keys missing
    ''' here are skipped, and layers here without a match in Ps keep their style.
    ''' </summary>
    Sub SetStyle(ByVal Ps As MyGroupesPolygones)
        For Each KVP As System.Collections.DictionaryEntry In Ps
            Dim Item1 As MyPolygones = CType(KVP.Value, MyPolygones)
            Dim V As MyPolygones = Item(CStr(KVP.Key))
            If V Is Nothing = False Then V.SetStyle(Item1)
        Next
    End Sub


    ''' <summary>
    ''' Passed to mDockManager.Add in RedrawLegende as the callback that supplies the legend object.
    ''' </summary>
    Private Function GetCalqueLegendeObject() As Object
        Return mLegend
    End Function
    Private Function GetCalqueLegendeName() As String
        Return "LEGENDE DES POLYGONES".ToUpper
    End Function

    ''' <summary>
    ''' Needs an attached map. When layers exist, the cached bitmap is removed first so the legend
    ''' is repainted. The legend is then either registered, rebuilt and redrawn, or removed from the
    ''' dock when IsLegend is False. With no layers it is always removed.
    ''' </summary>
    Friend Sub RedrawLegende() Implements Base.Divers.ILegendable.RedrawLegende
        If oC Is Nothing Then Exit Sub
        Dim Cle As String = "LEGENDE DES POLYGONES".ToUpper

        If Count > 0 Then
            oC.ListeBMP.Remove(Cle)
            If IsLegend Then
                mLegend.Calque = Cle
                oC.mDockManager.Add(mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                ReinitialisationLegende()
                oC.mDockManager.Redraw(oC, mLegend)
            Else
                oC.mDockManager.Remove(Cle)
            End If
        Else
            oC.mDockManager.Remove(Cle)
        End If
    End Sub

    Public Sub RedrawLegendeDiagrammes() Implements Base.Divers.ILegendable.RedrawLegendeDiagrammes

    End Sub

    ''' <summary>
    ''' Layers draw in Hashtable enumeration order, which is unspecified, so where layers overlap
    ''' the one drawn later paints over the others.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics) Implements ICoucheGroupeMSH.Draw
        For Each KVP As System.Collections.DictionaryEntry In Me
            Item(CStr(KVP.Key)).Draw(g)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the legend with one entry per non-empty layer. An entry's label is the layer's
    ''' LabelCouche, or its key when that is empty. Its symbol is a clone of the layer's first
    ''' polygon, sharing that polygon's oP. Example: old positions P0 and P1 with layers A (empty),
    ''' B and C give B P0 and C P1.
    ''' </summary>
    Sub ReinitialisationLegende()
        If Me.IsLegend = False Then Exit Sub
        ' The legend is cloned before Clear so that the previous positions survive the rebuild.
        Dim OldLeg As Legendes.MyLegends = CType(mLegend.Clone, Legendes.MyLegends)
        Dim i As Integer = 0
        mLegend.Clear()
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = CType(KVP.Value, MyPolygones)
            If Pls.Count > 0 Then
                Dim mLe As New Legendes.MyLegend
                If Pls.LabelCouche <> "" Then
                    mLe.LabelValeur = Pls.LabelCouche
                Else
                    mLe.LabelValeur = CStr(KVP.Key)
                End If
                mLe.mPoly = CType(CType(KVP.Value, MyPolygones).Item(0).Clone(), MyPolygone)
                mLe.mPoly.oP = CType(KVP.Value, MyPolygones).Item(0).oP
                ' Positions are matched by legend entry index, not by key. i advances only for
                ' groups that get an entry.
                Dim OLDLE As Legendes.MyLegend = OldLeg.Item(i)
                ' When the old legend yields Nothing for this index, the new entry keeps its
                ' default position.
                If OLDLE Is Nothing = False Then
                    mLe.PositionRelative = OLDLE.PositionRelative
                End If
                mLegend.Add(mLe)
                i += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the legend on every draw so it always matches the current layers. It draws only
    ''' when at least one layer has polygons.
    ''' </summary>
    Sub DrawLegende(ByVal g As Graphics) Implements ICoucheGroupeMSH.DrawLegende
        If Me.IsLegend = False Then Exit Sub
        ReinitialisationLegende()
        If mLegend.Count > 0 Then mLegend.Draw(g)
    End Sub


    ''' <summary>
    ''' Returns the graph legend (mGraphs.mLegend) of the first layer whose IsOnLegend accepts the
    ''' point. Returns Nothing when the legend is disabled or nothing is hit.
    ''' </summary>
    Function GetLegende(ByVal x As Integer, ByVal y As Integer) As Legendes.MyLegends
        If Me.IsLegend = False Then Return Nothing
        For Each KVP As System.Collections.DictionaryEntry In Me
            If Item(CStr(KVP.Key)).IsOnLegend(x, y) = True Then
                Return Item(CStr(KVP.Key)).mGraphs.mLegend
            End If
        Next
        Return Nothing
    End Function

#Region "LegendeGraph"
    ''' <summary>
    ''' Tests each layer's mGraphs.mLegend, skipping empty ones. IsOnGraphLegend2 instead tests
    ''' mGraphLegend on layers that have graphs.
    ''' </summary>
    Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Me.IsLegend = False Then Return False
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mGraphs.mLegend.Count > 0 AndAlso Pls.mGraphs.mLegend.IsOnObject(x, y) Then Return True
        Next
        Return False
    End Function

    Function IsOnGraphLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Me.IsLegend = False Then Return False
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mGraphs.HasGraphs = True AndAlso Pls.mGraphs.mGraphLegend.IsOnGraph(x, y) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same test as IsOnGraphLegend but returns the layer, and is not gated by IsLegend.
    ''' </summary>
    Function GetPolysGraphLegende(ByVal x As Integer, ByVal y As Integer) As MyPolygones
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mGraphs.mLegend.Count > 0 AndAlso Pls.mGraphs.mLegend.IsOnObject(x, y) Then Return Pls
        Next
        Return Nothing
    End Function

    Function GetPolysGraph2Legende(ByVal x As Integer, ByVal y As Integer) As MyPolygones
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mGraphs.HasGraphs = True AndAlso Pls.mGraphs.mGraphLegend.IsOnGraph(x, y) Then Return Pls
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Has no Nothing check, so it expects a point where GetPolysGraphLegende finds a layer, for
    ''' example one already confirmed by IsOnGraphLegend.
    ''' </summary>
    Function GetPolysGraphLegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
        Return GetPolysGraphLegende(x, y).mGraphs.mLegend.GetBounds
    End Function


    ''' <summary>
    ''' Returns an empty rectangle when no layer's graph legend contains the point.
    ''' </summary>
    Function GetPolysGraph2LegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
        Dim PolysG As MyPolygones = GetPolysGraph2Legende(x, y)
        If PolysG Is Nothing = False Then
            Return PolysG.mGraphs.mGraphLegend.GetBounds
        End If

        Return New Rectangle(0, 0, 0, 0)
    End Function
#End Region

#Region "LegendeInterval"
    ''' <summary>
    ''' Interval legends: only layers with at least one interval are tested. These functions are not
    ''' gated by IsLegend.
    ''' </summary>
    Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mInterval.Count > 0 AndAlso Pls.mInterval.mLegends.IsOnObject(x, y) Then Return True
        Next
        Return False
    End Function

    Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As Legendes.MyLegends
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mInterval.Count > 0 AndAlso Pls.mInterval.mLegends.IsOnObject(x, y) Then Return Pls.mInterval.mLegends
        Next
        Return Nothing
    End Function

    Function GetPolygonesLegende2(ByVal x As Integer, ByVal y As Integer) As MyPolygones
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            If Pls.mInterval.Count > 0 AndAlso Pls.mInterval.mLegends.IsOnObject(x, y) Then Return Pls
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The interval count is checked again before the bounds are read. Otherwise an empty rectangle
    ''' is returned.
    ''' </summary>
    Function GetPolygonesLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
        Dim PolysG As MyPolygones = GetPolygonesLegende2(x, y)
        If PolysG Is Nothing = False AndAlso PolysG.mInterval.Count > 0 Then
            Return PolysG.mInterval.mLegends.GetBounds
        End If

        Return New Rectangle(0, 0, 0, 0)
    End Function
#End Region

#Region "Rapports"
    ''' <summary>
    ''' Scans every statistics report of every layer and stops at the first one containing the
    ''' point.
    ''' </summary>
    Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))

            For Each Rapp As Couches.Rapports.MyRapportStatistique In Pls.mRapportStat
                If Rapp.IsOnRapport(x, y) = True Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Each layer's report collection does its own lookup, and the first non-Nothing result wins.
    ''' </summary>
    Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Couches.Rapports.MyRapportStatistique
        For Each KVP As System.Collections.DictionaryEntry In Me
            Dim Pls As MyPolygones = Item(CStr(KVP.Key))
            Dim Rapp As Couches.Rapports.MyRapportStatistique = Pls.mRapportStat.GetRapport(x, y)
            If Rapp IsNot Nothing Then Return Rapp
        Next
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' The copy shares the same map reference but gets cloned copies of the legend and of each
    ''' layer. Layers are re-added through Add, so each clone's NomCouche is reset to its key.
    ''' </summary>
    Public Function Clone() As Object Implements ICoucheGroupeMSH.Clone
        Dim MyNew As New MyGroupesPolygones
        MyNew.oC = oC
        MyNew.mLegend = CType(mLegend.Clone, SELRAZO.Carte.Legendes.MyLegends)
        MyNew.IsLegend = IsLegend
        MyNew.IsDrawOnlyIntersect = IsDrawOnlyIntersect
        MyNew.mLabelCouche = mLabelCouche
        For Each KVP As System.Collections.DictionaryEntry In Me
            MyNew.Add(CStr(KVP.Key), CType(CType(KVP.Value, MyPolygones).Clone, MyPolygones))
        Next
        Return MyNew
    End Function

    ''' <summary>
    ''' The dictionary is cleared only after the loop, because clearing a Hashtable while it is
    ''' being enumerated throws.
    ''' </summary>
    Public Sub Dispose() Implements ICoucheGroupeMSH.Dispose
        mLegend.Dispose()
        For Each KVP As System.Collections.DictionaryEntry In Me
            CType(KVP.Value, MyPolygones).Dispose()
        Next
        Me.Clear()
    End Sub


#Region "Serialisation"
    'Partie Serialisation
    'Constructeur de désérialisation
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The parameterless constructor runs first so the legend defaults are set before
        ' MySerialiseur fills the stored values. The arguments must stay in step with those in
        ' GetObjectData.
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyPolygones), False, True)
    End Sub
    'Méthode Obligatoire de l'interface Iserializable, ajoute toutes les données à sérialiser
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ICoucheGroupeMSH.GetObjectData, System.Runtime.Serialization.ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyPolygones), False, True)
    End Sub
#End Region

End Class
End Namespace
