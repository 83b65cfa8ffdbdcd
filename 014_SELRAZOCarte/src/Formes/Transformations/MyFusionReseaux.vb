' Edits the geometry of one network (C1) next to the networks around it, working on cloned copies
' of every part. The user can select a part, move, insert or delete vertices, delete parts, split
' a network in two, and run connection checks, then write the copies back. The constructor sorts
' the collection into C1, visible neighbours and the remaining hidden networks. The Load handler
' clones their parts into mCadreOp1, mCadreOp2 and mCadreOp3, builds spatial indexes over them and
' fits the world extent into a panel frame. Mouse handlers then drive a mode state machine over
' the selected part, mSelPoints, while Redraw renders a cached bitmap that P_Paint overlays with
' live markers. Button1 copies the working parts back and saves the .msh file, whereas a split
' rewrites the attribute table and saves at once.
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports System.Math
Imports Selrazo.Parseur.DotNetMatrix
Imports Selrazo.Data

Namespace Formes.Transformations
''' <summary>
''' Holds the working state that every handler shares: the source network C1, the neighbour and
''' hidden lists built in the constructor, the cloned part lists and spatial indexes built in Load,
''' the current selection and the editing mode.
''' </summary>
Public Class MyFusionReseaux
    Public CC As CartesControl
    Public Cs As MyReseaux
    ''' <summary>
    ''' Clones of C1's parts, with bounds computed, in C1's part order; Load takes the view extent
    ''' from them and makes the editable copies in mCadreOp1 from them.
    ''' </summary>
    Public mOp1 As List(Of MyTriPointArray)
    ''' <summary>
    ''' Editable copies of C1's parts, with any closing point removed. A part's position in this
    ''' list is the part number shown in the Zone list, and its mIndice keeps the position it had at
    ''' load so Button1 can tell which parts were deleted.
    ''' </summary>
    Public mCadreOp1 As List(Of MyTriPointArray)
    ''' <summary>
    ''' Editable copies of the visible neighbours' parts, one inner list per entry of mVoisins, at
    ''' the same index.
    ''' </summary>
    Public mCadreOp2 As List(Of List(Of MyTriPointArray))
    ''' <summary>
    ''' Copies of the hidden networks' parts, one inner list per entry of mCarteNonVisibles. They
    ''' are not drawn, but vertices of those listed in mVoisinsNonVisibles are found as copies of a
    ''' shared vertex and move with it.
    ''' </summary>
    Public mCadreOp3 As List(Of List(Of MyTriPointArray))
    ''' <summary>
    ''' Networks drawn and editable next to C1: those the collection's spatial index returns for
    ''' C1's bounds, plus the selected networks after the first in SelectedIDs.
    ''' </summary>
    Public mVoisins As List(Of MyReseau)
    ''' <summary>
    ''' Positions in mCarteNonVisibles (and so in mCadreOp3) of hidden networks with a part adjacent
    ''' to a visible neighbour's part; each position appears at most once, in ascending order.
    ''' </summary>
    Public mVoisinsNonVisibles As List(Of Integer)
    ''' <summary>
    ''' Every network of the collection that is neither C1 nor in mVoisins.
    ''' </summary>
    Public mCarteNonVisibles As List(Of MyReseau)
    Private mC1 As MyReseau
    ''' <summary>
    ''' Spatial indexes over the parts of mCadreOp1, mCadreOp2 and mCadreOp3, filled once in Load;
    ''' the mouse queries search them.
    ''' </summary>
    Private mQuadTreeOp1 As MyQuadTripointIndex(Of MyTriPointArray)
    Private mQuadTreeOp2 As MyQuadTripointIndex(Of MyTriPointArray)
    Private mQuadTreeOp3 As MyQuadTripointIndex(Of MyTriPointArray)
    ''' <summary>
    ''' Working parts whose closing point, equal to the first, was dropped at load; Button1 closes
    ''' them again.
    ''' </summary>
    Private mOpFermes As New List(Of MyTriPointArray)

    ''' <summary>
    ''' World extent of C1 and its visible neighbours, fixed in Load; hidden networks do not widen
    ''' it.
    ''' </summary>
    Public OrigineBounds As MyRectangleF
    ''' <summary>
    ''' Panel rectangle, in pixels, onto which OrigineBounds is mapped. Panning shifts it and
    ''' zooming scales it, which is how the view changes without touching any coordinates of the
    ''' geometry.
    ''' </summary>
    Public CadreBounds As MyRectangleF

    ''' <summary>
    ''' BSel outlines the selected part, B1 draws C1's parts and B2 the neighbours' parts; Load sets
    ''' B1 and B2 to half opacity.
    ''' </summary>
    Public BSel As New MyBackground("BouleVerte")
    Public B1 As New MyBackground("BouleRouge")
    Public B2 As New MyBackground("BouleBleue")
    ''' <summary>
    ''' Vertex bullets: Puce2 marks a vertex with one copy elsewhere and Puce3 one with several, or
    ''' a chosen vertex; Puce1 marks a moved vertex with no copy.
    ''' </summary>
    Public Puce1 As New Utilities.Dessin.MyPuce("defaut")
    Public Puce2 As New Utilities.Dessin.MyPuce("Survol")
    Public Puce3 As New Utilities.Dessin.MyPuce("Selection")

    ''' <summary>
    ''' Pan state: mPoint is where the left button went down and mPoint2 where the cursor is now.
    ''' Both at (0, 0) means no drag is in progress.
    ''' </summary>
    Dim mPoint As New Point
    Dim mPoint2 As New Point
    ''' <summary>
    ''' mSelPoint is the vertex of the selected part under the cursor; mSelPoint2 is where a placed
    ''' point would land.
    ''' </summary>
    Dim mSelPoint As MyTriPoint
    Dim mSelPoint2 As MyTriPoint
    ''' <summary>
    ''' Vertex objects in other parts at the same place as the vertex being moved; Nothing when
    ''' there are none.
    ''' </summary>
    Dim mIsOnPointSimultane As List(Of MyTriPoint)
    ''' <summary>
    ''' The selected part. It is one of the lists in mCadreOp1 or mCadreOp2 itself, held by
    ''' reference, so edits to it go straight into the working data. Nothing when no part is
    ''' selected.
    ''' </summary>
    Dim mSelPoints As New MyTriPointArray
    Dim mSelOtherPoint As List(Of MyTriPoint)
    Dim mSelOtherPoints_ As New MyTriPointArray
    ''' <summary>
    ''' Positions in mSelPoints. For an insert they are the two vertices the new point will sit
    ''' between. For a move, IndexPointBefore is the chosen vertex.
    ''' </summary>
    Dim IndexPointBefore, IndexPointAfter, IndexPointOther_ As Integer
    ''' <summary>
    ''' Vertices found by the last check (unconnected ends, snapped or duplicate points), drawn as
    ''' markers by DrawPoints; any toolbar button clears them.
    ''' </summary>
    Dim mPtsIsoles As MyTriPointArray
    ''' <summary>
    ''' Network whose parts fill the Zone list: C1, a neighbour, or Nothing after a click on empty
    ''' space.
    ''' </summary>
    Dim mCarteActive As MyReseau
    ''' <summary>
    ''' Editing modes. Each pair ending in 1 and 2 is a two-click action: step 1 picks a vertex of
    ''' the selected part and step 2 places a point.
    ''' </summary>
    Private Enum ModeEnum
        Aucun = 0
        SupprimePoint = 2
        InsererPointBefore1
        InsererPointBefore2
        InsererPointAfter1
        InsererPointAfter2
        Deplacer1
        Deplacer2
        Main
        ZoomPlus
        ZoomMoins
        Decoupe1
    End Enum
    Dim Mode As ModeEnum = ModeEnum.Aucun
    ''' <summary>
    ''' Cached picture of the panel built by Redraw; P_Paint copies it and draws the
    ''' cursor-dependent markers on top.
    ''' </summary>
    Dim mBmp As Bitmap
    ''' <summary>
    ''' Busy flag shared by Redraw and P_Paint, which can run on different threads because Redraw is
    ''' often started on a new thread. Each waits in 50 ms sleeps until the flag is clear, then
    ''' holds it while drawing.
    ''' </summary>
    Dim LockBMP As Boolean = False
    ''' <summary>
    ''' Only builds the network lists; the working copies and the view are made in Load. Cs and C1
    ''' must be given along with CC.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Cs As MyReseaux, C1 As MyReseau)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not CC Is Nothing Then
            Me.CC = CC
            Me.Cs = Cs
            mC1 = C1
            mOp1 = New List(Of MyTriPointArray)
            ' mOp1 keeps C1's part order, so position n here is part n of C1.
            For IndexPoint As Integer = 0 To mC1.mPts.Count - 1
                Dim mOp As MyTriPointArray = mC1.mPts.Item(IndexPoint).mOp.Clone
                mOp.CalculBounds()
                mOp1.Add(mOp)
            Next
            ' Neighbours are the networks whose entries the collection's spatial index returns for
            ' C1's bounds, with C1 itself filtered out.
            Dim VoisinsOnBounds As List(Of IQuadObject) = Cs.TreeQuadIndex.Query(C1.Bounds)
            mVoisins = New List(Of MyReseau)
            For Each Voisin As MyReseau In VoisinsOnBounds
                If Not Voisin Is C1 Then
                    mVoisins.Add(Voisin)
                End If
            Next
            ' Selected networks after the first one in SelectedIDs are shown too, each once.
            For IndexSelectedID As Integer = 1 To Cs.SelectedIDs.Count - 1
                Dim mSel As MyReseau = Cs.Item(Cs.SelectedIDs.Item(IndexSelectedID))
                If Not mVoisins.Contains(mSel) Then mVoisins.Add(mSel)
            Next
            mCarteNonVisibles = New List(Of MyReseau)
            ' Every other network goes to the hidden list. Its position there is the index later
            ' used in mVoisinsNonVisibles and mCadreOp3.
            For IndexSelectedID As Integer = 0 To Cs.Count - 1
                Dim mSel As MyReseau = Cs.Item(IndexSelectedID)
                If Not mSel Is C1 AndAlso Not mVoisins.Contains(mSel) Then
                    mCarteNonVisibles.Add(mSel)
                End If
            Next
            ' A hidden network is recorded when IsVoisin reports true for any pair of its parts
            ' and a visible neighbour's parts. The flag and the Exit For statements stop the
            ' search at the first match, so each position is added once.
            mVoisinsNonVisibles = New List(Of Integer)
            For IndexCarteNonVisible As Integer = 0 To mCarteNonVisibles.Count - 1
                Dim mCarteNV As MyReseau = mCarteNonVisibles.Item(IndexCarteNonVisible)
                Dim IsVoisinTrouve As Boolean = False
                For IndexVoisin As Integer = 0 To mVoisins.Count - 1
                    Dim mVoisin As MyReseau = mVoisins.Item(IndexVoisin)
                    If Not mCarteNV Is mVoisin Then
                        For Each Pt1 As Base.MyPoint In mCarteNV.mPts
                            For Each Pt2 As Base.MyPoint In mVoisin.mPts
                                If Pt2.mOp.IsVoisin(Pt1.mOp) Then
                                    mVoisinsNonVisibles.Add(IndexCarteNonVisible)
                                    IsVoisinTrouve = True
                                    Exit For
                                End If
                            Next
                            If IsVoisinTrouve Then Exit For
                        Next
                    End If
                    If IsVoisinTrouve Then Exit For
                Next
            Next
        End If
        ' The panel's wheel and mouse events are wired here rather than with Handles clauses.
        AddHandler P.MouseWheel, AddressOf P_MouseWheel
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P.MouseUp, AddressOf P_MouseUp
    End Sub

    ''' <summary>
    ''' First step of a split. It checks that the collection has an identifier column, which the two
    ''' halves need for their new table rows, and that pt is an inner vertex of the selected part.
    ''' It then asks for confirmation and calls CreerDecoupeReseau; on success the dialog closes
    ''' with OK.
    ''' </summary>
    Private Sub DecoupeReseau(ByVal pt As MyTriPoint)
        Dim IndexID As Integer = Cs.IDIndex
        If IndexID = -1 Then
            MsgBox("Vous devez séléctionner une colonne identifiant des réseaux avant de scinder un réseau", MsgBoxStyle.Information, "Attention")
            Exit Sub
        End If
        ' Cutting at the first or last vertex would leave one half with a single point.
        If mSelPoints.Item(0).Equals(pt) Or mSelPoints.Item(mSelPoints.Count - 1).Equals(pt) Then
            MsgBox("Vous devez sélectionner un point intermédiaire", MsgBoxStyle.Information, "Attention")
            Exit Sub
        Else
            ' Cancelling the confirmation leaves the dialog open and still in split mode.
            If MsgBox("Voulez-vous découper ce réseau en 2 dans le fond de carte " & vbCrLf & Cs.FichierSourceMSH & " ? " & vbCrLf & vbCrLf & "Cette action entrainera la fermeture de la fenêtre en cours et l'annulation des autres modifications.", MsgBoxStyle.OkCancel, "Modification du dessin") = MsgBoxResult.Ok Then
                If CreerDecoupeReseau(pt) Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cuts the selected part at pt into two parts that share pt, finds which network owns that
    ''' part, and replaces that network in the collection with two new ones holding one part each.
    ''' It then rewrites the attribute table and saves the .msh file. It returns True only when it
    ''' reaches the save.
    ''' </summary>
    Private Function CreerDecoupeReseau(ByVal pt As MyTriPoint) As Boolean
        Dim NewOP1, NewOP2 As New MyTriPointArray
        ' IndexOf gives the first position of pt, and both loops include that position so the
        ' halves meet there. With 5 vertices and pt at 2, NewOP1 gets vertices 0 to 2 and NewOP2
        ' gets 2 to 4.
        Dim index1 As Integer = Me.mSelPoints.IndexOf(pt)
        For index As Integer = 0 To index1
            NewOP1.AddSansBounds(Me.mSelPoints.Item(index))
        Next
        For index As Integer = index1 To Me.mSelPoints.Count - 1
            NewOP2.AddSansBounds(Me.mSelPoints.Item(index))
        Next
        NewOP1.CalculBounds()
        NewOP2.CalculBounds()
        ' This local shadows the field. It stays Nothing unless the selected part matches a part
        ' of C1 or of a neighbour.
        Dim mC1 As MyReseau
        For index As Integer = 0 To mCadreOp1.Count - 1
            If mCadreOp1(index).Equals(mSelPoints) Then
                mC1 = Me.mC1
                Exit For
            End If
        Next
        ' Neighbour parts are searched with the same Equals test. The owner is taken from mVoisins
        ' at the index of its list in mCadreOp2.
        If mC1 Is Nothing Then
            For indexVoisin As Integer = 0 To mCadreOp2.Count - 1
                For index2 As Integer = 0 To mCadreOp2(indexVoisin).Count - 1
                    If mCadreOp2(indexVoisin)(index2).Equals(mSelPoints) Then
                        mC1 = mVoisins(indexVoisin)
                        Exit For
                    End If
                Next
            Next
        End If
        If mC1 Is Nothing Then
            MsgBox("Le point sélectionné appartient à un réseau hors champs", MsgBoxStyle.Information, "Attention")
            Exit Function
        End If
        Dim Pref As String = ""

        ' If the user answers yes, the table is saved under a new name first; otherwise the
        ' current table is kept. In both cases Pref is a path without extension, to which .selrazo
        ' and .msh are appended.
        If Déclarations.LANGMESSAGES.GetOuiNon("Carte.30") = DialogResult.Yes Then
            Pref = Me.EnregistrerReseauxGroupeSous(Me.Cs)

        Else
            Pref = Cs.TableSELRAZO.Fichier
            ' The prefix is the table path without its extension: reseau.selrazo gives reseau.
            Pref = Pref.Substring(0, Pref.LastIndexOf("."))
        End If
        ' The table must exist under the prefix before anything in the collection is changed.
        If Not IO.File.Exists(Pref & ".selrazo") Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.26")
            Exit Function
        End If


        ' The old network leaves the collection before the new ones come in. Both new networks get
        ' free identifiers derived from the old one through GetFreeID.
        Dim IndexVis As Integer = Cs.IndexOf(mC1)
        If IndexVis > -1 Then
            Cs.Remove(IndexVis)
        End If
        Dim NewC1 As New MyReseau
        NewC1.Identifiant = Cs.GetFreeID(mC1.Identifiant)
        NewC1.IsDessine = True
        Cs.AddIfNotExist(NewC1)
        Dim NewC2 As New MyReseau
        NewC2.Identifiant = Cs.GetFreeID(mC1.Identifiant)
        NewC2.IsDessine = True
        Cs.AddIfNotExist(NewC2)
        ' Each new network gets a single part, in zone "0".
        Dim NP1 As New Base.MyPoint
        NP1.mOp = NewOP1
        NP1.mZone = "0"
        NewC1.mPts.Add(NP1)
        Dim NP2 As New Base.MyPoint
        NP2.mOp = NewOP2
        NP2.mZone = "0"
        NewC2.mPts.Add(NP2)
        ' The table is only rewritten when the old network has a file position. AjouterLigne drops
        ' that row and appends two rows at the end, so rows after it move up by one. The loop
        ' closes that gap for every network whose position is above the removed row, the two new
        ' ones included.
        If Not Cs.TableSELRAZO Is Nothing Then
            Dim index As Integer = mC1.IndexPostionDansFichier
            If index > -1 Then
                NewC1.IndexPostionDansFichier = Cs.Count
                NewC2.IndexPostionDansFichier = Cs.Count + 1
                AjouterLigne(Pref, index, NewC1.Identifiant, NewC2.Identifiant)
                For i As Integer = 0 To Cs.Count - 1
                    Dim mC_ As MyReseau = Cs.Item(i)
                    If mC_.IndexPostionDansFichier > index Then
                        mC_.IndexPostionDansFichier -= 1
                    End If
                Next
            End If
        End If
        ' Marks all networks for drawing and saves the geometry beside the table.
        Cs.SetDessine(True)
        Cs.SauverMSH(Pref & ".msh")
        Return True
    End Function

    ''' <summary>
    ''' Rewrites the table Pref.selrazo without row i, appending two copies of that row whose
    ''' identifier column holds NewID1 and NewID2. Rows run from 1 to Tr.N, and i must be one of
    ''' them, because NLigne is only set when that row is met. The new table is written to a free
    ''' temporary file and copied over the source; the map control is then rebound and the temporary
    ''' file deleted.
    ''' </summary>
    Public Sub AjouterLigne(ByVal Pref As String, ByVal i As Integer, ByVal NewID1 As String, ByVal NewID2 As String)
        Dim IndexID As Integer = Cs.IDIndex
        Dim Tr As New Data.MyTable
        Tr.Fichier = Pref & ".selrazo"
        Dim temp As String = Fonctions.GetFreeFile(Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim Tw As New MyTable()
        Tw.NouveauFichier = temp
        Dim NLigne As String()
        Dim Vars As Parseur.MyVariables = Tr.VariablesAttributs

        ' A text identifier column is widened to the longer new identifier so it is not cut: a
        ' length of 6 with new identifiers of 7 and 8 characters becomes 8. Numeric columns keep
        ' their definition.
        If IndexID > -1 Then
            Dim Var As Parseur.MyVariable = Vars.Item(IndexID)
            If Not Var Is Nothing Then
                If Not Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                    Dim Longueur As Integer = Var.Longueur
                    If Longueur < NewID1.Length Or Longueur < NewID2.Length Then
                        Vars(IndexID).Longueur = Math.Max(NewID1.Length, NewID2.Length)
                    End If

                End If
            End If
        End If
        ' The writer takes its columns from Vars, so the widening has to come before this call.
        Tw.InitTab(Vars)

        ' Every row except i is copied through Vars; row i is kept aside for the two new rows.
        For I1 As Integer = 1 To Tr.N
            Dim Ligne() As String = Tr.RecupLigneTexte(I1)
            If I1 = i Then
                NLigne = Ligne
            Else
                Vars.SetValues(Ligne)
                Tw.RempliTab(Vars, True)
            End If
        Next
        ' The same array serves both new rows. The first row is written before its identifier is
        ' overwritten for the second.
        NLigne.SetValue(NewID1, IndexID)
        Vars.SetValues(NLigne)
        Tw.RempliTab(Vars, True)
        NLigne.SetValue(NewID2, IndexID)
        Vars.SetValues(NLigne)
        Tw.RempliTab(Vars, True)

        ' The reader is closed and the writer finished before the temporary file replaces the
        ' source.
        Tr.CloseTable()
        Tw.RempliFin()


        System.IO.File.Copy(temp, Tr.Fichier, True)
        CC.DCBind()
        System.IO.File.Delete(temp)
    End Sub

    ''' <summary>
    ''' Asks for a file name through the save dialog and copies the current table there. It returns
    ''' the chosen path without extension, or an empty string when the dialog is not confirmed.
    ''' </summary>
    Friend Function EnregistrerReseauxGroupeSous(ByVal Rs As MyReseaux) As String

        Dim SV As New Windows.Forms.Librairies.SaveFile()
        SV.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        SV.IsValideNameCouche = True
        Dim Res As DialogResult = SV.ShowDialog()
        If Res = DialogResult.OK Then
            Dim PRef As String = SV.FileNameWithoutExtension
            Dim PRefLower As String = PRef.ToLower
            ' The comparison is made in lower case, so a name that differs from the current table
            ' only by case is not copied onto itself.
            If PRefLower & ".selrazo" <> Rs.TableSELRAZO.Fichier.ToLower Then
                System.IO.File.Copy(Rs.TableSELRAZO.Fichier, PRef & ".selrazo", True)
            End If
            Return PRef
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Applies the working copies: C1's parts by position, once those deleted in the dialog are
    ''' dropped, then every neighbour and hidden network, and finally saves the whole collection to
    ''' its source file.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("Voulez-vous définitivement enregistrer la modification dans le fond de carte " & vbCrLf & Cs.FichierSourceMSH & " ?", MsgBoxStyle.OkCancel, "Modification du dessin") = MsgBoxResult.Ok Then
            ' The parts of C1 deleted in the dialog go first, found by the position each part had
            ' at load (mIndice), so the parts left stand in the order of mCadreOp1.
            Dim Restants As List(Of Integer) = mCadreOp1.ConvertAll(Function(Op) Op.mIndice)
            ' Walking from the end keeps the positions not yet visited valid while items are
            ' removed. Afterwards mC1.mPts matches mCadreOp1 in length and order, which the next
            ' loop relies on. For example, with parts 0, 2 and 3 of four left, part 1 is removed
            ' and three items remain, matching mCadreOp1 positions 0 to 2.
            For index As Integer = mC1.mPts.Count - 1 To 0 Step -1
                If Not Restants.Contains(index) Then mC1.mPts.Remove(index)
            Next
            For index As Integer = 0 To mCadreOp1.Count - 1
                ' A clone of each working part is closed again if it was a ring and given fresh
                ' bounds, so the working list itself stays open.
                Dim OpO As MyTriPointArray = mCadreOp1(index).Clone
                If mOpFermes.Contains(mCadreOp1(index)) Then AddLastPoint(OpO)
                OpO.CalculBounds()
                mC1.mPts.Item(index).mOp = OpO
            Next
            ' Neighbours and hidden networks are rebuilt from their working lists, so parts
            ' deleted in the dialog disappear. Each part gets a new point whose Center is the
            ' part's centroid. Hidden networks are written back as well, because copies of a moved
            ' shared vertex in their parts move along with it.
            For index1 As Integer = 0 To mVoisins.Count - 1
                Dim mVoisin As MyReseau = mVoisins.Item(index1)
                mVoisin.mPts.Clear()
                For index2 As Integer = 0 To mCadreOp2(index1).Count - 1
                    Dim OpO As MyTriPointArray = mCadreOp2(index1)(index2).Clone
                    If mOpFermes.Contains(mCadreOp2(index1)(index2)) Then AddLastPoint(OpO)
                    OpO.CalculBounds()
                    Dim NP As New Base.MyPoint
                    NP.mOp = New MyTriPointArray
                    NP.Center = OpO.Centroid.Clone
                    OpO.CalculBounds()
                    mVoisin.mPts.Add(NP)
                    mVoisin.mPts.Item(index2).mOp = OpO
                Next

            Next
            For index0 As Integer = 0 To mCarteNonVisibles.Count - 1
                Dim mVoisin As MyReseau = mCarteNonVisibles.Item(index0)
                mVoisin.mPts.Clear()
                For index2 As Integer = 0 To mCadreOp3(index0).Count - 1
                    Dim OpO As MyTriPointArray = mCadreOp3(index0)(index2).Clone
                    If mOpFermes.Contains(mCadreOp3(index0)(index2)) Then AddLastPoint(OpO)
                    OpO.CalculBounds()
                    Dim NP As New Base.MyPoint
                    NP.mOp = New MyTriPointArray
                    NP.Center = OpO.Centroid.Clone
                    OpO.CalculBounds()
                    mVoisin.mPts.Add(NP)
                    mVoisin.mPts.Item(index2).mOp = OpO
                Next
            Next

            ' The whole collection is saved to its source .msh file, and OK tells the caller that
            ' the data changed.
            Cs.SauverMSH(Cs.FichierSourceMSH)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes the dialog without writing the working copies back to the networks.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Builds the view and the working data in this order: the world extent of C1 and its
    ''' neighbours, then the panel frame fitted to it, then working copies of all parts with their
    ''' spatial indexes. Finally it selects C1's first part, so C1 needs at least one part.
    ''' </summary>
    Private Sub MyFusionZones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OrigineBounds = New MyRectangleF
        Dim First As Integer = 0

        ' The extent starts from a clone of the first part's bounds and grows by union over the
        ' rest and the neighbours' parts.
        For n As Integer = 0 To mOp1.Count - 1
            If First = 0 Then
                OrigineBounds = mOp1.Item(n).Bounds.Clone
                First = 1
            Else
                OrigineBounds.Union(mOp1.Item(n).Bounds)
            End If
        Next
        For n As Integer = 0 To mVoisins.Count - 1
            Dim mVoisin As MyReseau = mVoisins.Item(n)
            Dim mOp1 As Object = New List(Of MyTriPointArray)
            For IndexPt As Integer = 0 To mVoisin.mPts.Count - 1
                OrigineBounds.Union(mVoisin.mPts.Item(IndexPt).mOp.Bounds)
            Next
        Next
        ' The frame keeps the extent's aspect ratio. An extent of 2000 by 1000 (ratio 2) in a 600
        ' by 600 panel gives a frame of 600 by 300. A ratio of 1 or less fills the panel height
        ' and scales the width instead.
        Dim Ratio As Double = OrigineBounds.Width / OrigineBounds.Height
        Dim Ratio2 As Double = P.Width / P.Height
        If Ratio > 1 Then
            CadreBounds = New MyRectangleF(0, 0, P.Width, P.Height / Ratio)
        Else
            CadreBounds = New MyRectangleF(0, 0, P.Width * Ratio, P.Height)
        End If
        mCadreOp1 = New List(Of MyTriPointArray)
        ' Each index is filled with the working parts as they are made; these are the objects the
        ' mouse queries and the selection later return.
        mQuadTreeOp1 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        For n As Integer = 0 To mOp1.Count - 1
            Dim OpO As MyTriPointArray = mOp1.Item(n)
            Dim OpC As MyTriPointArray = OpO.Clone
            OpC.CalculBounds()
            ' A closing point equal to the first is dropped, so each vertex of a ring appears once
            ' while editing; mOpFermes keeps the part for Button1.
            If OpC.Item(OpC.Count - 1).Equals(OpC.Item(0)) Then
                OpC.RemoveAt(OpC.Count - 1)
                mOpFermes.Add(OpC)
            End If
            mCadreOp1.Add(OpC)
            ' mIndice records the part's position in C1 at load, which Button1 uses to tell which
            ' parts were deleted.
            OpC.mIndice = n
            mQuadTreeOp1.Insert(OpC)
        Next
        mCadreOp2 = New List(Of List(Of MyTriPointArray))
        mQuadTreeOp2 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        Dim Index As Integer = 0
        For n As Integer = 0 To mVoisins.Count - 1
            Dim mVoisin As MyReseau = mVoisins.Item(n)
            Dim mOp2 As Object = New List(Of MyTriPointArray)
            For IndexPt As Integer = 0 To mVoisin.mPts.Count - 1
                Dim OpO As MyTriPointArray = mVoisin.mPts.Item(IndexPt).mOp
                Dim OpC As MyTriPointArray = OpO.Clone
                OpC.CalculBounds()
                If OpC.Item(OpC.Count - 1).Equals(OpC.Item(0)) Then
                    OpC.RemoveAt(OpC.Count - 1)
                    mOpFermes.Add(OpC)
                End If
                mOp2.Add(OpC)
                ' For neighbours, mIndice is a running count over all neighbour parts, the flat
                ' numbering that GetCoupleIndiceOp2 turns back into a neighbour and a part.
                OpC.mIndice = Index
                mQuadTreeOp2.Insert(OpC)
                Index += 1
            Next
            mCadreOp2.Add(mOp2)
        Next
        mCadreOp3 = New List(Of List(Of MyTriPointArray))
        mQuadTreeOp3 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        Dim idc As Integer = 0
        For n As Integer = 0 To mCarteNonVisibles.Count - 1
            Dim mVoisin As MyReseau = mCarteNonVisibles.Item(n)
            Dim mOp2 As Object = New List(Of MyTriPointArray)
            For IndexPt As Integer = 0 To mVoisin.mPts.Count - 1
                Dim OpO As MyTriPointArray = mVoisin.mPts.Item(IndexPt).mOp
                Dim OpC As MyTriPointArray = OpO.Clone
                OpC.CalculBounds()
                If OpC.Item(OpC.Count - 1).Equals(OpC.Item(0)) Then
                    OpC.RemoveAt(OpC.Count - 1)
                    mOpFermes.Add(OpC)
                End If
                mOp2.Add(OpC)
                OpC.mIndice = idc
                mQuadTreeOp3.Insert(OpC)
                Index += 1
            Next
            mCadreOp3.Add(mOp2)
        Next

        ' Half opacity for the network styles; Redraw sets BSel's interior to full opacity each
        ' time it runs.
        B1.Interieur.Opacite = 50
        B1.Bord.Opacite = 50
        B2.Interieur.Opacite = 50
        B2.Bord.Opacite = 50
        Me.IsEtiquette.Checked = True
        mCarteActive = mC1
        ' C1's first part is selected at start.
        Me.mSelPoints = Me.mCadreOp1.Item(0)
        Me.SetListeZone()
        Me.Redraw()
    End Sub

    ''' <summary>
    ''' Turns a panel pixel into world coordinates by inverting the matrix of
    ''' GetTransformDotNetMatrix, whose translation sits in row 2. The 2x2 block is diagonal, so
    ''' multiplying it by a column vector matches the row form: x = (px - tx) / sx and y = (py - ty)
    ''' / -sy. In the example of GetPTPBoxFromReelCoordonnees, tx = -300, ty = 1800 and sx = sy =
    ''' 0.3, so pixel (300, 150) gives back (2000, 5500).
    ''' </summary>
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint


        Dim m As GeneralMatrix = GetTransformDotNetMatrix()
        m = m.Inverse
        Dim dx As Double = m.GetElement(2, 0)
        Dim dy As Double = m.GetElement(2, 1)
        Dim mM As GeneralMatrix = m.GetMatrix(0, 1, 0, 1)
        Dim mP As New GeneralMatrix(2, 1)
        mP.SetElement(0, 0, x)
        mP.SetElement(1, 0, y)
        Dim mP_ As GeneralMatrix = mM.Multiply(mP)
        Return New MyTriPoint(mP_.GetElement(0, 0) + dx, mP_.GetElement(1, 0) + dy)

    End Function

    ''' <summary>
    ''' Maps a world point to panel pixels linearly and flips Y, taking Bottom as Y + Height: the
    ''' extent's Left goes to the frame's Left and the extent's Bottom to the frame's Top. With
    ''' OrigineBounds at (1000, 5000) sized 2000 by 1000 and CadreBounds (0, 0, 600, 300), the point
    ''' (2000, 5500) gives x = 0 + 1000 * 0.3 = 300 and y = 0 - (5500 - 6000) * 0.3 = 150.
    ''' </summary>
    Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF


        Dim x As Double = CadreBounds.Left + (Pt.X - OrigineBounds.Left) * CadreBounds.Width / OrigineBounds.Width
        Dim y As Double = CadreBounds.Top - (Pt.Y - OrigineBounds.Bottom) * CadreBounds.Height / OrigineBounds.Height
        Dim mP As New PointF(x, y)
        Return mP

    End Function
    ''' <summary>
    ''' Builds the same mapping as a GDI+ matrix, so paths can be drawn in world coordinates. It
    ''' shifts by the extent's origin, flips Y, scales by the frame-to-extent ratios, then moves to
    ''' the frame's X and Bottom, with each step appended in that order. In the same example, (2000,
    ''' 5500) goes to (1000, 500), then (1000, -500), then (300, -150), then (300, 150).
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix
        Dim TransformationMatrix As New Drawing2D.Matrix()
        TransformationMatrix.Translate(-OrigineBounds.X, -OrigineBounds.Y, MatrixOrder.Append)
        TransformationMatrix.Multiply(New Drawing2D.Matrix(1.0F, 0.0F, 0, -1.0F, 0.0F, 0.0F), Drawing2D.MatrixOrder.Append)
        TransformationMatrix.Scale(CadreBounds.Width / OrigineBounds.Width, CadreBounds.Height / OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
        TransformationMatrix.Translate(CadreBounds.X, CadreBounds.Bottom, MatrixOrder.Append)
        Return TransformationMatrix
    End Function

    ''' <summary>
    ''' Builds the same transform as a 3x3 matrix for row vectors [x y 1], as translate times flip
    ''' times scale. The translation matrix has 0 in its corner, so the product's last column is all
    ''' zero; adding TransformationMatrix4 then supplies the frame offset and the corner 1 instead
    ''' of a fourth multiplication. The result is [[sx,0,0],[0,-sy,0],[Cadre.X - Origine.X*sx,
    ''' Cadre.Bottom + Origine.Y*sy, 1]].
    ''' </summary>
    Public Function GetTransformDotNetMatrix() As GeneralMatrix
        Dim TransformationMatrix1 As New GeneralMatrix(3, 3)
        TransformationMatrix1.SetElement(0, 0, 1)
        TransformationMatrix1.SetElement(0, 1, 0)
        TransformationMatrix1.SetElement(0, 2, 0)
        TransformationMatrix1.SetElement(1, 0, 0)
        TransformationMatrix1.SetElement(1, 1, 1)
        TransformationMatrix1.SetElement(1, 2, 0)
        TransformationMatrix1.SetElement(2, 0, -OrigineBounds.X)
        TransformationMatrix1.SetElement(2, 1, -OrigineBounds.Y)
        TransformationMatrix1.SetElement(2, 2, 0)
        Dim TransformationMatrix2 As New GeneralMatrix(3, 3)
        TransformationMatrix2.SetElement(0, 0, 1)
        TransformationMatrix2.SetElement(0, 1, 0)
        TransformationMatrix2.SetElement(0, 2, 0)
        TransformationMatrix2.SetElement(1, 0, 0)
        TransformationMatrix2.SetElement(1, 1, -1)
        TransformationMatrix2.SetElement(1, 2, 0)
        TransformationMatrix2.SetElement(2, 0, 0)
        TransformationMatrix2.SetElement(2, 1, 0)
        TransformationMatrix2.SetElement(2, 2, 1)
        Dim TransformationMatrix3 As New GeneralMatrix(3, 3)
        TransformationMatrix3.SetElement(0, 0, CadreBounds.Width / OrigineBounds.Width)
        TransformationMatrix3.SetElement(0, 1, 0)
        TransformationMatrix3.SetElement(0, 2, 0)
        TransformationMatrix3.SetElement(1, 0, 0)
        TransformationMatrix3.SetElement(1, 1, CadreBounds.Height / OrigineBounds.Height)
        TransformationMatrix3.SetElement(1, 2, 0)
        TransformationMatrix3.SetElement(2, 0, 0)
        TransformationMatrix3.SetElement(2, 1, 0)
        TransformationMatrix3.SetElement(2, 2, 1)
        Dim TransformationMatrix4 As New GeneralMatrix(3, 3)
        TransformationMatrix4.SetElement(0, 0, 0)
        TransformationMatrix4.SetElement(0, 1, 0)
        TransformationMatrix4.SetElement(0, 2, 0)
        TransformationMatrix4.SetElement(1, 0, 0)
        TransformationMatrix4.SetElement(1, 1, 0)
        TransformationMatrix4.SetElement(1, 2, 0)
        TransformationMatrix4.SetElement(2, 0, CadreBounds.X)
        TransformationMatrix4.SetElement(2, 1, CadreBounds.Bottom)
        TransformationMatrix4.SetElement(2, 2, 1)
        Dim m1 As GeneralMatrix = TransformationMatrix1.Multiply(TransformationMatrix2)
        m1 = m1.Multiply(TransformationMatrix3)
        m1 = m1.Add(TransformationMatrix4)
        Return m1
    End Function

    ''' <summary>
    ''' Gives world units per panel pixel: an extent 2000 wide in a 600-pixel frame gives about
    ''' 3.33. A size of n times this value in world units comes out n pixels wide on screen, which
    ''' keeps markers and hit boxes at a fixed pixel size at any zoom.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single
        Return OrigineBounds.Width / CadreBounds.Width
    End Function

    ''' <summary>
    ''' Draws the cached bitmap, then the cursor-dependent markers. During a pan drag the whole
    ''' picture is shifted by mPoint2 - mPoint until MouseUp moves the frame itself; a press at
    ''' (100, 80) with the cursor at (130, 60) shifts it 30 pixels right and 20 up.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        While LockBMP
            Threading.Thread.Sleep(50)
        End While
        LockBMP = True
        If mBmp Is Nothing Then
            Redraw()
        End If
        If Mode = ModeEnum.Main Then
            If Not mPoint.X = 0 And Not mPoint.Y = 0 Then
                e.Graphics.TranslateTransform(mPoint2.X - mPoint.X, mPoint2.Y - mPoint.Y)
            End If
        End If
        e.Graphics.Clear(Color.White)
        e.Graphics.DrawImage(mBmp, 0, 0)
        DrawPoints(e.Graphics)
        LockBMP = False
    End Sub

    ''' <summary>
    ''' Rebuilds the cached bitmap. It draws, in this order, the active raster if any (through the
    ''' two coordinate converters), the labels, the parts and vertices in world coordinates, and the
    ''' markers of shared vertices on the selected part. It ends by invalidating P so that P_Paint
    ''' shows the result.
    ''' </summary>
    Private Sub Redraw()
        While LockBMP
            Threading.Thread.Sleep(50)
        End While
        LockBMP = True
        ' A new bitmap is made at the current panel size each time, so a resized panel is taken
        ' into account on the next redraw.
        mBmp = New Bitmap(P.Width, P.Height)
        Dim g1 As Graphics = Drawing.Graphics.FromImage(mBmp)
        g1.Clear(Color.White)
        If CC.mCarte.mOpenRaster.IsActive Then
            CC.mCarte.mOpenRaster.GetFirstActiveRaster.Draw(g1, P.Width, P.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
        End If
        ' Labels are drawn in pixels, before the world transform is set. Each part of C1 and of
        ' the neighbours gets its first vertex tagged "0 - point" in red, its last vertex tagged
        ' with its index in navy, and "network id / part number" centred on its middle vertex. The
        ' middle vertex is at position Count / 2 rounded down, so 3 for 7 vertices.
        If IsEtiquette.Checked Then
            For index1 As Integer = 0 To mCadreOp1.Count - 1
                Dim OpC As MyTriPointArray = mCadreOp1.Item(index1)
                Dim PtDebut As MyTriPoint = OpC.Item(0)
                Dim PtFin As MyTriPoint = OpC.Item(OpC.Count - 1)
                Dim PDebut As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(0))
                Dim PFin As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(OpC.Count - 1))
                Dim IndexMilieu As Integer = CInt(Math.Floor(OpC.Count / 2))
                Dim PMilieu As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(IndexMilieu))
                PDebut = New PointF(PDebut.X, PDebut.Y - 10)
                g1.DrawString("0 - " & OpC.Item(0).ToString, New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Red), PDebut)
                PFin = New PointF(PFin.X - 5, PFin.Y + 10)
                g1.DrawString((OpC.Count - 1).ToString & " - " & OpC.Item(OpC.Count - 1).ToString, New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Navy), PFin)
                Dim Taille As SizeF = g1.MeasureString(mC1.Identifiant & "/" & index1.ToString, New Font("Arial", 10, FontStyle.Bold))
                PMilieu = New PointF(PMilieu.X - Taille.Width / 2, PMilieu.Y - Taille.Height / 2)
                g1.DrawString(mC1.Identifiant & "/" & index1.ToString, New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Brown), PMilieu)
            Next
            For index1 As Integer = 0 To mCadreOp2.Count - 1
                Dim mVoisin As MyReseau = mVoisins.Item(index1)
                For index2 As Integer = 0 To mCadreOp2.Item(index1).Count - 1
                    Dim OpC As MyTriPointArray = mCadreOp2.Item(index1).Item(index2)
                    Dim PtDebut As MyTriPoint = OpC.Item(0)
                    Dim PtFin As MyTriPoint = OpC.Item(OpC.Count - 1)
                    Dim PDebut As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(0))
                    Dim PFin As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(OpC.Count - 1))
                    Dim IndexMilieu As Integer = CInt(Math.Floor(OpC.Count / 2))
                    Dim PMilieu As PointF = GetPTPBoxFromReelCoordonnees(OpC.Item(IndexMilieu))
                    PDebut = New PointF(PDebut.X, PDebut.Y - 10)
                    g1.DrawString("0 - " & OpC.Item(0).ToString, New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Red), PDebut)
                    PFin = New PointF(PFin.X - 5, PFin.Y + 10)
                    g1.DrawString((OpC.Count - 1).ToString & " - " & OpC.Item(OpC.Count - 1).ToString, New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Navy), PFin)
                    Dim Taille As SizeF = g1.MeasureString(mVoisin.Identifiant & "/" & index2.ToString, New Font("Arial", 10, FontStyle.Bold))
                    PMilieu = New PointF(PMilieu.X - Taille.Width / 2, PMilieu.Y - Taille.Height / 2)
                    g1.DrawString(mVoisin.Identifiant & "/" & index2.ToString, New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Brown), PMilieu)
                Next
            Next
        End If
        ' From here on, drawing is in world coordinates. zoom turns pixel sizes into world sizes,
        ' so a square 4 * zoom wide shows as 4 pixels.
        Dim m As Drawing2D.Matrix = GetTransformMatrix()
        g1.Transform = m
        Dim zoom As Single = GetTransformRapportTrait()
        g1.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The selected part is outlined with BSel first. The loops below skip it for the outline
        ' but still draw its vertex disks.
        If Not Me.mSelPoints Is Nothing Then
            Dim GP As Drawing2D.GraphicsPath = Me.mSelPoints.GetPath
            BSel.Interieur.Opacite = 100
            BSel.Bord.Draw(g1, GP, True)
        End If
        For index1 As Integer = 0 To mCadreOp1.Count - 1
            Dim OpC As MyTriPointArray = mCadreOp1.Item(index1)
            If Not OpC Is Me.mSelPoints Then
                Dim GP As Drawing2D.GraphicsPath = OpC.GetPath

                B1.Bord.Draw(g1, GP, True)

            End If
            ' Every vertex of every C1 part gets a 4-pixel disk, the selected part's vertices
            ' included.
            For index2 As Integer = 0 To CType(OpC, ArrayList).Count - 1
                Dim R As New Rectangle(OpC.Item(index2).X - 2 * zoom, OpC.Item(index2).Y - 2 * zoom, 4 * zoom, 4 * zoom)
                B1.Bord.DrawDisque(g1, R)

            Next
        Next
        For index1 As Integer = 0 To mCadreOp2.Count - 1
            Dim mVoisin As MyReseau = mVoisins.Item(index1)
            For index2 As Integer = 0 To mCadreOp2.Item(index1).Count - 1
                Dim OpC As MyTriPointArray = mCadreOp2.Item(index1).Item(index2)
                If Not OpC Is Me.mSelPoints Then
                    Dim GP As Drawing2D.GraphicsPath = OpC.GetPath

                    B2.Bord.Draw(g1, GP, True)

                End If
                For index3 As Integer = 0 To CType(OpC, ArrayList).Count - 1
                    Dim R As New Rectangle(OpC.Item(index3).X - 2 * zoom, OpC.Item(index3).Y - 2 * zoom, 4 * zoom, 4 * zoom)
                    B2.Bord.DrawDisque(g1, R)
                Next
            Next
        Next
        ' Each vertex of the selected part that has copies in other parts (as found by
        ' GetOtherPointsExact) gets a marker. Puce2 marks one copy and a larger Puce3 several;
        ' these are the copies that move with the vertex in Deplacer.
        If Not Me.mSelPoints Is Nothing Then
            For index1 As Integer = 0 To CType(Me.mSelPoints, ArrayList).Count - 1
                Dim mPt As MyTriPoint = Me.mSelPoints.Item(index1)
                Dim mPt_ As List(Of MyTriPoint) = GetOtherPointsExact(mPt)
                If mPt_.Count > 0 Then
                    Dim R As New Rectangle(mPt.X - 2 * zoom, mPt.Y - 2 * zoom, 4 * zoom, 4 * zoom)
                    Dim P As Utilities.Dessin.MyPuce
                    If mPt_.Count = 1 Then
                        P = Puce2
                    Else
                        P = Puce3
                        R = New Rectangle(mPt.X - 3 * zoom, mPt.Y - 3 * zoom, 6 * zoom, 6 * zoom)
                    End If
                    P.Back.Bord.DrawDisque(g1, R)
                End If

            Next
        End If
        g1.Dispose()
        LockBMP = False
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws, on every paint, the markers that follow the cursor, over the cached bitmap and in
    ''' world coordinates. In the second insert step it marks the vertex after the gap (Puce3) and
    ''' the one before it (Puce2). In Deplacer2 the moving vertex's bullet shows whether it has no
    ''' copy, one or several. It also draws the vertex at IndexPointBefore in Deplacer1 and
    ''' Decoupe1, the check results, the vertex under the cursor and, twice as large, where a point
    ''' would land.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim m As Drawing2D.Matrix = GetTransformMatrix()
        g.Transform = m
        Dim zoom As Single = GetTransformRapportTrait()
        If Not mSelPoints Is Nothing Then
            If Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then
                If Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                    If IndexPointAfter > -1 AndAlso IndexPointAfter < Me.mSelPoints.Count Then
                        Dim Pt As MyTriPoint = mSelPoints.Item(IndexPointAfter)
                        Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                        Dim P As Utilities.Dessin.MyPuce = Puce3
                        P.Back.Interieur.DrawDisque(g, mR)
                        P.Back.Bord.DrawDisque(g, mR)
                    End If
                    If IndexPointBefore > -1 AndAlso IndexPointBefore < Me.mSelPoints.Count Then
                        Dim Pt As MyTriPoint = mSelPoints.Item(IndexPointBefore)
                        Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                        Dim P As Utilities.Dessin.MyPuce = Puce2
                        P.Back.Interieur.DrawDisque(g, mR)
                        P.Back.Bord.DrawDisque(g, mR)
                    End If
                End If
            End If
            If Mode = ModeEnum.Deplacer2 Then
                If IndexPointBefore > -1 Then
                    If IndexPointBefore < Me.mSelPoints.Count Then
                        Dim Pt As MyTriPoint = mSelPoints.Item(IndexPointBefore)
                        Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                        Dim P As Utilities.Dessin.MyPuce = Puce1
                        If Not Me.mIsOnPointSimultane Is Nothing Then
                            If Me.mIsOnPointSimultane.Count = 1 Then
                                P = Puce2
                            Else
                                P = Puce3
                            End If
                        End If


                        P.Back.Interieur.DrawDisque(g, mR)
                        P.Back.Bord.DrawDisque(g, mR)
                    End If
                End If
            ElseIf Mode = ModeEnum.Deplacer1 Then
                If IndexPointBefore > -1 Then
                    If IndexPointBefore < Me.mSelPoints.Count Then
                        Dim Pt As MyTriPoint = Me.mSelPoints.Item(IndexPointBefore)
                        Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                        Dim P As Utilities.Dessin.MyPuce = Puce3
                        P.Back.Interieur.DrawDisque(g, mR)
                        P.Back.Bord.DrawDisque(g, mR)
                    End If
                End If
            ElseIf Mode = ModeEnum.Decoupe1 Then

                If IndexPointBefore > -1 Then
                    If IndexPointBefore < Me.mSelPoints.Count Then
                        Dim Pt As MyTriPoint = Me.mSelPoints.Item(IndexPointBefore)
                        Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                        Dim P As Utilities.Dessin.MyPuce = Puce3
                        P.Back.Interieur.DrawDisque(g, mR)
                        P.Back.Bord.DrawDisque(g, mR)
                    End If
                End If
            End If
        End If
        If Not Me.mPtsIsoles Is Nothing Then
            For index2 As Integer = 0 To mPtsIsoles.Count - 1
                Dim Pt As MyTriPoint = mPtsIsoles.Item(index2)
                Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
                Dim P As Utilities.Dessin.MyPuce = Puce3
                P.Back.Interieur.DrawDisque(g, mR)
                P.Back.Bord.DrawDisque(g, mR)
            Next
        End If

        If Not mSelPoint Is Nothing Then
            Dim Pt As MyTriPoint = mSelPoint
            Dim mR As New Rectangle(Pt.X - 4 * zoom, Pt.Y - 4 * zoom, 8 * zoom, 8 * zoom)
            Dim P As Utilities.Dessin.MyPuce = Puce3
            P.Back.Interieur.DrawDisque(g, mR)
            P.Back.Bord.DrawDisque(g, mR)
        End If
        If Not mSelPoint2 Is Nothing Then
            Dim Pt As MyTriPoint = mSelPoint2
            Dim mR As New Rectangle(Pt.X - 8 * zoom, Pt.Y - 8 * zoom, 16 * zoom, 16 * zoom)
            Dim P As Utilities.Dessin.MyPuce = Puce2
            P.Back.Interieur.DrawDisque(g, mR)
            P.Back.Bord.DrawDisque(g, mR)
        End If
    End Sub

    ''' <summary>
    ''' Shows the world coordinates under the cursor. When the collection has a projection it adds
    ''' units and the longitude and latitude from the map control. The "# ### ##0.00" format groups
    ''' thousands with spaces and keeps two decimals. Any exception is swallowed and the labels keep
    ''' their previous text.
    ''' </summary>
    Friend Sub AfficheDonnesPanel(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim ptr As MyTriPoint = GetReelCoordonneesFromPTPBox(x, y)
            If Not Cs.Projection Is Nothing Then
                XY.Text = "X= " & Format(ptr.X, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite) & " ; Y= " & Format(ptr.Y, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite)
                Dim ptd As MyTriPoint = CC.GetLongLat(ptr)
                LL.Text = "Long= " & Format(ptd.X, "0.00000") & " ; Lat= " & Format(ptd.Y, "0.00000")
            Else
                XY.Text = "X= " & Format(ptr.X, "# ### ##0.00") & " ; Y= " & Format(ptr.Y, "# ### ##0.00")
                LL.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The checkbox changes which parts count as other parts in GetOtherPointsExact and
    ''' GetOtherPointsRound, so the shared-vertex markers are redrawn.
    ''' </summary>
    Private Sub IsDeplaceAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDeplaceAll.CheckedChanged
        Me.Redraw()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Deletes the part chosen in the Zone list from the active network's working list; Button1
    ''' later drops it from the real network. The selection moves to the network's first remaining
    ''' part, or to Nothing if none is left. The redraw runs on a new thread.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.mCarteActive Is Nothing Then
            Exit Sub
        End If
        If MsgBox("Voulez-vous définitivement supprimer la zone " & Me.Zone.Text & " ?", MsgBoxStyle.OkCancel, "Modification du dessin") = MsgBoxResult.Ok Then
            Dim Index As Integer = Zone.SelectedIndex
            ' For C1, the list position is the part's position in mCadreOp1; for a neighbour, it
            ' is the part's position in that neighbour's list in mCadreOp2.
            If Me.mCarteActive Is Me.mC1 Then
                If Index < Me.mCadreOp1.Count Then
                    Me.mCadreOp1.RemoveAt(Index)
                    If Me.mCadreOp1.Count > 0 Then
                        mSelPoints = Me.mCadreOp1.Item(0)
                    Else
                        mSelPoints = Nothing
                    End If
                End If
            Else
                For IndexVoisin As Integer = 0 To mCadreOp2.Count - 1
                    If Me.mVoisins(IndexVoisin) Is Me.mCarteActive Then
                        If Index < mCadreOp2.Item(IndexVoisin).Count Then
                            Me.mCadreOp2.Item(IndexVoisin).RemoveAt(Index)
                            If mCadreOp2.Item(IndexVoisin).Count > 0 Then
                                mSelPoints = mCadreOp2.Item(IndexVoisin).Item(0)
                            Else
                                mSelPoints = Nothing
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
            ' Lock keeps Zone_SelectedIndexChanged from reacting while SetListeZone refills the
            ' list.
            Lock = True
            Me.SetListeZone()
            Lock = False
            Dim T As New Threading.Thread(AddressOf Redraw)
            T.Start()
        End If
    End Sub
    ''' <summary>
    ''' Set while code refills the Zone list, so that its SelectedIndexChanged handler does nothing.
    ''' </summary>
    Dim Lock As Boolean = False
    ''' <summary>
    ''' Selects the part at the list position the user picked, within the active network; a position
    ''' out of range keeps the old selection. The redraw runs on a new thread.
    ''' </summary>
    Private Sub Zone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zone.SelectedIndexChanged
        If Lock Then Exit Sub
        Dim Index As Integer = Zone.SelectedIndex
        If Me.mCarteActive Is Me.mC1 Then
            If Index < Me.mCadreOp1.Count Then
                mSelPoints = Me.mCadreOp1.Item(Index)
            End If
        Else
            For IndexVoisin As Integer = 0 To mCadreOp2.Count - 1
                If Me.mVoisins.Item(IndexVoisin) Is Me.mCarteActive Then
                    If Index < mCadreOp2.Item(IndexVoisin).Count Then
                        mSelPoints = mCadreOp2.Item(IndexVoisin).Item(Index)
                        Exit For
                    End If
                End If
            Next
        End If
        Dim T As New Threading.Thread(AddressOf Redraw)
        T.Start()
    End Sub

    Private Sub IsEtiquette_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsEtiquette.CheckedChanged
        Me.Redraw()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the current mode in Label1; each two-step mode shows the action expected next.
    ''' </summary>
    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Decoupe1
                Label1.Text = "Découper le réseau en 2"
            Case ModeEnum.SupprimePoint
                Label1.Text = "Suppression de point"
            Case ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1
                Label1.Text = "Sélectionnez un point"
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                Label1.Text = "Positionnez un point"
            Case ModeEnum.Deplacer1
                Label1.Text = "Sélectionnez un point"
            Case ModeEnum.Deplacer2
                Label1.Text = "Positionnez le point"
            Case ModeEnum.Main
                Label1.Text = "Déplacement des zones"
            Case ModeEnum.ZoomPlus
                Label1.Text = "Zoomer"
            Case ModeEnum.ZoomMoins
                Label1.Text = "Dézoomer"
            Case ModeEnum.Aucun
                Label1.Text = "Mode normal"
        End Select
    End Sub

    ''' <summary>
    ''' Inserts at IndexPointAfter, so the new point sits between IndexPointBefore and
    ''' IndexPointAfter. Inserting after vertex 3 sets them to 3 and 4, so the point becomes vertex
    ''' 4 and the old vertex 4 moves to 5. Nothing happens when IndexPointAfter is not below the
    ''' count.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If Me.IndexPointAfter < Me.mSelPoints.Count Then
            Me.mSelPoints.Insert(Me.IndexPointAfter, Pt)
            Me.mSelPoints.CalculBounds()
        End If
    End Sub

    ''' <summary>
    ''' Where a placed point lands: on a vertex of another part within 2 pixels
    ''' (GetOtherPointsRound), other than the vertices being moved with it, otherwise at the cursor.
    ''' </summary>
    Private Function GetPointPose(ByVal PtReel As MyTriPoint) As MyTriPoint
        For Each pt As MyTriPoint In GetOtherPointsRound(PtReel)
            If mIsOnPointSimultane Is Nothing OrElse Not mIsOnPointSimultane.Contains(pt) Then Return New MyTriPoint(pt.X, pt.Y)
        Next
        Return PtReel
    End Function

    ''' <summary>
    ''' Puts the vertex picked in Deplacer1 at Pt, together with its copies in the other parts that
    ''' were found when it was picked, so connected networks stay joined.
    ''' </summary>
    Private Sub DeplacePoint(ByVal Pt As MyTriPoint)
        Dim Pts As New List(Of MyTriPoint) From {mSelPoints(IndexPointBefore)}
        If mIsOnPointSimultane IsNot Nothing Then Pts.AddRange(mIsOnPointSimultane)
        ' X and Y are set on the vertex objects themselves, which the parts holding them share.
        ' The caller recomputes the selected part's bounds on release.
        For Each pt2 As MyTriPoint In Pts
            pt2.X = Pt.X
            pt2.Y = Pt.Y
        Next
    End Sub

    ''' <summary>
    ''' Only the pan needs the press: it records where the drag starts, and P_Paint shifts the
    ''' picture by mPoint2 - mPoint until the release.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Main AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
            mPoint = e.Location
            mPoint2 = e.Location
        End If
    End Sub

    ''' <summary>
    ''' Shows the coordinates under the cursor. In the pan the picture follows the drag. In the modes
    ''' that pick a vertex the one under the cursor is marked (mSelPoint); in the second step of an
    ''' insert or a move the spot where the point would land is marked (mSelPoint2), and a moved
    ''' vertex follows the cursor.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        AfficheDonnesPanel(e.X, e.Y)
        If Mode = ModeEnum.Main Then
            ' mPoint stays (0, 0) until a press in pan mode, so moving the cursor without a press
            ' does not shift the picture.
            If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso mPoint <> Point.Empty Then
                mPoint2 = e.Location
                P.Invalidate()
            End If
            Exit Sub
        End If
        If mSelPoints Is Nothing Then Exit Sub
        Dim PtReel As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
        mSelPoint = Nothing
        mSelPoint2 = Nothing
        Select Case Mode
            ' The modes that pick a vertex only mark it here; the click in P_MouseUp performs the
            ' action.
            Case ModeEnum.SupprimePoint, ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1, ModeEnum.Deplacer1, ModeEnum.Decoupe1
                mSelPoint = GetSelPoint(PtReel)
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                mSelPoint2 = GetPointPose(PtReel)
            ' During a move, the vertex and its copies follow the cursor live; the release fixes
            ' their final place.
            Case ModeEnum.Deplacer2
                mSelPoint2 = GetPointPose(PtReel)
                DeplacePoint(mSelPoint2)
        End Select
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' A click acts by mode. The normal mode selects the part under it; the point modes take the
    ''' vertex of the selected part within 2 pixels (a click elsewhere does nothing); the second
    ''' step of an insert or a move places the point as GetPointPose says and goes back to picking a
    ''' point; the split cuts the network at the vertex. The pan moves the frame by the drag, and
    ''' the zoom modes zoom about the click.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button acts. The click is converted to world coordinates once and used by
        ' every mode.
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim PtReel As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
        Select Case Mode
            Case ModeEnum.Aucun
                SelecPathPoint(PtReel)
                Exit Sub
            Case ModeEnum.Main
                ' The frame moves by the whole drag in pixels and the bitmap is rebuilt. Resetting
                ' mPoint and mPoint2 ends the live shift in P_Paint.
                If mPoint = Point.Empty Then Exit Sub
                TranslatePoints(New Point(e.X - mPoint.X, e.Y - mPoint.Y), False)
                mPoint = New Point
                mPoint2 = New Point
                Redraw()
                Exit Sub
            Case ModeEnum.ZoomPlus, ModeEnum.ZoomMoins
                ' mPoint carries the click to ZoomPlus and ZoomMoins as the zoom centre.
                mPoint = e.Location
                If Mode = ModeEnum.ZoomPlus Then ZoomPlus() Else ZoomMoins()
                Exit Sub
        End Select
        If mSelPoints Is Nothing Then Exit Sub
        ' Index is the position of the first vertex of the selected part within 2 pixels of the
        ' click, or -1 if there is none.
        Dim Index As Integer = GetSelPointIndex(PtReel)
        Select Case Mode
            Case ModeEnum.SupprimePoint
                ' A part keeps at least two vertices.
                If Index = -1 OrElse mSelPoints.Count < 3 Then Exit Sub
                RemoveSelPoint(PtReel)
                mSelPoints.CalculBounds()
                Redraw()
            Case ModeEnum.Decoupe1
                ' The split receives the vertex object, and DecoupeReseau refuses the part's two
                ' ends.
                If Index > -1 Then DecoupeReseau(mSelPoints(Index))
            Case ModeEnum.InsererPointAfter1
                If Index = -1 Then Exit Sub
                ' Insert cannot append, so nothing goes after the last vertex.
                If Index + 1 = mSelPoints.Count Then
                    Déclarations.LANGMESSAGES.GetAvertissement("Carte.151")
                Else
                    IndexPointBefore = Index
                    IndexPointAfter = Index + 1
                    Mode = ModeEnum.InsererPointAfter2
                End If
            Case ModeEnum.InsererPointBefore1
                If Index = -1 Then Exit Sub
                If Index = 0 Then
                    Déclarations.LANGMESSAGES.GetAvertissement("Carte.152")
                Else
                    IndexPointBefore = Index - 1
                    IndexPointAfter = Index
                    Mode = ModeEnum.InsererPointBefore2
                End If
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                ' The landing point may snap onto a vertex of another part. The mode goes back to
                ' the first step, so the next click picks a new vertex.
                Insert(GetPointPose(PtReel))
                mSelPoint2 = Nothing
                Mode = If(Mode = ModeEnum.InsererPointBefore2, ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1)
                Redraw()
            Case ModeEnum.Deplacer1
                If Index = -1 Then Exit Sub
                IndexPointBefore = Index
                ' The copies are collected once, when the vertex is picked; those same objects
                ' then move with it until the release.
                mIsOnPointSimultane = GetOtherPointsExact(mSelPoints(Index))
                ' No copy elsewhere gives the plain marker in DrawPoints.
                If mIsOnPointSimultane.Count = 0 Then mIsOnPointSimultane = Nothing
                Mode = ModeEnum.Deplacer2
            Case ModeEnum.Deplacer2
                ' The final place snaps as well. Clearing mIsOnPointSimultane and going back to
                ' Deplacer1 ends the move.
                DeplacePoint(GetPointPose(PtReel))
                mSelPoints.CalculBounds()
                mIsOnPointSimultane = Nothing
                mSelPoint2 = Nothing
                Mode = ModeEnum.Deplacer1
                Redraw()
        End Select
        AfficheMode()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The wheel zooms about the cursor, in whatever mode.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The wheel uses mPoint as the zoom centre, then clears both pan points, which ends any
        ' drag shift.
        mPoint = e.Location
        If e.Delta > 0 Then ZoomPlus() Else ZoomMoins()
        mPoint = New Point
        mPoint2 = New Point
    End Sub

    ''' <summary>
    ''' Returns True when PtReel lies within 2 pixels (a square 4 * zoom wide) of a vertex of a C1
    ''' part that the index returns for that point. Otherwise the function ends without a Return and
    ''' gives the Boolean default, False.
    ''' </summary>
    Private Function IsOnCadre1(ByVal PtReel As MyTriPoint) As Boolean
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        Dim mL As List(Of MyTriPointArray) = mQuadTreeOp1.Query(PtReel)
        For K As Integer = 0 To mL.Count - 1
            For KindexPoint As Integer = 0 To CType(mL.Item(K), ArrayList).Count - 1
                Dim mP As MyTriPoint = mL.Item(K).Item(KindexPoint)
                Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
                If mR.Contains(PtReel) Then
                    Return True
                End If
            Next
        Next
    End Function
    ''' <summary>
    ''' Returns True when GetOtherPointsRound finds at least one vertex of another part near PtReel;
    ''' otherwise it falls to the default, False.
    ''' </summary>
    Private Function IsOnOtherPoint(ByVal PtReel As MyTriPoint) As Boolean
        Dim L As List(Of MyTriPoint) = Me.GetOtherPointsRound(PtReel)
        If L Is Nothing Then Return False
        If L.Count > 0 Then
            Return True
        End If

    End Function
    ''' <summary>
    ''' Returns True when PtReel lies within the square 4 * zoom wide around any vertex of the
    ''' selected part.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal PtReel As MyTriPoint) As Boolean
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        Dim mP_ As PointF = GetPTPBoxFromReelCoordonnees(PtReel)
        For Kindex1 As Integer = 0 To CType(mSelPoints, ArrayList).Count - 1
            Dim mP As MyTriPoint = Me.mSelPoints.Item(Kindex1)
            Dim Pbox As PointF = GetPTPBoxFromReelCoordonnees(mP)
            Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
            If mR.Contains(PtReel) Then
                Return True
            End If

        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the first vertex of the selected part, in part order, within 2 pixels of the cursor,
    ''' or Nothing. The test is made both as a world square 4 * zoom wide and as a 4-pixel square on
    ''' screen.
    ''' </summary>
    Private Function GetSelPoint(ByVal PtReel As MyTriPoint) As MyTriPoint
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        Dim mP_ As PointF = GetPTPBoxFromReelCoordonnees(PtReel)
        For Kindex1 As Integer = 0 To CType(mSelPoints, ArrayList).Count - 1
            Dim mP As MyTriPoint = Me.mSelPoints.Item(Kindex1)
            Dim Pbox As PointF = GetPTPBoxFromReelCoordonnees(mP)
            Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
            Dim m As New MyRectangleF(Pbox.X - 2, Pbox.Y - 2, 4, 4)
            If mR.Contains(PtReel) Or m.Contains(mP_) Then
                Return mP
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same world-square test as GetSelPoint and returns the position of the first match,
    ''' or -1.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal PtReel As MyTriPoint) As Integer
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        For Kindex1 As Integer = 0 To CType(mSelPoints, ArrayList).Count - 1
            Dim mP As MyTriPoint = Me.mSelPoints.Item(Kindex1)
            Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
            If mR.Contains(PtReel) Then
                Return Kindex1
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Removes one vertex within 2 pixels of PtReel, scanning from the end. When two vertices are
    ''' that close, it removes the later one, whereas GetSelPointIndex reports the earlier one.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal PtReel As MyTriPoint)
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        For Kindex1 As Integer = Me.mSelPoints.Count - 1 To 0 Step -1
            Dim mP As MyTriPoint = Me.mSelPoints.Item(Kindex1)
            Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
            If mR.Contains(PtReel) Then
                Me.mSelPoints.RemoveAt(Kindex1)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when PtReel is near a vertex of a part other than the selected one. Without
    ''' IsDeplaceAll, C1's other parts are tested with a 2-pixel half-width and the neighbours'
    ''' parts with 1 pixel. With it, only the other side is tested, with 1 pixel: neighbours when a
    ''' C1 part is selected, C1 when a neighbour part is. It returns False when the selection is in
    ''' neither list.
    ''' </summary>
    Private Function IsOtherPoint(ByVal PtReel As MyTriPoint) As Boolean
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        Dim Select1 As Integer = GetIndexSelPoints()
        If Select1 = -1 Then Return False
        If Not IsDeplaceAll.Checked Then
            For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1.Item(Kindex1) Then
                    For Kindex2 As Integer = 0 To CType(mCadreOp1.Item(Kindex1), ArrayList).Count - 1
                        Dim mP As MyTriPoint = Me.mCadreOp1.Item(Kindex1).Item(Kindex2)
                        Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
                        If mR.Contains(PtReel) Then
                            Return True
                        End If
                    Next
                End If
            Next
            For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                For Kindex2 As Integer = 0 To mCadreOp2.Item(Kindex1).Count - 1
                    If Not mSelPoints Is mCadreOp2.Item(Kindex1).Item(Kindex2) Then
                        For Kindex3 As Integer = 0 To CType(mCadreOp2.Item(Kindex1).Item(Kindex2), ArrayList).Count - 1
                            Dim mP As MyTriPoint = Me.mCadreOp2.Item(Kindex1).Item(Kindex2).Item(Kindex3)
                            Dim mR As New MyRectangleF(mP.X - 1 * ZoomCrise, mP.Y - 1 * ZoomCrise, 2 * ZoomCrise, 2 * ZoomCrise)
                            If mR.Contains(PtReel) Then
                                Return True
                            End If
                        Next
                    End If
                Next
            Next
        Else
            If Select1 = 2 Then
                For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                    If Not mSelPoints Is mCadreOp1.Item(Kindex1) Then
                        For Kindex2 As Integer = 0 To CType(mCadreOp1.Item(Kindex1), ArrayList).Count - 1
                            Dim mP As MyTriPoint = Me.mCadreOp1.Item(Kindex1).Item(Kindex2)
                            Dim mR As New MyRectangleF(mP.X - 1 * ZoomCrise, mP.Y - 1 * ZoomCrise, 2 * ZoomCrise, 2 * ZoomCrise)
                            If mR.Contains(PtReel) Then
                                Return True
                            End If
                        Next
                    End If
                Next
            ElseIf Select1 = 1 Then
                For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                    For Kindex2 As Integer = 0 To mCadreOp2.Item(Kindex1).Count - 1
                        For Kindex3 As Integer = 0 To CType(mCadreOp2.Item(Kindex1).Item(Kindex2), ArrayList).Count - 1
                            Dim mP As MyTriPoint = Me.mCadreOp2.Item(Kindex1).Item(Kindex2).Item(Kindex3)
                            Dim mR As New MyRectangleF(mP.X - 1 * ZoomCrise, mP.Y - 1 * ZoomCrise, 2 * ZoomCrise, 2 * ZoomCrise)
                            If mR.Contains(PtReel) Then
                                Return True
                            End If
                        Next
                    Next
                Next
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Collects the vertex objects of other parts that sit at x, compared by EqualsRound with
    ''' precision 9. Without IsDeplaceAll it looks in C1's other parts, the other neighbour parts
    ''' and the hidden networks that touch a neighbour. With it, it looks only on the other side:
    ''' neighbours' parts when a C1 part is selected (1), C1's parts when a neighbour part is (2).
    ''' The list holds the objects themselves, so DeplacePoint can move them; it is empty when no
    ''' part is selected.
    ''' </summary>
    Private Function GetOtherPointsExact(ByVal x As MyTriPoint) As List(Of MyTriPoint)
        Dim Select1 As Integer = GetIndexSelPoints()
        Dim L As New List(Of MyTriPoint)
        'Select1, c'est mon tableau sélectionné
        If Select1 <> -1 Then
            If Not IsDeplaceAll.Checked Then
                'Je vais rechercher tous les points qui ne sont pas sélectionnés
                For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                    If Not mSelPoints Is mCadreOp1.Item(Kindex1) Then
                        For Kindex2 As Integer = 0 To CType(mCadreOp1.Item(Kindex1), ArrayList).Count - 1
                            Dim mP As MyTriPoint = Me.mCadreOp1.Item(Kindex1).Item(Kindex2)
                            If mP.EqualsRound(x, 9) Then
                                L.Add(mP)
                            End If
                        Next
                    End If
                Next
                For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                    For Kindex2 As Integer = 0 To mCadreOp2.Item(Kindex1).Count - 1
                        If Not mSelPoints Is mCadreOp2.Item(Kindex1).Item(Kindex2) Then
                            For Kindex3 As Integer = 0 To CType(mCadreOp2.Item(Kindex1).Item(Kindex2), ArrayList).Count - 1
                                Dim mP As MyTriPoint = Me.mCadreOp2.Item(Kindex1).Item(Kindex2).Item(Kindex3)
                                If mP.EqualsRound(x, 9) Then
                                    L.Add(mP)
                                End If
                            Next
                        End If
                    Next
                Next
                For Kindex1 As Integer = 0 To mVoisinsNonVisibles.Count - 1
                    Dim IndexMv As Integer = mVoisinsNonVisibles.Item(Kindex1)

                    For Kindex2 As Integer = 0 To mCadreOp3(IndexMv).Count - 1

                        For Kindex3 As Integer = 0 To CType(mCadreOp3(IndexMv)(Kindex2), ArrayList).Count - 1
                            Dim mP As MyTriPoint = mCadreOp3(IndexMv)(Kindex2).Item(Kindex3)
                            If mP.EqualsRound(x, 9) Then
                                L.Add(mP)
                            End If
                        Next
                    Next
                Next
            Else
                If Select1 = 2 Then
                    For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                        If Not mSelPoints Is mCadreOp1.Item(Kindex1) Then
                            For Kindex2 As Integer = 0 To CType(mCadreOp1.Item(Kindex1), ArrayList).Count - 1
                                Dim mP As MyTriPoint = Me.mCadreOp1.Item(Kindex1).Item(Kindex2)
                                If mP.EqualsRound(x, 9) Then
                                    L.Add(mP)
                                End If
                            Next
                        End If
                    Next
                ElseIf Select1 = 1 Then
                    For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                        For Kindex2 As Integer = 0 To mCadreOp2.Item(Kindex1).Count - 1
                            For Kindex3 As Integer = 0 To CType(mCadreOp2.Item(Kindex1).Item(Kindex2), ArrayList).Count - 1
                                Dim mP As MyTriPoint = Me.mCadreOp2.Item(Kindex1).Item(Kindex2).Item(Kindex3)
                                If mP.EqualsRound(x, 9) Then
                                    If IsSimultane.Checked Then


                                    End If
                                    L.Add(mP)
                                End If
                            Next
                        Next
                    Next
                End If
            End If

        End If
        Return L
    End Function


    ''' <summary>
    ''' Like GetOtherPointsExact, but by distance to the cursor, for snapping. Without IsDeplaceAll,
    ''' C1 and neighbour parts come from the spatial indexes and match when the cursor is within 4
    ''' pixels of the vertex on screen (an 8-pixel square); hidden networks that touch a neighbour
    ''' are scanned in full with a 2-pixel world square. With IsDeplaceAll, only the other side is
    ''' scanned, with the 2-pixel square. Results come in scan order, the order in which
    ''' GetPointPose tries them.
    ''' </summary>
    Private Function GetOtherPointsRound(ByVal ptReel As MyTriPoint) As List(Of MyTriPoint)
        Dim ZoomCrise As Single = GetTransformRapportTrait()
        Dim mP1 As PointF = GetPTPBoxFromReelCoordonnees(ptReel)
        Dim Select1 As Integer = GetIndexSelPoints()
        Dim L As New List(Of MyTriPoint)
        'Select1, c'est mon tableau sélectionné 
        Dim mRBounds As MyRectangleF = Me.mSelPoints.Bounds.Clone
        mRBounds.Inflate(2)
        If Select1 <> -1 Then
            If Not IsDeplaceAll.Checked Then
                'Je vais rechercher tous les points qui ne sont pas sélectionnés
                Dim mL As List(Of MyTriPointArray) = mQuadTreeOp1.Query(ptReel)
                For Kindex1 As Integer = 0 To mL.Count - 1
                    If Not mSelPoints Is mL.Item(Kindex1) Then
                        For Kindex2 As Integer = 0 To CType(mL.Item(Kindex1), ArrayList).Count - 1
                            Dim mP As MyTriPoint = mL.Item(Kindex1).Item(Kindex2)
                            Dim mP_ As PointF = GetPTPBoxFromReelCoordonnees(mP)
                            Dim mR As New MyRectangleF(mP_.X - 4, mP_.Y - 4, 8, 8)
                            If mR.Contains(mP1) Then
                                L.Add(mP)
                            End If
                        Next
                    End If
                Next
                mL = mQuadTreeOp2.Query(ptReel)
                For Kindex1 As Integer = 0 To mL.Count - 1
                    If Not mSelPoints Is mL.Item(Kindex1) Then
                        For Kindex2 As Integer = 0 To CType(mL.Item(Kindex1), ArrayList).Count - 1
                            Dim mP As MyTriPoint = mL.Item(Kindex1).Item(Kindex2)
                            Dim mP_ As PointF = GetPTPBoxFromReelCoordonnees(mP)
                            Dim mR As New MyRectangleF(mP_.X - 4, mP_.Y - 4, 8, 8)
                            If mR.Contains(mP1) Then
                                L.Add(mP)
                            End If
                        Next
                    End If
                Next
                For Kindex1 As Integer = 0 To mVoisinsNonVisibles.Count - 1
                    Dim Index As Integer = mVoisinsNonVisibles.Item(Kindex1)
                    For Kindex2 As Integer = 0 To mCadreOp3(Index).Count - 1
                        For Kindex3 As Integer = 0 To CType(mCadreOp3(Index)(Kindex2), ArrayList).Count - 1
                            Dim mP As MyTriPoint = mCadreOp3(Index)(Kindex2).Item(Kindex3)
                            Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
                            If mR.Contains(ptReel) Then
                                L.Add(mP)
                            End If
                        Next
                    Next
                Next
            Else
                If Select1 = 2 Then
                    For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                        If Not mSelPoints Is mCadreOp1.Item(Kindex1) Then
                            For Kindex2 As Integer = 0 To CType(mCadreOp1.Item(Kindex1), ArrayList).Count - 1
                                Dim mP As MyTriPoint = mCadreOp1.Item(Kindex1).Item(Kindex2)
                                Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
                                If mR.Contains(ptReel) Then
                                    L.Add(mP)
                                End If
                            Next
                        End If
                    Next
                ElseIf Select1 = 1 Then
                    For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                        For Kindex2 As Integer = 0 To mCadreOp2.Item(Kindex1).Count - 1
                            For Kindex3 As Integer = 0 To CType(mCadreOp2.Item(Kindex1).Item(Kindex2), ArrayList).Count - 1
                                Dim mP As MyTriPoint = mCadreOp2.Item(Kindex1).Item(Kindex2).Item(Kindex3)
                                Dim mR As New MyRectangleF(mP.X - 2 * ZoomCrise, mP.Y - 2 * ZoomCrise, 4 * ZoomCrise, 4 * ZoomCrise)
                                If mR.Contains(ptReel) Then
                                    If IsSimultane.Checked Then

                                    End If
                                    L.Add(mP)
                                End If
                            Next
                        Next
                    Next
                End If
            End If


        End If
        Return L
    End Function
    ''' <summary>
    ''' Tells which list holds the selected part, by identity: 1 for C1's parts, 2 for a
    ''' neighbour's, and -1 when no part is selected or the selected part has been deleted.
    ''' </summary>
    Private Function GetIndexSelPoints() As Integer
        For index As Integer = 0 To mCadreOp1.Count - 1
            If mSelPoints Is mCadreOp1(index) Then Return 1
        Next
        For index As Integer = 0 To mCadreOp2.Count - 1
            For index2 As Integer = 0 To mCadreOp2(index).Count - 1
                If mSelPoints Is mCadreOp2(index)(index2) Then Return 2
            Next
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Selects the part under a click in normal mode, trying C1's parts first, then the
    ''' neighbours'. A part that the index returns alone for the point is taken without further
    ''' test. When several come back, the first whose path contains the point
    ''' (GraphicsPath.IsVisible) wins. A click that hits nothing clears both the selection and the
    ''' active network.
    ''' </summary>
    Private Sub SelecPathPoint(ByVal PtReel As MyTriPoint)

        Dim mL As List(Of MyTriPointArray) = mQuadTreeOp1.Query(PtReel)
        For K As Integer = 0 To mL.Count - 1
            If mL.Count = 1 Then
                Me.mSelPoints = mCadreOp1.Item(mL.Item(K).Row)
                mCarteActive = mC1
                Lock = True
                Me.SetListeZone()
                Lock = False
                Dim T As New Threading.Thread(AddressOf Redraw)
                T.Start()
                Exit Sub
            Else
                Dim Gp As Drawing2D.GraphicsPath = mL.Item(K).GetPath
                If Gp.IsVisible(PtReel.ToPointF) Then
                    Me.mSelPoints = mCadreOp1.Item(mL.Item(K).Row)
                    mCarteActive = mC1
                    Lock = True
                    Me.SetListeZone()
                    Lock = False
                    Dim T As New Threading.Thread(AddressOf Redraw)
                    T.Start()
                    Exit Sub
                End If
            End If

        Next
        mL = mQuadTreeOp2.Query(PtReel)
        For K As Integer = 0 To mL.Count - 1
            If mL.Count = 1 Then
                Me.mSelPoints = mL.Item(K)
                ' Row is turned into a (neighbour, part) pair; only the neighbour position is used
                ' here, to set the active network.
                Dim Index As Point = GetCoupleIndiceOp2(mL.Item(K).Row)
                mCarteActive = Me.mVoisins(Index.X)
                Lock = True
                Me.SetListeZone()
                Lock = False
                Dim T As New Threading.Thread(AddressOf Redraw)
                T.Start()
                Exit Sub
            Else
                Dim Gp As Drawing2D.GraphicsPath = mL.Item(K).GetPath
                If Gp.IsVisible(PtReel.ToPointF) Then
                    Me.mSelPoints = mL.Item(K)
                    Dim Index As Point = GetCoupleIndiceOp2(mL.Item(K).Row)
                    mCarteActive = Me.mVoisins(Index.X)
                    Lock = True
                    Me.SetListeZone()
                    Lock = False
                    Dim T As New Threading.Thread(AddressOf Redraw)
                    T.Start()
                    Exit Sub
                End If
            End If
        Next
        mCarteActive = Nothing
        mSelPoints = Nothing
        Me.SetListeZone()
        Me.Redraw()
    End Sub

    ''' <summary>
    ''' Turns a flat index over all neighbour parts, counted in mCadreOp2 order, into (neighbour
    ''' position, part position). With neighbours of 3 and 2 parts, index 4 gives (1, 1). An index
    ''' past the end falls to the default Point, (0, 0).
    ''' </summary>
    Private Function GetCoupleIndiceOp2(ByVal i As Integer) As Point
        Dim Indice As Integer = 0
        For index1 As Integer = 0 To mCadreOp2.Count - 1
            For index2 As Integer = 0 To mCadreOp2.Item(index1).Count - 1
                If Indice = i Then
                    Dim Pt As New Point(index1, index2)
                    Return Pt
                End If
                Indice += 1
            Next
        Next

    End Function

    ''' <summary>
    ''' Fills the Zone list with one "id / n" entry per part of the active network and shows the
    ''' selected part's entry. Index starts at 0, so part 0 is shown when the selected part is not
    ''' in the list. With no active network the list stays empty.
    ''' </summary>
    Private Sub SetListeZone()
        Zone.Items.Clear()
        If Me.mCarteActive Is Me.mC1 Then
            Dim Index As Integer
            For Kindex1 As Integer = 0 To mCadreOp1.Count - 1
                If mCadreOp1(Kindex1) Is Me.mSelPoints Then
                    Index = Kindex1
                End If
                Zone.Items.Add(mCarteActive.Identifiant & " / " & Kindex1.ToString)
            Next
            Me.Zone.Text = mCarteActive.Identifiant & " / " & Index.ToString
        Else
            For Kindex1 As Integer = 0 To mCadreOp2.Count - 1
                If mCarteActive Is Me.mVoisins(Kindex1) Then
                    Dim Index As Integer
                    For Kindex2 As Integer = 0 To mCadreOp2(Kindex1).Count - 1
                        If mCadreOp2(Kindex1)(Kindex2) Is Me.mSelPoints Then
                            Index = Kindex2
                        End If
                        Zone.Items.Add(mCarteActive.Identifiant & " / " & Kindex2.ToString)
                    Next
                    Me.Zone.Text = mCarteActive.Identifiant & " / " & Index.ToString
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Drops a closing point that equals the first point; this is the reverse of AddLastPoint.
    ''' </summary>
    Private Sub RemoveLastPoint(ByVal mOp As MyTriPointArray)
        If mOp.Item(0).Equals(mOp.Item(mOp.Count - 1)) Then
            mOp.RemoveAt(mOp.Count - 1)
        End If
    End Sub
    ''' <summary>
    ''' Closes a ring by appending its first point when the last point differs. Button1 uses it for
    ''' the parts recorded in mOpFermes. AddSansBounds leaves the bounds to the caller, which
    ''' recomputes them next.
    ''' </summary>
    Private Sub AddLastPoint(ByVal mOp As MyTriPointArray)
        If Not mOp.Item(0).Equals(mOp.Item(mOp.Count - 1)) Then
            mOp.AddSansBounds(mOp.Item(0))
        End If
    End Sub

    ''' <summary>
    ''' Panning moves only the frame, by T pixels; the geometry stays in world coordinates.
    ''' </summary>
    Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
        CadreBounds = New MyRectangleF(CadreBounds.X + T.X, CadreBounds.Y + T.Y, CadreBounds.Width, CadreBounds.Height)
        If IsRedraw Then
            Me.Redraw()
        End If

    End Sub

    ''' <summary>
    ''' Zooms in by 1 + Facteur / 100 (1.2 for 20) about mPoint and brings that point to the panel
    ''' centre. It shifts the frame so that mPoint is the origin, scales the frame, then shifts it
    ''' by half the panel. With CadreBounds (0, 0, 600, 300), a click at (300, 150) and a 600 by 600
    ''' panel, the frame goes to (-300, -150, 600, 300), then (-360, -180, 720, 360), then (-60,
    ''' 120, 720, 360), and the clicked place is now at pixel (300, 300).
    ''' </summary>
    Private Sub ZoomPlus()
        Dim Fac As Single = 1 + Facteur.Value / 100
        Dim m As New Point(-mPoint.X, -mPoint.Y)
        TranslatePoints(m, False)
        CadreBounds = New MyRectangleF(CadreBounds.X * Fac, CadreBounds.Y * Fac, CadreBounds.Width * Fac, CadreBounds.Height * Fac)
        m = New Point(P.Width / 2, P.Height / 2)
        TranslatePoints(m, False)
        Me.Redraw()
    End Sub
    ''' <summary>
    ''' Zooms out by the same factor. It shifts the frame by -mPoint, divides it, then shifts it by
    ''' mPoint / Fac, which Point rounds to whole pixels. With the same click at (300, 150) and
    ''' factor 1.2, the frame goes to (-300, -150, 600, 300), then (-250, -125, 500, 250), then (0,
    ''' 0, 500, 250).
    ''' </summary>
    Private Sub ZoomMoins()
        Dim Fac As Single = 1 + Facteur.Value / 100
        Dim m As New Point(-mPoint.X, -mPoint.Y)

        TranslatePoints(m, False)
        CadreBounds = New MyRectangleF(CadreBounds.X / Fac, CadreBounds.Y / Fac, CadreBounds.Width / Fac, CadreBounds.Height / Fac)
        m = New Point(mPoint.X / Fac, mPoint.Y / Fac)

        TranslatePoints(m, False)
        Me.Redraw()
    End Sub

    ''' <summary>
    ''' For each edge of mOp1, starting with the one from the last vertex to vertex 0, looks for a
    ''' vertex of mOp2 that lies on the edge next to a shared end. When exactly one end of the edge
    ''' is in mOp2, the mOp2 vertex after the shared one is tried, then the one before it (the last
    ''' one when the shared vertex is first). A candidate must pass the coordinate range checks and
    ''' must not already be in mOp1. mPtsIsoles must exist before the call.
    ''' </summary>
    Public Sub RechercheIsoles(ByVal mOp1 As MyTriPointArray, ByVal mOp2 As MyTriPointArray, ByVal Insert As Boolean)

        For index1 As Integer = 0 To mOp1.Count - 1
            Dim Pt1_1, Pt1_2, Ptout As MyTriPoint
            If index1 = 0 Then
                Pt1_1 = mOp1.Item(mOp1.Count - 1)
                Pt1_2 = mOp1.Item(0)
            Else
                Pt1_1 = mOp1.Item(index1 - 1)
                Pt1_2 = mOp1.Item(index1)
            End If
            Dim IsCotent1, IsContent2 As Boolean
            IsCotent1 = mOp2.Contains(Pt1_1)
            IsContent2 = mOp2.Contains(Pt1_2)

            Dim index2 As Integer = 1
            Dim isOk As Boolean = False
            If IsCotent1 And Not IsContent2 Then
                Dim index As Integer = mOp2.GetIndexTriPoint(Pt1_1)
                If index < mOp2.Count - 1 Then
                    Ptout = mOp2.Item(index + 1)
                    If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                        If mOp1.Contains(Ptout) Then
                            isOk = False
                        Else
                            isOk = True
                        End If
                    End If
                End If
                If Not isOk Then
                    If index > 0 Then
                        Ptout = mOp2.Item(index - 1)
                        If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                            If mOp1.Contains(Ptout) Then
                                isOk = False
                            Else
                                isOk = True
                            End If
                        End If
                    Else
                        Ptout = mOp2.Item(mOp2.Count - 1)
                        If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                            If mOp1.Contains(Ptout) Then
                                isOk = False
                            Else
                                isOk = True
                            End If
                        End If
                    End If
                End If
            ElseIf IsContent2 And Not IsCotent1 Then
                index2 = 2
                Dim index As Integer = mOp2.GetIndexTriPoint(Pt1_2)
                If index < mOp2.Count - 1 Then
                    Ptout = mOp2.Item(index + 1)
                    If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                        If mOp1.Contains(Ptout) Then
                            isOk = False
                        Else
                            isOk = True
                        End If
                    End If
                End If
                If Not isOk Then
                    If index > 0 Then
                        Ptout = mOp2.Item(index - 1)
                        If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                            If mOp1.Contains(Ptout) Then
                                isOk = False
                            Else
                                isOk = True
                            End If
                        End If
                    Else
                        Ptout = mOp2.Item(mOp2.Count - 1)
                        If (Ptout.X > Pt1_1.X And Ptout.X < Pt1_2.X) Or (Ptout.X < Pt1_1.X And Ptout.X > Pt1_2.X And (Ptout.Y > Pt1_1.Y And Ptout.Y < Pt1_2.Y)) Or (Ptout.Y < Pt1_1.Y And Ptout.Y > Pt1_2.Y) Then
                            If mOp1.Contains(Ptout) Then
                                isOk = False
                            Else
                                isOk = True
                            End If
                        End If
                    End If
                End If
            End If
            ' A candidate is kept only when it is collinear with the edge; Valeur is twice the
            ' signed area of the triangle the three points form. For the edge (0, 0)-(10, 0), the
            ' point (5, 0) gives 0 and is kept, while (5, 1) gives -10 and is rejected. With
            ' Insert, a clone goes in at index1, between the edge's two ends in ring order. The
            ' For bound was fixed when the loop started, so the loop stops at the original count.
            If Not Ptout Is Nothing And isOk Then
                Dim Valeur As Double = Pt1_1.X * (Ptout.Y - Pt1_2.Y) + Ptout.X * (Pt1_2.Y - Pt1_1.Y) + Pt1_2.X * (Pt1_1.Y - Ptout.Y)
                If Math.Abs(Valeur) < 0.01 Then
                    If Insert Then mOp1.Insert(index1, Ptout.Clone)
                    If Not mPtsIsoles.Contains(Ptout) Then
                        mPtsIsoles.AddSansBounds(Ptout)
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Lists in mPtsIsoles the part ends that meet no end of another part. For each C1 part, it
    ''' searches the neighbour parts that the index returns for the part's bounds inflated by 1.05.
    ''' For each neighbour part, it searches the parts of the other neighbours and all of C1's
    ''' parts. An end counts as connected when it Equals the first or last vertex of one of these
    ''' parts: a C1 part ending at (5, 5) is not listed if a neighbour part starts there. C1's parts
    ''' are not compared with one another, nor a neighbour's parts with the rest of its own network.
    ''' </summary>
    Public Sub RechercheIsoles(ByVal Insert As Boolean)


        mPtsIsoles = New MyTriPointArray
        For i2 As Integer = 0 To mCadreOp1.Count - 1
            Dim mPt1 As MyTriPointArray = mCadreOp1.Item(i2)
            Dim f1, f2 As Boolean
            f1 = False
            f2 = False
            Dim ptR As MyRectangleF = mPt1.Bounds.Clone
            ptR.Inflate(1.05)
            Dim L As List(Of MyTriPointArray) = Me.mQuadTreeOp2.Query(ptR)
            Dim index1 As Integer = 0
            Do Until index1 >= L.Count
                Dim Pta2 As MyTriPointArray = L.Item(index1)
                If mPt1.Item(0).Equals(Pta2.Item(0)) Or mPt1.Item(0).Equals(Pta2.Item(Pta2.Count - 1)) Then
                    f1 = True
                End If
                If mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(0)) Or mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(Pta2.Count - 1)) Then
                    f2 = True
                End If
                index1 += 1
            Loop
            If Not f1 Then
                mPtsIsoles.Add(mPt1.Item(0))
            End If
            If Not f2 Then
                mPtsIsoles.Add(mPt1.Item(mPt1.Count - 1))
            End If
        Next
        For i1 As Integer = 0 To mCadreOp2.Count - 1
            Dim mP1 As List(Of MyTriPointArray) = mCadreOp2.Item(i1)

            For index2 As Integer = 0 To mP1.Count - 1
                Dim mPt1 As MyTriPointArray = mP1.Item(index2)
                Dim f1, f2 As Boolean
                f1 = False
                f2 = False
                For i2 As Integer = 0 To mCadreOp2.Count - 1
                    If Not i2 = i1 Then
                        Dim mP2 As List(Of MyTriPointArray) = mCadreOp2.Item(i2)
                        For index3 As Integer = 0 To mP2.Count - 1
                            Dim Pta2 As MyTriPointArray = mP2.Item(index3)
                            If mPt1.Item(0).Equals(Pta2.Item(0)) Or mPt1.Item(0).Equals(Pta2.Item(Pta2.Count - 1)) Then
                                f1 = True
                            End If
                            If mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(0)) Or mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(Pta2.Count - 1)) Then
                                f2 = True
                            End If
                        Next
                    End If
                Next
                For i2 As Integer = 0 To mCadreOp1.Count - 1
                    Dim Pta2 As MyTriPointArray = mCadreOp1.Item(i2)
                    If mPt1.Item(0).Equals(Pta2.Item(0)) Or mPt1.Item(0).Equals(Pta2.Item(Pta2.Count - 1)) Then
                        f1 = True
                    End If
                    If mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(0)) Or mPt1.Item(mPt1.Count - 1).Equals(Pta2.Item(Pta2.Count - 1)) Then
                        f2 = True
                    End If
                Next
                If Not f1 Then
                    mPtsIsoles.Add(mPt1.Item(0))
                End If
                If Not f2 Then
                    mPtsIsoles.Add(mPt1.Item(mPt1.Count - 1))
                End If


            Next

        Next


    End Sub


    ''' <summary>
    ''' Snaps nearby vertices together, with mPtsIsoles collecting the vertices that others were
    ''' snapped onto. Each C1 part is paired with every neighbour part whose bounds intersect its
    ''' own. Then each neighbour part is paired with the parts of later neighbours (i2 &gt; i1), so
    ''' each pair of networks is visited once and parts of the same network are never paired. In
    ''' each pair the first part is the reference, so C1 wins over neighbours and an earlier
    ''' neighbour over a later one.
    ''' </summary>
    Public Sub Aimante(ByVal Precision As Integer)

        mPtsIsoles = New MyTriPointArray
        For i1 As Integer = 0 To mCadreOp1.Count - 1
            For i2 As Integer = 0 To mCadreOp2.Count - 1
                For index2 As Integer = 0 To mCadreOp2.Item(i2).Count - 1
                    If mCadreOp1.Item(i1).Bounds.IntersectWith(mCadreOp2.Item(i2).Item(index2).Bounds) Then
                        Me.Aimante(mCadreOp1.Item(i1), mCadreOp2.Item(i2).Item(index2), Precision, mCadreOp1.Item(i1).Bounds.Width, mCadreOp1.Item(i1).Bounds.Height)
                    End If
                Next
            Next
        Next
        For i1 As Integer = 0 To mCadreOp2.Count - 1
            For index1 As Integer = 0 To mCadreOp2.Item(i1).Count - 1
                Dim mOp1 As MyTriPointArray = mCadreOp2.Item(i1).Item(index1)
                For i2 As Integer = i1 + 1 To mCadreOp2.Count - 1
                    For index2 As Integer = 0 To mCadreOp2.Item(i2).Count - 1
                        Dim mOp2 As MyTriPointArray = mCadreOp2.Item(i2).Item(index2)
                        If mOp1.Bounds.IntersectWith(mOp2.Bounds) Then
                            Me.Aimante(mOp1, mOp2, Precision, mOp1.Bounds.Width, mOp1.Bounds.Height)
                        End If
                    Next
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Each vertex of mOp2 that EqualsRound matches to a vertex of mOp1 (with the given precision
    ''' and the reference part's width and height), but that is not exactly equal to it, is replaced
    ''' in its slot by mP1.Clone. The reference vertex is recorded once in mPtsIsoles.
    ''' </summary>
    Public Sub Aimante(ByVal mOp1 As MyTriPointArray, ByVal mOp2 As MyTriPointArray, ByVal Precision As Integer, ByVal Width As Double, ByVal Height As Double)
        For index1 As Integer = 0 To mOp1.Count - 1
            Dim mP1 As MyTriPoint = mOp1.Item(index1)
            For index2 As Integer = 0 To mOp2.Count - 1
                Dim mP2 As MyTriPoint = mOp2.Item(index2)
                If mP2.EqualsRound(mP1, Precision, Width, Height) And Not mP2.Equals(mP1) Then
                    mOp2.Item(index2) = mP1.Clone
                    If Not mPtsIsoles.Contains(mP1) Then
                        Me.mPtsIsoles.AddSansBounds(mP1)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes repeated consecutive vertices from the working parts of C1 and the neighbours, but
    ''' not from hidden networks. mPtsIsoles is reset first and then collects the vertex kept from
    ''' each pair.
    ''' </summary>
    Public Sub ElimineDoublons(ByVal Precision As Integer)
        Me.mPtsIsoles = New MyTriPointArray
        For i1 As Integer = 0 To mCadreOp1.Count - 1
            ElimineDoublons(mCadreOp1.Item(i1), Precision)
        Next
        For i1 As Integer = 0 To mCadreOp2.Count - 1
            For index1 As Integer = 0 To mCadreOp2.Item(i1).Count - 1
                Dim mOp1 As MyTriPointArray = mCadreOp2.Item(i1).Item(index1)
                ElimineDoublons(mOp1, Precision)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Scans from the end, so removals do not shift positions still to be visited; of each close
    ''' pair, the later vertex is dropped. [A, A', B] with A and A' equal under EqualsRound becomes
    ''' [A, B], and a run [A, A, A] becomes [A]. The first and last vertices are not compared with
    ''' each other.
    ''' </summary>
    Public Sub ElimineDoublons(ByVal mOp1 As MyTriPointArray, ByVal Precision As Integer)

        For index1 As Integer = mOp1.Count - 1 To 1 Step -1
            Dim mP1 As MyTriPoint = mOp1.Item(index1 - 1)
            Dim mP2 As MyTriPoint = mOp1.Item(index1)
            If mP1.EqualsRound(mP2, Precision) Then
                mOp1.RemoveAt(index1)
                If Not mPtsIsoles.Contains(mP1) Then
                    Me.mPtsIsoles.AddSansBounds(mP1)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' One handler serves all toolbar buttons, dispatched on the button's Tag, and every button
    ''' first clears the check markers. Mode buttons set the mode, the cursor and the label. The
    ''' insert modes need a selected part with at least two vertices and the split and move modes at
    ''' least one; otherwise they show a warning, and they do nothing at all when no part is
    ''' selected. Check buttons keep the current mode, run their check on the working parts and
    ''' report how many vertices ended up in mPtsIsoles.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton13.Click, HoverGradientButton12.Click, HoverGradientButton11.Click, HoverGradientButton10.Click, HoverGradientButton9.Click, HoverGradientButton8.Click, HoverGradientButton7.Click, HoverGradientButton6.Click, HoverGradientButton5.Click, HoverGradientButton3.Click, HoverGradientButton2.Click, HoverGradientButton1.Click
        Dim H As Selrazo.Windows.Forms.HoverGradientButton = sender
        Me.mPtsIsoles = Nothing
        Select Case H.Tag.ToString
            Case "C_NORMAL"
                Mode = ModeEnum.Aucun
                Me.P.Cursor = System.Windows.Forms.Cursors.Default
                Me.AfficheMode()
                Me.P.Invalidate()
            Case "C_MAIN"
                Mode = ModeEnum.Main
                Me.mPoint = New Point
                Me.mPoint2 = New Point
                Me.P.Cursor = System.Windows.Forms.Cursors.Hand
                Me.AfficheMode()
                Me.P.Invalidate()
            Case "C_ZOOMPLUS"
                Mode = ModeEnum.ZoomPlus
                Me.P.Cursor = System.Windows.Forms.Cursors.Hand
                Me.AfficheMode()
                Me.P.Invalidate()
            Case "C_ZOOMMOINS"
                Mode = ModeEnum.ZoomMoins
                Me.P.Cursor = System.Windows.Forms.Cursors.Hand
                Me.AfficheMode()
                Me.P.Invalidate()
            Case "C_INSERTAV"
                If Not Me.mSelPoints Is Nothing Then
                    If CType(Me.mSelPoints, ArrayList).Count > 1 Then
                        Mode = ModeEnum.InsererPointBefore1
                        Me.P.Cursor = System.Windows.Forms.Cursors.Cross
                        Me.AfficheMode()
                        Me.P.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                End If
            Case "C_INSERTAP"
                If Not Me.mSelPoints Is Nothing Then
                    If CType(Me.mSelPoints, ArrayList).Count > 1 Then
                        Mode = ModeEnum.InsererPointAfter1
                        Me.P.Cursor = System.Windows.Forms.Cursors.Cross
                        Me.AfficheMode()
                        Me.P.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                End If
            Case "C_DECOUPE"
                If Not Me.mSelPoints Is Nothing Then
                    If CType(Me.mSelPoints, ArrayList).Count > 0 Then
                        Mode = ModeEnum.Decoupe1
                        Me.P.Cursor = System.Windows.Forms.Cursors.Cross
                        Me.AfficheMode()
                        Me.P.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.154")
                    End If
                End If
            Case "C_DEPLACER"
                If Not Me.mSelPoints Is Nothing Then

                    If CType(Me.mSelPoints, ArrayList).Count > 0 Then
                        Mode = ModeEnum.Deplacer1
                        Me.P.Cursor = System.Windows.Forms.Cursors.Cross
                        Me.AfficheMode()
                        Me.P.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.154")
                    End If
                End If
            Case "C_SUPPRPT"
                Mode = ModeEnum.SupprimePoint
                Me.P.Cursor = System.Windows.Forms.Cursors.Cross
                Me.AfficheMode()
                Me.P.Invalidate()
            Case "C_ISOLE"
                Me.RechercheIsoles(False)
                Dim i As Integer = 0
                If Not Me.mPtsIsoles Is Nothing Then i = Me.mPtsIsoles.Count
                MsgBox(i.ToString & " incohérence(s) trouvée(s)", MsgBoxStyle.Information, "Information")
                Me.P.Invalidate()

            Case "C_NON_CONNECTES"
                Me.RechercheIsoles(True)
                Dim i As Integer = 0
                If Not Me.mPtsIsoles Is Nothing Then i = Me.mPtsIsoles.Count
                MsgBox(i.ToString & " connexion(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                Me.P.Invalidate()

            Case "C_AIMANTE"
                Me.Aimante(4)
                Dim i As Integer = 0
                If Not Me.mPtsIsoles Is Nothing Then i = Me.mPtsIsoles.Count
                MsgBox(i.ToString & " incohérence(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                Me.P.Invalidate()
            Case "C_ELIMINE_DOUBLONS"
                Me.ElimineDoublons(2)
                Dim i As Integer = 0
                If Not Me.mPtsIsoles Is Nothing Then i = Me.mPtsIsoles.Count
                MsgBox(i.ToString & " incohérence(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                Me.P.Invalidate()
        End Select
    End Sub
End Class
End Namespace
