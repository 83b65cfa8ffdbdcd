' Splits an area with several parts, either a polygon of a layer or an item of the map background,
' into two areas: the major part keeps every zone except the one picked in NumZone, and the picked
' zone becomes an area of its own. The constructors copy the parts. Load sets the major part aside
' and sizes the picker, and each pick hands both paths to the map so it can preview the cut while
' its mouse handling is held off. Apply builds the two areas and rewrites the attribute table so
' the old row becomes two rows with new IDs. It then renumbers file positions, removes the old
' area, saves the .msh and redraws. Closing gives back the map's handlers and normal mode and
' shows the parent drawing window again if one was passed.
Imports System.ComponentModel
Imports Selrazo.Carte.Base
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config
Imports Selrazo.Data.Exportation
Imports Selrazo.Carte.Couches
Imports Selrazo.Data
Imports Selrazo.Outils.MAO
Imports Selrazo.Outils
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur

Namespace Formes.Dessin.Polygones
    Partial Public Class DessinPolygonesScinderZones


        ''' <summary>
        ''' Drawing window refreshed and shown again on close; only the first constructor sets it,
        ''' so the other two leave it Nothing.
        ''' </summary>
        Private oParent As DessinPolygones
        Private mCC As Selrazo.Carte.CartesControl
        ''' <summary>
        ''' Key of the polygon layer in mListeCouches, used in Polygone mode to reach the layer and
        ''' its table.
        ''' </summary>
        Private mPolys As String
        Private mPoly As Selrazo.Carte.Couches.MyPolygone
        ''' <summary>
        ''' Position of the split item in the map background, used only in Carte mode.
        ''' </summary>
        Private mIndex As Integer

        ''' <summary>
        ''' Copy of the area's parts; once Load has run it holds only the zones other than the major
        ''' part, and NumZone indexes it.
        ''' </summary>
        Private mOp As Selrazo.Carte.Base.MyPoints
        ''' <summary>
        ''' Major part taken out of mOp by Load; it stays Nothing when the area has at most one
        ''' part, which makes IsValide refuse Apply.
        ''' </summary>
        Private mOp1 As Selrazo.Carte.Base.MyPoint

        ''' <summary>
        ''' Guards SetHandlers and RemoveHandlers so the map's handlers are swapped only once in
        ''' each direction.
        ''' </summary>
        Friend IsHandled As Boolean = False

        Private mType As TypeDePolygone = TypeDePolygone.Polygone

        ''' <summary>
        ''' Chooses whether Apply runs CreerCartes or CreerPolygones, and which ID column index
        ''' AjouterLigne reads.
        ''' </summary>
        Private Enum TypeDePolygone
            Carte
            Polygone
        End Enum

        Private Declare Ansi Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

        ''' <summary>
        ''' Polygon mode with a parent drawing window, which is refreshed and shown again when this
        ''' window closes.
        ''' </summary>
        Sub New(ByVal oP As DessinPolygones, ByVal Appliform As Object, ByVal CC As Selrazo.Carte.CartesControl, ByVal Polys As String, ByVal Poly As Selrazo.Carte.Couches.MyPolygone)

            Me.InitializeComponent()
            Me.oParent = oP
            Me.mCC = CC
            Me.mPolys = Polys


            Me.mPoly = Poly
            Me.mOp = CType(Me.mPoly.mPts.Clone, Selrazo.Carte.Base.MyPoints)
            Me.mType = TypeDePolygone.Polygone

            Me.TopMost = True
            Me.Owner = CType(Appliform, System.Windows.Forms.Form)


        End Sub

        ''' <summary>
        ''' Polygon mode without a parent window; closing then only restores the map.
        ''' </summary>
        Sub New(ByVal Appliform As Object, ByVal CC As Selrazo.Carte.CartesControl, ByVal Polys As String, ByVal Poly As Selrazo.Carte.Couches.MyPolygone)

            Me.InitializeComponent()

            Me.mCC = CC
            Me.mPolys = Polys

            Me.mPoly = Poly
            Me.mOp = CType(Me.mPoly.mPts.Clone, Selrazo.Carte.Base.MyPoints)
            Me.mType = TypeDePolygone.Polygone

            Me.TopMost = True
            Me.Owner = CType(Appliform, System.Windows.Forms.Form)


        End Sub

        ''' <summary>
        ''' Map background mode for the item at Index; with no map control it returns right after
        ''' InitializeComponent, before any field is set.
        ''' </summary>
        Sub New(ByVal Appliform As Object, ByVal CC As Selrazo.Carte.CartesControl, ByVal Index As Integer)

            Me.InitializeComponent()

            If CC Is Nothing Then Exit Sub
            Me.mCC = CC
            Me.mIndex = Index
            Me.mOp = CType(Me.mCC.mCarte.Item(Index).ToCarte.mPts.Clone, Selrazo.Carte.Base.MyPoints)
            Me.mType = TypeDePolygone.Carte

            Me.TopMost = True
            Me.Owner = CType(Appliform, System.Windows.Forms.Form)


        End Sub

        Private Sub DessinPolygonesScinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Only an area of two or more parts can be split. For example, 4 parts leave 3 zones
            ' after the major one is removed, so NumZone runs 0 to 2.
            If mOp.Count > 1 Then
                mOp1 = CType(Me.mOp.GetMajeurPoints.Clone, Selrazo.Carte.Base.MyPoint)
                mOp.Remove(Me.mOp.GetMajeurPointsIndex)

                Me.NumZone.Minimum = 0
                Me.NumZone.Value = 0
                Me.NumZone.Maximum = Me.mOp.Count - 1
            End If
            SetHandlers()
        End Sub

        ''' <summary>
        ''' Each pick sets the map's two cut paths, the major part and the chosen zone, and repaints
        ''' so the cut is previewed.
        ''' </summary>
        Private Sub NumZone_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumZone.ValueChanged
            If Me.mOp1 Is Nothing Then Exit Sub
            Me.mCC.mDecoupePath1 = Me.mOp1.GetPath


            Me.mCC.mDecoupePath2 = Me.mOp.Item(CType(Me.NumZone.Value, Integer)).GetPath
            Me.mCC.P.Invalidate()

        End Sub

        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' Both branches rebuild, redraw through a two-step progress bar and repaint. Close
            ' runs even when the creation step stopped early after warning about a missing table
            ' file.
            If Me.Appliquer Then
                Select Case mType
                    Case TypeDePolygone.Carte

                        Me.CreerCartes()
                        ' The map draws the zones its spatial index finds: the two new ones, not the old.
                        Me.mCC.mCarte.ReBuildSpatialIndex()

                        mCC.InitialiseProgressBar(2)

                        Me.mCC.onDemarreProgress()

                        Me.mCC.mCarte.ReDraw()

                        Me.mCC.onFinProgress()

                        Me.mCC.P.Invalidate()

                    Case TypeDePolygone.Polygone
                        Me.CreerPolygones()

                        mCC.InitialiseProgressBar(2)

                        Me.mCC.onDemarreProgress()

                        ' Polygons are redrawn first and then composed into the final bitmap, in
                        ' that order.
                        Me.mCC.mCarte.RedrawPolygones(False)
                        Me.mCC.mCarte.RedrawBMPFinal()

                        Me.mCC.onFinProgress()

                        Me.mCC.P.Invalidate()

                End Select
                Me.Close()
            End If
        End Sub

        Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.Close()
        End Sub

        Private Sub DessinPolygonesScinder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' Handlers, cut paths and mode are restored before the parent window comes back, so
            ' the parent finds the map in normal mode.
            Me.Fermeture()


            If Not oParent Is Nothing Then
                oParent.ReInitLID()
                oParent.Redraw()
                oParent.Visible = True
            End If

        End Sub

        Private Sub Fermeture()
            Me.RemoveHandlers()

            ' The cut paths belong to the map control, so they are disposed and cleared here so
            ' the map stops drawing them once this window is gone.
            If Not Me.mCC.mDecoupePath1 Is Nothing Then
                Me.mCC.mDecoupePath1.Dispose()
                Me.mCC.mDecoupePath1 = Nothing
            End If

            If Not Me.mCC.mDecoupePath2 Is Nothing Then
                Me.mCC.mDecoupePath2.Dispose()
                Me.mCC.mDecoupePath2 = Nothing
            End If

            Me.mCC.Mode = ModificationMode.Normal

        End Sub

        ''' <summary>
        ''' The map keeps painting, as it draws the two parts in DecoupePolygones mode, while its
        ''' mouse handling is held off until this window closes.
        ''' </summary>
        Private Sub SetHandlers()
            If IsHandled = False Then
                mCC.RemoveHandlers()
                AddHandler mCC.P.Paint, AddressOf mCC.P_Paint
                IsHandled = True
            End If
        End Sub

        ''' <summary>
        ''' Undoes SetHandlers, removing the paint handler and letting the map control attach its
        ''' own handlers again.
        ''' </summary>
        Private Sub RemoveHandlers()
            If IsHandled Then
                RemoveHandler mCC.P.Paint, AddressOf mCC.P_Paint
                mCC.SetHandlers()
                IsHandled = False
            End If
        End Sub

        Private Function Appliquer() As Boolean
            If Me.IsValide(True) Then
                Return True
            Else
                Return False

            End If

        End Function

        Private Function IsValide(ByVal msg As Boolean) As Boolean
            ' Apply accepts any zone number from 0, on an area that had more than one
            ' part before the major part was removed.
            If Not Me.mOp1 Is Nothing And Me.NumZone.Value >= 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Rewrites the table Pref.selrazo through a temporary file. Every row except row i is
        ''' copied in order, then row i is appended twice, once with NewID1 and once with NewID2 in
        ''' the ID column. Rows are counted from 1. For example, with 5 rows and i = 2, the rows
        ''' come out as old 1, 3, 4, 5 and then the two new rows at 5 and 6.
        ''' </summary>
        Sub AjouterLigne(ByVal Pref As String, ByVal i As Integer, ByVal NewID1 As String, ByVal NewID2 As String)
            Dim Index As Integer

            ' Index is the ID column of the map table or of the layer's table; when it is -1, the
            ' two copies keep the old ID value.
            Select Case mType
                Case TypeDePolygone.Carte
                    Index = mCC.mCarte.IDIndex

                Case TypeDePolygone.Polygone
                    Dim Ps As Selrazo.Carte.Couches.MyPolygones = CType(mCC.mCarte.mListeCouches(mPolys), Selrazo.Carte.Couches.MyPolygones)
                    Index = Ps.IDIndex
            End Select

            Dim Table, Table2 As Selrazo.Data.MyTable
            Dim NewFic As String = Selrazo.Config.Fonctions.GetFreeFile(Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_temp", "selrazo")
            Table = New Selrazo.Data.MyTable()
            Table.Fichier = Pref & ".selrazo"

            Table2 = New Selrazo.Data.MyTable()
            Table2.NouveauFichier = NewFic

            Dim Vars As Selrazo.Parseur.MyVariables = Table.VariablesAttributs
            If (Index > -1) Then
                Dim V1 As MyVariable = Vars.Item(Index)
                If Not V1 Is Nothing Then
                    ' A text ID column is widened to the longer new ID so neither ID is cut off.
                    ' For example, a width of 3 with new IDs "12a" and "12ab" becomes 4.
                    If Not MyVariable.IsTypeNumeric(V1.mType) Then
                        Dim l As Integer = V1.Longueur
                        If l < NewID1.Length Or l < NewID2.Length Then
                            Vars.Item(Index).Longueur = Math.Max(NewID1.Length, NewID2.Length)
                        End If
                    End If
                End If
            End If


            Table2.InitTab(Vars)
            Dim k As Integer
            Dim l2() As String
            Dim Ligne() As String = Nothing
            ' Ligne keeps the split row's values, and the same array is reused for both new rows.
            For k = 1 To Table.N
                l2 = Table.RecupLigneTexte(k)
                If k = i Then
                    Ligne = l2
                Else
                    Vars.SetValues(l2)
                    Table2.RempliTab(Vars, True)
                End If
            Next

            'Ajout de la ligne 1
            If Index > -1 Then Ligne(Index) = NewID1
            Vars.SetValues(Ligne)
            Table2.RempliTab(Vars, True)

            'Ajout de la ligne 2
            If Index > -1 Then Ligne(Index) = NewID2
            Vars.SetValues(Ligne)
            Table2.RempliTab(Vars, True)

            Table.CloseTable()
            Table2.RempliFin()

            ' The finished temporary file replaces the original table, and the map is rebound to
            ' the data before the temporary file is deleted.
            System.IO.File.Copy(NewFic, Table.Fichier, True)

            Me.mCC.DCBind()

            System.IO.File.Delete(NewFic)

        End Sub

        ''' <summary>
        ''' Asks for a new name and copies the layer's current table to it, unless the name is the
        ''' same file when case is ignored. Returns the name without extension, or an empty string
        ''' on cancel.
        ''' </summary>
        Friend Function EnregistrerPolysGroupeSous(ByVal Ps As Selrazo.Carte.Couches.MyPolygones) As String
            Dim res As System.Windows.Forms.DialogResult
            Dim [lib] As Selrazo.Windows.Forms.Librairies.SaveFile

            'Si oui on ouvre une fenetre pour enregistrer sous...
            [lib] = New Selrazo.Windows.Forms.Librairies.SaveFile
            [lib].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            [lib].IsValideNameCouche = True
            res = [lib].ShowDialog
            If res = System.Windows.Forms.DialogResult.OK Then
                Dim Source As String = [lib].FileNameWithoutExtension
                If Source.ToLower & ".selrazo" <> Ps.TableSELRAZO.Fichier.ToLower Then
                    System.IO.File.Copy(Ps.TableSELRAZO.Fichier, Source & ".selrazo", True)

                End If

                Return Source
            Else
                Return ""
            End If
        End Function

        Private Sub CreerPolygones()
            Dim rect As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.mCarte.Bounds
            Dim Pref As String = ""

            ' On Yes the split is written under a new name chosen by the user; otherwise Pref is
            ' the current table path without its extension.
            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.30") = System.Windows.Forms.DialogResult.Yes Then
                Pref = EnregistrerPolysGroupeSous(CType(mCC.mCarte.mListeCouches(mPolys), Selrazo.Carte.Couches.MyPolygones))
            Else
                Pref = mCC.mCarte.mListeCouches(mPolys).TableSELRAZO.Fichier
                Pref = Pref.Substring(0, Pref.LastIndexOf("."))
            End If

            ' When no table file exists at Pref, for instance after a cancelled save dialog, the
            ' split stops after a warning, before the layer is changed.
            If Not System.IO.File.Exists(Pref & ".selrazo") Then
                LANGMESSAGES.GetAvertissement("Carte.26")
                Exit Sub
            End If

            Dim NewCarte1 As Selrazo.Carte.Couches.MyPolygone = New Selrazo.Carte.Couches.MyPolygone
            NewCarte1.Identifiant = Me.mCC.mCarte.mListeCouches(mPolys).GetFreeID(Me.mPoly.Identifiant)
            NewCarte1.IsDessine = True
            Me.mCC.mCarte.mListeCouches(mPolys).AddIfNotExist(NewCarte1)

            Dim NewCarte2 As Selrazo.Carte.Couches.MyPolygone = New Selrazo.Carte.Couches.MyPolygone
            NewCarte2.Identifiant = Me.mCC.mCarte.mListeCouches(mPolys).GetFreeID(Me.mPoly.Identifiant)
            NewCarte2.IsDessine = True
            Me.mCC.mCarte.mListeCouches(mPolys).AddIfNotExist(NewCarte2)

            ' NewCarte1 gets the major part plus every zone except the chosen one, and NewCarte2
            ' gets only the chosen zone. For example, with zones 0, 1 and 2 and NumZone at 1,
            ' NewCarte1 holds the major part, zone 0 and zone 2.
            NewCarte1.mPts.Add(CType(Me.mOp1.Clone, Selrazo.Carte.Base.MyPoint))


            Dim i As Integer
            For i = 0 To Me.mOp.Count - 1
                If i <> Me.NumZone.Value Then
                    NewCarte1.mPts.Add(CType(Me.mOp.Item(i).Clone, Selrazo.Carte.Base.MyPoint))
                End If
            Next i

            NewCarte2.mPts.Add(CType(Me.mOp.Item(CType(Me.NumZone.Value, Integer)).Clone, Selrazo.Carte.Base.MyPoint))


            Dim c As MyPolygones = CType(mCC.mCarte.mListeCouches(mPolys), Selrazo.Carte.Couches.MyPolygones)
            If Not c.TableSELRAZO Is Nothing Then
                Dim j As Integer = Me.mPoly.IndexPostionDansFichier

                ' The new areas take positions Count - 1 and Count with both of them added, and
                ' the loop below lowers them along with every position after j. With 5 areas and j
                ' = 2, they get 6 and 7 and end at 5 and 6, matching the rows AjouterLigne writes.
                ' The old area keeps j until it is removed.
                If j > -1 Then
                    NewCarte1.IndexPostionDansFichier = c.Count - 1
                    NewCarte2.IndexPostionDansFichier = c.Count
                    AjouterLigne(Pref, j, NewCarte1.Identifiant, NewCarte2.Identifiant)

                    For i = 0 To c.Count - 1
                        Dim oC As Selrazo.Carte.Couches.MyPolygone
                        oC = CType(c.Item(i), Selrazo.Carte.Couches.MyPolygone)

                        If oC.IndexPostionDansFichier > j Then oC.IndexPostionDansFichier -= 1
                    Next i
                End If

            End If

            ' The old polygon is removed only after its row and positions have been carried over
            ' to the two new ones.
            Me.mCC.mCarte.mListeCouches(mPolys).Remove(Me.mPoly.Identifiant)
            Me.mCC.mCarte.mListeCouches(mPolys).SetDessine(True)

            EnregistrerPolysGroupeSous(Pref, CType(mCC.mCarte.mListeCouches(mPolys), Selrazo.Carte.Couches.MyPolygones))
        End Sub

        ''' <summary>
        ''' Same as the layer version, but for the map background's own table.
        ''' </summary>
        Friend Function EnregistrerCartesSous() As String
            Dim res As System.Windows.Forms.DialogResult
            Dim [lib] As Selrazo.Windows.Forms.Librairies.SaveFile

            'Si oui on ouvre une fenetre pour enregistrer sous...
            [lib] = New Selrazo.Windows.Forms.Librairies.SaveFile
            [lib].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            [lib].IsValideNameCouche = True
            res = [lib].ShowDialog

            If res = System.Windows.Forms.DialogResult.OK Then
                Dim Source As String = [lib].FileNameWithoutExtension
                If Source.ToLower & ".selrazo" <> Me.mCC.mCarte.TableSELRAZO.Fichier.ToLower Then
                    System.IO.File.Copy(Me.mCC.mCarte.TableSELRAZO.Fichier, Source & ".selrazo", True)
                End If
                Return Source
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Writes the split layer to Pref.msh; its table Pref.selrazo already holds the split rows.
        ''' </summary>
        Friend Sub EnregistrerPolysGroupeSous(ByVal Pref As String, ByVal Ps As Selrazo.Carte.Couches.MyPolygones)
            Dim CV As New Formats.MSH.MyMIGtoMSH
            CV.Save(Pref, Ps, mCC.mCarte.Projection, mCC.mCarte.OrigineBounds, False, Ps.IsOpenPTS)
            Ps.FichierSourceMSH = Pref & ".msh"
            Ps.TableSELRAZO.Fichier = Pref & ".selrazo"
        End Sub

        ''' <summary>
        ''' Writes the split map background to Pref.msh; its table Pref.selrazo already holds the split
        ''' rows, so it is made the map's table before the save, which would otherwise copy the old one.
        ''' </summary>
        Friend Sub EnregistrerCartesSous(ByVal Pref As String)
            mCC.mCarte.TableSELRAZO.Fichier = Pref & ".selrazo"
            Dim CV As New Formats.MSH.MyMIGtoMSH
            CV.Save(Pref, mCC.mCarte, mCC.mCarte.IsOpenPTS)
            mCC.mCarte.FichierSourceMSH = Pref & ".msh"
        End Sub

        ''' <summary>
        ''' Map background version of CreerPolygones: the same choice of name, split of parts, table
        ''' rewrite and renumbering, applied to map items by index.
        ''' </summary>
        Private Sub CreerCartes()
            Dim Pref As String = ""

            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOuiNon("Carte.30") = System.Windows.Forms.DialogResult.Yes Then
                Pref = Me.EnregistrerCartesSous()


            Else
                Pref = Me.mCC.mCarte.TableSELRAZO.Fichier
                Pref = Pref.Substring(0, Pref.LastIndexOf("."))

            End If

            If Not System.IO.File.Exists(Pref & ".selrazo") Then
                LANGMESSAGES.GetAvertissement("Carte.26")
                Exit Sub
            End If

            Dim NewCarte1 As MyCarte = New MyCarte
            NewCarte1.Identifiant = Me.mCC.mCarte.GetFreeID(Me.mIndex.ToString)
            Me.mCC.mCarte.Add(NewCarte1, False)
            For Each oPt As MyPoint In NewCarte1.mPts
                oPt.CalculCentre()
            Next

            Dim NewCarte2 As MyCarte = New MyCarte
            NewCarte2.Identifiant = Me.mCC.mCarte.GetFreeID(Me.mIndex.ToString)
            Me.mCC.mCarte.Add(NewCarte2, False)
            For Each oPt As MyPoint In NewCarte2.mPts
                oPt.CalculCentre()
            Next

            NewCarte1.mPts.Add(CType(Me.mOp1.Clone, Selrazo.Carte.Base.MyPoint))


            Dim i As Integer
            For i = 0 To Me.mOp.Count - 1
                If i <> Me.NumZone.Value Then
                    NewCarte1.mPts.Add(CType(Me.mOp.Item(i).Clone, Selrazo.Carte.Base.MyPoint))
                End If
            Next i

            NewCarte2.mPts.Add(CType(Me.mOp.Item(CType(Me.NumZone.Value, Integer)).Clone, Selrazo.Carte.Base.MyPoint))
            ' The two zones hold their points in memory: the map is saved from them.
            NewCarte1.IsOpenPTS = True
            NewCarte2.IsOpenPTS = True
            ' The bounds are recomputed from the parts each new item received.
            NewCarte1.Bounds = NewCarte1.mPts.GetBounds
            NewCarte2.Bounds = NewCarte2.mPts.GetBounds


            If Not Me.mCC.mCarte.TableSELRAZO Is Nothing Then
                ' The file position is read from the item at mIndex before it is removed below.
                Dim j As Integer = Me.mCC.mCarte.Item(Me.mIndex).IndexPostionDansFichier

                If j > -1 Then
                    NewCarte1.IndexPostionDansFichier = Me.mCC.mCarte.Count - 1
                    NewCarte2.IndexPostionDansFichier = Me.mCC.mCarte.Count
                    AjouterLigne(Pref, j, NewCarte1.Identifiant, NewCarte2.Identifiant)

                    For i = 0 To Me.mCC.mCarte.Count - 1
                        Dim oC As MyCarte
                        oC = CType(Me.mCC.mCarte.Item(i), MyCarte)

                        If oC.IndexPostionDansFichier > j Then oC.IndexPostionDansFichier -= 1
                    Next i
                End If

            End If

            ' Removed by index after the renumbering, so the new items' positions are already
            ' final when the map is saved.
            Me.mCC.mCarte.Remove(Me.mIndex, True)

            EnregistrerCartesSous(Pref)
        End Sub

    End Class

End Namespace
