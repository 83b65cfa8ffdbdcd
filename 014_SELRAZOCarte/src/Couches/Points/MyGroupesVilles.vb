' Holds the map's point layer as a dictionary of point groups (MyVilles) keyed by upper-cased
' name, so every lookup, add and remove ignores case. Map-wide operations such as drawing,
' projection, rotation, saving and spatial indexing are passed to each group in dictionary
' enumeration order. It also keeps one combined legend with an entry per non-empty group, rebuilt
' from each group's first point. The parent map oC must be given through SetParentCarte before
' legend docking and calque cleanup can happen. XML reading and writing covers only the layer
' label, the legend and the legend flag, not the groups themselves.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base.Propriétés
Imports SELRAZO.Carte.Couches.Graphs
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Config
Imports SELRAZO.Geocodage
Imports System.Xml.XPath
Imports SELRAZO.Parseur
Imports SELRAZO.Graph.GraphObjets.Objets
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Collections.Generic
Imports SELRAZO.Graph.GraphObjets.Objets.Interfaces
Imports SELRAZO.Utilities

Namespace Couches.Points


''' <summary>
''' Serialization goes through the custom constructor and GetObjectData below, both handled by
''' MySerialiseur.
''' </summary>
<Serializable()> _
Public Class MyGroupesVilles
    Inherits DictionaryBase
    Implements ICoucheGroupeMSH
    Implements System.Runtime.Serialization.ISerializable
    Implements ILegendable  '#Legendes



    ''' <summary>
    ''' Display label of the layer, written to and read from the "Libelle" XML element; separate
    ''' from NomCouche, which is fixed.
    ''' </summary>
    Public mLabelCouche As String

    ''' <summary>
    ''' True by default; when False, the legend is not drawn, the legend hit-tests gated on it
    ''' return False or Nothing, and RedrawLegende removes the docked legend.
    ''' </summary>
    Public IsLegend As Boolean
    Public IsDrawOnlyIntersect As Boolean

    ''' <summary>
    ''' Combined legend with one entry per non-empty group; ReinitialisationLegende rebuilds it from
    ''' the groups and RedrawLegende docks it on the map.
    ''' </summary>
    Public mLegend As New MyLegends
    ''' <summary>
    ''' Not serialized, so after deserialization it is Nothing until SetParentCarte runs; Remove and
    ''' RedrawLegende check for that, but GetCalqueLegendeObject does not.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
   Public oC As MyCartes
   ''' <summary>
   ''' Construction
   ''' </summary>
   ''' <remarks></remarks>
    Public Sub New()

        ' The first, last and middle legend entries all use the same "&label" macro text, so every
        ' entry renders its label the same way.
        mLegend.mType = MyLegends.TypeDeLegende.Villes
        mLegend.LastMacroTexte = "&label"
        mLegend.FirstMacroTexte = "&label"
        mLegend.MacroTexte = "&label"
        IsLegend = True
        IsDrawOnlyIntersect = False

    End Sub
   ''' <summary>
   ''' Restores label, legend and legend flag from the current node of It2, reading the element
   ''' names that GetXML writes.
   ''' </summary>
   Public Sub SetXML(ByVal It2 As XPathNodeIterator)
      Dim it As XPathNodeIterator
      ' Only the first Legendes child is passed to the legend.
      it = It2.Current.Select("Legendes")
      If it.MoveNext Then
         mLegend.SetXML(it)
      End If

      it = It2.Current.Select("IsLegende")
      it.MoveNext()
      ' Boolean.TryParse writes False into IsLegend when the text is not "True" or "False" (in any
      ' case), so unreadable text turns the legend off.
      Boolean.TryParse(it.Current.Value, IsLegend)

      'Libelle
      it = It2.Current.Select("Libelle")
      ' Libelle is optional; when it is absent, the current label is kept.
      If it.MoveNext Then
         mLabelCouche = it.Current.Value
      End If

   End Sub
   ''' <summary>
   ''' Reads the same elements as SetXML, but passes the legend node to SetXMLStyle instead of
   ''' SetXML.
   ''' </summary>
   Public Sub SetXMLStyle(ByVal It2 As XPathNodeIterator)
      Dim it As XPathNodeIterator
      it = It2.Current.Select("Legendes")
      If it.MoveNext Then
         mLegend.SetXMLStyle(it)
      End If

      it = It2.Current.Select("IsLegende")
      it.MoveNext()
      Boolean.TryParse(it.Current.Value, IsLegend)

      'Libelle
      it = It2.Current.Select("Libelle")
      If it.MoveNext Then
         mLabelCouche = it.Current.Value
      End If

   End Sub

   ''' <summary>
   ''' Builds a &lt;Points&gt; element with children Libelle, Legendes and IsLegende, indented by
   ''' niveau tabs; for example, niveau = 2 puts two tabs before &lt;Points&gt; and writes the
   ''' children at level 3. When IsHeader is set, an XML declaration and two blank lines come first.
   ''' </summary>
   Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
      Dim sValue As New System.Text.StringBuilder
      Dim Mytemp As String = ""
      Dim MyBalise As String

      ' A niveau of 0 or less runs no iterations, so the opening tag gets no indent.
      For i = 1 To niveau
         Mytemp = Mytemp & Chr(9)
      Next
      MyBalise = Mytemp & Chr(9)

      If IsHeader Then
         sValue.Append("<?xml version='1.0' encoding='UTF-8'?>")
         sValue.Append(vbCrLf)
         sValue.Append(vbCrLf)
      End If
      sValue.Append(Mytemp & "<Points>" & vbCrLf)

      'Libéllé de la couche
      MyXML.SetBalise(sValue, niveau + 1, "Libelle", MyXML.GetXMLString(mLabelCouche))
      sValue.Append(mLegend.GetXML(False, niveau + 1))
      MyXML.SetBalise(sValue, niveau + 1, "IsLegende", IsLegend.ToString)

      MyXML.SetBaliseFerme(sValue, niveau, "Points")

      Return sValue.ToString()

   End Function
    

    ''' <summary>
    ''' Exposes the same legend instance used for drawing and XML; the setter replaces that instance
    ''' outright.
    ''' </summary>
    Public Property Legende() As MyLegends
        Get
            Return mLegend
        End Get
        Set(ByVal Value As MyLegends)
            mLegend = Value
        End Set
    End Property

   ''' <summary>
   ''' Upper-cases the key on both get and set; get returns Nothing for an unknown key. Set adds or
   ''' replaces the entry but, unlike Add, does not stamp NomCouche on the group.
   ''' </summary>
   Default Public Property Item(ByVal Cle As String) As MyVilles
      Get
         If Dictionary.Contains(Cle.ToUpper) Then
            Return CType(Dictionary.Item(Cle.ToUpper), MyVilles)
         Else
            Return Nothing
         End If
      End Get
      Set(ByVal Value As MyVilles)
         Dictionary.Item(Cle.ToUpper) = Value
      End Set
   End Property
   Property LabelCouche() As String
      Get
         Return mLabelCouche
      End Get
      Set(ByVal Value As String)
         mLabelCouche = Value
      End Set
   End Property
   ''' <summary>
   ''' Always returns "POINTS"; the setter ignores its value.
   ''' </summary>
   Property NomCouche() As String
      Get
         Return "POINTS"
      End Get
      Set(ByVal Value As String)
      End Set
   End Property

   Public ReadOnly Property TypeParent() As Fonctions.TypeDeParent
      Get
         Return Fonctions.TypeDeParent.Point
      End Get
   End Property

   ''' <summary>
   ''' A key already present, compared case-insensitively, is ignored and the first group is kept.
   ''' Otherwise the group's NomCouche is stamped with the upper-cased key before it is stored.
   ''' </summary>
   Public Function Add(ByVal Cle As String, ByVal V As MyVilles)
      If Not Me.Dictionary.Contains(Cle.ToUpper) Then
         V.NomCouche = Cle.ToUpper
         Me.Dictionary.Add(Cle.ToUpper, V)
      End If

   End Function
   ''' <summary>
   ''' An unknown key does nothing. Otherwise the group's calques are removed (only when a parent
   ''' map is set), then the group is disposed, then the key is removed. Removing the last group
   ''' also undocks the legend, drops its bitmap entry and clears it.
   ''' </summary>
   Public Sub Remove(ByVal Cle As String) Implements ICoucheGroupeMSH.Remove
      Dim mygroupe As MyVilles
      If Me.Dictionary.Contains(Cle.ToUpper) Then
         mygroupe = Me.Dictionary.Item(Cle.ToUpper)
         If Not oC Is Nothing Then
            ' Item upper-cases the key too, so this is the same group as mygroupe.
            Me.Item(Cle).RemoveCalques()
         End If
         mygroupe.Dispose()

         Me.Dictionary.Remove(Cle.ToUpper)
         ' Once the layer holds no group, the combined legend has nothing to show, so its map
         ' resources are released.
         If Me.Dictionary.Count = 0 Then
            If Not oC Is Nothing Then
               oC.mDockManager.Remove(mLegend.Calque)
               If oC.ListeBMP.Contains("LEGENDE DES GROUPES DE POINTS") Then
                  oC.ListeBMP.Remove("LEGENDE DES GROUPES DE POINTS")
               End If
            End If

            mLegend.Clear()
         End If
      End If
   End Sub
   ''' <summary>
   ''' Stores the map, attaches the legend to the map and this collection, then passes the map to
   ''' every group; RedrawLegende and Remove depend on this having run.
   ''' </summary>
   Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheGroupeMSH.SetParentCarte
      Dim de As DictionaryEntry
      oC = Cs

      mLegend.SetParent(Cs, Me)
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).SetParentCarte(Cs)
      End While
   End Sub

   Public Sub ReBuildSpatialIndex(ByVal Cs As MyCartes, ByVal VisibleReelBounds As MyRectangleF)
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      Dim de As DictionaryEntry
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).ReBuildSpatialIndex(Cs, VisibleReelBounds)
      End While
   End Sub

   ''' <summary>
   ''' In VB, comparing a string with Nothing also matches "", so both a Nothing key and an empty
   ''' key return False without touching the dictionary.
   ''' </summary>
   Public Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
      If Cle = Nothing Then Return False
      Return Me.Dictionary.Contains(Cle.ToUpper)
   End Function
   ''' <summary>
   ''' Returns the point under (x, y) from the first group, in enumeration order, whose IsOnItem
   ''' matches; when no group matches, the function ends without Return and gives Nothing.
   ''' </summary>
   Public Function GetVille(ByVal x As Integer, ByVal y As Integer) As MyVille
      Dim MyVilles As MyVilles
      Dim MyVille As MyVille
      Dim de As DictionaryEntry

      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         If Me.Item(CStr(de.Key)).IsOnItem(x, y) Then
            'cle trouvee
            MyVilles = Me.Item(CStr(de.Key))
            MyVille = CType(MyVilles.GetItem(x, y), MyVille)
            Return MyVille
         End If
      End While

   End Function


    Friend Sub OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         ' Each group receives its own key as an argument, as SaveAs below also does.
         Me.Item(CStr(de.Key)).OpenPathMIGetMSH(CStr(de.Key))
      End While
    End Sub

    Friend Sub SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).SavePathSELRAZO()
      End While
    End Sub


    Friend Sub SaveAs(ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheGroupeMSH.SaveAs
        Dim de As DictionaryEntry
        Dim Ide As IDictionaryEnumerator = GetEnumerator()
        While Ide.MoveNext
            de = CType(Ide.Current, DictionaryEntry)
            Me.Item(CStr(de.Key)).SaveAs(CStr(de.Key), ParentCarte, IsOpenPTS, IsReInitialise)
        End While
    End Sub

    ''' <summary>
    ''' Lets the user save one group as an .msh file: the dialog opens in the last visited
    ''' directory, and on OK the group writes itself to the chosen path through SauverMSH and True
    ''' is returned. Cancel returns False, and an unknown group name shows a message and returns
    ''' False.
    ''' </summary>
    Friend Function EnregistrerGroupeSous(ByVal NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous
        Dim myGroup As MyVilles
        Dim tmpFichier As String
        Dim txt As String

        If CleExiste(NomGr) Then
            myGroup = Me.Item(NomGr)
            ' A key can exist with a Nothing value, since the Item setter stores whatever it is
            ' given, so both checks are needed.
            If Not myGroup Is Nothing Then
                Dim myfoSave As New Windows.Forms.Librairies.SaveFile

                myfoSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                myfoSave.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
                myfoSave.IsValideNameCouche = True
                If myfoSave.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    tmpFichier = myfoSave.FileName.Substring(0, myfoSave.FileName.LastIndexOf("."))
                    myGroup.SauverMSH(myfoSave.FileName)
                    Return True
                End If


                Return False
            Else
                txt = "Le groupe sélectionné n'existe pas"
                MsgBox(txt, MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
        Else
            txt = "Le groupe sélectionné n'existe pas"
            MsgBox(txt, MsgBoxStyle.Information, "Avertissement")
            Return False
        End If


    End Function

    ''' <summary>
    ''' rafraichit tous les bounds de tous les groupes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RecalculBounds()
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).RecalculBounds()
      End While
   End Sub

   ''' <summary>
   ''' The same projection object is handed to every group.
   ''' </summary>
   Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection)

      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).SetProjectionBeforeProjecting(Pr)
      End While
   End Sub

   Public Sub Rotate(ByVal R As Fonctions.TypeRotation)

      Dim de As DictionaryEntry
      Dim MyGr As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         ' Reads the group straight from the entry value instead of looking it up again by key.
         MyGr = CType(de.Value, MyVilles)
         MyGr.rotate(R)
      End While
   End Sub

   ''' <summary>
   ''' Callback given to the dock manager. It returns the legend of the map's mVilles collection,
   ''' which is this instance's mLegend only when this instance is that collection.
   ''' </summary>
   Private Function GetCalqueLegendeObject() As Object
      Return oC.mVilles.mLegend
   End Function

    ''' <summary>
    ''' The calque name is a constant, so ToUpper does not change it. With groups present, the
    ''' cached bitmap is dropped and the legend is then either docked, rebuilt and redrawn, or
    ''' removed when IsLegend is False; with no groups, it is removed.
    ''' </summary>
    Public Sub RedrawLegende() Implements ILegendable.RedrawLegende
        If oC Is Nothing Then Return

        Dim MyCalque As String

        MyCalque = "LEGENDE DES GROUPES DE POINTS".ToUpper

        If Not Me.Count = 0 Then
            oC.ListeBMP.Remove(MyCalque)
            If IsLegend Then
                mLegend.Calque = MyCalque
                ' Docking comes before the rebuild, and Redraw comes after it, so the redraw sees
                ' the current entries.
                oC.mDockManager.Add(mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                Me.ReinitialisationLegende()
                oC.mDockManager.Redraw(oC, mLegend)
            Else
                oC.mDockManager.Remove(MyCalque)
            End If
        Else
            oC.mDockManager.Remove(MyCalque)
        End If
    End Sub

   Public Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
      'DoNothing
   End Sub
   Public Sub Draw(ByVal g As Graphics) Implements ICoucheGroupeMSH.Draw
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         Me.Item(CStr(de.Key)).Draw(g)

      End While
   End Sub

   ''' <summary>
   ''' Rebuilds the combined legend, one entry per group that has points. Each entry is labelled
   ''' with the group's LabelCouche, or its key when that is empty, and uses a clone of the group's
   ''' first point as its symbol. For example, groups A (3 points), B (0 points) and C (2 points)
   ''' give two entries; C's entry is at index 1 and takes the position of old entry 1.
   ''' </summary>
   Public Sub ReinitialisationLegende()
      Dim MyVilles As MyVilles
      Dim de As DictionaryEntry
      Dim NewLegende As MyLegend
      ' The snapshot is taken before Clear so that the old PositionRelative values survive the
      ' rebuild.
      Dim MyLeg As MyLegends = CType(mLegend.Clone(), MyLegends)
      Dim MyLegD As MyLegend
      Dim count As Integer = 0

      mLegend.Clear()

      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         MyVilles = CType(de.Value, MyVilles)
         If MyVilles.Count > 0 Then
            NewLegende = New MyLegend
            If MyVilles.LabelCouche <> "" Then
               NewLegende.LabelValeur = MyVilles.LabelCouche
            Else
               NewLegende.LabelValeur = CStr(de.Key)
            End If

            NewLegende.mPoint = CType(CType(de.Value, MyVilles).Item(0).Clone, MyVille)
            ' The clone gets the oVs reference of the original first point back, so the symbol
            ' uses the same oVs as the group.
            CType(NewLegende.mPoint, MyVille).oVs = CType(de.Value, MyVilles).Item(0).oVs
            ' Old positions are matched by enumeration index, not by key. count advances only for
            ' groups that get an entry, so each position stays tied to the same slot as long as the
            ' key set and enumeration order do not change.
            MyLegD = MyLeg(count)
            If Not MyLegD Is Nothing Then
               NewLegende.PositionRelative = MyLegD.PositionRelative
            End If
            mLegend.Add(NewLegende)
            count += 1
         End If
      End While

   End Sub
   ''' <summary>
   ''' Rebuilds the legend on every draw, so its entries follow the current groups; nothing is drawn
   ''' when every group is empty.
   ''' </summary>
   Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheGroupeMSH.DrawLegende
      If Not IsLegend Then Return
        ReinitialisationLegende()

        'dessin
        If mLegend.Count > 0 Then
            mLegend.Draw(g)
        End If
   End Sub
   ''' <summary>
   ''' True as soon as one group's IsOnLegend matches; b is never set, so a miss returns False.
   ''' </summary>
   Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
      If Not IsLegend Then Return False
      Dim b As Boolean
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         If Me.Item(CStr(de.Key)).IsOnLegend(x, y) Then Return True
      End While

      Return b
   End Function
   ''' <summary>
   ''' Returns the graph legend (mGraphs.mLegend) of the first group whose IsOnLegend matches, or
   ''' Nothing when none does or when IsLegend is False.
   ''' </summary>
   Public Function GetLegende(ByVal x As Integer, ByVal y As Integer) As MyLegends
      If Not IsLegend Then Return Nothing
      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         If Me.Item(CStr(de.Key)).IsOnLegend(x, y) Then
            Return Me.Item(CStr(de.Key)).mGraphs.mLegend
         End If
      End While

   End Function

   ''' <summary>
   ''' Tests each group's graph legend entries (mGraphs.mLegend, skipped when empty) with
   ''' IsOnObject; IsOnGraphLegend2 instead tests mGraphLegend.IsOnGraph, and only for groups where
   ''' HasGraphs is set.
   ''' </summary>
   Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
      If Not IsLegend Then Return False
      Dim b As Boolean
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mGraphs.mLegend.Count > 0 Then
            If mylgroupe.mGraphs.mLegend.IsOnObject(x, y) Then Return True
         End If

      End While

      Return b
   End Function
   Public Function IsOnGraphLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
      If Not IsLegend Then Return False
      Dim b As Boolean
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mGraphs.HasGraphs Then
            If mylgroupe.mGraphs.mGraphLegend.IsOnGraph(x, y) Then Return True
         End If

      End While

      Return b
   End Function

   ''' <summary>
   ''' Same test as IsOnGraphLegend, but returns the matching group, and it is not gated by
   ''' IsLegend; it returns Nothing when there is no match.
   ''' </summary>
   Public Function GetVillesGraphLegende(ByVal x As Integer, ByVal y As Integer) As MyVilles
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mGraphs.mLegend.Count > 0 Then
            If mylgroupe.mGraphs.mLegend.IsOnObject(x, y) Then
               Return mylgroupe
            End If
         End If
      End While
   End Function
   ''' <summary>
   ''' Same test as IsOnGraphLegend2, but returns the matching group or Nothing.
   ''' </summary>
   Public Function GetVillesGraph2Legende(ByVal x As Integer, ByVal y As Integer) As MyVilles
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mGraphs.HasGraphs Then
            If mylgroupe.mGraphs.mGraphLegend.IsOnGraph(x, y) Then
               Return mylgroupe
            End If
         End If

      End While
   End Function

   ''' <summary>
   ''' The lookup result is used directly, so call this only where IsOnGraphLegend returned True for
   ''' the same point.
   ''' </summary>
   Public Function GetVillesGraphLegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
      Return GetVillesGraphLegende(x, y).mGraphs.mLegend.GetBounds()

   End Function
   ''' <summary>
   ''' Returns an empty rectangle at the origin when no group's graph legend is under the point.
   ''' </summary>
   Public Function GetVillesGraph2LegendeBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
      Dim tmp As MyVilles = GetVillesGraph2Legende(x, y)
      If Not tmp Is Nothing Then
         Return tmp.mGraphs.mGraphLegend.GetBounds()
      End If

      Return New Rectangle(0, 0, 0, 0)
   End Function


   ''' <summary>
   ''' Hit-tests the interval legends of groups that have intervals; unlike the other legend tests,
   ''' this does not check IsLegend.
   ''' </summary>
   Public Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
      Dim b As Boolean
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mInterval.Count > 0 Then
            If mylgroupe.mInterval.mLegends.IsOnObject(x, y) Then Return True
         End If

      End While

      Return b
   End Function

   ''' <summary>
   ''' Returns the interval legend collection under the point, or Nothing when no group's interval
   ''' legend matches.
   ''' </summary>
   Public Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As MyLegends
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mInterval.Count > 0 Then
            If mylgroupe.mInterval.mLegends.IsOnObject(x, y) Then Return mylgroupe.mInterval.mLegends
         End If
      End While

   End Function
   Public Function GetVillesLegende2(ByVal x As Integer, ByVal y As Integer) As MyVilles
      Dim de As DictionaryEntry
      Dim mylgroupe As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         mylgroupe = Me.Item(CStr(de.Key))
         If mylgroupe.mInterval.Count > 0 Then
            If mylgroupe.mInterval.mLegends.IsOnObject(x, y) Then Return mylgroupe
         End If
      End While

   End Function
   ''' <summary>
   ''' Returns the bounds of the interval legend under the point, or an empty rectangle when there
   ''' is none.
   ''' </summary>
   Public Function GetVillesLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
      Dim tmp As MyVilles = GetVillesLegende2(x, y)
      If Not tmp Is Nothing Then
         If tmp.mInterval.Count > 0 Then
            Return tmp.mInterval.mLegends.GetBounds()
         End If
      End If

      Return New Rectangle(0, 0, 0, 0)
   End Function

   ''' <summary>
   ''' Checks every statistics report of every group, stops at the first hit, and falls through to
   ''' False.
   ''' </summary>
   Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean

      Dim de As DictionaryEntry
      Dim MyVilles As MyVilles
      Dim MyR As MyRapportStatistique
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         MyVilles = Me.Item(CStr(de.Key))
         For Each MyR In MyVilles.mRapportStat
            If MyR.IsOnRapport(x, y) Then Return True
         Next
      End While

   End Function
   ''' <summary>
   ''' Each group's report collection does its own hit test; the first non-Nothing report wins.
   ''' </summary>
   Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As MyRapportStatistique

      Dim de As DictionaryEntry
      Dim MyVilles As MyVilles
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         MyVilles = Me.Item(CStr(de.Key))
         Dim MyR As MyRapportStatistique = MyVilles.mRapportStat.GetRapport(x, y)
         If Not MyR Is Nothing Then Return MyR
      End While


   End Function


   ''' <summary>
   ''' Copies the legend and flags, and goes through Add for each cloned group, so keys are
   ''' upper-cased again and NomCouche is restamped. oC is not copied, so the clone needs
   ''' SetParentCarte before any map-dependent call.
   ''' </summary>
   Public Function Clone() As Object Implements ICoucheGroupeMSH.Clone
      Dim NewGroupes As New MyGroupesVilles
      NewGroupes.mLegend = CType(mLegend.Clone, MyLegends)
       NewGroupes.IsLegend = IsLegend
       NewGroupes.IsDrawOnlyIntersect = IsDrawOnlyIntersect
       NewGroupes.mLabelCouche = mLabelCouche

      Dim de As DictionaryEntry
      Dim Ide As IDictionaryEnumerator = GetEnumerator()
      While Ide.MoveNext
         de = CType(Ide.Current, DictionaryEntry)
         NewGroupes.Add(CStr(de.Key), CType(CType(de.Value, MyVilles).Clone, MyVilles))
      End While
      Return NewGroupes
   End Function

   ''' <summary>
   ''' Disposes the legend and then every group; the entries stay in the dictionary afterwards.
   ''' </summary>
   Public Sub Dispose() Implements ICoucheGroupeMSH.Dispose
      mLegend.Dispose()
        Dim de As DictionaryEntry
        Dim Ide As IDictionaryEnumerator = GetEnumerator()

        While Ide.MoveNext
            de = CType(Ide.Current, DictionaryEntry)
            CType(de.Value, MyVilles).Dispose()
        End While

    End Sub


#Region "Serialisation"

   ''' <summary>
   ''' Me.New() runs first so the legend defaults are in place before MySerialiseur fills the
   ''' serialized fields.
   ''' </summary>
   Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      Me.New()
      MySerialiseur.SetValues(Me, info, GetType(MyVilles), False, True)
   End Sub
   ''' <summary>
   ''' Writes the fields through MySerialiseur with the same arguments the deserialization
   ''' constructor uses to read them.
   ''' </summary>
   Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ICoucheGroupeMSH.GetObjectData, System.Runtime.Serialization.ISerializable.GetObjectData
      MySerialiseur.GetValues(Me, info, GetType(MyVilles), False, True)
   End Sub
#End Region




End Class
End Namespace
