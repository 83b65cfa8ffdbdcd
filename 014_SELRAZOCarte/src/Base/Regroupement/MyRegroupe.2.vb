' Merges a selection of map zones, either MyCarte items of a MyCartes collection or MyPolygone
' items of a MyPolygones layer, into one zone, and can write the result as a new .msh shape file
' with its .selrazo attribute table. A dialog constructor or GetExecute fills the source
' collection and the selection. Execute_Carte or Execute_Poly then removes the selected zones from
' the collection, fuses their outlines into the first selected item and adds that item back. When
' saving is on, SauvegardeTableMSH runs before SauvegardeTableSELRAZO. A separate pairwise path
' (Regroupe_SansTri_Poly, ReGroupePoints, NettoyePointsZoneIncluses) finds neighbours through
' bounding boxes and records compared pairs in Comp. Wherever both are tested, the carte fields
' are checked before the polygon fields.
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Parseur
Imports System.Drawing
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports SELRAZO.Config.Index
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Segments

Namespace Base.Regroupement
''' <summary>
''' Holds one merge job: the source collection, the selection being merged, the result and the
''' output prefix, all shared by the methods below.
''' </summary>
Public Class MyRegroupe

    ''' <summary>
    ''' Output path without extension. It is empty when the dialog was cancelled or refused, and an
    ''' empty prefix stops Execute_Carte and Execute_Poly while IsWithSave is True.
    ''' </summary>
    Public Prefixe As String
    ''' <summary>
    ''' Keeps the RegroupeZonesEnUneSeule flag given to the dialog constructors; GetExecute always
    ''' sets it to True.
    ''' </summary>
    Public IsConnexe As Boolean = False
    ''' <summary>
    ''' Set to True only after Execute_Carte or Execute_Poly has finished its merge, including any
    ''' save.
    ''' </summary>
    Public IsCreated As Boolean = False
    ''' <summary>
    ''' True for the dialog constructors and False for the empty one. It decides whether the merged
    ''' result is written to disk and whether an empty Prefixe blocks the merge.
    ''' </summary>
    Public IsWithSave As Boolean = False
    ''' <summary>
    ''' Remembers pairs of labels already compared, so ReGroupePoints and Regroupe_SansTri_Poly skip
    ''' pairs already tried. Only Regroupe_SansTri_Poly resets it.
    ''' </summary>
    Private Comp As New MyRegroupeCompares
    Private IX As MyIndex
    Private TaIX As MyTable
    ''' <summary>
    ''' Raised by Regroupe_SansTri_Poly with the number of zones still queued, counted before the
    ''' current one is taken off.
    ''' </summary>
    Public Event nbZonesRestantes(ByVal Nb As Integer)

    ''' <summary>
    ''' Merges the selected cartes of Cs and saves them under a name the user picks. The merge runs
    ''' inside the constructor, and only after a valid name is chosen.
    ''' </summary>
    Public Sub New(ByVal Cs As MyCartes, ByVal SelectedIDs As MyRowIDArray, ByVal RegroupeZonesEnUneSeule As Boolean)
        Dim II As Integer
        OldCS = Cs
        OldCSToRegroupe = New MyCartes
        ' Selected items are cloned, so the merge reshapes copies in OldCSToRegroupe.
        For II = 0 To SelectedIDs.Count - 1
            Me.OldCSToRegroupe.Add(Cs(SelectedIDs(II)).Clone, False)
        Next
        ' Builds the ID index of the selection copy, kept separate from the index of Cs.
        Me.OldCSToRegroupe.ConstruitIDIndex()
        Me.IsConnexe = RegroupeZonesEnUneSeule
        Me.IsWithSave = True
        Dim s As New SELRAZO.Windows.Forms.Librairies.SaveFile
        With s
            .InitialDirectory = SELRAZO.Config.CONFIG.GENERAL.LastDirectoryVisited
            .Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            .IsValideNameCouche = True
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' "C:\dir\zone.msh" gives the prefix "C:\dir\zone". Both the shape file and the
                ' ".selrazo" table are written from this prefix.
                Me.Prefixe = .FileName.Substring(0, .FileName.LastIndexOf("."))
                ' The comparison ignores case: choosing the prefix of the table already shown, for
                ' example "C:\dir\zone" when the table is "c:\dir\ZONE.selrazo", is refused.
                If Me.Prefixe.ToUpper & ".SELRAZO" = Cs.TaSELRAZO.Fichier.ToUpper Then
                    ' Clearing the prefix marks the job as not run, so later calls to
                    ' Execute_Carte with IsWithSave still True return at once.
                    Prefixe = ""
                    MsgBox("Vous devez choisir un nom de fond de carte différent de celui affiché.", MsgBoxStyle.Information, "Avertissement")
                Else
                    Execute_Carte()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same as the carte constructor, but for a polygon layer. No ID index is built for the cloned
    ''' selection, and the merge goes through Execute_Poly.
    ''' </summary>
    Public Sub New(ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones, ByVal SelectedIDs As MyRowIDArray, ByVal RegroupeZonesEnUneSeule As Boolean)
        Dim II As Integer
        OldPS = Ps
        OldPSToRegroupe = New SELRAZO.Carte.Couches.Polygones.MyPolygones
        For II = 0 To SelectedIDs.Count - 1
            Me.OldPSToRegroupe.Add(CType(Ps(SelectedIDs(II)).Clone, SELRAZO.Carte.Couches.Polygones.MyPolygone))
        Next
        Me.IsConnexe = RegroupeZonesEnUneSeule
        Me.IsWithSave = True
        Dim s As New SELRAZO.Windows.Forms.Librairies.SaveFile
        With s
            .InitialDirectory = SELRAZO.Config.CONFIG.GENERAL.LastDirectoryVisited
            .Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            .IsValideNameCouche = True
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.Prefixe = .FileName.Substring(0, .FileName.LastIndexOf("."))
                If Me.Prefixe.ToUpper & ".SELRAZO" = Ps.TaSELRAZO.Fichier.ToUpper Then
                    Prefixe = ""
                    MsgBox("Vous devez choisir un nom de fond de carte différent de celui affiché.", MsgBoxStyle.Information, "Avertissement")
                Else
                    Execute_Poly()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Used before GetExecute. With IsWithSave False the merge runs in memory only and no dialog is
    ''' shown.
    ''' </summary>
    Public Sub New()
        Me.IsWithSave = False
    End Sub

    ''' <summary>
    ''' Merges all of CsToRegroupe without saving (when built with New()) and returns the resulting
    ''' collection. CsToRegroupe itself becomes the working selection and is not cloned.
    ''' </summary>
    Public Function GetExecute(ByRef Cs As MyCartes, ByVal CsToRegroupe As MyCartes) As MyCartes
        OldCS = Cs
        OldCSToRegroupe = CsToRegroupe
        ' Keeps references to the selected items, because Execute_Carte removes all but the first
        ' from OldCSToRegroupe and then sets it to Nothing.
        Dim NewCSToRegroupes As New MyCartes
        For II As Integer = 0 To CsToRegroupe.Count - 1
            NewCSToRegroupes.Add(CsToRegroupe(II), False)
        Next
        IsConnexe = True
        ' "And" evaluates both operands, so Execute_Carte always runs here, even when NewCS is
        ' checked afterwards.
        If Execute_Carte() And NewCS IsNot Nothing Then
            Return NewCS
        Else
            ' When the merge reports failure, each original item is put back into NewCS, replacing
            ' any item with the same ID, so the result still holds the original zones.
            For II As Integer = 0 To NewCSToRegroupes.Count - 1
                Dim C As MyCarte = NewCSToRegroupes(II)
                If NewCS.IDExiste(C.ID) Then NewCS.Remove(C.ID, False)
                NewCS.Add(C, True)
            Next
            Return NewCS
        End If
    End Function

    ''' <summary>
    ''' Polygon form of GetExecute. It works the same way and clears its temporary list of
    ''' references before returning.
    ''' </summary>
    Public Function GetExecute(ByRef Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones, ByVal PsToRegroupe As SELRAZO.Carte.Couches.Polygones.MyPolygones) As SELRAZO.Carte.Couches.Polygones.MyPolygones
        OldPS = Ps
        OldPSToRegroupe = PsToRegroupe
        Dim NewPSToRegroupes As New SELRAZO.Carte.Couches.Polygones.MyPolygones
        For II As Integer = 0 To PsToRegroupe.Count - 1
            NewPSToRegroupes.Add(PsToRegroupe(II))
        Next
        IsConnexe = True
        If Execute_Poly() And NewPS IsNot Nothing Then
            NewPSToRegroupes.Clear()
            Return NewPS
        Else
            For II As Integer = 0 To NewPSToRegroupes.Count - 1
                Dim P As SELRAZO.Carte.Couches.Polygones.MyPolygone = NewPSToRegroupes(II)
                If NewPS.ItemExiste(P.ID) Then NewPS.Remove(P.ID)
                NewPS.Add(P)
            Next
            NewPSToRegroupes.Clear()
            Return NewPS
        End If
    End Function

#Region "Carte"

#Region "Regroupements non connexes"
    ''' <summary>
    ''' Maps each part of a carte to its bounding box under the label "ID&lt;index&gt;", for example
    ''' "ID0", "ID1". A part with no point array gets an empty rectangle, so it keeps its label
    ''' while matching as little as possible.
    ''' </summary>
    Private Function GetArrayBounds(ByVal C As MyCarte) As HashtableMyRectangleF
        GetArrayBounds = New HashtableMyRectangleF
        For I As Integer = 0 To C.mPts.Count - 1
            If C.mPts(I).mOp IsNot Nothing Then
                GetArrayBounds.Add("ID" & I.ToString, C.mPts(I).GetBounds)
            Else
                GetArrayBounds.Add("ID" & I.ToString, New MyRectangleF)
            End If
        Next
    End Function
    ''' <summary>
    ''' Polygon form: each part's box is computed with GetBoundsFromPCT against
    ''' OldPS.oC.OrigineBounds, so OldPS must be set before this is called. A Nothing part gets an
    ''' empty rectangle.
    ''' </summary>
    Private Function GetArrayBounds(ByVal P As SELRAZO.Carte.Couches.Polygones.MyPolygone) As HashtableMyRectangleF
        GetArrayBounds = New HashtableMyRectangleF
        For I As Integer = 0 To P.mPts.Count - 1
            If P.mPts(I) IsNot Nothing Then
                GetArrayBounds.Add("ID" & I.ToString, P.mPts(I).GetBoundsFromPCT(OldPS.oC.OrigineBounds))
            Else
                GetArrayBounds.Add("ID" & I.ToString, New MyRectangleF)
            End If
        Next
    End Function

    ''' <summary>
    ''' Maps each selected item to its bounding box, using the cartes selection when present and
    ''' otherwise the polygon selection. Returns an empty table when neither is set.
    ''' </summary>
    Private Function GetArrayBounds() As HashtableMyRectangleF
        GetArrayBounds = New HashtableMyRectangleF
        Dim C As MyCarte
        Dim R As MyRectangleF
        If OldCSToRegroupe IsNot Nothing Then
            For I As Integer = 0 To OldCSToRegroupe.Count - 1
                C = OldCSToRegroupe(I)
                R = C.mPts.GetBounds
                ' The item's own ID is overwritten with "ID<index>", so after this call the
                ' selection items carry these labels instead of their former IDs.
                C.ID = "ID" & I.ToString
                GetArrayBounds.Add(C.ID, R)
            Next
        ElseIf OldPSToRegroupe IsNot Nothing Then
            Dim P As SELRAZO.Carte.Couches.Polygones.MyPolygone
            Dim Rp As GeoProjections.MyRectangleF
            For I As Integer = 0 To OldPSToRegroupe.Count - 1
                P = OldPSToRegroupe.Item(I)
                Rp = P.GetBounds
                P.ID = "ID" & I.ToString
                GetArrayBounds.Add(P.ID, Rp)
            Next
        End If
    End Function
    ''' <summary>
    ''' Returns the keys of H whose rectangle overlaps R1. The key of R1 itself is included when R1
    ''' is stored in H.
    ''' </summary>
    Private Function GetListeIDIntersect(ByVal R1 As GeoProjections.MyRectangleF, ByVal H As HashtableMyRectangleF) As ArrayList
        Dim R2, R As MyRectangleF
        Dim ID As String
        GetListeIDIntersect = New ArrayList
        Dim e1 As IDictionaryEnumerator = H.GetEnumerator
        Dim ent1 As DictionaryEntry
        While e1.MoveNext
            ent1 = CType(e1.Current, DictionaryEntry)
            ID = CType(ent1.Key, String)
            R2 = CType(ent1.Value, MyRectangleF)
            R = MyRectangleF.Intersect(R1, R2)
            ' A match needs a positive width or a positive height, not both. Boxes that touch
            ' along a vertical edge still match, for example an intersection 0 wide and 5 high.
            If R.Width > 0 Or R.Height > 0 Then
                GetListeIDIntersect.Add(ID)
            End If
        End While
    End Function

    ''' <summary>
    ''' Removes from the polygon every part whose outline lies inside another part, comparing each
    ''' pair of parts once. Parts with two points or fewer are never tested or removed.
    ''' </summary>
    Friend Function NettoyePointsZoneIncluses(ByVal P As SELRAZO.Carte.Couches.Polygones.MyPolygone) As SELRAZO.Carte.Couches.Polygones.MyPolygone
        Dim L As New ArrayList
        Dim P1, P2 As MyPoint
        For I As Integer = 0 To P.mPts.Count - 2
            P1 = P.mPts(I)
            ' A part already marked for removal is not used again as the containing part.
            If P1.mOp.Length > 2 AndAlso Not L.Contains(P1.mZone) Then
                For J As Integer = I + 1 To P.mPts.Count - 1
                    P2 = P.mPts(J)
                    If P2.mOp.Length > 2 AndAlso Not L.Contains(P2.mZone) Then
                        ' The inner part's zone is marked. When P1 itself is found inside P2, P1
                        ' is marked and its inner loop stops, because a removed part needs no more
                        ' comparisons.
                        If P1.IsInclude(P2) Then
                            L.Add(P2.mZone)
                        ElseIf P2.IsInclude(P1) Then
                            L.Add(P1.mZone)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        ' Removal is done by zone, and only for zones still present, so a zone marked twice is
        ' removed only once.
        For I As Integer = 0 To L.Count - 1
            If P.mPts.ZoneExiste(CType(L(I), String)) Then P.mPts.Remove(L(I))
        Next
        Return P
    End Function

    ''' <summary>
    ''' Fuses the parts of one polygon that overlap or share borders. It walks the parts from last
    ''' to first, and each part's bounding box selects which other parts are candidates. A pair is
    ''' fused only when both are outer parts or both are exclusions. Box labels and IDNames are
    ''' merged and removed in step with Poly.mPts.
    ''' </summary>
    Public Function ReGroupePoints(ByVal Poly As SELRAZO.Carte.Couches.Polygones.MyPolygone) As SELRAZO.Carte.Couches.Polygones.MyPolygone
        ' A polygon with one part has nothing to fuse.
        If Poly.mPts.Count = 1 Then Return Poly
        Dim B As Boolean = False
        Dim IDNames As New ArrayList
        Dim AB As HashtableMyRectangleF = GetArrayBounds(Poly)
        Dim I As Integer
        Dim CompPoints As New MyRegroupeCompares
        For I = 0 To Poly.mPts.Count - 1
            IDNames.Add("ID" & I.ToString)
        Next
        ' Walking from the end means that removing a part at a higher index leaves the lower
        ' indexes still to visit unchanged.
        I = Poly.mPts.Count - 1
        While I > -1 And Poly.mPts.Count > 1
            If I > Poly.mPts.Count - 1 Then I = Poly.mPts.Count - 1
            Dim IDlist As New ArrayList
            ' If IDNames(I) has no box in AB, the lookup fails, IDlist stays empty and this part
            ' is only stepped past.
            Try
                IDlist = GetListeIDIntersect(AB(IDNames(I)), AB)
            Catch ex As Exception
            End Try
            B = False
            For J As Integer = 0 To IDlist.Count - 1
                If Poly.mPts.Count = 1 Then Exit For
                If I <= IDNames.Count - 1 Then
                    ' Pairs already present in Comp are skipped. The candidate list also holds the
                    ' part's own label, which the test I <> K below rejects.
                    If Not Comp.IsAlreadyCompared(IDNames(I), IDlist(J)) Then
                        ' Labels are "ID<n>" or, after merges, chains such as "ID3ID5". S is the
                        ' first number in the label: "ID3ID5" becomes "3ID5", is cut at "ID", and
                        ' gives S = "3". K is the label's current position in IDNames.
                        Dim S As String = CType(IDlist(J), String).Substring(2)
                        If S.IndexOf("ID") > 0 Then S = S.Substring(0, S.IndexOf("ID"))
                        Dim K As Integer = IDNames.IndexOf(IDlist(J))
                        Try
                            If I <> K Then
                                Dim P0 As MyPoint = Poly.mPts(I)
                                Dim P1 As MyPoint = Poly.mPts(K)
                                ' An outer part is never fused with an exclusion: both IsExclude
                                ' flags must match.
                                If P0 IsNot Nothing And P1 IsNot Nothing AndAlso P0.IsExclude = P1.IsExclude Then
                                    Dim S0 As New MySegments(P0.mOp, "A")
                                    Dim S1 As New MySegments(P1.mOp, "B")
                                    Dim S0S1 As MySegments = S0.Fusionne(S1)
                                    ' The pair is changed only when the fused segment set reports
                                    ' HasLimitrof; otherwise both parts stay as they are.
                                    If S0S1.HasLimitrof Then
                                        If S0S1.Count = 0 Then
                                            If K > I Then
                                                AB.Remove(IDNames(K))
                                                IDNames.RemoveAt(K)
                                                Poly.mPts.Remove(K)
                                                I = K - 1
                                            Else
                                                AB.Remove(IDNames(I))
                                                IDNames.RemoveAt(I)
                                                Poly.mPts.Remove(I)
                                                I = I - 1
                                                B = True
                                            End If
                                        Else
                                            ' Chains the fused segments into closed rings; the
                                            ' number of rings chooses how the pair is rewritten.
                                            Dim T As MyTabs = S0S1.Chainage.GetPointsFPolygones
                                            ' One ring: the part at the lower index takes the ring
                                            ' and the other part is removed. Its label is
                                            ' appended, so "ID2" and "ID7" become "ID2ID7", with
                                            ' the union of both boxes.
                                            If T.Count = 1 Then
                                                If K > I Then
                                                    P0.mOp = T(0).Tab
                                                    Poly.mPts.Remove(K)
                                                    ' The merged box is stored under the joined label,
                                                    ' for example "ID2" + "ID7" = "ID2ID7". Later
                                                    ' lookups of K then find it at the kept index.
                                                    AB.Add(IDNames(I) + IDNames(K), GeoProjections.MyRectangleF.Union(AB(IDNames(I)), AB(IDNames(K))))
                                                    AB.Remove(IDNames(I))
                                                    AB.Remove(IDNames(K))
                                                    IDNames(I) += IDNames(K)
                                                    IDNames.RemoveAt(K)
                                                    I = K - 1
                                                Else
                                                    P1.mOp = T(0).Tab
                                                    Poly.mPts.Remove(I)
                                                    AB.Add(IDNames(K) + IDNames(I), GeoProjections.MyRectangleF.Union(AB(IDNames(I)), AB(IDNames(K))))
                                                    AB.Remove(IDNames(I))
                                                    AB.Remove(IDNames(K))
                                                    IDNames(K) += IDNames(I)
                                                    IDNames.RemoveAt(I)
                                                    I = I - 1
                                                End If
                                                B = True
                                            ElseIf T.Count = 2 Then
                                                Dim TZT(1) As Region
                                                Dim TZ(1) As Drawing2D.GraphicsPath
                                                Dim IT As Integer
                                                For IT = 0 To 1
                                                    TZ(IT) = CType(T(IT).Tab.GetPath, Drawing2D.GraphicsPath)
                                                    TZT(IT) = New Region(TZ(IT))
                                                Next
                                                If MyIntersection.IsInclus(TZT(0), CType(TZ(1), Drawing2D.GraphicsPath)) Then
                                                    If Poly.mPts(I).IsExclude Then
                                                        Poly.mPts(I).mOp = T(0).Tab
                                                        Poly.mPts(I).IsExclude = True
                                                        Poly.mPts(K).mOp = T(1).Tab
                                                        Poly.mPts(K).IsExclude = False
                                                    Else
                                                        Poly.mPts(I).mOp = T(0).Tab
                                                        Poly.mPts(I).IsExclude = False
                                                        Poly.mPts(K).mOp = T(1).Tab
                                                        Poly.mPts(K).IsExclude = True
                                                    End If
                                                ElseIf MyIntersection.IsInclus(TZT(1), CType(TZ(0), Drawing2D.GraphicsPath)) Then
                                                    If Poly.mPts(I).IsExclude Then
                                                        Poly.mPts(I).mOp = T(0).Tab
                                                        Poly.mPts(I).IsExclude = False
                                                        Poly.mPts(K).mOp = T(1).Tab
                                                        Poly.mPts(K).IsExclude = True
                                                    Else
                                                        Poly.mPts(I).mOp = T(0).Tab
                                                        Poly.mPts(I).IsExclude = True
                                                        Poly.mPts(K).mOp = T(1).Tab
                                                        Poly.mPts(K).IsExclude = False
                                                    End If
                                                End If
                                                ' The temporary paths and regions are disposed of
                                                ' here. They are not disposed when an exception
                                                ' occurs earlier in the Try block.
                                                For IT = 0 To 1
                                                    TZT(IT).Dispose()
                                                    TZ(IT).Dispose()
                                                Next
                                                ' The part count is unchanged, so the walk goes on
                                                ' to the next lower index.
                                                B = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        Comp.Add(IDNames(I), IDlist(J))
                    End If
                End If
            Next
            ' A pass that removed nothing at or below I, or that only rewrote two rings, moves to
            ' the next lower part.
            If Not B Then I -= 1
        End While
        Return Poly
    End Function

    ''' <summary>
    ''' Same inclusion cleanup as the polygon form, applied to the parts of a carte. Parts with two
    ''' points or fewer are again left untouched.
    ''' </summary>
    Friend Function NettoyePointsZoneIncluses(ByVal C As MyCarte) As MyCarte
        Dim L As New ArrayList
        Dim P1, P2 As MyPoint
        For I As Integer = 0 To C.mPts.Count - 2
            P1 = C.mPts(I)
            If P1.mOp.Length > 2 AndAlso Not L.Contains(P1.mZone) Then
                For J As Integer = I + 1 To C.mPts.Count - 1
                    P2 = C.mPts(J)
                    If P2.mOp.Length > 2 AndAlso Not L.Contains(P2.mZone) Then
                        If P1.IsInclude(P2) Then
                            L.Add(P2.mZone)
                        ElseIf P2.IsInclude(P1) Then
                            L.Add(P1.mZone)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        For I As Integer = 0 To L.Count - 1
            If C.mPts.ZoneExiste(L(I)) Then C.mPts.Remove(L(I))
        Next
        Return C
    End Function

    ''' <summary>
    ''' Carte form of the part fusion. The boxes come from GetArrayBounds(C), and the partner index
    ''' is read from the label text instead of being looked up in IDNames.
    ''' </summary>
    Public Function ReGroupePoints(ByVal C As MyCarte) As MyCarte
        If C.mPts.Count = 1 Then Return C
        Dim B As Boolean = False
        Dim IDNames As New ArrayList
        Dim AB As HashtableMyRectangleF = GetArrayBounds(C)
        Dim I As Integer
        Dim CompPoints As New MyRegroupeCompares
        For I = 0 To C.mPts.Count - 1
            IDNames.Add("ID" & I.ToString)
        Next
        I = C.mPts.Count - 1
        While I > -1 And C.mPts.Count > 1
            If I > C.mPts.Count - 1 Then I = C.mPts.Count - 1
            Dim IDlist As New ArrayList
            Try
                IDlist = GetListeIDIntersect(AB(IDNames(I)), AB)
            Catch ex As Exception
            End Try
            B = False
            For J As Integer = 0 To IDlist.Count - 1
                If C.mPts.Count = 1 Then Exit For
                If I <= IDNames.Count - 1 Then
                    If Not Comp.IsAlreadyCompared(IDNames(I), IDlist(J)) Then
                        Dim S As String = CType(IDlist(J), String).Substring(2)
                        If S.IndexOf("ID") > 0 Then S = S.Substring(0, S.IndexOf("ID"))
                        ' K is the first number of the label, used directly as an index into
                        ' C.mPts. For example, "ID3ID5" gives S = "3" and K = 3, whatever position
                        ' that label now holds in IDNames.
                        Dim K As Integer = CType(S, Integer)
                        Try
                            If I <> K Then
                                Dim P0 As MyPoint = C.mPts(I)
                                Dim P1 As MyPoint = C.mPts(K)
                                If P0 IsNot Nothing And P1 IsNot Nothing AndAlso P0.IsExclude = P1.IsExclude Then
                                    Dim S0 As New MySegments(P0.mOp, "A")
                                    Dim S1 As New MySegments(P1.mOp, "B")
                                    Dim S0S1 As MySegments = S0.Fusionne(S1)
                                    If S0S1.HasLimitrof Then
                                        If S0S1.Count = 0 Then
                                            If K > I Then
                                                AB.Remove(IDNames(K))
                                                IDNames.RemoveAt(K)
                                                C.mPts.Remove(K)
                                                I = K - 1
                                            Else
                                                AB.Remove(IDNames(I))
                                                IDNames.RemoveAt(I)
                                                C.mPts.Remove(I)
                                                I = I - 1
                                                B = True
                                            End If
                                        Else
                                            Dim T As MyTabs = S0S1.Chainage.GetPointsFPolygones
                                            If T.Count = 1 Then
                                                If K > I Then
                                                    P0.mOp = T(0).Tab
                                                    C.mPts.Remove(K)
                                                    AB.Add(IDNames(I) + IDNames(K), GeoProjections.MyRectangleF.Union(AB(IDNames(I)), AB(IDNames(K))))
                                                    AB.Remove(IDNames(I))
                                                    AB.Remove(IDNames(K))
                                                    IDNames(I) += IDNames(K)
                                                    IDNames.RemoveAt(K)
                                                    I = K - 1
                                                Else
                                                    P1.mOp = T(0).Tab
                                                    C.mPts.Remove(I)
                                                    AB.Add(IDNames(K) + IDNames(I), GeoProjections.MyRectangleF.Union(AB(IDNames(I)), AB(IDNames(K))))
                                                    AB.Remove(IDNames(I))
                                                    AB.Remove(IDNames(K))
                                                    IDNames(K) += IDNames(I)
                                                    IDNames.RemoveAt(I)
                                                    I = I - 1
                                                End If
                                                B = True
                                            ElseIf T.Count = 2 Then
                                                Dim TZT(1) As Region
                                                Dim TZ(1) As Drawing2D.GraphicsPath
                                                Dim IT As Integer
                                                For IT = 0 To 1
                                                    TZ(IT) = CType(T(IT).Tab.GetPath, Drawing2D.GraphicsPath)
                                                    TZT(IT) = New Region(TZ(IT))
                                                Next
                                                If MyIntersection.IsInclus(TZT(0), CType(TZ(1), Drawing2D.GraphicsPath)) Then
                                                    If C.mPts(I).IsExclude Then
                                                        C.mPts(I).mOp = T(0).Tab
                                                        C.mPts(I).IsExclude = True
                                                        C.mPts(K).mOp = T(1).Tab
                                                        C.mPts(K).IsExclude = False
                                                    Else
                                                        C.mPts(I).mOp = T(0).Tab
                                                        C.mPts(I).IsExclude = False
                                                        C.mPts(K).mOp = T(1).Tab
                                                        C.mPts(K).IsExclude = True
                                                    End If
                                                ElseIf MyIntersection.IsInclus(TZT(1), CType(TZ(0), Drawing2D.GraphicsPath)) Then
                                                    If C.mPts(I).IsExclude Then
                                                        C.mPts(I).mOp = T(0).Tab
                                                        C.mPts(I).IsExclude = False
                                                        C.mPts(K).mOp = T(1).Tab
                                                        C.mPts(K).IsExclude = True
                                                    Else
                                                        C.mPts(I).mOp = T(0).Tab
                                                        C.mPts(I).IsExclude = True
                                                        C.mPts(K).mOp = T(1).Tab
                                                        C.mPts(K).IsExclude = False
                                                    End If
                                                End If
                                                B = False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        Comp.Add(IDNames(I), IDlist(J))
                    End If
                End If
            Next
            If Not B Then I -= 1
        End While
        Return C
    End Function

    ''' <summary>
    ''' Merges the polygons of the selection pairwise. A queue of labels is processed in order; each
    ''' polygon is offered every neighbour whose box overlaps its own. A successful ReGroupe absorbs
    ''' the neighbour, drops its box, queue entry and item, then cleans and fuses the parts of the
    ''' grown polygon.
    ''' </summary>
    Private Sub Regroupe_SansTri_Poly()
        Comp = New MyRegroupeCompares
        ' This call also renames every selected polygon to "ID<index>", so the queue, AB and
        ' OldPSToRegroupe all use the same labels.
        Dim AB As HashtableMyRectangleF = GetArrayBounds()
        Dim IDArray As New ArrayList
        Dim ent As DictionaryEntry
        Dim e As IDictionaryEnumerator = AB.GetEnumerator
        While e.MoveNext
            ent = CType(e.Current, DictionaryEntry)
            IDArray.Add(ent.Key)
        End While
        ' The queue starts in the enumeration order of AB, and labels changed by a merge are
        ' appended at its end.
        While IDArray.Count > 0
            Dim P1 As SELRAZO.Carte.Couches.Polygones.MyPolygone = OldPSToRegroupe.Item(IDArray(0))
            ' Reports the remaining count before the current label is taken off, so the first
            ' event gives the full selection size.
            RaiseEvent nbZonesRestantes(IDArray.Count)
            IDArray.RemoveAt(0)
            If P1 IsNot Nothing Then
                Dim ID As String = P1.ID
                Dim IDlist As ArrayList = GetListeIDIntersect(AB(P1.ID), AB)
                Dim P2 As SELRAZO.Carte.Couches.Polygones.MyPolygone
                For II As Integer = 0 To IDlist.Count - 1
                    P2 = OldPSToRegroupe.Item(IDlist(II))
                    If P2 IsNot Nothing Then
                        If Not Comp.IsAlreadyCompared(ID, P2.ID) Then
                            Try
                                If P1.ID <> P2.ID Then
                                    ' ReGroupe may change P1.ID. In that case the union box is
                                    ' stored under the new ID and the new ID is queued again, so
                                    ' the grown polygon is compared again with the zones around
                                    ' it.
                                    If P1.ReGroupe(P2) Then
                                        If P1.ID <> ID Then
                                            AB.Add(P1.ID, GeoProjections.MyRectangleF.Union(AB(ID), AB(P2.ID)))
                                            AB.Remove(ID)
                                            If IDArray.Contains(ID) Then IDArray.Remove(ID)
                                            IDArray.Add(P1.ID)
                                        End If
                                        AB.Remove(P2.ID)
                                        IDArray.Remove(P2.ID)
                                        ID = P1.ID
                                        ' The absorbed neighbour is removed from the selection by
                                        ' its label, so later lookups of that label return Nothing
                                        ' and are skipped.
                                        OldPSToRegroupe.Remove(IDlist(II))
                                        ' Inclusion cleanup runs before part fusion, so parts that
                                        ' lie inside others are gone before any pair is fused.
                                        P1 = NettoyePointsZoneIncluses(P1)
                                        P1 = ReGroupePoints(P1)
                                    Else
                                        ' A failed merge is recorded, so this pair is not tried
                                        ' again under these IDs.
                                        Comp.Add(P1.ID, P2.ID)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            Comp.Add(ID, P2.ID)
                        End If
                    End If
                Next
            End If
        End While
    End Sub

#End Region

#Region "Regroupement des zones connexes"
    ''' <summary>
    ''' Rebuilds the selected cartes as one outline. Every part of every carte goes into a single
    ''' segment set tagged with its carte ID, repeated segments are removed, and the rest is chained
    ''' into rings. The rings become the parts of the first selected carte, and every other carte is
    ''' removed from the selection.
    ''' </summary>
    Private Sub Regroupe_Zones_Connexes()
        Dim S As New MySegments
        For Each C As MyCarte In OldCSToRegroupe
            S.AddBrute(C.mPts, C.ID)
        Next
        ' Repeated segments, such as a border drawn by two adjacent zones, are removed before
        ' chaining, so they do not become rings of their own.
        S.Remove_Doublons_Segments()
        Dim T As MyTabs = S.Chainage().GetPointsFPolygones
        Dim Pts As New MyPoints
        Pts.Clear()
        For i As Integer = 0 To T.Count - 1
            Dim P As New MyPoint
            P.mOp = T(i).Tab
            ' Zones are renumbered 0, 1, 2… in ring order, so the new parts get fresh zone
            ' numbers.
            P.mZone = Pts.Count
            Pts.Add(P)
        Next
        ' Removal runs backwards down to index 1, so each index stays valid and item 0, which
        ' keeps its ID and receives the rings, survives.
        For i As Integer = OldCSToRegroupe.Count - 1 To 1 Step -1
            OldCSToRegroupe.Remove(i, False)
        Next
        ' With an empty selection, Item(0) fails here; Execute_Carte catches the error and returns
        ' False.
        OldCSToRegroupe.Item(0).mPts = Pts
    End Sub

    ''' <summary>
    ''' Polygon form of the merge: the same segment chaining is applied to the parts of the selected
    ''' polygons, and the result is stored in the first one.
    ''' </summary>
    Private Sub Regroupe_Zones_Connexes_Polys()
        Dim S As New MySegments
        For Each P As SELRAZO.Carte.Couches.Polygones.MyPolygone In OldPSToRegroupe
            S.AddBrute(P.mPts, P.ID)
        Next
        S.Remove_Doublons_Segments()
        Dim T As MyTabs = S.Chainage().GetPointsFPolygones
        Dim Pts As New MyPoints
        Pts.Clear()
        For i As Integer = 0 To T.Count - 1
            Dim P As New MyPoint
            P.mOp = T(i).Tab
            P.mZone = Pts.Count
            Pts.Add(P)
        Next
        For i As Integer = OldPSToRegroupe.Count - 1 To 1 Step -1
            OldPSToRegroupe.Remove(i)
        Next
        OldPSToRegroupe.Item(0).mPts = Pts
    End Sub
#End Region

#Region "Lancement des regroupements"
    ''' <summary>
    ''' Runs the merge of the selected cartes. NewCS is taken from OldCS, the selected IDs are
    ''' removed from it, the outlines are fused into the first selection item and that item is added
    ''' back. When saving is on, the shape file and table are written and the index is rebuilt.
    ''' Returns False on any error after the removal, and also on the early exit.
    ''' </summary>
    Private Function Execute_Carte() As Boolean
        ' A save job without a prefix does nothing and returns the default False.
        If Me.Prefixe = "" And Me.IsWithSave = True Then Exit Function
        Dim List As New ArrayList
        ' OldCS is locked only while NewCS is taken from it.
        OldCS.IsLock = True
        NewCS = OldCS
        OldCS.IsLock = False
        Dim s As New ArrayList
        For Each C As MyCarte In OldCSToRegroupe
            s.Add(C.ID)
        Next
        ' The originals are removed before the fused item is added, so the fused zone, which keeps
        ' the first selected ID, is not added next to its former copy.
        NewCS.Remove(s, True)
        Try
            Regroupe_Zones_Connexes()
            NewCS.Add(OldCSToRegroupe.Item(0), True)
            ' Clearing the selection changes the branch taken by GetArrayBounds,
            ' GetOrdreLongueurAscendant and Dispose from then on.
            OldCSToRegroupe = Nothing
            If Me.IsWithSave Then
                SauvegardeTableMSH()
                SauvegardeTableSELRAZO()
                ' The ID index is rebuilt only on the save path.
                NewCS.ConstruitIDIndex()
            End If
            Me.IsCreated = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Polygon form of Execute_Carte: there is no lock, selected polygons are removed one by one by
    ''' ID, and no index is rebuilt.
    ''' </summary>
    Private Function Execute_Poly() As Boolean
        If Me.Prefixe = "" And Me.IsWithSave = True Then Exit Function
        Dim List As New ArrayList
        NewPS = OldPS
        For Each P As SELRAZO.Carte.Couches.Polygones.MyPolygone In OldPSToRegroupe
            NewPS.Remove(P.ID)
        Next
        Try
            Regroupe_Zones_Connexes_Polys()
            NewPS.Add(OldPSToRegroupe.Item(0))
            OldPSToRegroupe = Nothing
            If Me.IsWithSave Then
                SauvegardeTableMSH()
                SauvegardeTableSELRAZO()
            End If
            Me.IsCreated = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#End Region

#Region "Sauvegarde et tris"

    ''' <summary>
    ''' For each selected item, takes the point count of its main part (GetMajeurPointsIndex or
    ''' GetMajeurPoints) and returns the index array produced by Stats.TriTableau from those counts.
    ''' Returns Nothing when no selection is held.
    ''' </summary>
    Public Function GetOrdreLongueurAscendant() As Integer()
        If OldCSToRegroupe IsNot Nothing Then
            Dim Lmin0(OldCSToRegroupe.Count - 1) As Integer
            For i As Integer = 0 To OldCSToRegroupe.Count - 1
                Lmin0(i) = OldCSToRegroupe(i).mPts(OldCSToRegroupe(i).GetMajeurPointsIndex).mOp.Length
            Next
            Dim indexes0 As Integer()
            Stats.TriTableau(Lmin0, indexes0)
            Return indexes0
        ElseIf OldPSToRegroupe IsNot Nothing Then
            Dim Lmin(OldPSToRegroupe.Count - 1) As Integer
            For i As Integer = 0 To OldPSToRegroupe.Count - 1
                Lmin(i) = OldPSToRegroupe.Item(i).GetMajeurPoints.Length
            Next
            Dim indexes As Integer()
            Stats.TriTableau(Lmin, indexes)
            Return indexes
        End If
    End Function

    ''' <summary>
    ''' Saves an existing collection under a new name without merging. A given prefix is only
    ''' checked for validity. With an empty prefix, a dialog is shown again until the name differs
    ''' from the table already displayed. Returns False for an invalid path or for a type that is
    ''' neither MyCartes nor MyPolygones.
    ''' </summary>
    Public Function SaveAs(ByVal IA As SELRAZO.Carte.Base.Divers.IAttributable, ByVal Prefix As String) As Boolean
        If Prefix <> "" Then
            Me.Prefixe = Prefix
            ' An explicit prefix is not compared with the displayed table file, unlike a name
            ' chosen in the dialog.
            If Not Config.IsValidePathMSHorSELRAZO(Me.Prefixe) Then Return False
        End If
        If TypeOf IA Is MyCartes Then
            If Prefix = "" Then
                Dim MSHFile As String
                Do
                    MSHFile = MyFichier.SaveDialog_Prefixe("Fichier de formes Cynorel (*.msh)|*.msh")
                    ' An invalid result from the dialog leaves the function with its default
                    ' False.
                    If Not Config.IsValidePathMSHorSELRAZO(MSHFile) Then Exit Function
                    If MSHFile.ToUpper & ".SELRAZO" = CType(IA, MyCartes).TaSELRAZO.Fichier.ToUpper Then
                        MSHFile = ""
                        MsgBox("Vous devez choisir un nom de fond de carte différent de celui affiché.", MsgBoxStyle.Information, "Avertissement")
                    Else
                        Exit Do
                    End If
                Loop
                Me.Prefixe = MSHFile
            End If
            ' Prefixe is set before the typed SaveAs is called, because the save routines read it.
            Return Me.SaveAs(CType(IA, MyCartes))
        ElseIf TypeOf IA Is SELRAZO.Carte.Couches.Polygones.MyPolygones Then
            If Prefix = "" Then
                Dim MSHFile As String
                Do
                    MSHFile = MyFichier.SaveDialog_Prefixe("Fichier de formes Cynorel (*.msh)|*.msh")
                    If Not Config.IsValidePathMSHorSELRAZO(MSHFile) Then Exit Function
                    If MSHFile.ToUpper & ".SELRAZO" = CType(IA, SELRAZO.Carte.Couches.Polygones.MyPolygones).TaSELRAZO.Fichier.ToUpper Then
                        MSHFile = ""
                        MsgBox("Vous devez choisir un nom de fond de carte différent de celui affiché.", MsgBoxStyle.Information, "Avertissement")
                    Else
                        Exit Do
                    End If
                Loop
                Me.Prefixe = MSHFile
            End If
            Return Me.SaveAs(CType(IA, SELRAZO.Carte.Couches.Polygones.MyPolygones))
        End If
    End Function

    ''' <summary>
    ''' Uses Cs both as source and as result, so SauvegardeTableSELRAZO copies Cs's own attribute
    ''' rows into the new table. Only a failure of the shape file write returns False; an exception
    ''' from the table write reaches the caller.
    ''' </summary>
    Public Function SaveAs(ByVal Cs As MyCartes) As Boolean
        Me.OldCS = Cs
        Me.NewCS = Cs
        Try
            SauvegardeTableMSH()
        Catch ex As Exception
            Return False
        End Try
        SauvegardeTableSELRAZO()
        NewCS.ConstruitIDIndex()
        Return True
    End Function

    Public Function SaveAs(ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones) As Boolean
        Me.OldPS = Ps
        Me.NewPS = Ps
        Try
            SauvegardeTableMSH()
        Catch ex As Exception
            Return False
        End Try
        SauvegardeTableSELRAZO()
        Return True
    End Function

    ''' <summary>
    ''' Writes the shape file from the result collection under Prefixe. When both result fields are
    ''' set, the cartes result is written, and any error is passed back to the caller.
    ''' </summary>
    Private Sub SauvegardeTableMSH()
        Dim MIGtoMSH As New MyMIGtoMSH
        Try
            If Not Me.NewCS Is Nothing Then
                MIGtoMSH.SaveSansSELRAZO(Me.Prefixe, Me.NewCS)
                MIGtoMSH.SaveSansSELRAZO(Prefixe, NewCS)
            ElseIf Not Me.NewPS Is Nothing Then
                ' Polygons are written with the layer's projection and origin bounds, so NewPS.oC
                ' must be set.
                MIGtoMSH.Save(Me.Prefixe, NewPS, NewPS.oC.mProjection, NewPS.oC.OrigineBounds, False, True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes Prefixe &amp; ".selrazo" with the same attribute variables as the source table, one
    ''' row per item of the result, in collection order. Each item's row is read at its old
    ''' position, and the item is then renumbered to its new row, for example old positions 5, 2, 9
    ''' become 1, 2, 3.
    ''' </summary>
    Private Sub SauvegardeTableSELRAZO()
        If Me.OldCS IsNot Nothing Then
            If Not Me.OldCS.TaSELRAZO Is Nothing Then
                Dim TA As New MyTable
                TA.Fichier = Me.OldCS.TableSELRAZO.Fichier
                NewCS.TaSELRAZO = New MyTable
                ' The new table is set up with this file name and the source's variables before
                ' any row is added.
                NewCS.TaSELRAZO.NouveauFichier = Prefixe & ".selrazo"
                NewCS.TaSELRAZO.InitTab(TA.VariablesAttributs)
                Dim vh As MyVariables = TA.VariablesAttributs
                ' With matching encodings, rows are copied as raw bytes; otherwise each row is
                ' read as text and written again through the variable set vh.
                If TA.EncodeIN.Equals(NewCS.TaSELRAZO.EncodeOUT) Then
                    For I As Integer = 0 To NewCS.Count - 1
                        ' The old row must be read before IndexPostionDansFichier is overwritten,
                        ' since the read uses the old position.
                        Dim b() As Byte = TA.RecupLigne(NewCS(I).IndexPostionDansFichier)
                        NewCS(I).IndexPostionDansFichier = I + 1
                        NewCS.TaSELRAZO.RempliBrut(b)
                    Next
                Else
                    For I As Integer = 0 To NewCS.Count - 1
                        Dim v() As String = TA.RecupLigneTexte(NewCS(I).IndexPostionDansFichier)
                        NewCS(I).IndexPostionDansFichier = I + 1
                        vh.SetValues(v)
                        NewCS.TaSELRAZO.RempliTab(vh, False)
                    Next
                End If
                ' RempliFin runs once, after all rows have been added.
                NewCS.TaSELRAZO.RempliFin()
            End If
        ElseIf Me.OldPS IsNot Nothing Then
            If Me.OldPS.TaSELRAZO IsNot Nothing Then
                Dim TA As New MyTable
                TA.Fichier = Me.OldPS.TableSELRAZO.Fichier
                NewPS.TaSELRAZO = New MyTable
                NewPS.TaSELRAZO.NouveauFichier = Prefixe & ".selrazo"
                NewPS.TaSELRAZO.InitTab(TA.VariablesAttributs)
                Dim vh As MyVariables = TA.VariablesAttributs
                If TA.EncodeIN.Equals(NewPS.TaSELRAZO.EncodeOUT) Then
                    For I As Integer = 0 To NewPS.Count - 1
                        Dim b() As Byte = TA.RecupLigne(NewPS.Item(I).IndexPostionDansFichier)
                        NewPS.Item(I).IndexPostionDansFichier = I + 1
                        NewPS.TaSELRAZO.RempliBrut(b)
                    Next
                Else
                    For I As Integer = 0 To NewPS.Count - 1
                        Dim v() As String = TA.RecupLigneTexte(NewPS.Item(I).IndexPostionDansFichier)
                        NewPS.Item(I).IndexPostionDansFichier = I + 1
                        vh.SetValues(v)
                        NewPS.TaSELRAZO.RempliTab(vh, False)
                    Next
                End If
                NewPS.TaSELRAZO.RempliFin()
            End If
        End If
    End Sub

#End Region

#Region "Dispose"

    ''' <summary>
    ''' Releases the references of whichever selection is still held, checking cartes first. After a
    ''' successful merge the selection field is already Nothing, so that branch no longer applies.
    ''' </summary>
    Public Sub Dispose()
        If OldCSToRegroupe IsNot Nothing Then
            OldCS = Nothing
            OldCSToRegroupe = Nothing
            NewCS = Nothing
        ElseIf OldPSToRegroupe IsNot Nothing Then
            OldPS = Nothing
            OldPSToRegroupe = Nothing
            NewPS = Nothing
        End If
    End Sub

#End Region

End Class
End Namespace
