' A map's set of network layers, kept as MyReseaux values under upper-cased names, with one shared
' legend for the whole set. Map-wide operations such as drawing, rotation, projection, bounds,
' spatial index and saving are passed on to each network in turn. SetParentCarte attaches the
' parent map in oC and must run before the legend can be registered, redrawn or detached, because
' RedrawLegende exits and Remove skips all map cleanup while oC is Nothing. The legend's entries
' are rebuilt from the networks themselves on every ReinitialisationLegende call. The hit-test
' methods scan networks in dictionary order and return the first match.
Imports System.Drawing
Imports System.Collections
Imports System.Xml
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Base
Imports SELRAZO.Config
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Rapports

Namespace Couches.Reseaux
    ''' <summary>
    ''' Serialization goes through ISerializable, and MySerialiseur does the field copying in the
    ''' special constructor and in GetObjectData below.
    ''' </summary>
    <Serializable()> _
    Public Class MyGroupesReseaux
        Inherits DictionaryBase
        Implements ICoucheGroupeMSH
        Implements ILegendable
        Implements ISerializable

        ''' <summary>
        ''' Group label, read from and written to the XML "Libelle" element and also exposed through
        ''' LabelCouche.
        ''' </summary>
        Public mLabelCouche As String

#Region "Declaration et Parametres "

        ''' <summary>
        ''' IsLegend controls whether the shared legend is built, drawn and hit-tested, and it is
        ''' read from and written to XML as "IsLegende". IsDrawOnlyIntersect is copied by Clone but
        ''' is not part of the XML.
        ''' </summary>
        Public IsLegend As Boolean, IsDrawOnlyIntersect As Boolean
        ''' <summary>
        ''' The single legend shared by the whole group; ReinitialisationLegende clears and refills
        ''' its entries, so anything stored in it besides positions is rebuilt.
        ''' </summary>
        Public mLegend As New MyLegends
#End Region
        ''' <summary>
        ''' Parent map, kept out of serialization and Nothing until SetParentCarte runs.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public oC As MyCartes
        ''' <summary>
        ''' Gives the legend the network type and sets all three macro texts to "&amp;label". The
        ''' legend is on by default.
        ''' </summary>
        Public Sub New()
            With mLegend
                .mType = MyLegends.TypeDeLegende.Reseaux
                .LastMacroTexte = "&label"
                .FirstMacroTexte = "&label"
                .MacroTexte = "&label"
            End With
            IsLegend = True
            IsDrawOnlyIntersect = False
        End Sub
        ''' <summary>
        ''' Reads the group's settings from the current XML node: an optional "Legendes" child, then
        ''' "IsLegende" and an optional "Libelle". An absent "Libelle" leaves the current label
        ''' unchanged.
        ''' </summary>
        Public Sub SetXML(It2 As Xpath.XPathNodeIterator)
            Dim idleg As Xpath.XPathNodeIterator = It2.Current.Select("Legendes")
            If idleg.MoveNext Then
                mLegend.SetXML(idleg)
            End If
            ' The MoveNext result is not checked here. Boolean.TryParse sets IsLegend to False
            ' whenever the text is not "True" or "False" in any case, so malformed text turns the
            ' legend off.
            idleg = It2.Current.Select("IsLegende") : idleg.MoveNext()
            Boolean.TryParse(idleg.Current.Value, IsLegend)
            idleg = It2.Current.Select("Libelle")
            If idleg.MoveNext Then
                mLabelCouche = idleg.Current.Value
            End If
        End Sub
        ''' <summary>
        ''' Same reading order as SetXML, except the legend is loaded through its style reader
        ''' SetXMLStyle instead of SetXML.
        ''' </summary>
        Public Sub SetXMLStyle(It2 As Xpath.XPathNodeIterator)
            Dim idleg As Xpath.XPathNodeIterator = It2.Current.Select("Legendes")
            If idleg.MoveNext Then
                Me.mLegend.SetXMLStyle(idleg)
            End If
            idleg = It2.Current.Select("IsLegende") : idleg.MoveNext()
            ' As in SetXML, text that does not parse as a Boolean leaves IsLegend False.
            Boolean.TryParse(idleg.Current.Value, IsLegend)
            idleg = It2.Current.Select("Libelle")
            If idleg.MoveNext Then
                mLabelCouche = idleg.Current.Value
            End If
        End Sub
        ''' <summary>
        ''' Writes only the group's own settings (label, legend, legend flag) inside a "Reseaux"
        ''' element, not the networks it contains. niveau sets the indentation: with niveau 2 the
        ''' opening tag gets two tabs and the children are written at level 3.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim tabs, tabs1 As String
            Dim sb As New Text.StringBuilder
            tabs = ""
            For i As Integer = 1 To niveau
                tabs += vbTab
            Next
            tabs1 = tabs + vbTab
            ' The XML declaration and two blank lines are added only when the output is a
            ' standalone document.
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbNewLine)
                sb.Append(vbNewLine)
            End If
            sb.Append(tabs + "<Reseaux>" + vbNewLine)
            MyXML.SetBalise(sb, niveau + 1, "Libelle", MyXML.GetXMLString(Me.mLabelCouche))
            sb.Append(Me.mLegend.GetXML(False, niveau + 1))
            MyXML.SetBalise(sb, niveau + 1, "IsLegende", Me.IsLegend.ToString)
            MyXML.SetBaliseFerme(sb, niveau, "Reseaux")
            Return sb.ToString
        End Function

        Public Property Legende As MyLegends
            Get
                Return Me.mLegend
            End Get
            Set(ByVal Value As MyLegends)
                Me.mLegend = Value
            End Set
        End Property

        ''' <summary>
        ''' The key is upper-cased on both get and set, so "Eau" and "EAU" reach the same entry. A
        ''' missing key gives Nothing instead of an error. The setter adds or replaces without
        ''' setting NomCouche on the value, unlike Add.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyReseaux
            Get
                If Me.Dictionary.Contains(Cle.ToUpper) Then
                    Return CType(Me.Dictionary.Item(Cle.ToUpper), MyReseaux)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyReseaux)
                Me.Dictionary.Item(Cle.ToUpper) = Value
            End Set
        End Property

        Public Property LabelCouche As String
            Get
                Return Me.mLabelCouche
            End Get
            Set(ByVal Value As String)
                Me.mLabelCouche = Value
            End Set
        End Property

        ''' <summary>
        ''' The name is fixed to "RESEAUX", and assigning a value has no effect.
        ''' </summary>
        Public Property NomCouche As String
            Get
                Return "RESEAUX"
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        Public ReadOnly Property TypeParent() As TypeDeParent
            Get
                Return TypeDeParent.Reseau
            End Get
        End Property
        ''' <summary>
        ''' Adds a network only when its upper-cased key is new. A duplicate is ignored silently,
        ''' and that network's NomCouche is then left untouched. On insertion the network's
        ''' NomCouche becomes the upper-cased key.
        ''' </summary>
        Public Function Add(ByVal Cle As String, ByVal V As MyReseaux)
            If Not Me.Dictionary.Contains(Cle.ToUpper) Then
                V.NomCouche = Cle.ToUpper
                Me.Dictionary.Add(Cle.ToUpper, V)
            End If
        End Function
        ''' <summary>
        ''' For an existing key, the steps run in this order: drop the network's calques (only when
        ''' a map is attached), dispose it, then remove the entry. When this empties the group, the
        ''' legend's dock panel and the cached "LEGENDE DES RESEAUX" bitmap are also removed from
        ''' the map, and the legend entries are cleared. A missing key does nothing.
        ''' </summary>
        Public Sub Remove(Cle As String) Implements ICoucheGroupeMSH.Remove
            If Me.Dictionary.Contains(Cle.ToUpper) Then
                If Not oC Is Nothing Then
                    Me.Item(Cle).RemoveCalques()
                End If
                Me.Item(Cle).Dispose()
                Me.Dictionary.Remove(Cle.ToUpper)
                ' The shared legend is torn down only after the last network is gone, because
                ' ReinitialisationLegende would otherwise rebuild it from the remaining networks.
                If Me.Count = 0 Then
                    If Not oC Is Nothing Then
                        oC.mDockManager.Remove(Me.mLegend.Calque)
                        If oC.ListeBMP.Contains("LEGENDE DES RESEAUX") Then
                            oC.ListeBMP.Remove("LEGENDE DES RESEAUX")
                        End If
                    End If
                    Me.mLegend.Clear()

                End If
            End If
        End Sub
        ''' <summary>
        ''' Attaches the map to the group and its legend first, then to every contained network, so
        ''' that all three share the same parent.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheGroupeMSH.SetParentCarte
            oC = Cs
            Me.mLegend.SetParent(Cs, Me)
            Dim newDictionaryEntry As DictionaryEntry
            Dim V1 As MyReseaux
            For Each newDictionaryEntry In Me

                V1 = CType(Me.Item(newDictionaryEntry.Key), MyReseaux)
                V1.SetParentCarte(Cs)
            Next
        End Sub
        ''' <summary>
        ''' Passes the visible real-world bounds to each network so that each one rebuilds its own
        ''' index.
        ''' </summary>
        Public Sub ReBuildSpatialIndex(ByVal Cs As MyCartes, ByVal VisibleReelBounds As GeoProjections.MyRectangleF)
            Dim newDictionaryEntry As DictionaryEntry
            Dim V1 As MyReseaux
            For Each newDictionaryEntry In Me
                V1 = CType(Me.Item(newDictionaryEntry.Key), MyReseaux)
                V1.ReBuildSpatialIndex(Cs, VisibleReelBounds)
            Next
        End Sub

        ''' <summary>
        ''' In Visual Basic, comparing a string with Nothing treats Nothing as an empty string, so
        ''' both Nothing and "" return False without a lookup. Other keys are matched after
        ''' upper-casing.
        ''' </summary>
        Public Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
            CleExiste = False
            If Cle <> Nothing Then
                CleExiste = Me.Dictionary.Contains(Cle.ToUpper)
            End If
        End Function
        ''' <summary>
        ''' Rotates each network in place, taking the value straight from the entry instead of doing
        ''' a second lookup by key.
        ''' </summary>
        Public Sub Rotate(ByVal R As TypeRotation)
            Dim newDictionaryEntry As DictionaryEntry
            Dim V1 As MyReseaux
            For Each newDictionaryEntry In Me
                V1 = CType(newDictionaryEntry.Value, MyReseaux)
                V1.Rotate(R)
            Next
        End Sub

        ''' <summary>
        ''' The stored key, already upper-case, is passed to each network along with the call.
        ''' </summary>
        Friend Sub OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).OpenPathMIGetMSH(newDictionaryEntry.Key)
            Next
        End Sub
        Friend Sub SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).SavePathSELRAZO()
            Next
        End Sub
        ''' <summary>
        ''' Each network is saved under its own stored key, with the same parent map and flags for
        ''' all of them.
        ''' </summary>
        Friend Sub SaveAs(ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheGroupeMSH.SaveAs
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).SaveAs(newDictionaryEntry.Key, ParentCarte, IsOpenPTS, IsReInitialise)
            Next
        End Sub
        ''' <summary>
        ''' Opens a save dialog in the last visited folder, filtered to .msh files, and writes the
        ''' chosen group to the selected file name through SauverMSH. It returns True only when the
        ''' user confirms. A cancelled dialog returns False, and a missing group shows a message and
        ''' returns False.
        ''' </summary>
        Friend Function EnregistrerGroupeSous(NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous

            If Me.CleExiste(NomGr) Then
                Dim g = Me.Item(NomGr)
                ' The key can exist while its value is Nothing, since the Item setter accepts
                ' Nothing, so both checks are needed.
                If Not g Is Nothing Then
                    Dim Sf As New Windows.Forms.Librairies.SaveFile
                    Sf.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                    Sf.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
                    Sf.IsValideNameCouche = True
                    If Sf.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        Dim FichierMsh As String = Sf.FileName.Substring(0, Sf.FileName.LastIndexOf("."))
                        g.SauverMSH(Sf.FileName)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    MsgBox("Le groupe sélectionné n'existe pas", vbInformation, "Avertissement")
                    Return False
                End If
            Else
                MsgBox("Le groupe sélectionné n'existe pas", vbInformation, "Avertissement")
                Return False
            End If

        End Function

        Public Sub RecalculBounds()
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).RecalculBounds()
            Next
        End Sub
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As GeoProjections.IProjection)
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).SetProjectionBeforeProjecting(Pr)
            Next
        End Sub

        ''' <summary>
        ''' Callback handed to the dock manager that returns the legend held by the map's mReseaux,
        ''' not by this group directly.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return Me.oC.mReseaux.mLegend
        End Function
        ''' <summary>
        ''' Does nothing without a parent map. For a non-empty group with the legend turned on, it
        ''' drops the cached bitmap, registers the legend with the dock manager together with its
        ''' draw and lookup callbacks, rebuilds the entries and redraws, then returns. In every
        ''' other case, whether the group is empty or the legend is off, the legend panel is removed
        ''' from the dock manager.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            If oC Is Nothing Then Exit Sub
            ' This name matches the bitmap key that Remove clears, so both methods act on the same
            ' cached legend image.
            Dim Calquename As String = "LEGENDE DES RESEAUX".ToUpper
            If Me.Count > 0 Then
                Me.oC.ListeBMP.Remove(Calquename)
                If IsLegend Then
                    Me.mLegend.Calque = Calquename
                    Me.oC.mDockManager.Add(Me.mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                    Me.ReinitialisationLegende()
                    Me.oC.mDockManager.Redraw(oC, mLegend)
                    Exit Sub
                End If
            End If
            Me.oC.mDockManager.Remove(Calquename)
        End Sub
        Public Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes

        End Sub
        ''' <summary>
        ''' Draws each network in turn. Because DictionaryBase keeps its entries in a Hashtable,
        ''' this order is not the order in which the networks were added.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics) Implements ICoucheGroupeMSH.Draw
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                Me.Item(newDictionaryEntry.Key).Draw(g)
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the legend with one entry for each non-empty network, while keeping the manual
        ''' positions of the previous entries. The old legend is cloned before clearing so that
        ''' those positions can still be read. Each entry's label is the network's LabelCouche, or
        ''' its key when the label is empty.
        ''' </summary>
        Public Sub ReinitialisationLegende()
            If Not Me.IsLegend Then Exit Sub

            Dim AncienLegend As MyLegends = CType(Me.mLegend.Clone, MyLegends), i As Integer = 0

            Me.mLegend.Clear()
            Dim Reseau As MyReseaux, l As MyLegend, lg As MyLegend
            For Each newDictionaryEntry As DictionaryEntry In Me
                Reseau = CType(newDictionaryEntry.Value, MyReseaux)
                If Reseau.Count > 0 Then
                    l = New MyLegend
                    If Reseau.LabelCouche <> "" Then
                        l.LabelValeur = Reseau.LabelCouche
                    Else
                        l.LabelValeur = newDictionaryEntry.Key
                    End If

                    ' The entry's sample style is a clone of the network's first item. oRs is then
                    ' set back to the original item's oRs, so the sample refers to the same oRs
                    ' object as the live network.
                    l.mReseau = CType(CType(newDictionaryEntry.Value, MyReseaux).Item(0).Clone, MyReseau)
                    l.mReseau.oRs = CType(newDictionaryEntry.Value, MyReseaux).Item(0).oRs
                    ' Positions are carried over by legend entry index. i advances only for
                    ' networks that get a legend entry.
                    lg = AncienLegend.Item(i)
                    ' Example: with networks A (2 items), B (empty) and C (1 item), A takes the
                    ' old position at index 0 and C the one at index 1. When no old entry exists
                    ' at an index, the new entry keeps its default position.
                    If lg IsNot Nothing Then
                        l.PositionRelative = lg.PositionRelative
                    End If
                    Me.mLegend.Add(l)
                    i += 1
                End If
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds the entries before every draw so that the legend always reflects the current
        ''' networks. Nothing is drawn when all networks are empty.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheGroupeMSH.DrawLegende
            If Not Me.IsLegend Then Exit Sub
            ReinitialisationLegende()

            If Me.mLegend.Count > 0 Then
                Me.mLegend.Draw(g)
            End If
        End Sub

        ''' <summary>
        ''' Returns the graph legend of the first network whose IsOnLegend accepts the point. With
        ''' no hit, the function ends without a Return and so yields Nothing.
        ''' </summary>
        Public Function GetLegende(ByVal x As Integer, ByVal y As Integer) As MyLegends
            If Not Me.IsLegend Then Return Nothing

            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                If Me.Item(newDictionaryEntry.Key).IsOnLegend(x, y) Then
                    Return Me.Item(newDictionaryEntry.Key).mGraphs.mLegend
                End If
            Next
        End Function
        ''' <summary>
        ''' True when the point falls on a non-empty graph legend of any network. With no hit, the
        ''' function falls through to the default value False.
        ''' </summary>
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Not Me.IsLegend Then Return False

            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mGraphs.mLegend.Count > 0 AndAlso Reseau.mGraphs.mLegend.IsOnObject(x, y) Then
                    Return True
                End If
            Next
        End Function
        ''' <summary>
        ''' Same as IsOnGraphLegend, but it tests the graph-legend object (mGraphLegend) of networks
        ''' that have graphs.
        ''' </summary>
        Public Function IsOnGraphLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Not Me.IsLegend Then Return False

            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mGraphs.HasGraphs AndAlso Reseau.mGraphs.mGraphLegend.IsOnGraph(x, y) Then
                    Return True
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the network that owns the graph legend under the point, or Nothing. Unlike the
        ''' Is… tests, it is not limited by IsLegend.
        ''' </summary>
        Public Function GetReseauxGraphLegende(ByVal x As Integer, ByVal y As Integer) As MyReseaux
            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mGraphs.mLegend.Count > 0 AndAlso Reseau.mGraphs.mLegend.IsOnObject(x, y) Then
                    Return Reseau
                End If
            Next
        End Function
        Public Function GetReseauxGraph2Legende(ByVal x As Integer, ByVal y As Integer) As MyReseaux
            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mGraphs.HasGraphs AndAlso Reseau.mGraphs.mGraphLegend.IsOnGraph(x, y) Then
                    Return Reseau
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the bounds of the graph legend under the point, or an empty rectangle when
        ''' nothing is hit.
        ''' </summary>
        Public Function GetReseauxGraphLegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            Dim Reseau As MyReseaux = Me.GetReseauxGraphLegende(x, y)
            If Reseau IsNot Nothing Then
                Return Reseau.mGraphs.mLegend.GetBounds
            End If
            Return New Rectangle(0, 0, 0, 0)
        End Function
        ''' <summary>
        ''' Same as above, but it uses the mGraphLegend hit test and bounds.
        ''' </summary>
        Public Function GetReseauxGraph2LegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            Dim Reseau As MyReseaux = Me.GetReseauxGraph2Legende(x, y)
            If Reseau IsNot Nothing Then
                Return Reseau.mGraphs.mGraphLegend.GetBounds
            End If
            Return New Rectangle(0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Tests the interval legends of networks that have intervals, whatever the value of
        ''' IsLegend. With no hit, the result falls through to False.
        ''' </summary>
        Public Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mInterval.Count > 0 AndAlso Reseau.mInterval.mLegends.IsOnObject(x, y) Then
                    Return True
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the interval legend under the point, or Nothing when no network matches.
        ''' </summary>
        Public Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As MyLegends
            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mInterval.Count > 0 AndAlso Reseau.mInterval.mLegends.IsOnObject(x, y) Then
                    Return Reseau.mInterval.mLegends
                End If
            Next
        End Function
        Public Function GetReseauxLegende2(ByVal x As Integer, ByVal y As Integer) As MyReseaux
            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                If Reseau.mInterval.Count > 0 AndAlso Reseau.mInterval.mLegends.IsOnObject(x, y) Then
                    Return Reseau
                End If
            Next
        End Function
        ''' <summary>
        ''' The Count check is repeated here because GetReseauxLegende2 only returns networks that
        ''' have intervals, so when nothing is hit the result is an empty rectangle.
        ''' </summary>
        Public Function GetReseauxLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            Dim Reseau As MyReseaux = Me.GetReseauxLegende2(x, y)
            If Reseau IsNot Nothing AndAlso Reseau.mInterval.Count > 0 Then
                Return Reseau.mInterval.mLegends.GetBounds
            End If
            Return New Rectangle(0, 0, 0, 0)
        End Function

        ''' <summary>
        ''' Checks every statistics report of every network, stopping at the first one that contains
        ''' the point.
        ''' </summary>
        Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean

            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux
            Dim Rp As MyRapportStatistique
            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                For Each Rp In Reseau.mRapportStat
                    If Rp.IsOnRapport(x, y) Then
                        Return True
                    End If
                Next
            Next
            Return False
        End Function
        ''' <summary>
        ''' Each network's report collection does its own search, and the first report found is
        ''' returned.
        ''' </summary>
        Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As MyRapportStatistique

            Dim newDictionaryEntry As DictionaryEntry
            Dim Reseau As MyReseaux

            For Each newDictionaryEntry In Me
                Reseau = Me.Item(newDictionaryEntry.Key)
                Dim Rp As MyRapportStatistique = Reseau.mRapportStat.GetRapport(x, y)
                If Rp IsNot Nothing Then
                    Return Rp
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Copies the group with a cloned legend and cloned networks, while sharing the same parent
        ''' map. Adding through Add upper-cases each key again and sets NomCouche on each clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheGroupeMSH.Clone
            Dim gpR As New MyGroupesReseaux
            gpR.mLegend = CType(Me.mLegend.Clone, MyLegends)
            gpR.oC = Me.oC
            gpR.IsLegend = Me.IsLegend
            gpR.IsDrawOnlyIntersect = Me.IsDrawOnlyIntersect
            gpR.mLabelCouche = Me.mLabelCouche

            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                gpR.Add(newDictionaryEntry.Key, CType(CType(newDictionaryEntry.Value, MyReseaux).Clone, MyReseaux))
            Next
            Return gpR
        End Function

        ''' <summary>
        ''' Disposes each network and then empties the group. Unlike Remove, it does not touch the
        ''' legend or the map's dock manager.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheGroupeMSH.Dispose
            Dim newDictionaryEntry As DictionaryEntry
            For Each newDictionaryEntry In Me
                CType(newDictionaryEntry.Value, MyReseaux).Dispose()
            Next
            Me.Clear()
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first, so the legend defaults are in place before
        ''' MySerialiseur fills in the stored values.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyReseaux), False, True)
        End Sub

        ''' <summary>
        ''' Writes the object through MySerialiseur with the same type and flags that the
        ''' deserializing constructor reads them back with.
        ''' </summary>
        Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ICoucheGroupeMSH.GetObjectData, ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyReseaux), False, True)
        End Sub
    End Class
End Namespace
