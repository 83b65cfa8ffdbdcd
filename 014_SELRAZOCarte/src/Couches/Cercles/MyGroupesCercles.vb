' Keeps a map's circle layers as a dictionary of MyCercles groups keyed by upper-cased name, and
' forwards map-wide work such as drawing, saving, projection, bounds and spatial indexing to every
' group. It also owns one shared legend with an entry per non-empty group: ReinitialisationLegende
' rebuilds that legend from the current groups, and DrawLegende and RedrawLegende call it before
' drawing or docking. SetParentCarte sets the map reference oC and passes it to the legend and to
' each group. The removal and legend-docking paths skip map work while oC is Nothing. Hit-test
' methods take screen coordinates and return the first group, legend or report whose drawn item
' contains the point. The XML methods read and write the label, the legend and the legend flag,
' and serialization goes through MySerialiseur.
Imports System.Runtime.Serialization

Namespace Couches.Cercles
    ''' <summary>
    ''' Item, Add, Remove and CleExiste all upper-case their key, so "nord" and "NORD" name the same
    ''' group.
    ''' </summary>
    <Serializable()> Public Class MyGroupesCercles
        Inherits DictionaryBase
        Implements ICoucheGroupeMSH, Base.Divers.ILegendable, ISerializable

        ''' <summary>
        ''' Set by SetParentCarte and copied by Clone; Remove and RedrawLegende do no map work while
        ''' it is Nothing.
        ''' </summary>
        <NonSerialized()> <Base.NonSerialisable()> Public oC As Base.MyCartes
        Public mLabelCouche As String
        ''' <summary>
        ''' Uses the circle legend type with "&amp;label" as first, last and default macro text;
        ''' ReinitialisationLegende clears and refills it, so only entry positions carry over
        ''' between rebuilds.
        ''' </summary>
        Public mLegend As Legendes.MyLegends = New Legendes.MyLegends With {.mType = Legendes.MyLegends.TypeDeLegende.Cercles,
                                                                          .LastMacroTexte = "&label",
                                                                          .FirstMacroTexte = "&label",
                                                                          .MacroTexte = "&label"}
        ''' <summary>
        ''' When False, ReinitialisationLegende, DrawLegende, GetLegende, IsOnGraphLegend and
        ''' IsOnGraphLegend2 return early, and RedrawLegende removes the legend dock.
        ''' </summary>
        Public IsLegend As Boolean = True
        Public IsDrawOnlyIntersect As Boolean = False

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads children of the iterator's current node: an optional Legendes element handed to
        ''' the legend, IsLegende into IsLegend and an optional Libelle into the label; a missing
        ''' Legendes or Libelle leaves the current value.
        ''' </summary>
        Sub SetXML(ByVal It2 As Xml.XPath.XPathNodeIterator)
            Dim it As Xml.XPath.XPathNodeIterator
            it = It2.Current.Select("Legendes")
            If it.MoveNext Then
                mLegend.SetXML(it)
            End If
            ' Boolean.TryParse writes False into IsLegend when the text is neither "True" nor
            ' "False" (case-insensitive).
            it = It2.Current.Select("IsLegende") : it.MoveNext() : Boolean.TryParse(it.Current.Value, IsLegend)
            it = It2.Current.Select("Libelle") : If it.MoveNext Then mLabelCouche = it.Current.Value
        End Sub
        ''' <summary>
        ''' Same reading as SetXML except that the Legendes element goes to the legend's
        ''' SetXMLStyle, so style loading and full loading share the IsLegende and Libelle handling.
        ''' </summary>
        Sub SetXMLStyle(ByVal It2 As Xml.XPath.XPathNodeIterator)
            Dim it As Xml.XPath.XPathNodeIterator
            it = It2.Current.Select("Legendes")
            If it.MoveNext Then
                mLegend.SetXMLStyle(it)
            End If
            it = It2.Current.Select("IsLegende") : it.MoveNext() : Boolean.TryParse(it.Current.Value, IsLegend)
            it = It2.Current.Select("Libelle") : If it.MoveNext Then mLabelCouche = it.Current.Value
        End Sub
        ''' <summary>
        ''' Builds a Cercles element indented by niveau tabs, with Libelle, the legend's XML and
        ''' IsLegende one level deeper; for niveau = 1 the opening tag gets one tab and the children
        ''' are written at level 2. IsHeader adds the XML declaration and two blank lines first, and
        ''' the element names match those SetXML reads.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim n As Integer
            Dim XML As New System.Text.StringBuilder, Tab As String, Tab2 As String
            Tab = ""
            For n = 1 To niveau : Tab = Tab & vbTab : Next
            Tab2 = Tab & vbTab
            If IsHeader Then
                XML.Append("<?xml version='1.0' encoding='UTF-8'?>")
                XML.Append(vbNewLine)
                XML.Append(vbNewLine)
            End If
            XML.Append(Tab & "<Cercles>" & vbCrLf)
            Config.MyXML.SetBalise(XML, niveau + 1, "Libelle", Config.MyXML.GetXMLString(mLabelCouche))
            XML.Append(mLegend.GetXML(False, niveau + 1))
            Config.MyXML.SetBalise(XML, niveau + 1, "IsLegende", Me.IsLegend.ToString)
            Config.MyXML.SetBaliseFerme(XML, niveau, "Cercles")
            Return XML.ToString
        End Function

#Region "LEGENDE"

        ''' <summary>
        ''' Setting a new legend does not call SetParent on it; SetParentCarte is where the legend
        ''' receives the map and this layer.
        ''' </summary>
        Property Legende() As Legendes.MyLegends
            Get
                Return mLegend
            End Get
            Set(ByVal Value As Legendes.MyLegends)
                mLegend = Value
            End Set
        End Property

#End Region

#Region "GROUPES OBJCT"
        ''' <summary>
        ''' A missing key returns Nothing instead of throwing. The setter adds or replaces without
        ''' writing the group's NomCouche, unlike Add.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyCercles
            Get
                If Me.Dictionary.Contains(Cle.ToUpper()) Then
                    Return CType(Me.Dictionary(Cle.ToUpper()), MyCercles)
                End If
                Dim s As MyCercles
                Return s
            End Get
            Set(ByVal Value As MyCercles)
                Me.Dictionary(Cle.ToUpper()) = Value
            End Set
        End Property
#End Region

#Region "LABEL"
        Public Property LabelCouche As String
            Get
                Return mLabelCouche
            End Get
            Set(ByVal Value As String)
                mLabelCouche = Value
            End Set
        End Property
        ''' <summary>
        ''' Always reports "CERCLES" and ignores assignments, so this property can't rename the
        ''' layer.
        ''' </summary>
        Public Property NomCouche As String
            Get
                Return "CERCLES"
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        Public ReadOnly Property TypeParent As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Cercle
            End Get
        End Property

#End Region

#Region "CRUD"
        ''' <summary>
        ''' A key that is already present is ignored and the existing group stays. Otherwise V is
        ''' stored under the upper-cased key, which is also written into V.NomCouche, e.g. Add("zone
        ''' a", v) gives v.NomCouche = "ZONE A". V must not be Nothing for a new key.
        ''' </summary>
        Public Function Add(ByVal Cle As String, ByVal V As MyCercles)
            If Not Me.Dictionary.Contains(Cle.ToUpper()) Then
                V.NomCouche = Cle.ToUpper
                Me.Dictionary.Add(Cle.ToUpper(), V)
            End If
        End Function
        ''' <summary>
        ''' Unknown keys are ignored. For a present key, the group's map layers are removed when a
        ''' map is attached, then the group is disposed and dropped from the dictionary. Removing
        ''' the last group also removes the legend's dock and the "LEGENDE DES CERCLES" bitmap, and
        ''' clears the legend.
        ''' </summary>
        Public Sub Remove(ByVal Cle As String) Implements ICoucheGroupeMSH.Remove
            If Me.Dictionary.Contains(Cle.ToUpper()) Then
                ' Item is used before the entry is removed because it returns Nothing once the key
                ' is gone.
                If oC IsNot Nothing Then Me.Item(Cle).RemoveCalques()
                Me.Item(Cle).Dispose()
                Me.Dictionary.Remove(Cle.ToUpper())
                If Me.Count = 0 Then
                    If oC IsNot Nothing Then
                        oC.mDockManager.Remove(mLegend.Calque)
                        If oC.ListeBMP.Contains("LEGENDE DES CERCLES") Then oC.ListeBMP.Remove("LEGENDE DES CERCLES")
                    End If
                    mLegend.Clear()
                End If
            End If
        End Sub
#End Region

#Region "Divers"
        ''' <summary>
        ''' Stores the map and passes it to the legend, with this layer as owner, and to every
        ''' group, so it has to run before calls that rely on oC.
        ''' </summary>
        Sub SetParentCarte(ByVal Cs As Base.MyCartes) Implements ICoucheGroupeMSH.SetParentCarte
            Dim o As DictionaryEntry
            oC = Cs
            mLegend.SetParent(Cs, Me)
            For Each o In Me
                Me.Item(o.Key).SetParentCarte(Cs)
            Next
        End Sub
        ''' <summary>
        ''' Passes the same map and visible bounds to each group; nothing is stored at this level.
        ''' </summary>
        Sub ReBuildSpatialIndex(ByVal Cs As Base.MyCartes, ByVal VisibleReelBounds As Parseur.GeoProjections.MyRectangleF)
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).ReBuildSpatialIndex(Cs, VisibleReelBounds)
            Next
        End Sub
        ''' <summary>
        ''' A Nothing or empty key returns False without reaching ToUpper, which would throw on
        ''' Nothing.
        ''' </summary>
        Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
            Return Cle <> Nothing AndAlso Me.Dictionary.Contains(Cle.ToUpper)
        End Function

        ''' <summary>
        ''' Each group receives its own dictionary key as the name to open under.
        ''' </summary>
        Friend Sub OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).OpenPathMIGetMSH(o.Key)
            Next
        End Sub

        ' Sauvegarde sous le nom et a l'endroit initial
        Friend Sub SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).SavePathSELRAZO()
            Next
        End Sub

        ' Sauvegarde sous un autre nom
        Friend Sub SaveAs(ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheGroupeMSH.SaveAs
            ' Each group receives its own key along with the target map and the two flags.
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).SaveAs(o.Key, ParentCarte, IsOpenPTS, IsReInitialise)
            Next
        End Sub

        ''' <summary>
        ''' Sauvegarde sous un autre nom un groupe de cercles
        ''' </summary>
        ''' <param name="NomGr">Nom de la couche</param>
        Friend Function EnregistrerGroupeSous(ByVal NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous
            ' Only an existing key with a non-Nothing group opens the save dialog. The dialog
            ' starts in the last visited directory and offers only .msh files, and SauverMSH
            ' writes the group to the chosen full path.
            Dim mCercles As MyCercles, NomFin As String
            If CleExiste(NomGr) = True Then
                mCercles = Me.Item(NomGr)
                If Not (mCercles Is Nothing) Then
                    Dim SFD As New SELRAZO.Windows.Forms.Librairies.SaveFile
                    SFD.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                    SFD.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
                    SFD.IsValideNameCouche = True
                    ' Returns True after a save and False on cancel. An unknown key shows a
                    ' message and returns False. A key whose entry is Nothing also shows the
                    ' message and returns False.
                    If SFD.ShowDialog() = DialogResult.OK Then
                        NomFin = SFD.FileName.Substring(0, SFD.FileName.LastIndexOf("."))
                        mCercles.SauverMSH(SFD.FileName)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    MsgBox("Le groupe sélectionné n'existe pas", MsgBoxStyle.Information, "Avertissement")
                    Return False
                End If
            Else
                MsgBox("Le groupe sélectionné n'existe pas", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
        End Function

        Public Sub RecalculBounds()
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).RecalculBounds()
            Next
        End Sub
        ''' <summary>
        ''' Hands the projection to every group; this layer keeps no copy of it.
        ''' </summary>
        Sub SetProjectionBeforeProjecting(ByVal Pr As Parseur.GeoProjections.IProjection)
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).SetProjectionBeforeProjecting(Pr)
            Next
        End Sub
#End Region

#Region "Draw"
        Private Function GetCalqueLegendeObject() As Object
            ' Reaches the legend through the map's mCercles field rather than Me, so oC must be
            ' set; the dock manager calls it as the object source of the legend layer.
            Return oC.mCercles.mLegend
        End Function

        ''' <summary>
        ''' With groups present and IsLegend on, it drops the old legend bitmap and registers the
        ''' legend with the dock manager under "LEGENDE DES CERCLES", together with DrawLegende and
        ''' GetCalqueLegendeObject. It then rebuilds and redraws the legend. Every other case
        ''' removes the dock.
        ''' </summary>
        Friend Sub RedrawLegende() Implements Base.Divers.ILegendable.RedrawLegende
            If oC Is Nothing Then Exit Sub
            Dim NomDock As String = "LEGENDE DES CERCLES".ToUpper
            If Me.Count > 0 Then
                oC.ListeBMP.Remove(NomDock)
                If Me.IsLegend Then
                    mLegend.Calque = NomDock
                    oC.mDockManager.Add(mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                    ReinitialisationLegende()
                    oC.mDockManager.Redraw(oC, mLegend)
                    Exit Sub
                End If
            End If
            oC.mDockManager.Remove(NomDock)
        End Sub

        Public Sub RedrawLegendeDiagrammes() Implements Base.Divers.ILegendable.RedrawLegendeDiagrammes
        End Sub

        ''' <summary>
        ''' Groups are drawn in dictionary enumeration order, so later-enumerated groups paint over
        ''' earlier ones.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics) Implements ICoucheGroupeMSH.Draw
            Dim o As DictionaryEntry
            For Each o In Me
                Me.Item(o.Key).Draw(g)
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the legend from scratch while keeping placed positions. The old legend is
        ''' cloned first. Each group with at least one circle then gets an entry labelled with its
        ''' LabelCouche, or with its key when that is empty, and sampled with a clone of its first
        ''' circle. Example: groups A (3 circles), B (0) and C (2) give entries 0 and 1, and C's
        ''' entry takes the position saved at index 1.
        ''' </summary>
        Public Sub ReinitialisationLegende()
            If Me.IsLegend = False Then Exit Sub
            Dim o As DictionaryEntry, c As MyCercles, cc As Legendes.MyLegend, ooc As SELRAZO.Carte.Legendes.MyLegend, n As Integer = 0
            Dim ColdLegende As Legendes.MyLegends = mLegend.Clone
            mLegend.Clear()
            For Each o In Me
                c = o.Value
                If c.Count > 0 Then
                    ooc = New Legendes.MyLegend
                    With c
                        If Not c.LabelCouche = "" Then ooc.LabelValeur = c.LabelCouche Else ooc.LabelValeur = o.Key
                        ooc.mCercle = CType(.Item(0).Clone, Couches.Cercles.MyCercle)
                        ' After cloning, oP is taken from the original circle, so the sample
                        ' carries the same oP as the group's first circle.
                        ooc.mCercle.oP = .Item(0).oP
                        cc = ColdLegende(n)
                        ' An entry whose saved counterpart is Nothing keeps the default position
                        ' of a new MyLegend.
                        If Not cc Is Nothing Then ooc.PositionRelative = cc.PositionRelative
                        mLegend.Add(ooc)
                    End With
                    ' n counts only the groups that add an entry, so n stays the legend-entry
                    ' index and each entry receives the saved position at the same index.
                    n = n + 1
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the legend on every call, so added or removed groups and changed labels show
        ''' without a separate refresh; nothing is drawn when no group has circles.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheGroupeMSH.DrawLegende
            If Me.IsLegend = False Then Exit Sub
            ReinitialisationLegende()
            If mLegend.Count > 0 Then
                mLegend.Draw(g)
            End If
        End Sub

        ''' <summary>
        ''' Returns the graph legend of the first group whose IsOnLegend reports a hit at (x, y);
        ''' with no hit, or with IsLegend off, the result is Nothing.
        ''' </summary>
        Public Function GetLegende(ByVal x As Integer, ByVal y As Integer) As Legendes.MyLegends
            If Me.IsLegend = False Then Return Nothing
            Dim o As DictionaryEntry
            For Each o In Me
                If Me.Item(o.Key).IsOnLegend(x, y) Then
                    Return Me.Item(o.Key).mGraphs.mLegend
                End If
            Next
        End Function

        ''' <summary>
        ''' With IsLegend off it returns Nothing, which converts to False. Otherwise it returns True
        ''' at the first group whose non-empty graph legend contains the point, and False when none
        ''' does.
        ''' </summary>
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Me.IsLegend = False Then Return Nothing
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mGraphs.mLegend.Count > 0 AndAlso c.mGraphs.mLegend.IsOnObject(x, y) Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Like IsOnGraphLegend, but tests the graph-legend block (mGraphLegend) of groups that
        ''' have graphs.
        ''' </summary>
        Public Function IsOnGraphLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Me.IsLegend = False Then Return Nothing
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mGraphs.HasGraphs AndAlso c.mGraphs.mGraphLegend.IsOnGraph(x, y) Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Same test as IsOnGraphLegend, but it ignores IsLegend and returns the matching group, or
        ''' Nothing.
        ''' </summary>
        Public Function GetCerclesGraphLegende(ByVal x As Integer, ByVal y As Integer) As MyCercles
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mGraphs.mLegend.Count > 0 AndAlso c.mGraphs.mLegend.IsOnObject(x, y) Then
                    Return c
                End If
            Next
            Return Nothing
        End Function
        Public Function GetCerclesGraph2Legende(ByVal x As Integer, ByVal y As Integer) As MyCercles
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mGraphs.HasGraphs AndAlso c.mGraphs.mGraphLegend.IsOnGraph(x, y) Then
                    Return c
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Retourne le rectangle d'enveloppe de la légende
        ''' </summary>
        Public Function GetCerclesGraphLegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            ' The bounds come from the group GetCerclesGraphLegende finds, so the point has to be
            ' one that IsOnGraphLegend accepts.
            Return GetCerclesGraphLegende(x, y).mGraphs.mLegend.GetBounds
        End Function
        ''' <summary>
        ''' Returns an empty rectangle at the origin when no group's graph-legend block contains the
        ''' point.
        ''' </summary>
        Public Function GetCerclesGraph2LegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            Dim gc As MyCercles = GetCerclesGraph2Legende(x, y)
            If Not gc Is Nothing Then Return gc.mGraphs.mGraphLegend.GetBounds
            Return New Rectangle(0, 0, 0, 0)
        End Function


        ''' <summary>
        ''' Tests the interval legends of groups that have intervals, whatever IsLegend says;
        ''' returns False when none contains the point.
        ''' </summary>
        Public Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mInterval.Count > 0 AndAlso c.mInterval.mLegends.IsOnObject(x, y) Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Returns the interval legend collection of the first group hit, or Nothing when no group
        ''' matches.
        ''' </summary>
        Public Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As Legendes.MyLegends
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mInterval.Count > 0 AndAlso c.mInterval.mLegends.IsOnObject(x, y) Then
                    Return c.mInterval.mLegends
                End If
            Next
        End Function
        ''' <summary>
        ''' Same hit test as IsOnLegend2, returning the group itself, or Nothing.
        ''' </summary>
        Public Function GetCerclesLegende2(ByVal x As Integer, ByVal y As Integer) As MyCercles
            Dim o As DictionaryEntry, c As MyCercles
            For Each o In Me
                c = Me.Item(o.Key)
                If c.mInterval.Count > 0 AndAlso c.mInterval.mLegends.IsOnObject(x, y) Then
                    Return c
                End If
            Next
        End Function
        ''' <summary>
        ''' Retourne le rectangle d'enveloppe de la légende
        ''' </summary>
        Public Function GetCerclesLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            ' Checks again that the group has intervals before reading bounds; no hit gives an
            ' empty rectangle at the origin.
            Dim gc As MyCercles = GetCerclesLegende2(x, y)
            If Not gc Is Nothing AndAlso gc.mInterval.Count > 0 Then Return gc.mInterval.mLegends.GetBounds
            Return New Rectangle(0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Représente la mouse down sur un rapport de point
        ''' </summary>
        Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' Checks every statistical report of every group and stops at the first one containing
            ' the point; False when none does.
            Dim o As DictionaryEntry, r As MyCercles, rr As Couches.Rapports.MyRapportStatistique
            For Each o In Me
                r = Me.Item(o.Key)
                For Each rr In r.mRapportStat
                    If rr.IsOnRapport(x, y) Then
                        Return True
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' Retourne le rapport
        ''' </summary>
        Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Couches.Rapports.MyRapportStatistique
            ' Delegates the hit test to each group's report collection and returns the first
            ' report found, or Nothing.
            Dim o As DictionaryEntry, r As MyCercles, rap As Couches.Rapports.MyRapportStatistique
            For Each o In Me
                r = Me.Item(o.Key)
                rap = r.mRapportStat.GetRapport(x, y)
                If rap IsNot Nothing Then Return rap
            Next
            Return Nothing
        End Function
#End Region

#Region "Clone & Dispose"
        ''' <summary>
        ''' The copy shares the same map reference but gets a cloned legend and a clone of every
        ''' group. The groups are added through Add, so each cloned group's NomCouche is set to its
        ''' key.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheGroupeMSH.Clone
            Dim o As DictionaryEntry, c As MyGroupesCercles
            c = New MyGroupesCercles
            c.oC = oC
            c.mLegend = CType(mLegend.Clone(), Legendes.MyLegends)
            c.IsLegend = IsLegend
            c.IsDrawOnlyIntersect = IsDrawOnlyIntersect
            c.mLabelCouche = mLabelCouche
            For Each o In Me
                c.Add(o.Key, CType(CType(o.Value, MyCercles).Clone, MyCercles))
            Next
            Return c
        End Function

        ''' <summary>
        ''' Disposes the legend and every group, then empties the dictionary; unlike Remove, it does
        ''' not touch the map's dock manager or bitmaps.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheGroupeMSH.Dispose
            Dim o As DictionaryEntry
            mLegend.Dispose()
            For Each o In Me
                CType(o.Value, MyCercles).Dispose()
            Next
            Me.Clear()
        End Sub
#End Region

#Region "Serialisable"
        ''' <summary>
        ''' Runs the normal constructor first, so the legend and flags start at their defaults
        ''' before MySerialiseur.SetValues fills the instance; the type argument and flags must stay
        ''' matched with GetObjectData.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyCercles), False, True)
        End Sub
        ''' <summary>
        ''' Writes through MySerialiseur.GetValues with the same type and flags used when reading
        ''' back.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ICoucheGroupeMSH.GetObjectData, ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyCercles), False, True)
        End Sub
#End Region

    End Class
End Namespace
