' Represents one polygon of a map layer: its rings are loaded on demand from the layer's MSH
' source file, then drawn with a fill and a border, labelled, hit-tested and merged with
' neighbouring polygons. mPts holds the rings (each MyPoint carries an mOp vertex array, and
' IsExclude marks a hole). OpenPTS reads the rings from the file and ClosePTS disposes them again,
' unless IsDessine marks a drawn shape whose points stay in memory. Label anchors, icons and
' merging all work from the ring with the most vertices, found by GetMajeurPointsIndex. Values,
' categories, label text and label filters read the parent layer's table row at
' IndexPostionDansFichier, while GetXML and the serialization constructor persist style and
' labels.
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Base
Imports SELRAZO.Config
Imports SELRAZO.Carte.Serialisation
Namespace Couches.Polygones
<Serializable(), VBA(False)> Public Class MyPolygone : Implements ICoucheItemMSH, SELRAZO.Carte.Base.Divers.IItemDiscretisable
    ''' <summary>
    ''' Serves two roles: it is the shape index passed to MSH.GetPoints, and it is the row passed to
    ''' the table's Cell and RecupLigneTexte. Row exposes it minus one.
    ''' </summary>
    Public IndexPostionDansFichier As Integer
    ''' <summary>
    ''' Starts True, so an item that SetValeur or SetCategorie never reached counts as missing. Both
    ''' methods reset it whenever they find no usable cell.
    ''' </summary>
    Public mIsMissing As Boolean = True
    Public mValeur As Double = 0
    Public mCategorie As String = "" 'Valeur souvent qualitative , ou catégorie d'aggregation
    Public ID As String 'Equivalent a enregistrement
    Public Width As Integer = 1
    ''' <summary>
    ''' Back is the fill and Bord is the border. The constructor turns the fill off and sets an
    ''' orange-red border of width 2.
    ''' </summary>
    Public mBack As New MyPathBackground(False)
    ''' <summary>
    ''' When set, DrawInterieur draws this symbol at the centre of the largest ring instead of
    ''' filling the paths.
    ''' </summary>
    Public mPuceSchema As SELRAZO.Utilities.Dessin.MyPuce
    Public Tension As Single = 0
    Public mEtiquettes As New MyEtiquettes
    ''' <summary>
    ''' For file-backed items it is filled by OpenPTS and disposed by ClosePTS. Outside such a pair
    ''' it can be empty, which GetPath and DrawEtiquette check before use.
    ''' </summary>
    Public mPts As New MyPoints
    Public Rect As New MyRectangleF
    Public Selected As Boolean = False
    <NonSerialized(), NonSerialisable()> Public mTempPts As New MyPoints
    ''' <summary>
    ''' Records whether OpenPTS is in effect, so DrawEtiquette can leave the points open or closed
    ''' as it found them.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mIsOpenPTS As Boolean
    ''' <summary>
    ''' Shape bounds, written through Bounds1 so that BoundsChanged fires. A width and height of
    ''' zero mean "not yet known", which OpenPTS and IsDrawable both test.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mBoundsForme As New MyRectangleF
    ''' <summary>
    ''' oP is the parent layer and oC the parent map, set through Parent and ParentCarte. Neither is
    ''' serialized, so both must be reassigned after loading or cloning before the item can draw,
    ''' write XML or read values.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public oP As MyPolygones
    <NonSerialized(), NonSerialisable()> Public oC As MyCartes
    ''' <summary>
    ''' Paths cached by OpenPath. They are released by ClosePTS (for file-backed items) and by
    ''' Dispose.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mPath() As System.Drawing.Drawing2D.GraphicsPath
    ''' <summary>
    ''' One flag shared by all labels of this polygon. The default property reads and writes it
    ''' regardless of the label name.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mIsVisibleEtiquette As Boolean = True
    Public mType As TypePolygone = TypePolygone.Polygone
    Public mGroupes As New MyStringArray
    ''' <summary>
    ''' True for shapes held only in mPts rather than in the source file. OpenPTS, ClosePTS and
    ''' RecalculBounds then never reload or dispose the points.
    ''' </summary>
    Public IsDessine As Boolean = False
    Public Sub New()
        mBack.Back.IsBack = False
        mBack.Back.IsDegrade = False
        mBack.Bord.Color1 = System.Drawing.Color.OrangeRed
        mBack.Bord.DWidth1 = 2
    End Sub
    ''' <summary>
    ''' Reads an optional Background node into mBack. Each Etiquette element is then matched to an
    ''' existing label by its Nom attribute and updated in place, so a label keeps its object
    ''' identity across loads.
    ''' </summary>
    Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Dim Temp As System.Xml.XPath.XPathNodeIterator
        Temp = It.Current.Select("Background")
        If Temp.MoveNext Then
            mBack.SetXML(Temp)
        End If
        Temp = It.Current.Select("Etiquettes")
        If Temp.MoveNext Then
            Dim ITLABEL As System.Xml.XPath.XPathNodeIterator = Temp.Current.Select("Etiquette")
            While ITLABEL.MoveNext
                Dim mKET As String = ITLABEL.Current.GetAttribute("Nom", "")
                If mEtiquettes.CleExiste(mKET) Then
                    Dim Etiquette As MyEtiquette = mEtiquettes(mKET)
                    Etiquette.SetXML(ITLABEL)
                Else
                    ' An unknown name gets a new MyPolygoneEtiquette, the type DrawEtiquette reads.
                    Dim Etiquette As New MyPolygoneEtiquette
                    Etiquette.mNom = mKET
                    Etiquette.SetXML(ITLABEL)
                    mEtiquettes.Add(mKET, Etiquette)
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' Writes a Polygone element indented by niveau tabs, with IsHeader prepending the XML
    ''' declaration. Background and labels are written in full only when the parent layer reports
    ''' them changed; an unchanged label becomes a bare element carrying just its escaped name,
    ''' which SetXML matches by name. This needs oP to be set.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String
        Dim t As New System.Text.StringBuilder
        Dim i As Integer, Sep As String = "", Sep2 As String
        For i = 1 To niveau
            Sep += ControlChars.Tab
        Next
        Sep2 = Sep & ControlChars.Tab
        If IsHeader Then
            t.Append("<?xml version='1.0' encoding='UTF-8'?>")
            t.Append(ControlChars.CrLf)
            t.Append(ControlChars.CrLf)
        End If
        t.Append(Sep & "<Polygone Index='" & Indice.ToString & "'>" & ControlChars.CrLf)
        If oP.HasBackgroundChanged(Me) Then
            t.Append(mBack.GetXML(False, niveau + 1))
        End If
        If mEtiquettes.Count > 0 Then
            MyXML.SetBaliseOuvre(t, niveau + 1, "Etiquettes")
            Dim De As System.Collections.IDictionaryEnumerator = mEtiquettes.GetEnumerator
            Dim DE2 As DictionaryEntry
            While De.MoveNext
                DE2 = De.Current
                Dim Etiquette As MyEtiquette = DE2.Value
                If oP.HasEtiquetteChanged(DE2.Key, Etiquette) Then
                    t.Append(Etiquette.GetXML(False, niveau + 2) & ControlChars.CrLf)
                Else
                    ' The indentation is Sep2 plus one tab, which is niveau+2 tabs, the same depth
                    ' as full labels. For example, niveau 1 gives three tabs.
                    t.Append(Sep2 & ControlChars.Tab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(Etiquette.mNom) & "' />" & ControlChars.CrLf)
                End If
            End While
            MyXML.SetBaliseFerme(t, niveau + 1, "Etiquettes")
        End If
        MyXML.SetBaliseFerme(t, niveau, "Polygone")
        Return t.ToString
    End Function
    Public Property Identifiant() As String
        Get
            Return ID
        End Get
        Set(ByVal Value As String)
            ID = Value
        End Set
    End Property
    Public Property ParentCarte() As MyCartes
        Get
            Return oC
        End Get
        Set(ByVal Value As MyCartes)
            oC = Value
        End Set
    End Property
    Public Property Parent() As ICoucheMSH
        Get
            Return oP
        End Get
        Set(ByVal Value As ICoucheMSH)
            oP = Value
        End Set
    End Property
    ''' <summary>
    ''' Backs the Me(ID) checks in IsOnEtiquette. The setter acts only for an existing label name,
    ''' and hiding a label also clears its REtiquette rectangle so it no longer counts for hit
    ''' tests.
    ''' </summary>
    Default Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
        Get
            Return mIsVisibleEtiquette
        End Get
        Set(ByVal Value As Boolean)
            If mEtiquettes.CleExiste(ID) Then
                If Value = False Then
                    mEtiquettes(ID).REtiquette = New RectangleF
                End If
                mIsVisibleEtiquette = Value
            End If
        End Set
    End Property
    Property IsOpenPTS() As Boolean
        Get
            Return mIsOpenPTS
        End Get
        Set(ByVal Value As Boolean)
            mIsOpenPTS = Value
        End Set
    End Property
    Overloads Property Categorie() As String
        Get
            Return mCategorie
        End Get
        Set(ByVal Value As String)
            mCategorie = Value
        End Set
    End Property
    Overloads Property Etiquettes() As MyEtiquettes
        Get
            Return mEtiquettes
        End Get
        Set(ByVal Value As MyEtiquettes)
            mEtiquettes = Value
        End Set
    End Property

    ''' <summary>
    ''' renvoi les bounds de la carte 
    ''' qui peut etre differente de la bounds de l'objet
    ''' </summary>
    Public ReadOnly Property Bounds() As MyRectangleF
        Get
            ' With no map attached, an empty rectangle is returned rather than Nothing.
            ' GetDrawablePath therefore still takes its clipped branch.
            If oC IsNot Nothing Then
                Return oC.Bounds
            End If
            Return New MyRectangleF
        End Get
    End Property
    Public Sub GetProprietesFrom(ByVal R As MyPathBackground)
        mBack.GetProprietesFromBackground(R)
    End Sub
    ''' <summary>
    ''' If no rings are loaded, they are opened just for this call and closed afterwards. The paths
    ''' are built before ClosePTS disposes the points, and the caller's open or closed state is left
    ''' as it was.
    ''' </summary>
    Function GetPath() As System.Drawing.Drawing2D.GraphicsPath()
        Dim MustClose As Boolean = False
        If mPts.Count = 0 Then
            OpenPTS()
            MustClose = True
        End If
        GetPath = mPts.GetPaths
        If MustClose Then ClosePTS()
    End Function
    ''' <summary>
    ''' Pairs each ring with the path at the same position. Outer rings are unioned and rings
    ''' flagged IsExclude are cut out. Order matters because an exclusion removes only area already
    ''' unioned by earlier rings. Rings with two or fewer vertices are skipped, and an exception on
    ''' one ring is swallowed so the others still contribute.
    ''' </summary>
    Function GetRegion(ByVal Pts As MyPoints, ByVal P() As System.Drawing.Drawing2D.GraphicsPath) As System.Drawing.Region
        Dim i As Integer
        Dim t As New System.Drawing.Region
        t.MakeEmpty()
        i = 0
        For Each Pt As MyPoint In Pts
            Try
                ' P may hold fewer paths than there are rings, so the index is bounds-checked.
                If i < P.Length AndAlso P(i) IsNot Nothing Then
                    If P(i).PointCount > 2 Then
                        If P(i).PathPoints.Length > 2 Then
                            If Pt.mOp.Length > 2 Then
                                If Pt.IsExclude Then
                                    t.Exclude(P(i))
                                Else
                                    t.Union(P(i))
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            i += 1
        Next
        Return t
    End Function
    ''' <summary>
    ''' Unions every path with more than two points, ignoring IsExclude. Each path is disposed after
    ''' use, and the caller owns the returned Region.
    ''' </summary>
    Function GetRegion() As System.Drawing.Region
        Dim i As Integer, P() As System.Drawing.Drawing2D.GraphicsPath
        P = GetPath()
        Dim t As New System.Drawing.Region
        t.MakeEmpty()
        For i = 0 To P.Length - 1 Step +1
            If P(i) IsNot Nothing AndAlso P(i).PointCount <> 0 Then
                If P(i).PathPoints.Length > 2 Then
                    t.Union(P(i))
                End If
            End If
            If P(i) IsNot Nothing Then P(i).Dispose()
        Next
        Return t
    End Function
    ''' <summary>
    ''' Converts the picture-box point to real coordinates and tests it ring by ring on the object
    ''' returned by mPts.Clone. A ring with more than 100 vertices is first simplified by
    ''' Douglas-Peucker with a tolerance of a tenth of its larger bounds side. For example, a ring
    ''' 50 wide and 20 tall gets a tolerance of 5.
    ''' </summary>
    Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
        Dim B As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
        IsOnObject = False
        Dim PTS As MyPoints = mPts.Clone
        Dim i As Integer
        For i = 0 To PTS.Count - 1
            If PTS(i).mOp.Length > 100 Then
                Dim AL2 As New System.Collections.Generic.List(Of MyTriPointArray)
                AL2.Add(PTS(i).mOp)
                Dim ret As MyRectangleF = PTS(i).mOp.Bounds
                Dim TL As Double = Math.Max(ret.Width, ret.Height) / 10
                Dim DP As New MyDouglasPeuker(AL2, TL)
                DP.Execute()
                PTS(i).mOp = DP.mArrayOpOut(0)
            End If
        Next
        ' Bounds is the map's bounds, so this first test only rejects points outside the map. A
        ' hit on any ring returns True, and IsExclude is not consulted.
        If Bounds.Contains(B) Then
            For i = 0 To PTS.Count - 1
                If PTS.Item(i).mOp.Bounds.Contains(B) Then
                    If PTS.Item(i).mOp.IsVisible(B) Then
                        Return True
                    End If
                End If
            Next
        End If
        Return IsOnObject
    End Function
    Public Function GetBounds() As MyRectangleF
        Return mPts.GetBounds
    End Function
    ''' <summary>
    ''' Same rectangle as GetBounds, converted by the map into picture-box coordinates.
    ''' </summary>
    Overloads Function GetCarteBounds() As SELRAZO.Parseur.GeoProjections.MyRectangleF
        Dim R As RectangleF = oC.GetBoundsPBoxFromReelCoordonnees(mPts.GetBounds)
        Return New MyRectangleF(R.X, R.Y, R.Width, R.Height)
    End Function
    ''' <summary>
    ''' Each formula mirrors coordinates about 0.5, so a point inside the 0..1 square stays inside
    ''' it. For example, Flip90 maps (0.2, 0.7) to (0.7, 0.8), and Flip180 maps it to (0.8, 0.3).
    ''' </summary>
    Sub Rotate(ByVal R As Fonctions.TypeRotation)
        Dim i As Integer, OldPt As MyTriPoint, k As Integer
        For i = 0 To mPts.Count - 1
            Dim Pt As MyPoint = mPts(i)
            For k = 0 To Pt.mOp.Length - 1
                OldPt = Pt.mOp.Item(k)
                Select Case R
                    Case Fonctions.TypeRotation.Flip90
                        Pt.mOp(k) = New MyTriPoint(OldPt.Y, 1 - OldPt.X)
                    Case Fonctions.TypeRotation.Flip180
                        Pt.mOp(k) = New MyTriPoint(1 - OldPt.X, 1 - OldPt.Y)
                    Case Fonctions.TypeRotation.Flip270
                        Pt.mOp(k) = New MyTriPoint(1 - OldPt.Y, OldPt.X)
                    Case Fonctions.TypeRotation.ReflectionVerticale
                        Pt.mOp(k) = New MyTriPoint(OldPt.X, 1 - OldPt.Y)
                    Case Fonctions.TypeRotation.ReflectionHorizontale
                        Pt.mOp(k) = New MyTriPoint(1 - OldPt.X, OldPt.Y)
                End Select
            Next
        Next
    End Sub
    Sub ChangeRapport(ByVal R As Double)
        mPts.ChangeRapport(R)
    End Sub
    Overloads Sub Translate(ByVal x As Double, ByVal y As Double)
        mPts.Translate(x, y)
    End Sub
    'Tente de regrouper 2 polygones si possible
    Function ReGroupe(ByVal C As MyPolygone) As Boolean
        ' When C lies inside this polygon, only C's ID is appended and no geometry changes. When
        ' this polygon lies inside C, False is returned so the caller can merge the other way
        ' round.
        If MyIntersection.IsInclus(Me, C) Then
            ID &= C.ID
            Return True
        ElseIf MyIntersection.IsInclus(C, Me) Then
            Return False
        Else
            ' Only the largest ring of each polygon takes part in the border fusion.
            Dim p0 As MyPoint = mPts.Item(GetMajeurPointsIndex), p2 As MyPoint = C.mPts.Item(C.GetMajeurPointsIndex)

            ' If the two largest rings do not intersect, the function reaches its end and returns
            ' the Boolean default, False.
            If MyIntersection.IsIntersect(p0, p2) Then
                Dim S As Regroupement.MySegments = New Regroupement.MySegments(p0.mOp, Me.ID)
                Dim S2 As Regroupement.MySegments = New Regroupement.MySegments(p2.mOp, C.ID)
                ' The segments of both rings are tagged with their owner's ID and fused.
                ' HasLimitrof reports whether the two rings share a border, and only then is
                ' geometry rewritten.
                Dim S3 As Regroupement.MySegments = S.Fusionne(S2)
                If S3.HasLimitrof Then

                    ' The chained outlines replace all of this polygon's rings. The old rings are
                    ' kept in AR so that its secondary rings can be re-added below.
                    Dim T As Regroupement.MyTabs = S3.Chainage.GetPointsFPolygones
                    Dim AR As MyPoints = mPts.Clone
                    mPts.Clear()
                    Dim i As Integer
                    For i = 0 To T.Count - 1
                        Dim NewPt As New MyPoint
                        NewPt.mOp = T.Item(i).Tab
                        ' mZone is renumbered as a running index, so the rings keep consecutive
                        ' zone numbers.
                        NewPt.mZone = mPts.Count
                        mPts.Add(NewPt)
                    Next
                    'Test inclusion interieur
                    If T.Count > 1 Then
                        Dim P(T.Count - 1) As Drawing2D.GraphicsPath, R(T.Count - 1) As Region
                        For i = 0 To T.Count - 1
                            P(i) = T(i).Tab.GetPath()
                            R(i) = New Region(P(i))
                        Next
                        Dim k As Integer
                        For i = 0 To R.Length - 2
                            For k = i + 1 To R.Length - 1
                                If k <> i Then
                                    If MyIntersection.IsInclus(R(i), P(k)) Then
                                        mPts(k).IsExclude = Not mPts(k).IsExclude
                                    End If
                                End If
                            Next
                        Next
                        For i = 0 To T.Count - 1
                            If P(i) IsNot Nothing Then P(i).Dispose()
                            R(i).Dispose()
                        Next
                    End If
                    ' Re-adds every ring of both polygons except each one's largest ring, since
                    ' that ring has been replaced by the merged outline. Each re-added ring is
                    ' renumbered through mZone.
                    Dim mAR As MyPoint
                    For i = 0 To AR.Count - 1
                        If i <> AR.GetMajeurPointsIndex Then
                            mAR = AR.Item(i).Clone
                            mAR.mZone = mPts.Count
                            mPts.Add(mAR)
                        End If
                    Next
                    For i = 0 To C.mPts.Count - 1
                        If i <> C.GetMajeurPointsIndex Then
                            mAR = C.mPts.Item(i).Clone
                            mAR.mZone = mPts.Count
                            mPts.Add(mAR)
                        End If
                    Next
                    ' IDs are concatenated, so merging "A" with "B" leaves "AB".
                    ID += C.ID
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Appends all of C's rings as extra zones with no geometric merge, and concatenates the IDs as
    ''' ReGroupe does.
    ''' </summary>
    Function ReGroupeAdd(ByVal C As MyPolygone)
        Dim i As Integer
        Dim mAR As MyPoint
        For i = 0 To C.mPts.Count - 1
            mAR = C.mPts.Item(i).Clone
            mAR.mZone = mPts.Count
            mPts.Add(mAR)
        Next
        ID += C.ID
    End Function
    ''' <summary>
    ''' Index is a zero-based attribute column, while Cell counts columns from 1, so Index 0 reads
    ''' column 1. If there is no table, or Index is out of range, ID is left unchanged, and read
    ''' errors are swallowed.
    ''' </summary>
    Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
        If Index > -1 AndAlso oP.TaSELRAZO IsNot Nothing AndAlso Index < oP.TaSELRAZO.VariablesAttributs().Count Then
            Try
                ID = oP.TaSELRAZO.Cell(Me.IndexPostionDansFichier, Index + 1)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Expands a macro using this item's table row: "&amp;name" becomes the value,
    ''' "&amp;label_name" becomes the label and "&amp;id" becomes ID, before
    ''' Fonctions.RemplaceFormat runs. Names are lowercased and String.Replace is case-sensitive, so
    ''' macros must use lowercase names. Because replacement is plain substring matching, the
    ''' variable order from TriVariablesLongueur decides the result when one name is a prefix of
    ''' another.
    ''' </summary>
    Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
        ' In VB a string equals Nothing when it is empty, so both Nothing and "" come back
        ' unchanged.
        If St = Nothing Then
            Return St
        End If
        Dim Temp As String
        Temp = St
        ' The substitution runs only when the row index does not exceed the table's N and the
        ' layer has Vars. Otherwise only "&id" is replaced.
        If oP IsNot Nothing AndAlso oP.TaSELRAZO IsNot Nothing AndAlso oP.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oP.Vars IsNot Nothing Then
            Dim i As Integer, J As Integer
            Dim L() As String = Me.oP.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
            Dim VS3 As SELRAZO.Carte.Base.Variables.MyVariables = oP.Vars.TriVariablesLongueur()
            VS3.SetValues(L, oP.TaSELRAZO.mVariables)
            For i = 0 To VS3.Count - 1
                If Temp = Nothing Then
                    Return Nothing
                End If
                Dim V As SELRAZO.Carte.Base.Variables.MyVariable = VS3(i)
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    If V.Valeur <> Nothing Then
                        ' Decimal commas become points, so a value printed as 3,5 is inserted as
                        ' 3.5.
                        Temp = Temp.Replace("&" & V.Nom.ToLower, V.Valeur.ToString.Replace(",", "."))
                    Else
                        Temp = Temp.Replace("&" & V.Nom.ToLower, "")
                        ' Once the text is reduced to empty, Nothing is returned instead of "".
                        If Temp = Nothing Then
                            Return Nothing
                        End If
                    End If
                    Temp = Temp.Replace("&label_" & V.Nom.ToLower, V.Label)
                Else
                    Temp = Temp.Replace("&" & V.Nom.ToLower, V.Valeur)
                    If Temp = Nothing Then
                        Return Nothing
                    End If
                    Temp = Temp.Replace("&label_" & V.Nom.ToLower, V.Label)
                End If
            Next
        End If
        Temp = Temp.Replace("&id", Me.ID)
        Temp = Fonctions.RemplaceFormat(Temp)

        Return Temp
    End Function

    ''' <summary>
    ''' Loads this row's values into the layer's Vars through SetValues and returns it. Returns
    ''' Nothing when there is no table, no Vars, or the row is beyond N.
    ''' </summary>
    Function GetVars() As Base.Variables.MyVariables Implements ICoucheItemMSH.GetVars
        GetVars = Nothing
        If oP IsNot Nothing AndAlso oP.TaSELRAZO IsNot Nothing AndAlso oP.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oP.Vars IsNot Nothing Then
            Dim L() As String = Me.oP.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
            Dim VS3 As SELRAZO.Carte.Base.Variables.MyVariables = oP.Vars
            VS3.SetValues(L, oP.TaSELRAZO.mVariables)
            Return VS3
        End If
    End Function

    Function GetVarsSup() As Base.Variables.MyVariables Implements ICoucheItemMSH.GetVarsSup
        GetVarsSup = Nothing
        Dim Vars As Base.Variables.MyVariables = GetVars()
        If Vars IsNot Nothing Then
            Return Vars.GetVarsSup
        End If
    End Function

    ''' <summary>
    ''' Handles a label's ResFiltre event by evaluating the filter expression against this row's
    ''' attributes. VB's True is -1, so the negation turns a numeric result of 1 into -1, which is
    ''' True; 0 stays False, and any non-zero result counts as True. A non-numeric result is False,
    ''' and with no table Resultat is left untouched.
    ''' </summary>
    Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
        If (oP IsNot Nothing) AndAlso (oP.TaSELRAZO IsNot Nothing) Then
            Dim PW As New SELRAZO.Parseur.ClasseParseur
            Dim LVW As SELRAZO.Parseur.MyVariables = oP.TaSELRAZO.VariablesAttributs
            Dim Lw() As String = oP.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
            LVW.SetValues(Lw)
            PW.PasseVariables(LVW, oP.TaSELRAZO.EncodeIN)

            PW.Phrase = Filtre
            PW.Calcule()
            If IsNumeric(PW.Resultat) Then
                Resultat = -CInt(PW.Resultat)
            Else
                Resultat = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Swallows any failure, for example when oP or its table is not set, and leaves the previous
    ''' value and missing flag in place.
    ''' </summary>
    Sub SetValeurIndex()
        Try
            SetValeur()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads column mValeurIndex+1 of this row, where an index of -1 means no value variable. A
    ''' numeric variable is parsed with CDbl into mValeur. A text variable of type C goes into
    ''' mCategorie. Any other type leaves every field untouched.
    ''' </summary>
    Sub SetValeur()
        If oP.mValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        If SELRAZO.Parseur.MyVariable.IsTypeNumeric(oP.Vars.Item(oP.mValeurIndex).mType) Then
            Dim St As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)
            ' An empty cell or a lone comma counts as missing. A cell that CDbl cannot parse under
            ' the current culture also ends up missing, with the value set to 0.
            If Not (St = Nothing Or St = ",") Then
                Try
                    mValeur = CDbl(St)
                    mIsMissing = False
                Catch ex As Exception
                    mValeur = 0
                    mIsMissing = True
                End Try
            Else
                mValeur = 0
                mIsMissing = True
            End If
        ElseIf oP.Vars(oP.mValeurIndex).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
            Dim St As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)
            If Not St = Nothing Then
                Try
                    mCategorie = St
                    mIsMissing = False
                    If mCategorie = "" Then
                        mIsMissing = True
                    End If
                Catch ex As Exception
                    mIsMissing = True
                End Try
            Else
                mIsMissing = True
            End If
        End If
    End Sub
    Sub SetCategorieIndex()
        Try
            SetCategorie()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the cell as text whatever the variable's type, for discretizing by category. A lone
    ''' comma in a numeric column is flagged missing but still stored in mCategorie. mValeur changes
    ''' only when the index is -1.
    ''' </summary>
    Sub SetCategorie()
        If oP.mValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        Dim St As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)
        If Not St = Nothing Then
            Try
                mCategorie = St
                mIsMissing = False
                If mCategorie = "" Then
                    mIsMissing = True
                    Exit Sub
                End If
                If (mCategorie = ",") And SELRAZO.Parseur.MyVariable.IsTypeNumeric(oP.Vars.Item(oP.mValeurIndex).mType) Then
                    mIsMissing = True
                End If
            Catch ex As Exception
                mIsMissing = True
            End Try
        Else
            mIsMissing = True
        End If
    End Sub
    ''' <summary>
    ''' Reloads the rings from the source file and resets the shape bounds, which raises
    ''' BoundsChanged. Drawn shapes are skipped. The points stay loaded afterwards, and load errors
    ''' are swallowed.
    ''' </summary>
    Public Sub RecalculBounds()
        If IsDessine Then Exit Sub
        If oP IsNot Nothing AndAlso IO.File.Exists(oP.FichierSourceMSH) Then
            Try
                mPts = oP.MSH.GetPoints(oP.FichierSourceMSH, IndexPostionDansFichier, oP.oC.OrigineBounds, SELRAZO.Carte.Formats.MSH.MyMSH.ShapesEnum.Polygon, oP.oC.mProjection, oP.oC.IsReflected)
                Bounds1 = mPts.GetBounds
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Marks the points open. A drawn shape recomputes its bounds from the points it already holds.
    ''' A file-backed shape reloads its rings using the map's origin bounds, projection and
    ''' reflection. It sets the bounds only while they are still 0x0, so BoundsChanged fires once.
    ''' </summary>
    Public Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS
        IsOpenPTS = True
        If IsDessine Then
            Bounds1 = mPts.GetBounds
        ElseIf oP IsNot Nothing AndAlso IO.File.Exists(oP.FichierSourceMSH) AndAlso oP.MSH IsNot Nothing Then
            Try
                mPts = oP.MSH.GetPoints(oP.FichierSourceMSH, IndexPostionDansFichier, oP.oC.OrigineBounds, SELRAZO.Carte.Formats.MSH.MyMSH.ShapesEnum.Polygon, oP.oC.mProjection, oP.oC.IsReflected)
                If mBoundsForme.Width = 0 And mBoundsForme.Height = 0 Then
                    Bounds1 = mPts.GetBounds
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' For file-backed items whose source file still exists, disposes the points, since they can be
    ''' reloaded, and releases cached paths. Drawn shapes return early and keep both points and
    ''' paths.
    ''' </summary>
    Public Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
        IsOpenPTS = False
        If IsDessine Then Exit Sub
        If oP IsNot Nothing AndAlso IO.File.Exists(oP.FichierSourceMSH) AndAlso mPts IsNot Nothing Then
            mPts.Dispose()
        End If
        If mPath IsNot Nothing Then
            Dim i As Integer
            For i = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then
                    mPath(i).Dispose()
                End If
            Next
            mPath = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Picks the ring with the most vertices, keeping the first one on a tie. For example, ring
    ''' lengths 5, 120 and 120 select index 1.
    ''' </summary>
    Public Function GetMajeurPoints() As MyTriPointArray

        Dim Index As Integer
        Dim Ecart As Integer = 0
        Dim i As Integer
        For i = 0 To mPts.Count - 1
            If mPts.Item(i).mOp.Length > Ecart Then
                Ecart = mPts.Item(i).mOp.Length
                Index = i
            End If
        Next
        Return mPts.Item(Index).mOp
    End Function
    ''' <summary>
    ''' Returns 0 when there are no rings or every ring is empty, so callers index the first ring in
    ''' that case.
    ''' </summary>
    Public Function GetMajeurPointsIndex() As Integer
        Dim Index As Integer = 0
        Dim Ecart As Integer = 0
        Dim i As Integer
        For i = 0 To mPts.Count - 1
            If mPts.Item(i).mOp.Length > Ecart Then
                Ecart = mPts.Item(i).mOp.Length
                Index = i
            End If
        Next
        Return Index
    End Function

    ''' <summary>
    ''' The cached paths stay owned by this item until ClosePTS or Dispose releases them.
    ''' </summary>
    Public Sub OpenPath() Implements ICoucheItemMSH.OpenPath
        mPath = GetPath()
    End Sub

    Friend Function IsBoundsOK() As Boolean
        Return mPts.IsBoundsOK()
    End Function
    Friend Function HasLowBounds() As Boolean
        Return mPts.HasLowBounds()
    End Function
    Public Function GetLowBounds() As Double
        Return mPts.GetLowBounds()
    End Function

    ''' <summary>
    ''' With a symbol set, only the symbol is drawn, at the centre of the largest ring. Otherwise
    ''' each path is filled with the background style.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As System.Drawing.Graphics, ByVal Paths() As System.Drawing.Drawing2D.GraphicsPath)

        Dim IsPointDraw As Boolean = False
        If mPuceSchema IsNot Nothing Then
            Dim index As Integer = mPts.GetMajeurPointsIndex()
            Dim mP As MyTriPoint = mPts(index).Center
            mPuceSchema.Draw(g, mP.X, mP.Y)
            IsPointDraw = True
        End If
        If Not IsPointDraw Then
            If Paths IsNot Nothing Then
                Dim i As Integer
                For i = 0 To Paths.Length - 1
                    mBack.Back.Draw(g, Paths(i))
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' The border is drawn whenever paths exist, even when a symbol is set. Its pen is scaled by
    ''' the map's stroke ratio, then by the reciprocal, so the stored style is unchanged after
    ''' drawing.
    ''' </summary>
    Public Sub DrawBordures(ByVal g As System.Drawing.Graphics, ByVal Paths() As System.Drawing.Drawing2D.GraphicsPath)

        Dim IsPointDraw As Boolean = False
        If mPuceSchema IsNot Nothing Then
            Dim index As Integer = mPts.GetMajeurPointsIndex()
            Dim mP As MyTriPoint = mPts(index).Center
            mPuceSchema.Draw(g, mP.X, mP.Y)
            IsPointDraw = True
        End If
        If Paths IsNot Nothing Then
            Dim CoefMode As Single = oC.GetTransformRapportTrait()
            mBack.Bord.Inflate(CoefMode)
            Dim i As Integer
            For i = 0 To Paths.Length - 1
                mBack.Bord.Draw(g, Paths(i), True)
            Next
            mBack.Bord.Inflate(1 / CoefMode)
        End If
    End Sub
    ''' <summary>
    ''' Builds the paths once, clipped to the map bounds, and shares them between fill and border,
    ''' so the border is painted over the fill.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics) Implements ICoucheItemMSH.Draw
        If oP Is Nothing Then
            Exit Sub
        End If
        Dim Paths() As Drawing2D.GraphicsPath = GetDrawablePath(Bounds)
        DrawInterieur(g, Paths)
        DrawBordures(g, Paths)
    End Sub
    Public Sub CalculeBounds()
        mPts.CalculeBounds()
    End Sub
    ''' <summary>
    ''' Renvoi les coordonnées du polygone en system.drawing
    ''' </summary>
    Friend Function GetDrawablePath(ByVal R As MyRectangleF) As Drawing2D.GraphicsPath()
        If R IsNot Nothing Then
            If mPts.Count = 0 Then
                Return Nothing
            End If
            Return mPts.GetDrawablePaths(R)
        Else
            GetDrawablePath = GetPath()
        End If

    End Function
    Friend Function GetDrawableExcludePath(ByVal R As MyRectangleF) As Drawing2D.GraphicsPath()
        If R IsNot Nothing Then
            If mPts.Count = 0 Then
                Return Nothing
            End If
            Return mPts.GetDrawableExcludePaths(R)
        Else
            GetDrawableExcludePath = GetPath()
        End If
    End Function

    Friend Function GetExcludePath() As Drawing2D.GraphicsPath()

        If mPts.Count = 0 Then
            Return Nothing
        End If


        Return mPts.GetExcludePaths



    End Function
    ''' <summary>
    ''' Paints a legend swatch as the rectangle R, with the same fill and border as the polygon. It
    ''' leaves high-quality smoothing set on g.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As RectangleF) Implements ICoucheItemMSH.DrawLegende
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim Paths As New System.Drawing.Drawing2D.GraphicsPath
        Paths.AddRectangle(R)
        mBack.Back.Draw(g, Paths)
        mBack.Bord.Draw(g, Paths, True)
        Paths.Dispose()
    End Sub
    ''' <summary>
    ''' Culls a file-backed shape only when its bounds are known and do not overlap the screen
    ''' rectangle. RectangleF.Intersect returns an empty rectangle when there is no overlap. Unknown
    ''' bounds, drawn shapes, and edge contact (which gives zero width but non-zero height) all
    ''' count as drawable.
    ''' </summary>
    Friend Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        If Not IsDessine AndAlso mBoundsForme IsNot Nothing Then
            If mBoundsForme.Width > 0 And mBoundsForme.Height > 0 Then
                Dim R2 As RectangleF = RectangleF.Intersect(mBoundsForme.ToRectangleF, RealScreenBounds)
                If R2.Width = 0 And R2.Height = 0 Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Public Sub DrawIcone(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As RectangleF)
        If Not IsDrawable(RealScreenBounds) Then Return
        DrawIcone(g)
    End Sub
    ''' <summary>
    ''' Opens the points for the icon and closes them afterwards.
    ''' </summary>
    Public Sub DrawIcone(ByVal g As System.Drawing.Graphics)
        OpenPTS()
        DrawIcone(g, mPts)
        ClosePTS()
    End Sub
    ''' <summary>
    ''' Places the icon at the centre of the bounding box of the largest ring's path. For example,
    ''' bounds (10, 20, 100, 40) give (60, 40). Degenerate rings with zero width or height get no
    ''' icon.
    ''' </summary>
    Public Sub DrawIcone(ByVal g As System.Drawing.Graphics, ByVal Pts As MyPoints)
        Dim ScreenRectangle As RectangleF = g.VisibleClipBounds
        If Pts IsNot Nothing Then
            Dim index As Integer = Pts.GetMajeurPointsIndex()
            Dim Path As Drawing2D.GraphicsPath = Pts(index).GetPath
            Dim R As RectangleF = Path.GetBounds
            If R.Width > 0 And R.Height > 0 Then
                mBack.Back.DrawIcone(g, R.X + R.Width / 2, R.Y + R.Height / 2, mBack)
            End If
            Path.Dispose()
        End If
    End Sub

    Public Sub DrawIcones(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF)
        If oP Is Nothing Then
            Exit Sub
        End If
        DrawIcones(g, Bounds, RealScreenBounds)
    End Sub

    ''' <summary>
    ''' R is not used; only the screen culling decides whether the icon is drawn.
    ''' </summary>
    Public Sub DrawIcones(ByVal g As System.Drawing.Graphics, ByVal R As MyRectangleF, ByVal RealScreenBounds As RectangleF)
        DrawIcone(g, RealScreenBounds)
    End Sub

    ''' <summary>
    ''' Anchors the label at the centre of the largest ring in picture-box coordinates and refreshes
    ''' Texte from the macro. An empty Region is returned when there is no layer, no text, the label
    ''' is hidden, or the anchor falls outside g.ClipBounds.
    ''' </summary>
    Public Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region

        If oP Is Nothing Then
            Return New Region
        End If
        Dim RM As RectangleF = g.ClipBounds
        Dim Etiquette As MyEtiquette = mEtiquettes(ID)
        If Etiquette IsNot Nothing Then
            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then
                Return New Region
            End If
            If Not Etiquette.IsAffiche Then
                Return New Region
            End If
            Dim Pts As Point
            Dim R2 As MyRectangleF = GetPBoxBoundsMajeur()
            ' The centre is converted to whole pixels. For example, R2 = (10, 20, 100, 40) gives
            ' (60, 40).
            Pts = New Point(R2.Left + R2.Width / 2, R2.Top + R2.Height / 2)
            Etiquette.PositionTemporaire = Pts
            Etiquette.mT.TaSELRAZO = oP.TaSELRAZO
            Etiquette.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
            Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
            If Etiquette.Texte <> "" Then
                If Not RM.Contains(Pts.X, Pts.Y) Then Return New Region
                Etiquette.SetRetiquette(g, Etiquette.Texte)
                Return Etiquette.mT.GetRegion(g, Pts.X, Pts.Y)
            End If
        End If

        Return New Region
    End Function
    ''' <summary>
    ''' Clears the previous label rectangle and culls off-screen shapes. It then runs the filter
    ''' with the handler attached only during AppliquerFiltre, so the result comes from this row.
    ''' Drawing passes True so the filter is not run a second time.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheItemMSH.DrawEtiquette
        Dim Etiquette As MyPolygoneEtiquette = mEtiquettes(ID)
        If Etiquette IsNot Nothing Then
            Etiquette.REtiquette = Nothing
            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Exit Sub
            If Not IsDrawable(RealScreenBounds) Then Return
            AddHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            Etiquette.mT.AppliquerFiltre()
            RemoveHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            If Not Etiquette.IsAffiche Then Exit Sub
            DrawEtiquette(g, ID, True)
        End If
    End Sub
    Function GetPBoxBoundsMajeur() As MyRectangleF
        If oP IsNot Nothing AndAlso mPts.Count > 0 Then
            Dim Pt As MyPoint = mPts.Item(GetMajeurPointsIndex)
            Dim RealBZ As RectangleF = oC.GetBoundsPBoxFromReelCoordonnees(Pt.GetBounds)
            Return New MyRectangleF(RealBZ.X, RealBZ.Y, RealBZ.Width, RealBZ.Height)
        End If
        Return New MyRectangleF
    End Function
    ''' <summary>
    ''' Points are opened only if they were closed and closed again only in that case, keeping the
    ''' caller's state. The font is swapped to the export font for drawing and then back to the
    ''' display font, so the label's stored font is left as the display font.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette
        If oP Is Nothing Then
            Exit Sub
        End If
        Dim Etiquette As MyPolygoneEtiquette = mEtiquettes(ID)
        If Etiquette IsNot Nothing Then
            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Exit Sub

            If Not IsFiltreApplied Then
                AddHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                Etiquette.mT.AppliquerFiltre()
                RemoveHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            End If
            If Not Etiquette.IsAffiche Then Exit Sub
            Dim IsOpenP As Boolean = IsOpenPTS 'Valeur d'originie des points
            If Not IsOpenP Then OpenPTS()
            Dim Pts As Point
            Dim mR As Rectangle = GetPBoxBoundsMajeur.ToRectangle
            Pts = New Point(mR.Left + mR.Width / 2, mR.Top + mR.Height / 2)
            Etiquette.PositionTemporaire = Pts
            Etiquette.mT.TaSELRAZO = oP.TaSELRAZO
            Etiquette.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
            Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
            If Etiquette.Texte <> "" Then
                Etiquette.F = SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(Etiquette.F)
                Etiquette.EpObjet = 0
                Etiquette.Draw(g, Pts.X, Pts.Y)
                Etiquette.F = SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(Etiquette.F)
            End If
            If Not IsOpenP Then ClosePTS()
        End If
    End Sub
    Public Function IsOnEtiquette(ByVal PositionSouris As System.Drawing.Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
        Dim DE As DictionaryEntry
        For Each DE In mEtiquettes
            If IsOnEtiquette(DE.Key, PositionSouris) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' A label counts only when it is shown, the shared visibility flag is on, it has macro text,
    ''' and the map's ListeBMP entry for it is visible.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As Boolean
        Dim Etiquette As IEtiquettes = mEtiquettes(ID)
        If Etiquette IsNot Nothing Then
            If Etiquette.IsAffiche AndAlso Me(Etiquette.ID) AndAlso Etiquette.MacroTexte <> Nothing AndAlso oC.ListeBMP(Etiquette.ID) IsNot Nothing AndAlso oC.ListeBMP(Etiquette.ID).IsVisible Then
                If Etiquette.IsOnEtiquette(PositionSouris) Then Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the first label under the mouse in the order the label dictionary enumerates.
    ''' </summary>
    Public Function GetEtiquette(ByVal PositionSouris As System.Drawing.Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
        Dim DE As DictionaryEntry
        For Each DE In mEtiquettes
            Dim Etiquette As IEtiquettes = DE.Value
            If IsOnEtiquette(DE.Key, PositionSouris) Then Return GetEtiquette(DE.Key, PositionSouris)
        Next
        Return Nothing
    End Function
    Public Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As IEtiquettes
        Dim mETI As IEtiquettes = mEtiquettes(ID)
        If mETI.IsAffiche AndAlso Me(mETI.ID) AndAlso mETI.MacroTexte <> Nothing AndAlso oC.ListeBMP(mETI.ID) IsNot Nothing AndAlso oC.ListeBMP(mETI.ID).IsVisible Then
            If mETI.IsOnEtiquette(PositionSouris) Then Return mETI
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies style, labels, groups, shape bounds and points through their own Clone methods. oP,
    ''' oC, mPath and the open state are not copied, so the clone needs Parent and ParentCarte
    ''' before it can draw or read values.
    ''' </summary>
    Function Clone() As Object Implements ICoucheItemMSH.Clone
        Dim NewItem As New MyPolygone
        NewItem.IndexPostionDansFichier = IndexPostionDansFichier
        NewItem.ID = ID
        NewItem.mValeur = mValeur
        NewItem.mCategorie = mCategorie
        NewItem.mIsMissing = mIsMissing
        NewItem.mBack = mBack.Clone
        If mPuceSchema IsNot Nothing Then NewItem.mPuceSchema = CType(mPuceSchema.Clone, MyPuce)
        NewItem.Width = Width
        NewItem.Tension = Tension
        NewItem.mType = mType
        NewItem.Rect = Rect
        NewItem.IsDessine = IsDessine
        NewItem.mEtiquettes = mEtiquettes.Clone
        NewItem.mBoundsForme = mBoundsForme.Clone
        NewItem.mGroupes = mGroupes.Clone
        If Not IsNothing(mPts) Then
            NewItem.mPts = mPts.Clone
        End If
        Return NewItem
    End Function
    ''' <summary>
    ''' Releases the cached paths, the symbol image, the group list and the points; labels are left
    ''' untouched.
    ''' </summary>
    Sub Dispose() Implements ICoucheItemMSH.Dispose
        If mPath IsNot Nothing Then
            Dim i As Integer
            For i = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then
                    mPath(i).Dispose()
                End If
            Next
            mPath = Nothing
        End If
        If mPuceSchema IsNot Nothing Then
            If mPuceSchema.mSymbol IsNot Nothing Then
                mPuceSchema.mSymbol.Dispose()
            End If
        End If
        mGroupes.Clear()
        If mPts IsNot Nothing Then
            mPts.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Runs the default constructor first so the style defaults exist, then lets MySerialiseur
    ''' overwrite the fields from info. GetObjectData writes them back through the same helper.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        Dim V As Object = Me
        MySerialiseur.SetValues(V, info)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MySerialiseur.GetValues(Me, info)
    End Sub
    Public Enum TypePolygone
        Rectangle
        Ellipse
        Polygone
        Courbe
    End Enum
    ''' <summary>
    ''' Lets classification set the category and missing flag directly, without reading the table.
    ''' </summary>
    Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements SELRAZO.Carte.Base.Divers.IItemDiscretisable.SetCategorie
        mCategorie = Value
        mIsMissing = IsMissing
    End Sub
    ReadOnly Property Row() As Integer
        Get
            Return IndexPostionDansFichier - 1
        End Get
    End Property

    ''' <summary>
    ''' Every assignment raises BoundsChanged, even when the value is unchanged, so subscribers
    ''' always see the latest shape bounds.
    ''' </summary>
    Private Property Bounds1() As MyRectangleF Implements SELRAZO.Parseur.GeoProjections.IQuadObject.Bounds
        Get
            Return mBoundsForme
        End Get
        Set(ByVal Value As MyRectangleF)
            mBoundsForme = Value
            RaiseEvent BoundsChanged(Me, New EventArgs)
        End Set
    End Property

    Public Event BoundsChanged(sender As Object, e As System.EventArgs) Implements SELRAZO.Parseur.GeoProjections.IQuadObject.BoundsChanged
End Class
End Namespace
