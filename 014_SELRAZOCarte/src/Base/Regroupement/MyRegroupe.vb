Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Composantes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formats.SELRAZO
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Carte.Base.Généralisation
Imports Selrazo.Carte.Base.Outils

Namespace Base.Regroupement
    Partial Public Class MyRegroupe

        ''' <summary>
        ''' Map side of the state: OldCS is the source layer, OldCSToRegroupe the selected items to
        ''' merge (set to Nothing once Execute_Carte has merged them), and NewCS the layer that
        ''' receives the merged item and is what the save routines write.
        ''' </summary>
        Public OldCS, OldCSToRegroupe, NewCS As MyCartes
        ''' <summary>
        ''' Polygon counterpart of the map fields; wherever both sides are set, the save routines
        ''' and GetArrayBounds() take the map side first.
        ''' </summary>
        Public OldPS, OldPSToRegroupe, NewPS As Couches.MyPolygones

        ''' <summary>
        ''' Target path without extension; the attribute table goes to Prefixe plus ".selrazo". When
        ''' IsWithSave is True and Prefixe is empty or Nothing (VB string comparison treats both as
        ''' ""), Execute_Carte and Execute_Poly return False at once.
        ''' </summary>
        Public Prefixe As String
        ''' <summary>
        ''' IsWithSave is set by the selection constructors and cleared by the parameterless one,
        ''' and it decides whether Execute_* write files. IsCreated becomes True only after a merge
        ''' has completed without an exception.
        ''' </summary>
        Public IsConnexe As Boolean = False, IsCreated As Boolean = False, IsWithSave As Boolean = False
        ''' <summary>
        ''' Records pairs of keys so that ReGroupePoints and Regroupe_SansTri_Poly can skip pairs
        ''' already seen; it lives as long as the instance, and only Regroupe_SansTri_Poly starts it
        ''' afresh.
        ''' </summary>
        Private Comp As New MyRegroupeCompares
        Dim IX As Config.Index.MyIndex, TaIX As Data.MyTable

        ''' <summary>
        ''' Raised once per queued key in Regroupe_SansTri_Poly, with the count still queued
        ''' including the key about to be processed.
        ''' </summary>
        Public Event nbZonesRestantes(ByVal Nb As Integer)

        ''' <summary>
        ''' Merges the rows of Cs listed in SelectedIDs into one map and saves the result under a
        ''' prefix chosen in a save dialog. Choosing the layer's own file is refused with warning
        ''' Carte.117.
        ''' </summary>
        Public Sub New(ByVal Cs As MyCartes, ByVal SelectedIDs As Config.Index.MyRowIDArray, ByVal RegroupeZonesEnUneSeule As Boolean)
            'REGROUPEMENT DE ZONES ET TRANSFO EN UNE SEULE OU DE ZONE RESTANTES
            OldCS = Cs
            OldCSToRegroupe = New MyCartes
            ' The merge set is built from a Clone of each selected row of Cs, in SelectedIDs
            ' order, so the first ID becomes the item that survives the merge as
            ' OldCSToRegroupe(0).
            For k As Integer = 0 To SelectedIDs.Count - 1
                OldCSToRegroupe.Add(Cs.Item(SelectedIDs.Item(k)).Clone, False)
            Next
            OldCSToRegroupe.ConstruitIDIndex()
            IsConnexe = RegroupeZonesEnUneSeule
            IsWithSave = True
            Dim F As New Windows.Forms.Librairies.SaveFile
            F.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
            F.IsValideNameCouche = True
            ' If the dialog is not confirmed, nothing is merged and Prefixe stays unset.
            If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Prefixe = F.FileNameWithoutExtension
                ' The chosen name is upper-cased and compared with the source table's file name:
                ' if Fichier is "zones.selrazo", typing "Zones" gives "ZONES.SELRAZO", a match, so
                ' nothing is merged or saved.
                If Prefixe.ToUpper & ".SELRAZO" = Cs.TableSELRAZO.Fichier.ToUpper Then
                    ' Prefixe is emptied so that a later Execute_Carte on this instance returns at
                    ' once instead of writing over the source table.
                    Prefixe = ""
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.117")
                Else
                    Execute_Carte()
                End If

            End If
        End Sub

        ''' <summary>
        ''' Polygon version of the map constructor: same dialog, same refusal of the source file,
        ''' but it calls Execute_Poly and builds no ID index for the merge set.
        ''' </summary>
        Public Sub New(ByVal Ps As Couches.MyPolygones, ByVal SelectedIDs As Config.Index.MyRowIDArray, ByVal RegroupeZonesEnUneSeule As Boolean)
            'REGROUPEMENT DE ZONES ET TRANSFO EN UNE SEULE OU DE ZONE RESTANTES
            OldPS = Ps
            OldPSToRegroupe = New Carte.Couches.MyPolygones
            For k As Integer = 0 To SelectedIDs.Count - 1
                ' As for maps, the first selected polygon is the one Regroupe_Zones_Connexes_Polys
                ' keeps and fills with the merged rings.
                OldPSToRegroupe.Add(Ps(SelectedIDs(k)).Clone)
            Next
            IsConnexe = RegroupeZonesEnUneSeule
            IsWithSave = True
            Dim F As New Windows.Forms.Librairies.SaveFile
            F.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
            F.IsValideNameCouche = True
            If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Prefixe = F.FileNameWithoutExtension
                If Prefixe.ToUpper & ".SELRAZO" = Ps.TableSELRAZO.Fichier.ToUpper Then
                    Prefixe = ""
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.117")
                Else
                    Execute_Poly()
                End If

            End If
        End Sub

        ''' <summary>
        ''' For use with GetExecute or SaveAs: with IsWithSave False, the merge runs without a
        ''' prefix and writes no file.
        ''' </summary>
        Public Sub New()
            IsWithSave = False
        End Sub

        ''' <summary>
        ''' Merges CsToRegroupe into one map inside Cs and returns the resulting layer. IsConnexe is
        ''' forced on, and whether files are written depends on how the instance was built.
        ''' </summary>
        Public Function GetExecute(ByRef Cs As MyCartes, ByVal CsToRegroupe As MyCartes) As MyCartes
            'CONFLUENCEMENCE DE CARTE ET TRANSFO EN UNE SEULE CARTE
            OldCS = Cs
            ' The given collection is used as the merge set directly, not cloned, so after the
            ' merge it holds only its first item.
            OldCSToRegroupe = CsToRegroupe
            Dim Carte As New MyCartes
            ' Carte keeps references to every item before Regroupe_Zones_Connexes strips the merge
            ' set down to one; it is only read again if the merge does not succeed.
            For i As Integer = 0 To CsToRegroupe.Count - 1
                Carte.Add(CsToRegroupe(i), False)
            Next
            IsConnexe = True
            ' Success path: NewCS already holds the merged map in place of the selected ones.
            If Execute_Carte() AndAlso NewCS IsNot Nothing Then Return NewCS

            ' Reached when Execute_Carte did not succeed. If it failed after removing the selected
            ' identifiers from NewCS, this loop puts each item back, dropping any entry with the
            ' same identifier first so that none appears twice.
            For ii As Integer = 0 To Carte.Count - 1
                Dim C As MyCarte = Carte(ii)
                'S'il existait une ancienne carte concerné on supprime avant de rentrer la nouvelle
                If NewCS.IDExiste(C.Identifiant) Then
                    NewCS.Remove(C.Identifiant, False)
                End If
                NewCS.Add(C, True)
            Next
            Return NewCS
        End Function

        ''' <summary>
        ''' Polygon version of GetExecute, with the same merge and the same fallback of putting the
        ''' original polygons back when Execute_Poly does not succeed.
        ''' </summary>
        Public Function GetExecute(ByRef Ps As Couches.MyPolygones, ByVal PsToRegroupe As Couches.MyPolygones) As Couches.MyPolygones
            'CONFLUENCEMENCE DE POLY ET TRANSFO EN UNE SEULE POLY
            OldPS = Ps
            OldPSToRegroupe = PsToRegroupe
            Dim Polygones As New Couches.MyPolygones
            For i As Integer = 0 To PsToRegroupe.Count - 1
                Polygones.Add(PsToRegroupe(i))
            Next
            IsConnexe = True
            If Execute_Poly() AndAlso NewPS IsNot Nothing Then
                Polygones.Clear()
                Return NewPS
            End If
            ' Same re-insertion as the map fallback: an existing polygon with the same identifier
            ' is removed before the kept one is added.
            For ii As Integer = 0 To Polygones.Count - 1
                Dim P As MyPolygone = Polygones(ii)
                If NewPS.ItemExiste(P.Identifiant) Then
                    NewPS.Remove(P.Identifiant)
                End If
                NewPS.Add(P)
            Next
            Polygones.Clear()
            Return NewPS
        End Function

        ''' <summary>
        ''' Builds the bounds table used by ReGroupePoints for a map: one entry per ring of C.mPts,
        ''' keyed "ID" plus its position, so three rings give ID0, ID1 and ID2. A ring whose mOp is
        ''' Nothing still gets its key, with an empty rectangle, so keys stay aligned with
        ''' positions.
        ''' </summary>
        Private Function GetArrayBounds(ByVal C As MyCarte) As HashtableMyRectangleF
            Dim ArrayBounds As New HashtableMyRectangleF
            For i As Integer = 0 To C.mPts.Count - 1
                If C.mPts(i).mOp IsNot Nothing Then
                    ArrayBounds.Add("ID" & i.ToString, C.mPts(i).GetBounds)
                Else
                    ArrayBounds.Add("ID" & i.ToString, New MyRectangleF)
                End If

            Next
            Return ArrayBounds
        End Function

        ''' <summary>
        ''' Polygon counterpart: rings are converted with GetBoundsFromPCT against
        ''' OldPS.Carte.OrigineBounds, so OldPS must be set before ReGroupePoints is called on a
        ''' polygon. A Nothing ring gets an empty rectangle under its key.
        ''' </summary>
        Private Function GetArrayBounds(ByVal P As Couches.MyPolygone) As HashtableMyRectangleF
            Dim ArrayBounds As New HashtableMyRectangleF
            For i As Integer = 0 To P.mPts.Count - 1
                If P.mPts(i) IsNot Nothing Then
                    ArrayBounds.Add("ID" & i.ToString, P.mPts(i).GetBoundsFromPCT(OldPS.Carte.OrigineBounds))
                Else
                    ArrayBounds.Add("ID" & i.ToString, New MyRectangleF)
                End If
            Next
            Return ArrayBounds
        End Function
        ''' <summary>
        ''' Builds the item-level bounds table for the current merge set, map side first. It also
        ''' renames every item's Identifiant to "ID" plus its position, so the merge set is
        ''' afterwards looked up by these keys and the earlier identifiers are gone.
        ''' </summary>
        Private Function GetArrayBounds() As HashtableMyRectangleF
            Dim C As MyCarte, Bnds As MyRectangleF, P As Couches.MyPolygone, BndsP As MyRectangleF
            Dim ArrayBounds As New HashtableMyRectangleF
            If OldCSToRegroupe IsNot Nothing Then
                For j As Integer = 0 To OldCSToRegroupe.Count - 1
                    C = OldCSToRegroupe(j)
                    Bnds = C.mPts.GetBounds
                    C.Identifiant = "ID" & j.ToString
                    ArrayBounds.Add(C.Identifiant, Bnds)
                Next
            ElseIf OldPSToRegroupe IsNot Nothing Then
                For j As Integer = 0 To OldPSToRegroupe.Count - 1
                    P = OldPSToRegroupe(j)
                    BndsP = P.Bounds
                    P.Identifiant = "ID" & j.ToString
                    ArrayBounds.Add(P.Identifiant, BndsP)
                Next
            End If

            Return ArrayBounds
        End Function

        ''' <summary>
        ''' Returns the keys of every rectangle in H that overlaps R1. R1's own entry is normally
        ''' among them, which is why callers skip the pair whose two indexes or identifiers are
        ''' equal.
        ''' </summary>
        Private Function GetListeIDIntersect(ByVal R1 As MyRectangleF, ByVal H As HashtableMyRectangleF) As ArrayList
            Dim IDs As New ArrayList

            For Each De As DictionaryEntry In H
                Dim D As String = De.Key
                Dim R As MyRectangleF = De.Value

                Dim I As MyRectangleF = MyRectangleF.Intersect(R1, R)
                ' A result with either dimension above zero counts; only a result with zero width
                ' and zero height is rejected.
                If I.Width > 0.0# Or I.Height > 0.0# Then
                    IDs.Add(D)
                End If
            Next
            Return IDs
        End Function
        ''' <summary>
        ''' Drops rings that lie wholly inside another ring of the same polygon, as reported by
        ''' MyPoint.IsInclude, and returns the same polygon. Rings of two points or fewer are never
        ''' tested or removed.
        ''' </summary>
        Friend Function NettoyePointsZoneIncluses(ByVal P As Couches.MyPolygone) As Couches.MyPolygone
            Dim ZonesIncl As New ArrayList, PointI As MyPoint, PointSuiv As MyPoint, v As Integer
            ' The outer loop stops one short of the end because each ring is compared only with
            ' the rings after it; zones already marked are skipped on both sides.
            For i As Integer = 0 To P.mPts.Count - 2
                PointI = P.mPts(i)
                If PointI.mOp.Length > 2 Then
                    If Not ZonesIncl.Contains(PointI.mZone) Then
                        For j As Integer = i + 1 To P.mPts.Count - 1
                            PointSuiv = P.mPts(j)
                            If PointSuiv.mOp.Length > 2 Then
                                If Not ZonesIncl.Contains(PointSuiv.mZone) Then
                                    ' Example: rings A, B and C, with B inside A and C inside B.
                                    ' With A as PointI, B and then C are found inside it and both
                                    ' are marked, so only A is left. If PointI lies inside
                                    ' PointSuiv instead, PointI's zone is marked and its scan
                                    ' stops.
                                    If PointI.IsInclude(PointSuiv) Then
                                        ZonesIncl.Add(PointSuiv.mZone)
                                    ElseIf PointSuiv.IsInclude(PointI) Then
                                        ZonesIncl.Add(PointI.mZone)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' Removal happens after the scan so the positions used above stay valid; each marked
            ' mZone is passed to Remove only while ZoneExiste still finds it.
            For v = 0 To ZonesIncl.Count - 1
                If P.mPts.ZoneExiste(ZonesIncl(v)) Then
                    P.mPts.Remove(ZonesIncl(v))
                End If
            Next
            Return P
        End Function

        ''' <summary>
        ''' Merges rings of one polygon that share edges, working from the last ring down. IDs and
        ''' ArrayBounds move in step with mPts: every removal or merge updates all three, so
        ''' position k of IDs names ring k and its bounds key. A polygon with a single ring is
        ''' returned at once.
        ''' </summary>
        Public Function ReGroupePoints(ByVal Poly As Couches.MyPolygone) As Couches.MyPolygone
            If Poly.mPts.Count = 1 Then Return Poly
            Dim ModifMenu As Boolean = False
            Dim IDs As New ArrayList
            'Bounds de chaque Polygones
            Dim ArrayBounds As HashtableMyRectangleF = GetArrayBounds(Poly)
            Dim i As Integer
            ' IDs starts as ID0 to IDn-1, the same keys that GetArrayBounds gave the rings.
            For i = 0 To Poly.mPts.Count - 1
                IDs.Add("ID" & i.ToString)
            Next

            ' Walking backwards means that removing a ring at or after i does not shift the rings
            ' still to be visited; the loop ends when i falls below zero or one ring remains.
            i = Poly.mPts.Count - 1 'PARCOUR Inverse de -1 car le tableau devient plus petit au fur mesure
            While i > -1 And Poly.mPts.Count > 1
                'on verifie si la deuxieme boucle ne lui a rien trafique
                If i > Poly.mPts.Count - 1 Then
                    i = Poly.mPts.Count - 1
                End If

                'Recherche des intersections entres polygones pour optimiser la recherche
                Dim NewIDS As New ArrayList
                Try
                    ' Candidates are the keys whose bounds overlap ring i; if the lookup throws,
                    ' NewIDS stays empty and ring i is passed over.
                    NewIDS = GetListeIDIntersect(ArrayBounds(IDs(i)), ArrayBounds)
                Catch ex As Exception

                End Try

                ' ModifMenu True means a removal in this pass already moved i down, so the
                ' decrement at the end of the pass is skipped.
                ModifMenu = False
                Dim j As Integer
                For ii As Integer = 0 To NewIDS.Count - 1
                    ' Once a single ring remains there is nothing left to merge with.
                    If Poly.mPts.Count = 1 Then Exit For
                    'PARCOUR DES INTERSECTIONS TROUVEES

                    'on verifie si la deuxieme boucle ne lui a rien trafique
                    If i > IDs.Count - 1 Then
                        Exit For
                    End If

                    ' Only pairs not recorded in Comp are examined. Comp is not reset here, so
                    ' pairs recorded by an earlier call on this instance also count.
                    If Not Comp.IsAlreadyCompared(IDs(i), NewIDS(ii)) Then
                        ' Keys are "ID" plus an index, and merged rings carry concatenated keys; j
                        ' is the key's current position in IDs, which removals keep aligned with
                        ' mPts.
                        j = IDs.IndexOf(NewIDS(ii))
                        Try
                            ' j equal to i is ring i matching its own bounds, and it is skipped.
                            If i <> j Then

                                Dim pb As MyPoint = Poly.mPts(i)
                                Dim p As MyPoint = Poly.mPts(j)

                                'Description des Polygones des deux zones
                                If Not pb Is Nothing And Not p Is Nothing Then


                                    ' Only rings of the same kind are merged: two outer rings or
                                    ' two holes, never an outer ring with a hole.
                                    If pb.IsExclude = p.IsExclude Then

                                        'Fusion du zone Segments
                                        Dim SS1 As New MySegments(pb.mOp, "A")
                                        Dim SS2 As New MySegments(p.mOp, "B")
                                        ' The two outlines are tagged A and B and fused.
                                        ' HasLimitrof tells whether they share edges, and SS holds
                                        ' the segments that remain after fusion.
                                        Dim SS As MySegments = SS1.Fusionne(SS2)


                                        'SI ARRETES EN COMMUN
                                        If SS.HasLimitrof Then
                                            ' No segment left means the two rings cancel out
                                            ' entirely, so one of them is deleted from mPts, IDs
                                            ' and ArrayBounds together.
                                            If SS.Count = 0 Then
                                                'si tous les segments  s'annule

                                                If j > i Then
                                                    'Poly1 
                                                    ArrayBounds.Remove(IDs(j))
                                                    IDs.RemoveAt(j)
                                                    Poly.mPts.Remove(j)
                                                    ' With j above i, the removed ring came after i, and
                                                    ' i moves to j - 1; the normal decrement still
                                                    ' follows at the end of the pass.
                                                    i = j - 1
                                                Else
                                                    'Poly2
                                                    ArrayBounds.Remove(IDs(i))
                                                    IDs.RemoveAt(i)
                                                    Poly.mPts.Remove(i)
                                                    ' Ring i itself was removed, so i steps down here,
                                                    ' and ModifMenu stops the end-of-pass decrement from
                                                    ' skipping a ring.
                                                    i = i - 1
                                                    ModifMenu = True
                                                End If

                                            Else
                                                'Si uniquement Inclusion d'une zone dans une autre (Interne ou frontaliere)

                                                'Changement des Tabs pour JOINDRE les deux zones
                                                Dim Tabs = SS.Chainage.GetPointsFPolygones
                                                ' One chained outline means the two rings join along
                                                ' a border: the ring at the lower position takes the
                                                ' joined outline and the other is deleted.
                                                If Tabs.Count = 1 Then 'SI c'est inclusion Frontaliere

                                                    If j > i Then
                                                        pb.mOp = Tabs(0).Tab
                                                        Poly.mPts.Remove(j)
                                                        ' The union entry is added before the two old keys
                                                        ' are removed because the union reads both of them.
                                                        ArrayBounds.Add(IDs(i) + IDs(j), MyRectangleF.Union(ArrayBounds(IDs(i)), ArrayBounds(IDs(j))))
                                                        ArrayBounds.Remove(IDs(i))
                                                        ArrayBounds.Remove(IDs(j))
                                                        ' The surviving key is the concatenation of both
                                                        ' keys, so later lookups find the union bounds.
                                                        IDs(i) = IDs(i) + IDs(j)
                                                        IDs.RemoveAt(j)
                                                        i = j - 1
                                                    Else

                                                        ' Example: i = 2 (ID2) and j = 0 (ID0) with three
                                                        ' rings. Ring 0 takes the joined outline and ring 2
                                                        ' is removed. ArrayBounds gains ID0ID2 with the
                                                        ' union of both rectangles, IDs becomes ID0ID2, ID1,
                                                        ' and i drops to 1.
                                                        p.mOp = Tabs(0).Tab
                                                        Poly.mPts.Remove(i)

                                                        ArrayBounds.Add(IDs(j) + IDs(i), MyRectangleF.Union(ArrayBounds(IDs(i)), ArrayBounds(IDs(j))))
                                                        ArrayBounds.Remove(IDs(i))
                                                        ArrayBounds.Remove(IDs(j))
                                                        IDs(j) = IDs(j) + IDs(i)
                                                        IDs.RemoveAt(i)
                                                        i = i - 1

                                                    End If
                                                    ' The ring count changed, so the end-of-pass
                                                    ' decrement is skipped.
                                                    ModifMenu = True
                                                ElseIf Tabs.Count = 2 Then
                                                    'si Inclusion Interne , il faudra cacher le dessous pour le plus petit non construit !!!
                                                    Dim Regs(1) As System.Drawing.Region
                                                    ' Two outlines mean one ring encloses the other; a
                                                    ' GDI+ path and region are built for each so that
                                                    ' MyIntersection.IsInclus can tell which contains
                                                    ' which.
                                                    Dim GrPs(1) As System.Drawing.Drawing2D.GraphicsPath
                                                    For n As Integer = 0 To 1
                                                        GrPs(n) = Tabs(n).Tab.GetPath
                                                        Regs(n) = New System.Drawing.Region(GrPs(n))
                                                    Next

                                                    ' Whichever way the containment goes, ring i
                                                    ' receives Tabs(0) and ring j Tabs(1), with opposite
                                                    ' IsExclude values chosen from ring i's previous
                                                    ' flag and the direction found. If neither test
                                                    ' succeeds, the rings are left as they were.
                                                    If MyIntersection.IsInclus(Regs(0), GrPs(1)) Then
                                                        If Poly.mPts(i).IsExclude Then
                                                            'POUR L'EXTERIEUR
                                                            Poly.mPts(i).mOp = Tabs(0).Tab
                                                            Poly.mPts(i).IsExclude = True

                                                            Poly.mPts(j).mOp = Tabs(1).Tab
                                                            Poly.mPts(j).IsExclude = False
                                                        Else
                                                            'POUR L'INTERIEUR
                                                            Poly.mPts(i).mOp = Tabs(0).Tab
                                                            Poly.mPts(i).IsExclude = False

                                                            Poly.mPts(j).mOp = Tabs(1).Tab
                                                            Poly.mPts(j).IsExclude = True
                                                        End If
                                                    ElseIf MyIntersection.IsInclus(Regs(1), GrPs(0)) Then
                                                        If Poly.mPts(i).IsExclude Then
                                                            'POUR L'EXTERIEUR
                                                            Poly.mPts(i).mOp = Tabs(0).Tab
                                                            Poly.mPts(i).IsExclude = False

                                                            Poly.mPts(j).mOp = Tabs(1).Tab
                                                            Poly.mPts(j).IsExclude = True
                                                        Else
                                                            'POUR L'INTERIEUR
                                                            Poly.mPts(i).mOp = Tabs(0).Tab
                                                            Poly.mPts(i).IsExclude = True

                                                            Poly.mPts(j).mOp = Tabs(1).Tab
                                                            Poly.mPts(j).IsExclude = False
                                                        End If
                                                    End If

                                                    ' Regions and paths hold GDI+ handles and are
                                                    ' disposed as soon as the test is done.
                                                    For n As Integer = 0 To 1
                                                        Regs(n).Dispose()
                                                        GrPs(n).Dispose()
                                                    Next
                                                    ' No ring was removed, so i is decremented as usual.
                                                    ModifMenu = False
                                                End If

                                            End If


                                        End If


                                    End If
                                End If
                            End If


                        Catch ex As Exception

                        End Try

                    Else
                        Comp.Add(IDs(i), NewIDS(ii))

                    End If

                Next
                ' Move to the previous ring unless a removal already did so.
                If Not ModifMenu Then i -= 1


            End While

            Return Poly
        End Function

        ''' <summary>
        ''' Map counterpart of the polygon NettoyePointsZoneIncluses, with the same pair scan and
        ''' deferred removal, applied to C.mPts.
        ''' </summary>
        Friend Function NettoyePointsZoneIncluses(ByVal C As MyCarte) As MyCarte
            Dim ZonesIncl As New ArrayList, PointI As MyPoint, PointSuiv As MyPoint, v As Integer
            For i As Integer = 0 To C.mPts.Count - 2
                PointI = C.mPts(i)
                If PointI.mOp.Length > 2 Then
                    If Not ZonesIncl.Contains(PointI.mZone) Then
                        For j As Integer = i + 1 To C.mPts.Count - 1
                            PointSuiv = C.mPts(j)
                            If PointSuiv.mOp.Length > 2 Then
                                If Not ZonesIncl.Contains(PointSuiv.mZone) Then
                                    If PointI.IsInclude(PointSuiv) Then
                                        ZonesIncl.Add(PointSuiv.mZone)
                                    ElseIf PointSuiv.IsInclude(PointI) Then
                                        ZonesIncl.Add(PointI.mZone)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            For v = 0 To ZonesIncl.Count - 1
                If C.mPts.ZoneExiste(ZonesIncl(v)) Then
                    C.mPts.Remove(ZonesIncl(v))
                End If
            Next
            Return C
        End Function


        ''' <summary>
        ''' Map counterpart of ReGroupePoints for polygons: the same backward walk over C.mPts, with
        ''' IDs and ArrayBounds kept in step. Bounds come from GetArrayBounds(MyCarte), which needs
        ''' no OldPS.
        ''' </summary>
        Public Function ReGroupePoints(ByVal C As MyCarte) As MyCarte
            If C.mPts.Count = 1 Then Return C
            Dim ModifMenu As Boolean = False
            Dim IDs As New ArrayList
            'Bounds de chaque carte
            Dim ArrayBounds As HashtableMyRectangleF = GetArrayBounds(C)
            Dim i As Integer
            For i = 0 To C.mPts.Count - 1
                IDs.Add("ID" & i.ToString)
            Next

            i = C.mPts.Count - 1 'PARCOUR Inverse de -1 car le tableau devient plus petit au fur mesure
            While i > -1 And C.mPts.Count > 1
                'on verifie si la deuxieme boucle ne lui a rien trafique
                If i > C.mPts.Count - 1 Then
                    i = C.mPts.Count - 1
                End If

                'Recherche des intersections entres cartes pour optimiser la recherche
                Dim NewIDS As New ArrayList
                Try
                    NewIDS = GetListeIDIntersect(ArrayBounds(IDs(i)), ArrayBounds)
                Catch ex As Exception

                End Try

                ModifMenu = False
                Dim j As Integer
                For ii As Integer = 0 To NewIDS.Count - 1
                    If C.mPts.Count = 1 Then Exit For
                    'PARCOUR DES INTERSECTIONS TROUVEES

                    'on verifie si la deuxieme boucle ne lui a rien trafique
                    If i > IDs.Count - 1 Then
                        Exit For
                    End If

                    ' As in the polygon version, Comp filters the pairs and is shared with every
                    ' other call on this instance.
                    If Not Comp.IsAlreadyCompared(IDs(i), NewIDS(ii)) Then
                        j = IDs.IndexOf(NewIDS(ii))
                        Try
                            If i <> j Then

                                Dim pb As MyPoint = C.mPts(i)
                                Dim p As MyPoint = C.mPts(j)

                                'Description des cartes des deux zones
                                If Not pb Is Nothing And Not p Is Nothing Then


                                    If pb.IsExclude = p.IsExclude Then

                                        'Fusion du zone Segments
                                        Dim SS1 As New MySegments(pb.mOp, "A")
                                        Dim SS2 As New MySegments(p.mOp, "B")
                                        Dim SS As MySegments = SS1.Fusionne(SS2)


                                        'SI ARRETES EN COMMUN


                                        If SS.HasLimitrof Then

                                            ' Rings that cancel completely are handled as for
                                            ' polygons: one of them is removed from all three
                                            ' lists.
                                            If SS.Count = 0 Then
                                                'si tous les segments  s'annule

                                                If j > i Then
                                                    'Poly1 
                                                    ArrayBounds.Remove(IDs(j))
                                                    IDs.RemoveAt(j)
                                                    C.mPts.Remove(j)
                                                    i = j - 1
                                                Else
                                                    'Poly2
                                                    ArrayBounds.Remove(IDs(i))
                                                    IDs.RemoveAt(i)
                                                    C.mPts.Remove(i)
                                                    i = i - 1
                                                    ModifMenu = True
                                                End If

                                            Else
                                                'Si uniquement Inclusion d'une zone dans une autre (Interne ou frontaliere)

                                                'Changement des Tabs pour JOINDRE les deux zones
                                                Dim Tabs = SS.Chainage.GetPointsFPolygones
                                                ' Border join: the lower position keeps the joined
                                                ' outline, and its key becomes the concatenation of
                                                ' both keys.
                                                If Tabs.Count = 1 Then 'SI c'est inclusion Frontaliere

                                                    If j > i Then
                                                        pb.mOp = Tabs(0).Tab
                                                        C.mPts.Remove(j)
                                                        ArrayBounds.Add(IDs(i) + IDs(j), MyRectangleF.Union(ArrayBounds(IDs(i)), ArrayBounds(IDs(j))))
                                                        ArrayBounds.Remove(IDs(i))
                                                        ArrayBounds.Remove(IDs(j))
                                                        IDs(i) = IDs(i) + IDs(j)
                                                        IDs.RemoveAt(j)
                                                        i = j - 1
                                                    Else

                                                        p.mOp = Tabs(0).Tab
                                                        C.mPts.Remove(i)

                                                        ArrayBounds.Add(IDs(j) + IDs(i), MyRectangleF.Union(ArrayBounds(IDs(i)), ArrayBounds(IDs(j))))
                                                        ArrayBounds.Remove(IDs(i))
                                                        ArrayBounds.Remove(IDs(j))
                                                        IDs(j) = IDs(j) + IDs(i)
                                                        IDs.RemoveAt(i)
                                                        i = i - 1

                                                    End If
                                                    ModifMenu = True
                                                ElseIf Tabs.Count = 2 Then
                                                    'si Inclusion Interne , il faudra cacher le dessous pour le plus petit non construit !!!
                                                    Dim Regs(1) As System.Drawing.Region
                                                    Dim GrPs(1) As System.Drawing.Drawing2D.GraphicsPath
                                                    For n As Integer = 0 To 1
                                                        GrPs(n) = Tabs(n).Tab.GetPath
                                                        Regs(n) = New System.Drawing.Region(GrPs(n))
                                                    Next

                                                    If MyIntersection.IsInclus(Regs(0), GrPs(1)) Then
                                                        If C.mPts(i).IsExclude Then
                                                            'POUR L'EXTERIEUR
                                                            C.mPts(i).mOp = Tabs(0).Tab
                                                            C.mPts(i).IsExclude = True

                                                            C.mPts(j).mOp = Tabs(1).Tab
                                                            C.mPts(j).IsExclude = False
                                                        Else
                                                            'POUR L'INTERIEUR
                                                            C.mPts(i).mOp = Tabs(0).Tab
                                                            C.mPts(i).IsExclude = False

                                                            C.mPts(j).mOp = Tabs(1).Tab
                                                            C.mPts(j).IsExclude = True
                                                        End If
                                                    ElseIf MyIntersection.IsInclus(Regs(1), GrPs(0)) Then
                                                        If C.mPts(i).IsExclude Then
                                                            'POUR L'EXTERIEUR
                                                            C.mPts(i).mOp = Tabs(0).Tab
                                                            C.mPts(i).IsExclude = False

                                                            C.mPts(j).mOp = Tabs(1).Tab
                                                            C.mPts(j).IsExclude = True
                                                        Else
                                                            'POUR L'INTERIEUR
                                                            C.mPts(i).mOp = Tabs(0).Tab
                                                            C.mPts(i).IsExclude = True

                                                            C.mPts(j).mOp = Tabs(1).Tab
                                                            C.mPts(j).IsExclude = False
                                                        End If
                                                    End If
                                                    For n As Integer = 0 To 1
                                                        Regs(n).Dispose()
                                                        GrPs(n).Dispose()
                                                    Next

                                                    ModifMenu = False
                                                End If

                                            End If


                                        End If


                                    End If
                                End If
                            End If


                        Catch ex As Exception

                        End Try

                    Else
                        Comp.Add(IDs(i), NewIDS(ii))

                    End If

                Next
                If Not ModifMenu Then i -= 1


            End While

            Return C
        End Function

        ''' <summary>
        ''' Merges the polygons of the merge set pair by pair until no queued polygon can absorb
        ''' another. Keys come from GetArrayBounds(), which renames the polygons ID0, ID1 and so on.
        ''' </summary>
        Private Sub Regroupe_SansTri_Poly()
            ' Comp starts empty for each run.
            Comp = New MyRegroupeCompares()
            Dim ArrayBounds As HashtableMyRectangleF = GetArrayBounds()
            Dim AIDP As New ArrayList

            ' AIDP is the work queue, filled in the Hashtable's enumeration order, which need not
            ' be position order.
            For Each DicP As DictionaryEntry In ArrayBounds
                AIDP.Add(DicP.Key)
            Next

            While AIDP.Count > 0
                Dim P As Couches.MyPolygone = OldPSToRegroupe.Item(AIDP(0))
                RaiseEvent nbZonesRestantes(AIDP.Count)
                AIDP.RemoveAt(0)
                If P IsNot Nothing Then
                    Dim IDP1 As String = P.Identifiant
                    ' Candidates are the polygons whose bounds overlap P; P itself is among them
                    ' and is skipped by the identifier test.
                    Dim IDs As ArrayList = GetListeIDIntersect(ArrayBounds(P.Identifiant), ArrayBounds)
                    For i As Integer = 0 To IDs.Count - 1
                        Dim P2 As Couches.MyPolygone = OldPSToRegroupe.Item(IDs(i))
                        If P2 IsNot Nothing Then
                            If Not Comp.IsAlreadyCompared(IDP1, P2.Identifiant) Then
                                Try
                                    If P.Identifiant <> P2.Identifiant Then
                                        ' When ReGroupe absorbs P2 into P, P's identifier may
                                        ' change. The union bounds then go under the new
                                        ' identifier, the old key leaves the table and the queue,
                                        ' and the new key is queued at the end so the grown
                                        ' polygon is tried again against its neighbours.
                                        If P.ReGroupe(P2) Then
                                            If P.Identifiant <> IDP1 Then
                                                ArrayBounds.Add(P.Identifiant, MyRectangleF.Union(ArrayBounds(IDP1), ArrayBounds(P2.Identifiant)))
                                                ArrayBounds.Remove(IDP1)
                                                If AIDP.Contains(IDP1) Then
                                                    AIDP.Remove(IDP1)
                                                End If
                                                AIDP.Add(P.Identifiant)
                                            End If
                                            ' P2 has been absorbed, so its bounds, its queue entry
                                            ' and its item in the merge set all go.
                                            ArrayBounds.Remove(P2.Identifiant)
                                            AIDP.Remove(P2.Identifiant)
                                            ' IDP1 follows P's current identifier, so later Comp
                                            ' checks in this loop use it.
                                            IDP1 = P.Identifiant
                                            OldPSToRegroupe.Remove(IDs(i))

                                            'V2
                                            P = NettoyePointsZoneIncluses(P)
                                            P = ReGroupePoints(P)
                                            'FIN V2

                                        Else
                                            ' A failed merge is remembered so that the pair is not
                                            ' tried again.
                                            Comp.Add(P.Identifiant, P2.Identifiant)
                                        End If


                                    End If
                                Catch ex As Exception

                                End Try
                            Else
                                Comp.Add(IDP1, P2.Identifiant)
                            End If
                        End If

                    Next

                End If

            End While


        End Sub

        ''' <summary>
        ''' Regroupe des zones connexes avec une même liste de Tabs: Reconstruit la liste des Tabs en enlevant ainsi les limitrophes
        ''' </summary>
        Private Sub Regroupe_Zones_Connexes()
            ' Every ring of every selected map goes into one segment set, tagged with the map's
            ' identifier.
            Dim SS As New MySegments, Tabs As MyTabs
            For Each C As MyCarte In OldCSToRegroupe
                SS.AddBrute(C.mPts, C.Identifiant)
            Next

            ' Removing duplicate segments is what drops the borders shared by neighbouring maps,
            ' so two squares sharing one side come out as one outline; the remaining segments are
            ' chained into closed outlines, one Tab each.
            SS.Remove_Doublons_Segments()
            Tabs = SS.Chainage.GetPointsFPolygones
            Dim Pts As New MyPoints
            Pts.Clear()
            For i As Integer = 0 To Tabs.Count - 1
                Dim Pt As New MyPoint
                Pt.mOp = Tabs(i).Tab
                ' Each outline becomes one ring whose mZone is its position in the new list: 0, 1,
                ' 2 and so on.
                Pt.mZone = Pts.Count
                Pts.Add(Pt)
            Next
            ' All maps but the first are removed, starting from the end so the remaining positions
            ' stay valid; the first map then receives the rebuilt rings and stands for the whole
            ' selection.
            For n As Integer = OldCSToRegroupe.Count - 1 To 1 Step -1
                OldCSToRegroupe.Remove(n, False)
            Next
            OldCSToRegroupe(0).ToCarte.mPts = Pts
        End Sub

        ''' <summary>
        ''' Polygon counterpart of Regroupe_Zones_Connexes: rings are pooled, duplicate segments
        ''' removed, outlines rebuilt as rings numbered from 0, and everything is collected into the
        ''' first polygon of the merge set.
        ''' </summary>
        Private Sub Regroupe_Zones_Connexes_Polys()
            Dim SS As New MySegments, Tabs As MyTabs
            For Each P As MyPolygone In OldPSToRegroupe
                SS.AddBrute(P.mPts, P.Identifiant)
            Next
            SS.Remove_Doublons_Segments()
            Tabs = SS.Chainage.GetPointsFPolygones
            Dim Pts As New MyPoints
            Pts.Clear()
            For i As Integer = 0 To Tabs.Count - 1
                Dim Pt As New MyPoint
                Pt.mOp = Tabs(i).Tab
                Pt.mZone = Pts.Count
                Pts.Add(Pt)
            Next
            For n As Integer = OldPSToRegroupe.Count - 1 To 1 Step -1
                OldPSToRegroupe.Remove(n)
            Next
            OldPSToRegroupe(0).ToPolygone.mPts = Pts
        End Sub

        Private Function Execute_Carte() As Boolean
            ' With saving requested and no prefix, nothing is touched; Return Nothing in a Boolean
            ' function yields False.
            If Prefixe = "" And IsWithSave Then Return Nothing
            Dim ArrayChangement As New ArrayList
            ' NewCS is assigned from OldCS between IsLock True and IsLock False; every change
            ' below is made through NewCS.
            OldCS.IsLock = True
            NewCS = OldCS
            OldCS.IsLock = False
            ' Identifiers of the merge set are collected first and removed from NewCS in a single
            ' call.
            Dim OldIDCSToRegroupe As New ArrayList
            For Each C As MyCarte In OldCSToRegroupe
                OldIDCSToRegroupe.Add(C.Identifiant)
            Next

            NewCS.Remove(OldIDCSToRegroupe, True)

            ' Any exception during the merge or the saving makes the method return False, and
            ' IsCreated is left as it was.
            Try
                '=================================================================================
                Regroupe_Zones_Connexes()

                '=================================================================================
                NewCS.Add(OldCSToRegroupe(0), False)

                ' The merge set is released once its surviving item is in NewCS, so
                ' GetOrdreLongueurAscendant and Dispose see it as Nothing afterwards.
                OldCSToRegroupe = Nothing

                ' When saving, the shape file is written before the attribute table, and the ID
                ' index is rebuilt last.
                If IsWithSave Then

                    'SAUVEGARDE TABLE MSH AVEC ARRAYCHANGEMENT (ID, DELTAX, DELTAY, DELTAYPOINTS)
                    SauvegardeTableMSH()

                    'SAUVEGARDE DE LA TABLE SELRAZO
                    SauvegardeTableSELRAZO()

                    NewCS.ConstruitIDIndex()
                End If
                IsCreated = True
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Polygon counterpart of Execute_Carte: there is no lock around the assignment, polygons
        ''' are removed one identifier at a time, and no ID index is rebuilt after saving.
        ''' </summary>
        Private Function Execute_Poly() As Boolean
            If Prefixe = "" And IsWithSave Then Return Nothing
            Dim ArrayChangement As New ArrayList
            NewPS = OldPS
            For Each P As Couches.MyPolygone In OldPSToRegroupe
                NewPS.Remove(P.Identifiant)
            Next

            Try
                '=================================================================================
                Regroupe_Zones_Connexes_Polys()

                '=================================================================================
                NewPS.Add(OldPSToRegroupe(0))

                OldPSToRegroupe = Nothing

                If IsWithSave Then

                    'SAUVEGARDE TABLE MSH AVEC ARRAYCHANGEMENT (ID, DELTAX, DELTAY, DELTAYPOINTS)
                    SauvegardeTableMSH()

                    'SAUVEGARDE DE LA TABLE SELRAZO
                    SauvegardeTableSELRAZO()

                End If
                IsCreated = True
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Retourne un tableau avec l'ordre Decroissant de longueur de chemin des éléments d'une cartes sélectionnés
        ''' Pour traitement par le menu: permet de construire les parties de chemin les plus longues d'abord pour maintenir 
        ''' le sens géographique du fichier
        ''' </summary>
        ''' <returns>autant de ligne que delments séléctionnés, chaque ligne correspond à la postion du plus long chemin de la carte</returns>
        ''' <remarks></remarks>
        Public Function GetOrdreLongueurAscendant() As Integer()
            ' For the current merge set, gives the point count of each item's major ring and
            ' returns the order that Stats.TriTableau computes from those counts. Maps take
            ' precedence over polygons; with neither set, the function returns Nothing.
            If OldCSToRegroupe IsNot Nothing Then
                Dim ArrayLong(OldCSToRegroupe.Count - 1) As Integer
                For i As Integer = 0 To OldCSToRegroupe.Count - 1
                    ' The length used is that of the ring at GetMajeurPointsIndex, not the total
                    ' over all rings.
                    ArrayLong(i) = OldCSToRegroupe(i).ToCarte.mPts.Item(OldCSToRegroupe(i).ToCarte.GetMajeurPointsIndex).mOp.Length
                Next
                Dim IArray As Integer()
                Stats.TriTableau(ArrayLong, IArray)
                Return IArray
            ElseIf OldPSToRegroupe IsNot Nothing Then
                Dim ArrayLong(OldPSToRegroupe.Count - 1) As Integer
                For i As Integer = 0 To OldPSToRegroupe.Count - 1
                    ArrayLong(i) = OldPSToRegroupe(i).ToPolygone.GetMajeurPoints.Length
                Next
                Dim IArray As Integer()
                Stats.TriTableau(ArrayLong, IArray)
                Return IArray
            End If
        End Function

        ''' <summary>
        ''' Controle et sauvegarde une cartes sous un autre préfixe
        ''' </summary>
        ''' <param name="Prefix">Le préfixe Cible de sauvegarde(string vide ! > questionnaire)</param>
        ''' <param name="IA">Le type de couche</param>
        ''' <returns>True or False</returns>
        ''' <remarks></remarks>
        Public Function SaveAs(ByVal IA As Couches.MyCoucheFactory, ByVal Prefix As String) As Boolean
            ' A non-empty Prefix is stored and must pass IsValidePathMSHorSELRAZO; otherwise
            ' nothing is saved and False is returned.
            If Prefix <> "" Then
                Prefixe = Prefix
                If Not Config.Fonctions.IsValidePathMSHorSELRAZO(Prefixe) Then Return False
            End If
            If TypeOf (IA) Is MyCartes Then
                ' Without a prefix, the user is asked again and again until the name differs from
                ' the layer's own table file. The local Prefixe shadows the field, which is
                ' updated only when the loop ends by Exit Do.
                If Prefix = "" Then
                    Dim Prefixe As String
                    Do
                        Prefixe = MyFichier.SaveDialog_Prefixe(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2"))
                        ' An invalid path jumps to fin, which still calls SaveAs with the value
                        ' the Prefixe field held before.
                        If Not Config.Fonctions.IsValidePathMSHorSELRAZO(Prefixe) Then GoTo fin
                        If Prefixe.ToUpper & ".SELRAZO" = CType(IA, MyCartes).TableSELRAZO.Fichier.ToUpper Then
                            Prefixe = ""
                            Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.117")
                        Else
                            Exit Do
                        End If
                    Loop
                    Me.Prefixe = Prefixe
                End If
fin:
                Return SaveAs(CType(IA, MyCartes))
            ElseIf TypeOf (IA) Is Couches.MyPolygones Then
                If Prefix = "" Then
                    Dim Prefixe As String
                    Do
                        Prefixe = MyFichier.SaveDialog_Prefixe(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2"))
                        If Not Config.Fonctions.IsValidePathMSHorSELRAZO(Prefixe) Then GoTo fin2
                        If Prefixe.ToUpper & ".SELRAZO" = CType(IA, Couches.MyPolygones).TableSELRAZO.Fichier.ToUpper Then
                            Prefixe = ""
                            Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.117")
                        Else
                            Exit Do
                        End If
                    Loop
                    Me.Prefixe = Prefixe
                End If
fin2:
                Return SaveAs(CType(IA, Couches.MyPolygones))
            End If
        End Function

        ''' <summary>
        ''' Sauvegarder une Nouvelle carte regroupée
        ''' </summary>
        ''' <param name="Cs">La Carte à enreistrer</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SaveAs(ByVal Cs As MyCartes) As Boolean
            ' Cs is written as both source and result: the shape file first, whose failure returns
            ' False before any attribute table is written, then the SELRAZO table and the ID
            ' index. Exceptions from the attribute table step are not caught here.
            OldCS = Cs
            NewCS = Cs
            'SAUVEGARDE table MSH AVEC ARRAYCHANGEMENT (ID, DELTAX, DELTAY, DELTAYPOINTS)
            Try
                SauvegardeTableMSH()
            Catch ex As Exception
                Return False
            End Try
            'SAUVEGARDE de la table SELRAZO
            SauvegardeTableSELRAZO()
            NewCS.ConstruitIDIndex()
            Return True
        End Function

        ''' <summary>
        ''' Sauvegarder une Nouvelle Polygone regroupée
        ''' </summary>
        ''' <param name="Ps">La Polygone à enreistrer</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SaveAs(ByVal Ps As Couches.MyPolygones) As Boolean
            ' Polygon counterpart, with no ID index to rebuild.
            OldPS = Ps
            NewPS = Ps

            'SAUVEGARDE table MSH AVEC ARRAYCHANGEMENT (ID, DELTAX, DELTAY, DELTAYPOINTS)
            Try
                SauvegardeTableMSH()
            Catch ex As Exception
                Return False
            End Try
            'SAUVEGARDE de la table SELRAZO
            SauvegardeTableSELRAZO()
            Return True
        End Function

        ''' <summary>
        ''' Writes the shape data under Prefixe through MyMIGtoMSH; a polygon layer is written with
        ''' its map's projection and origin bounds.
        ''' </summary>
        Private Sub SauvegardeTableMSH()
            Dim SaveTableMSH As New MyMIGtoMSH

            Try
                ' A map collection takes precedence when both are set. Errors go on to the
                ' caller, so no attribute table is written without its shape file.
                If NewCS IsNot Nothing Then
                    SaveTableMSH.SaveSansSELRAZO(Prefixe, NewCS, True)
                    SaveTableMSH.SaveSansSELRAZO(Prefixe, NewCS, True)
                ElseIf NewPS IsNot Nothing Then
                    SaveTableMSH.Save(Prefixe, NewPS, NewPS.Carte.Projection, NewPS.Carte.OrigineBounds, False, True)
                End If


            Catch ex As Exception
                Throw
            End Try

        End Sub
        ''' <summary>
        ''' Writes the attribute table for the result layer under Prefixe plus ".selrazo", one row
        ''' per item in the result's order, read from the source table. The map side is used when
        ''' OldCS is set, otherwise the polygon side; nothing is written when the source has no
        ''' table.
        ''' </summary>
        Private Sub SauvegardeTableSELRAZO()
            Dim OldTableSELRAZO As Data.MyTable
            If OldCS IsNot Nothing Then
                If OldCS.TableSELRAZO IsNot Nothing Then
                    ' The source file is opened only to read rows; the new table goes to Prefixe
                    ' plus ".selrazo" with the same attribute layout.
                    OldTableSELRAZO = New Data.MyTable
                    OldTableSELRAZO.Fichier = OldCS.TableSELRAZO.Fichier
                    NewCS.TableSELRAZO = New Data.MyTable
                    NewCS.TableSELRAZO.NouveauFichier = Prefixe & ".selrazo"
                    ' The new table gets the same attribute layout as the source.
                    NewCS.TableSELRAZO.InitTab(OldTableSELRAZO.VariablesAttributs)
                    Dim VAr = OldTableSELRAZO.VariablesAttributs
                    ' Matching encodings allow each row to be copied as raw bytes; otherwise each
                    ' row goes through as text fields via VAr.
                    If OldTableSELRAZO.EncodeIN.Equals(NewCS.TableSELRAZO.EncodeOUT) Then
                        'Copie Binaire 
                        Dim LigneBrut() As Byte

                        For i As Integer = 0 To NewCS.Count - 1
                            ' The source row is read with the item's old position before that
                            ' position is overwritten. Items are renumbered from 1 in collection
                            ' order, so old positions 7, 3 and 12 become 1, 2 and 3, matching the
                            ' rows just written.
                            LigneBrut = OldTableSELRAZO.RecupLigne(NewCS(i).IndexPostionDansFichier)
                            NewCS(i).IndexPostionDansFichier = i + 1
                            NewCS.TableSELRAZO.RempliBrut(LigneBrut)
                        Next

                    Else
                        Dim LigneTxt() As String
                        For i As Integer = 0 To NewCS.Count - 1
                            LigneTxt = OldTableSELRAZO.RecupLigneTexte(NewCS(i).IndexPostionDansFichier)
                            NewCS(i).IndexPostionDansFichier = i + 1
                            ' VAr is reused for every row, and SetValues replaces its values
                            ' before each write.
                            VAr.SetValues(LigneTxt)
                            NewCS.TableSELRAZO.RempliTab(VAr, False)
                        Next
                    End If
                    ' RempliFin completes the new table after the last row.
                    NewCS.TableSELRAZO.RempliFin()
                End If
            ElseIf OldPS IsNot Nothing Then
                If OldPS.TableSELRAZO IsNot Nothing Then
                    OldTableSELRAZO = New Data.MyTable
                    OldTableSELRAZO.Fichier = OldPS.TableSELRAZO.Fichier
                    NewPS.TableSELRAZO = New Data.MyTable
                    NewPS.TableSELRAZO.NouveauFichier = Prefixe & ".selrazo"
                    NewPS.TableSELRAZO.InitTab(OldTableSELRAZO.VariablesAttributs)
                    Dim VAr = OldTableSELRAZO.VariablesAttributs
                    If OldTableSELRAZO.EncodeIN.Equals(NewPS.TableSELRAZO.EncodeOUT) Then
                        'Copie Binaire 
                        Dim LigneBrut() As Byte

                        For i As Integer = 0 To NewPS.Count - 1
                            LigneBrut = OldTableSELRAZO.RecupLigne(NewPS(i).IndexPostionDansFichier)
                            NewPS(i).IndexPostionDansFichier = i + 1
                            NewPS.TableSELRAZO.RempliBrut(LigneBrut)
                        Next
                    Else
                        Dim LigneTxt() As String
                        For i As Integer = 0 To NewPS.Count - 1
                            LigneTxt = OldTableSELRAZO.RecupLigneTexte(NewPS(i).IndexPostionDansFichier)
                            NewPS(i).IndexPostionDansFichier = i + 1
                            VAr.SetValues(LigneTxt)
                            NewPS.TableSELRAZO.RempliTab(VAr, False)
                        Next
                    End If

                    NewPS.TableSELRAZO.RempliFin()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Drops the references of the side whose merge set is still held, map side first; when
        ''' neither merge set is held, nothing is cleared.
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
    End Class
End Namespace
