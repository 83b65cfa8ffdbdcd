' Groups flux layers (MyFlux) under upper-cased keys in a DictionaryBase and forwards map
' operations to each of them: parenting, spatial index rebuild, bounds, projection, drawing,
' saving and disposal. The group also owns one shared MyLegends whose entries are rebuilt from the
' non-empty flux layers each time the legend is drawn. Hit-test helpers search each layer's
' interval legends and statistical reports. SetParentCarte must run before the members that use oC
' (Remove's layer cleanup, RedrawLegende, GetCalqueLegendeObject) can reach the map. XML and
' binary serialization save the label, the legend and the legend visibility flag.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Parseur.GeoProjections
Imports System.Xml.XPath
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Interface
Imports System.Xml.Serialization
Imports System.Collections

Namespace Couches.Flux
    <Serializable()> _
    Public Class MyGroupesFlux
        Inherits DictionaryBase
        Implements ICloneable, IDisposable, System.Runtime.Serialization.ISerializable, ILegendable, ICoucheGroupeMSH

#Region "Déclarations variables..."
        ''' <summary>
        ''' Shared legend for the whole group; ReinitialisationLegende refills it with one entry per
        ''' non-empty flux layer.
        ''' </summary>
        Public mLegend As New MyLegends
        Public IsLegend As Boolean
        Public IsDrawOnlyIntersect As Boolean
        Public mLabelCouche As String

        ''' <summary>
        ''' Not serialized, so it is Nothing after deserialization until SetParentCarte sets it
        ''' again.
        ''' </summary>
        <NonSerialized()> _
            <NonSerialisable()> _
        Public oC As MyCartes

#End Region

        ''' <summary>
        ''' Sets every legend text macro to "&amp;label" and turns the legend on, so a new group
        ''' shows its layer labels by default.
        ''' </summary>
        Public Sub New()
            mLegend.mType = MyLegends.TypeDeLegende.Flux
            mLegend.LastMacroTexte = "&label"
            mLegend.FirstMacroTexte = "&label"
            mLegend.MacroTexte = "&label"
            Me.IsLegend = True
            IsDrawOnlyIntersect = False
        End Sub

#Region "Gestion du XML..."
        ''' <summary>
        ''' Reads the legend, the IsLegende flag and the Libelle label from the current node; a
        ''' missing Legendes or Libelle node leaves the current value as it is.
        ''' </summary>
        Public Sub SetXML(ByVal It2 As XPathNodeIterator)
            Dim It As XPathNodeIterator = It2.Current.Select("Legendes")
            If It.MoveNext() Then
                mLegend.SetXML(It)
            End If
            It = It2.Current.Select("IsLegende")
            It.MoveNext()
            ' TryParse writes False to IsLegend when the text is not a valid Boolean, so an
            ' unreadable flag hides the legend.
            Boolean.TryParse(It.Current.Value, Me.IsLegend)

            It = It2.Current.Select("Libelle")
            If It.MoveNext() Then
                mLabelCouche = It.Current.Value
            End If
        End Sub

        ''' <summary>
        ''' Same reading as SetXML, except that the legend is loaded through its style variant
        ''' SetXMLStyle.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It2 As XPathNodeIterator)
            Dim It As XPathNodeIterator = It2.Current.Select("Legendes")
            If It.MoveNext() Then
                mLegend.SetXMLStyle(It)
            End If
            It = It2.Current.Select("IsLegende")
            It.MoveNext()
            Boolean.TryParse(It.Current.Value, Me.IsLegend)

            It = It2.Current.Select("Libelle")
            If It.MoveNext() Then
                mLabelCouche = It.Current.Value
            End If
        End Sub

        ''' <summary>
        ''' Writes a Flux element indented by niveau tabs, e.g. niveau 2 puts two tabs before
        ''' &lt;Flux&gt;, and children at niveau + 1; IsHeader adds the XML declaration first.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim Tabs, Tabs2 As String
            Dim myXML As New Text.StringBuilder

            Tabs = ""
            For i As Integer = 1 To niveau
                Tabs = Tabs & vbTab
            Next
            Tabs2 = Tabs & vbTab

            If IsHeader Then
                myXML.Append("<?xml version='1.0' encoding='UTF-8'?>")
                myXML.Append(vbNewLine)
                myXML.Append(vbNewLine)
            End If

            myXML.Append(Tabs & "<Flux>" & vbNewLine)
            ' The label goes through GetXMLString before it is written, and SetXML reads it back
            ' from the Libelle node.
            Config.MyXML.SetBalise(myXML, niveau + 1, "Libelle", Config.MyXML.GetXMLString(mLabelCouche))
            myXML.Append(mLegend.GetXML(False, niveau + 1))
            Config.MyXML.SetBalise(myXML, niveau + 1, "IsLegende", IsLegend.ToString)
            Config.MyXML.SetBaliseFerme(myXML, niveau, "Flux")

            Return myXML.ToString
        End Function
#End Region

        Public Property Legende As MyLegends Implements ICoucheGroupeMSH.Legende
            Get
                Return Me.mLegend
            End Get
            Set(ByVal Value As MyLegends)
                Me.mLegend = Value
            End Set
        End Property

        ''' <summary>
        ''' Keys are upper-cased on both get and set, so "Flux1" and "FLUX1" name the same layer; an
        ''' unknown key returns Nothing rather than throwing.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyFlux
            Get
                If Dictionary.Contains(Cle.ToUpper) Then
                    Return Dictionary.Item(Cle.ToUpper)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As MyFlux)
                ' Unlike Add, the setter replaces an existing entry and does not set the layer's
                ' NomCouche.
                Dictionary.Item(Cle.ToUpper) = value
            End Set
        End Property

        ''' <summary>
        ''' Always reports "FLUX"; assigned values are discarded.
        ''' </summary>
        Public Property NomCouche As String Implements ICoucheGroupeMSH.NomCouche
            Get
                Return "FLUX"
            End Get
            Set(value As String)
            End Set
        End Property
        Public Property LabelCouche As String Implements ICoucheGroupeMSH.LabelCouche
            Get
                Return Me.mLabelCouche
            End Get
            Set(value As String)
                Me.mLabelCouche = value
            End Set
        End Property
        Public ReadOnly Property TypeParent As Fonctions.TypeDeParent Implements ICoucheGroupeMSH.TypeParent
            Get
                Return Fonctions.TypeDeParent.Flux
            End Get
        End Property

        ''' <summary>
        ''' An existing key is left untouched and V is dropped without notice; otherwise the layer's
        ''' NomCouche is set to the upper-cased key so the layer and its key match.
        ''' </summary>
        Public Sub Add(ByVal Cle As String, ByVal V As MyFlux)
            If Dictionary.Contains(Cle.ToUpper) = False Then
                V.NomCouche = Cle.ToUpper
                Dictionary.Add(Cle.ToUpper, V)
            End If
        End Sub
        ''' <summary>
        ''' Order matters: the layer's calques are removed while it is still in the dictionary (only
        ''' when attached to a map), then it is disposed, then its key is removed.
        ''' </summary>
        Public Sub Remove(ByVal Cle As String) Implements ICoucheGroupeMSH.Remove
            If Dictionary.Contains(Cle.ToUpper) Then
                If Not Me.oC Is Nothing Then
                    Me.Item(Cle).RemoveCalques()
                End If
                Item(Cle).Dispose()
                Dictionary.Remove(Cle.ToUpper)
                ' After the last layer goes, the legend's dock entry and its cached bitmap are
                ' dropped and the legend is emptied, so no stale legend remains on the map.
                If Me.Count = 0 Then
                    If Not Me.oC Is Nothing Then
                        Me.oC.mDockManager.Remove(mLegend.Calque)
                        If Me.oC.ListeBMP.Contains("LEGENDE DES FLUX") Then
                            Me.oC.ListeBMP.Remove("LEGENDE DES FLUX")
                        End If
                    End If
                    mLegend.Clear()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Attaches the group, its legend and every layer to the same MyCartes.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheGroupeMSH.SetParentCarte
            Me.oC = Cs
            Me.mLegend.SetParent(Me.oC, Me)
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).SetParentCarte(Cs)
            Next
        End Sub
        Public Sub ReBuildSpatialIndex(ByVal Cs As MyCartes, ByVal VisibleReelBounds As MyRectangleF)
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).ReBuildSpatialIndex(Cs, VisibleReelBounds)
            Next
        End Sub
        ''' <summary>
        ''' A Nothing or empty key gives False before ToUpper could be called on it.
        ''' </summary>
        Public Function CleExiste(ByVal Cle As String) As Boolean Implements ICoucheGroupeMSH.CleExiste
            If Cle = Nothing Then Return False
            Return Dictionary.Contains(Cle.ToUpper)
        End Function

#Region "Gestion Flux IGN..."
        ''' <summary>
        ''' Finds the first unused numbered key, e.g. with FLUX1 and FLUX2 present,
        ''' GetFreeGroupe("FLUX") tries FLUX1, FLUX2, then returns "FLUX3"; the check ignores case
        ''' through CleExiste.
        ''' </summary>
        Public Function GetFreeGroupe(ByVal Suffixe As String) As String
            Dim i As Integer = 1
            While CleExiste(Suffixe & i.ToString)
                i += 1
            End While
            Return Suffixe & i.ToString
        End Function

        Friend Sub OpenPathMIGetMSH() Implements ICoucheGroupeMSH.OpenPathMIGetMSH
            Dim DE As DictionaryEntry
            For Each DE In Me
                ' Each layer gets its own dictionary key.
                Me.Item(CType(DE.Key, String)).OpenPathMIGetMSH(CType(DE.Key, String))
            Next
        End Sub

        Friend Sub SavePathSELRAZO() Implements ICoucheGroupeMSH.SavePathSELRAZO
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).SavePathSELRAZO()
            Next
        End Sub

        Friend Sub SaveAs(ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheGroupeMSH.SaveAs
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).SaveAs(CType(DE.Key, String), ParentCarte, IsOpenPTS, IsReInitialise)
            Next
        End Sub

        ''' <summary>
        ''' Returns True only when the named layer exists and the user confirms the save dialog; the
        ''' layer is written as a .msh file through SauverMSH.
        ''' </summary>
        Friend Function EnregistrerGroupeSous(ByVal NomGr As String) As Boolean Implements ICoucheGroupeMSH.EnregistrerGroupeSous
            If Me.CleExiste(NomGr) Then
                Dim Gr As MyFlux = Me.Item(NomGr)
                If Not Gr Is Nothing Then
                    Dim mSave As New Windows.Forms.Librairies.SaveFile
                    mSave.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                    mSave.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
                    mSave.IsValideNameCouche = True
                    If mSave.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        Dim oPath As String = mSave.FileName.Substring(0, mSave.FileName.LastIndexOf("."))
                        Gr.SauverMSH(mSave.FileName)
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
#End Region

        Public Sub RecalculBounds()
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).RecalculBounds()
            Next
        End Sub
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection)
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).SetProjectionBeforeProjecting(Pr)
            Next
        End Sub

        ''' <summary>
        ''' Used by the dock manager to fetch the legend object; it reads the legend of the map's
        ''' mFlux group through oC.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return Me.oC.mFlux.mLegend
        End Function

        ''' <summary>
        ''' Does nothing without a map; the cached legend bitmap is removed first so the dock
        ''' manager draws it again from fresh entries.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            If oC Is Nothing Then Exit Sub
            If Me.Count > 0 Then
                Dim CName As String = "LEGENDE DES FLUX".ToUpper
                Me.oC.ListeBMP.Remove(CName)
                If Me.IsLegend Then
                    Me.mLegend.Calque = CName
                    ' Registers the legend with DrawLegende as its draw callback, so each redraw
                    ' of the dock rebuilds the entries from the current layers.
                    Me.oC.mDockManager.Add(Me.mLegend, New MyDockManager.DrawCallbackDelegate(AddressOf Me.DrawLegende), New MyDockManager.GetCalqueObject(AddressOf Me.GetCalqueLegendeObject))
                    Me.ReinitialisationLegende()
                    Me.oC.mDockManager.Redraw(Me.oC, Me.mLegend)
                Else
                    ' A hidden legend or an empty group removes the legend's calque from the dock.
                    Me.oC.mDockManager.Remove(Me.mLegend.Calque)
                End If
            Else
                Me.oC.mDockManager.Remove(Me.mLegend.Calque)
            End If
        End Sub
        Public Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
        End Sub

        Public Sub Draw(ByVal g As Graphics) Implements ICoucheGroupeMSH.Draw
            Dim DE As DictionaryEntry
            For Each DE In Me
                Item(CType(DE.Key, String)).Draw(g)
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the legend while keeping positions the user set: the old legend is cloned
        ''' first, then the new entry at index i takes PositionRelative from the old entry at the
        ''' same index.
        ''' </summary>
        Public Sub ReinitialisationLegende()
            If Me.IsLegend = False Then Exit Sub
            Dim i As Integer

            Dim Leg2 As MyLegends = mLegend.Clone

            i = 0
            Me.mLegend.Clear()
            Dim DE As DictionaryEntry
            Dim FL As MyFlux, Leg As MyLegend
            For Each DE In Me
                FL = DE.Value
                ' Empty layers get no entry and do not advance i, so positions pair up by the
                ' order of the non-empty layers during enumeration.
                If FL.Count > 0 Then
                    Leg = New MyLegend
                    ' The layer's own label wins; without one the upper-cased dictionary key is
                    ' shown.
                    If FL.LabelCouche <> "" Then
                        Leg.LabelValeur = FL.LabelCouche
                    Else
                        Leg.LabelValeur = CType(DE.Key, String)
                    End If
                    ' The sample symbol is a clone of the layer's first flux, but oFs is assigned
                    ' back to the original's value after cloning.
                    Leg.mFlu = CType(CType(DE.Value, MyFlux).Item(0).Clone, MyFlu)
                    Leg.mFlu.oFs = CType(DE.Value, MyFlux).Item(0).oFs
                    Dim Leg3 As MyLegend = Leg2.Item(i)
                    ' When the old legend gives Nothing for this index, the new entry keeps its
                    ' default position.
                    If Not Leg3 Is Nothing Then
                        Leg.PositionRelative = Leg3.PositionRelative
                    End If
                    mLegend.Add(Leg)
                    i += 1
                End If
            Next
        End Sub
        ''' <summary>
        ''' Entries are rebuilt before every draw, so the legend follows added, removed or emptied
        ''' layers with no separate refresh.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheGroupeMSH.DrawLegende
            If Me.IsLegend = False Then Exit Sub
            ReinitialisationLegende()
            If Me.mLegend.Count > 0 Then
                Me.mLegend.Draw(g)
            End If
        End Sub

#Region "Gestion Legende Flux..."
        ''' <summary>
        ''' Returns a point offset from the midpoint at right angles to the segment by a quarter of
        ''' its length; e.g. Pt1 (0,0) and Pt2 (4,0) give midpoint (2,0), mvt (-2,0) and result
        ''' (2,1).
        ''' </summary>
        Public Function GetPointMilieu(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As PointF
            Dim mvt As New PointF
            Dim moy As New PointF
            Dim AxeSymetrie As PointF
            moy = New PointF((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)
            mvt = New PointF(Pt1.X - moy.X, Pt1.Y - moy.Y)
            AxeSymetrie = New PointF(moy.X + 0.5 * mvt.Y, moy.Y - 0.5 * mvt.X)
            Return AxeSymetrie
        End Function

        ''' <summary>
        ''' With no layer hit, the function reaches its end and returns the Boolean default False.
        ''' </summary>
        Public Function IsOnLegend2(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim DE As DictionaryEntry
            For Each DE In Me
                Dim FS As MyFlux = Me.Item(CType(DE.Key, String))
                If FS.mInterval.mLegends.IsOnObject(x, y) Then Return True
            Next
        End Function

        ''' <summary>
        ''' Returns the first interval legend in enumeration order that contains the point, or
        ''' Nothing.
        ''' </summary>
        Public Function GetLegende2(ByVal x As Integer, ByVal y As Integer) As MyLegends
            Dim DE As DictionaryEntry
            For Each DE In Me
                Dim FS As MyFlux = Me.Item(CType(DE.Key, String))
                If FS.mInterval.mLegends.IsOnObject(x, y) Then Return FS.mInterval.mLegends
            Next
            Return Nothing
        End Function

        Public Function GetFluxLegende2(ByVal x As Integer, ByVal y As Integer) As MyFlux
            Dim DE As DictionaryEntry
            For Each DE In Me
                Dim FS As MyFlux = Me.Item(CType(DE.Key, String))
                If FS.mInterval.mLegends.IsOnObject(x, y) Then Return FS
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' A zero-sized rectangle means that no layer's interval legend is under the point.
        ''' </summary>
        Public Function GetFluxLegende2Bounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            Dim FS As MyFlux = GetFluxLegende2(x, y)
            If Not FS Is Nothing Then
                Return FS.mInterval.mLegends.GetBounds
            End If
            Return New Rectangle(0, 0, 0, 0)
        End Function
#End Region

#Region "Gestion Rapport..."
        ''' <summary>
        ''' Vérifie si un point est sur un rapport
        ''' </summary>
        Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' Checks every statistical report of every layer and stops at the first hit.
            Dim DE As DictionaryEntry
            For Each DE In Me
                Dim FS As MyFlux = Me.Item(CType(DE.Key, String))
                For Each RP As Couches.Rapports.MyRapportStatistique In FS.mRapportStat
                    If RP.IsOnRapport(x, y) Then Return True
                Next
            Next
            Return False
        End Function
        ''' <summary>
        ''' Retourne le rapport sous une position passée en paramètre
        ''' </summary>
        Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Couches.Rapports.MyRapportStatistique
            Dim DE As DictionaryEntry
            For Each DE In Me
                Dim FS As MyFlux = Me.Item(CType(DE.Key, String))
                Dim RP As Couches.Rapports.MyRapportStatistique = FS.mRapportStat.GetRapport(x, y)
                If Not RP Is Nothing Then Return RP
            Next
            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' The legend and each layer are cloned, but oC is shared; layers pass through Add, so
        ''' their NomCouche is set again from the key.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone, ICoucheGroupeMSH.Clone
            Dim N As New MyGroupesFlux
            N.mLegend = CType(Me.mLegend.Clone, MyLegends)
            N.oC = Me.oC
            N.IsLegend = Me.IsLegend
            N.IsDrawOnlyIntersect = Me.IsDrawOnlyIntersect
            N.mLabelCouche = Me.mLabelCouche

            Dim DE As DictionaryEntry
            For Each DE In Me
                N.Add(CType(DE.Key, String), CType(CType(DE.Value, MyFlux).Clone, MyFlux))
            Next
            Return N
        End Function

        ''' <summary>
        ''' Disposes the legend, then each layer; the entries stay in the dictionary.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose, ICoucheGroupeMSH.Dispose
            Me.mLegend.Dispose()
            Dim DE As DictionaryEntry
            For Each DE In Me
                CType(DE.Value, MyFlux).Dispose()
            Next
        End Sub

#Region "Serialisation..."
        ''' <summary>
        ''' Me.New() runs first so the legend defaults exist before MySerialiseur fills the fields
        ''' from info.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            Dim OBD As Object = Me
            MySerialiseur.SetValues(OBD, info, GetType(MyFlux), False, True)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData, ICoucheGroupeMSH.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyFlux), False, True)
        End Sub
#End Region

    End Class

End Namespace
