' Edits the rings of one map (C1) alongside the rings of the maps around it, then writes them all
' back. The constructor sorts every other map into neighbours and hidden maps. Load copies each
' ring, without its repeated closing vertex, into mCadreOp1 (C1), mCadreOp2 (neighbours) or
' mCadreOp3 (hidden maps), and files each ring in a quad index. All drawing goes from
' OrigineBounds in map units to CadreBounds in the picture's pixels; pan and zoom move only
' CadreBounds. Redraw paints the rings into mBmp, and P_Paint copies mBmp and adds the markers
' that follow the cursor. The mouse handlers act on the selected ring, mSelPoints, through a mode
' state machine, and Button1 closes the rings again, stores them in the maps and saves the source
' file.
#Region "Imports"
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Threading
Imports System.Xml.XPath

Imports Selrazo.Stat
Imports Selrazo.Parseur
Imports Selrazo.Parseur.DotNetMatrix
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Vecteurs
Imports Selrazo.Carte.Remplissage
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.ExtensionMethods
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Dialogues
#End Region

Namespace Formes.Transformations
''' <summary>
''' A dialog whose DialogResult tells the caller whether the edited rings were written to the maps
''' and saved (OK) or dropped (Cancel).
''' </summary>
Public Class MyFusionZones
    Inherits MyToolBoxStyle

#Region "Déclaration"
    ''' <summary>
    ''' Map control that gives the base map, its raster, its long/lat conversion and the MSH file
    ''' that Button1 saves.
    ''' </summary>
    Public CC As CartesControl
    ''' <summary>
    ''' The collection of maps. Its quad index finds the neighbours, its selection adds maps to
    ''' them, and its projection and DEM feed the coordinate readout.
    ''' </summary>
    Public Cs As MyCartes
    ''' <summary>
    ''' Clones of C1's rings taken in the constructor, each with its bounds computed. Load uses them
    ''' for the starting extent and copies them again into mCadreOp1.
    ''' </summary>
    Public mOp1 As List(Of MyTriPointArray)
    ''' <summary>
    ''' Working rings of C1, kept open (the repeated closing vertex is dropped) and tagged in
    ''' mIndice with their position at load; edits and the final save act on these.
    ''' </summary>
    Public mCadreOp1 As List(Of MyTriPointArray)
    ''' <summary>
    ''' Working rings of the neighbour maps, one inner list for each entry of mVoisins at the same
    ''' index.
    ''' </summary>
    Public mCadreOp2 As List(Of List(Of MyTriPointArray))
    ''' <summary>
    ''' Working rings of the maps in mCarteNonVisibles, one inner list per map at the same index.
    ''' They are not drawn, but they are searched for shared vertices and written back by Button1.
    ''' </summary>
    Public mCadreOp3 As List(Of List(Of MyTriPointArray))
    ''' <summary>
    ''' Maps whose bounds meet C1's, plus the other selected maps. C1 itself is never in this list.
    ''' </summary>
    Public mVoisins As List(Of MyCarte)
    ''' <summary>
    ''' Indexes into mCarteNonVisibles, and so into mCadreOp3, of the hidden maps that have a ring
    ''' next to some neighbour's ring; only these hidden maps are searched for copies of a vertex.
    ''' </summary>
    Public mVoisinsNonVisibles As List(Of Integer)
    ''' <summary>
    ''' Every map of Cs that is neither C1 nor a neighbour.
    ''' </summary>
    Public mCarteNonVisibles As List(Of MyCarte)
    Private mC1 As MyCarte
    ''' <summary>
    ''' Quad indexes over the working rings, built in Load, that find the rings near a point or near
    ''' a bounds.
    ''' </summary>
    Private mQuadTreeOp1 As MyQuadTripointIndex(Of MyTriPointArray)
    Private mQuadTreeOp2 As MyQuadTripointIndex(Of MyTriPointArray)
    Private mQuadTreeOp3 As MyQuadTripointIndex(Of MyTriPointArray)
    ''' <summary>
    ''' Extent in map units of C1's and the neighbours' rings at load; this is the map side of every
    ''' conversion.
    ''' </summary>
    Public OrigineBounds As MyRectangleF
    ''' <summary>
    ''' Rectangle in the picture's pixels where OrigineBounds is drawn. Pan shifts it and zoom
    ''' scales it.
    ''' </summary>
    Public CadreBounds As MyRectangleF
    ''' <summary>
    ''' Fill and border styles: BSel for the selected ring, B1 for C1's rings and B2 for the
    ''' neighbours' rings.
    ''' </summary>
    Public BSel As New MyBackground("BouleVerte")
    Public B1 As New MyBackground("BouleRouge")
    Public B2 As New MyBackground("BouleBleue")
    ''' <summary>
    ''' Vertex markers. Puce1 is plain, Puce2 marks a vertex with one copy in another ring, and
    ''' Puce3 marks a vertex with several copies as well as highlighted points.
    ''' </summary>
    Public Puce1 As New Utilities.Dessin.MyPuce("defaut")
    Public Puce2 As New Utilities.Dessin.MyPuce("Survol")
    Public Puce3 As New Utilities.Dessin.MyPuce("Selection")
    ''' <summary>
    ''' During a pan drag, mPoint is where the left button went down and mPoint2 is where the cursor
    ''' is now; both are Point.Empty when no drag is under way. mPoint also carries the zoom centre.
    ''' </summary>
    Private mPoint As New Point
    Private mPoint2 As New Point
    ''' <summary>
    ''' Vertex or landing spot under the cursor, marked by DrawPoints and reset on every mouse move.
    ''' </summary>
    Private mSelPoint As MyTriPoint
    ''' <summary>
    ''' Copies of the vertex being moved, found in other rings by exact match when the vertex was
    ''' picked; they move with it. Nothing when there are none.
    ''' </summary>
    Private mIsOnPointSimultane As List(Of MyTriPoint)
    ''' <summary>
    ''' The selected ring. It is one of the working rings itself, so an edit through it changes that
    ''' ring. Nothing when no ring is selected.
    ''' </summary>
    Private mSelPoints As New MyTriPointArray
    Private mSelOtherPoint As List(Of MyTriPoint)
    Private mSelOtherPoints_ As New MyTriPointArray
    ''' <summary>
    ''' During an insert, the positions of the vertices on either side of the new point, which goes
    ''' in at IndexPointAfter. During a move, IndexPointBefore is the vertex being moved.
    ''' </summary>
    Private IndexPointBefore As Integer
    Private IndexPointAfter As Integer
    Private IndexPointOther_ As Integer
    ''' <summary>
    ''' Points found or changed by the last check or repair command. DrawPoints marks them, the
    ''' command's message counts them, and every tool button clears them.
    ''' </summary>
    Private mPtsIsoles As MyTriPointArray
    Private mCarteActive As MyCarte
    Private Mode As ModeEnum = ModeEnum.Aucun
    ''' <summary>
    ''' Off-screen picture of the rings built by Redraw and copied by P_Paint.
    ''' </summary>
    Private mBmp As Bitmap
    ''' <summary>
    ''' Set while mBmp is being built or painted. Redraw and P_Paint wait in 50 ms steps until it is
    ''' clear, because Redraw is also started on separate threads.
    ''' </summary>
    Private LockBMP As Boolean = False
    ''' <summary>
    ''' Set while SetListeZone refills the Zone list, so that Zone_SelectedIndexChanged ignores the
    ''' selection changes the refill raises.
    ''' </summary>
    Private Lock As Boolean = False
#End Region

#Region "Enumération"

    ''' <summary>
    ''' Mouse modes. The pairs ending in 1 and 2 are the two clicks of one action: the first picks a
    ''' vertex of the selected ring and the second places a point, after which the mode returns to
    ''' the first step.
    ''' </summary>
    Private Enum ModeEnum
        Aucun = 0
        SupprimePoint = 2
        InsererPointBefore1 = 3
        InsererPointBefore2 = 4
        InsererPointAfter1 = 5
        InsererPointAfter2 = 6
        Deplacer1 = 7
        Deplacer2 = 8
        Main = 9
        ZoomPlus = 10
        ZoomMoins = 11
    End Enum

#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Wires the picture's mouse events. Given a map control, it also clones C1's rings and sorts
    ''' every other map of Cs into neighbours or hidden maps. With CC Nothing, only the wiring is
    ''' done.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Cs As MyCartes, ByVal C1 As MyCarte)
        MyBase.New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P.MouseUp, AddressOf P_MouseUp
        AddHandler P.MouseWheel, AddressOf P_MouseWheel

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC Is Nothing Then Exit Sub
        Me.CC = CC
        Me.Cs = Cs
        mC1 = C1

        'Récupération des Vectoriels de la carte 1
        mOp1 = New List(Of Parseur.GeoProjections.MyTriPointArray)
        For i1 = 0 To mC1.mPts.Count - 1
            ' Bounds are computed on each clone because Load unions them into the starting extent.
            Dim mOp As MyTriPointArray = mC1.mPts(i1).mOp.Clone
            mOp.CalculBounds()
            mOp1.Add(mOp)
        Next

        'Récupération de ces cartes voisines
        Dim mC As MyCarte
        ' Maps whose indexed bounds meet C1's bounds; C1 is skipped if the query returns it.
        Dim mCs As List(Of IQuadObject) = Cs.TreeQuadIndex.Query(C1.Bounds)
        mVoisins = New List(Of MyCarte)
        For i1 = 0 To mCs.Count - 1
            mC = mCs(i1)
            If Not mC Is C1 Then mVoisins.Add(mC)
        Next

        'ajoute les cartes selectionnées dans la liste
        For i1 = 1 To Cs.SelectedIDs.Count - 1
            mC = Cs.Item(Cs.SelectedIDs(i1))
            If mVoisins.Contains(mC) = False Then mVoisins.Add(mC)
        Next

        'Récupération de toutes les cartes NonVisibles
        mCarteNonVisibles = New List(Of MyCarte)
        ' Each map of Cs other than C1 ends up in exactly one of mVoisins or mCarteNonVisibles.
        For i1 = 0 To Cs.Count - 1
            mC = Cs.Item(i1)
            If Not mC Is C1 AndAlso mVoisins.Contains(mC) = False Then mCarteNonVisibles.Add(mC)
        Next


        'Récupération de toutes les cartes NonVisibles mais voisines
        mVoisinsNonVisibles = New List(Of Integer)
        ' A hidden map is recorded once, as soon as one of its rings is next to (IsVoisin) any
        ' ring of any neighbour. The GoTo leaves the three inner loops together, so a hidden map
        ' touching neighbours A and B is still added only once.
        For i1 = 0 To mCarteNonVisibles.Count - 1
            Dim mCarte As MyCarte = mCarteNonVisibles(i1)
            For i2 = 0 To mVoisins.Count - 1
                Dim mC2 As MyCarte = mVoisins(i2)
                If Not mCarte Is mC2 Then
                    Dim mPts As Base.MyPoints = mCarte.mPts
                    For i3 = 0 To mPts.Count - 1
                        Dim mOp3 As MyTriPointArray = mPts(i3).mOp
                        For i4 = 0 To mC2.mPts.Count - 1
                            If mC2.mPts(i4).mOp.IsVoisin(mOp3) = True Then
                                mVoisinsNonVisibles.Add(i1)
                                GoTo SUITE
                            End If
                        Next
                    Next
                End If
            Next
SUITE:
        Next
    End Sub


#End Region

#Region "Evènements Form"

    ''' <summary>
    ''' After confirmation, writes the working rings back into the maps. Each ring is closed again
    ''' and its bounds recomputed, the maps' bounds are refreshed, and the base map is saved to its
    ''' MSH file.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("Voulez-vous définitivement enregistrer la modification dans le fond de carte " & ChrW(13) & ChrW(10) & CC.mCarte.FichierSourceMSH & " ?", MsgBoxStyle.OkCancel, "Modification du dessin") = MsgBoxResult.Ok Then
            ' The zone parts of rings deleted in the dialog go first, found by the position each
            ' ring had at load (mIndice), so the parts left stand in the order of mCadreOp1.
            Dim Restants As List(Of Integer) = mCadreOp1.ConvertAll(Function(Op) Op.mIndice)
            ' Parts are removed from the end, so the positions not yet tested keep their meaning.
            For i1 = mC1.mPts.Count - 1 To 0 Step -1
                If Not Restants.Contains(i1) Then mC1.mPts.Remove(i1)
            Next
            For i1 = 0 To mCadreOp1.Count - 1
                Dim mOp As MyTriPointArray = mCadreOp1(i1).Clone
                ' Load dropped the repeated closing vertex, so a clone of the first vertex is
                ' appended here unless the ring already ends on an equal vertex.
                If mOp(mOp.Count - 1).Equals(mOp(0)) = False Then mOp.Add(mOp(0).Clone)
                mOp.CalculBounds()
                mC1.mPts(i1).mOp = mOp
            Next
            ' Each map's bounds follow its new rings, as the spatial index files it by them.
            mC1.SetReelBounds()
            For i1 = 0 To mVoisins.Count - 1
                Dim mC As MyCarte = mVoisins(i1)
                ' A neighbour's parts are all cleared and rebuilt, one per working ring, so rings
                ' deleted in the dialog disappear. Each new MyPoint takes its centre from the
                ' ring's centroid.
                mC.mPts.Clear()
                'Modification du foncd de carte
                For i2 = 0 To mCadreOp2(i1).Count - 1
                    Dim mOp As MyTriPointArray = mCadreOp2(i1)(i2).Clone
                    If mOp(mOp.Count - 1).Equals(mOp(0)) = False Then mOp.Add(mOp(0).Clone)
                    mOp.CalculBounds()
                    Dim mPt As New Base.MyPoint
                    mPt.mOp = New MyTriPointArray()
                    mPt.Center = mOp.Centroid.Clone
                    mOp.CalculBounds()
                    mC.mPts.Add(mPt)
                    mC.mPts(i2).mOp = mOp
                Next
                mC.SetReelBounds()
            Next
            ' Hidden maps are rewritten in the same way, because moving a vertex also moves its
            ' copies in their rings.
            For i1 = 0 To mCarteNonVisibles.Count - 1
                Dim mC As MyCarte = mCarteNonVisibles(i1)
                mC.mPts.Clear()
                'Modification du foncd de carte
                For i2 = 0 To mCadreOp3(i1).Count - 1
                    Dim mOp As MyTriPointArray = mCadreOp3(i1)(i2).Clone
                    If mOp(mOp.Count - 1).Equals(mOp(0)) = False Then mOp.Add(mOp(0).Clone)
                    mOp.CalculBounds()
                    Dim mPt As New Base.MyPoint
                    mPt.mOp = New MyTriPointArray()
                    mPt.Center = mOp.Centroid.Clone
                    mOp.CalculBounds()
                    mC.mPts.Add(mPt)
                    mC.mPts(i2).mOp = mOp
                Next
                mC.SetReelBounds()
            Next
            CC.mCarte.SetOrigineBounds()
            CC.mCarte.SauverMSH(CC.mCarte.FichierSourceMSH)
            ' OK tells the caller that the maps changed and were saved. Answering Cancel to the
            ' question leaves the dialog open with nothing written.
            DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Closes with Cancel. Button1 is the only place that writes to the maps and saves the file, so
    ''' nothing is stored.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Builds the starting view and the working rings, selects C1's first ring and draws. Must run
    ''' after the constructor has filled mOp1, mVoisins and mCarteNonVisibles.
    ''' </summary>
    Private Sub MyFusionZones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OrigineBounds = New MyRectangleF
        'trouve l'emprise complète
        Dim FirstDraw As Integer = 0
        For i1 = 0 To mOp1.Count - 1
            Dim mOp As MyTriPointArray = mOp1(i1)
            If FirstDraw = 0 Then
                OrigineBounds = mOp.Bounds.Clone
                FirstDraw = 1
            Else
                OrigineBounds.Union(mOp.Bounds)
            End If
        Next

        'récupère les objet voisins
        Dim mC As MyCarte
        Dim fMOp As List(Of MyTriPointArray)
        ' Neighbours widen the extent but hidden maps do not, so hidden rings may lie outside the
        ' first view.
        For i1 = 0 To mVoisins.Count - 1
            mC = mVoisins(i1)
            fMOp = New List(Of MyTriPointArray)
            For i2 = 0 To mC.mPts.Count - 1
                OrigineBounds.Union(mC.mPts(i2).mOp.Bounds)
            Next
        Next

        'recherche du rapport hauteur largeur
        Dim rap As Double = OrigineBounds.Width / OrigineBounds.Height
        Dim rapPict As Double = P.Width / P.Height

        ' A wide extent takes the picture's full width and its height divided by the ratio;
        ' otherwise it takes the full height and its width times the ratio. Example: 2000 by 1000
        ' map units (ratio 2) in an 800 by 600 picture gives 800 by 300 pixels.
        If rap > 1 Then
            CadreBounds = New MyRectangleF(0, 0, P.Width, P.Height / rap)
        Else
            CadreBounds = New MyRectangleF(0, 0, P.Width * rap, P.Height)
        End If

        mCadreOp1 = New List(Of MyTriPointArray)
        ' Each working ring goes into a quad index so that clicks and vertex searches can find
        ' rings by position.
        mQuadTreeOp1 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        For i1 = 0 To mOp1.Count - 1
            Dim mOp As MyTriPointArray = mOp1(i1)
            Dim mOp2 As MyTriPointArray = mOp.Clone
            mOp2.CalculBounds()
            'Supprime le dernier point s'il est le meme que le premier
            If mOp2(mOp2.Count - 1).Equals(mOp2(0)) = True Then
                mOp2.RemoveAt(mOp2.Count - 1)
            End If
            mCadreOp1.Add(mOp2)
            mOp2.mIndice = i1
            mQuadTreeOp1.Insert(mOp2)
        Next


        mCadreOp2 = New List(Of List(Of MyTriPointArray))
        mQuadTreeOp2 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        ' Numbers the neighbour rings in one run across all neighbours: neighbour 0's rings first,
        ' then neighbour 1's, and so on. GetCoupleIndiceOp2 turns such a number back into a map
        ' and a ring; with 3 rings in neighbour 0, neighbour 1's second ring gets 4.
        Dim iQuad As Integer = 0
        For i1 = 0 To mVoisins.Count - 1
            ' The local mC1 and mOp1 hide the fields of the same names inside these loops.
            Dim mC1 As MyCarte = mVoisins(i1)
            Dim mOp1 As New List(Of MyTriPointArray)
            For i2 = 0 To mC1.mPts.Count - 1
                Dim mOp As MyTriPointArray = mC1.mPts(i2).mOp.Clone
                mOp.CalculBounds()
                'Supprime le dernier point s'il est le meme que le premier
                If mOp(mOp.Count - 1).Equals(mOp(0)) = True Then
                    mOp.RemoveAt(mOp.Count - 1)
                End If
                mOp1.Add(mOp)
                mOp.mIndice = iQuad
                mQuadTreeOp2.Insert(mOp)
                iQuad += 1
            Next
            mCadreOp2.Add(mOp1)
        Next

        mCadreOp3 = New List(Of List(Of MyTriPointArray))
        mQuadTreeOp3 = New MyQuadTripointIndex(Of MyTriPointArray)(New MyTriPoint(100, 100), 0, True)
        Dim iQuad2 As Integer = 0
        For i1 = 0 To mCarteNonVisibles.Count - 1
            Dim mC1 As MyCarte = mCarteNonVisibles(i1)
            Dim mOp1 As New List(Of MyTriPointArray)
            For i2 = 0 To mC1.mPts.Count - 1
                Dim mOp As MyTriPointArray = mC1.mPts(i2).mOp.Clone
                mOp.CalculBounds()
                'Supprime le dernier point s'il est le meme que le premier
                If mOp(mOp.Count - 1).Equals(mOp(0)) = True Then
                    mOp.RemoveAt(mOp.Count - 1)
                End If
                mOp1.Add(mOp)
                mOp.mIndice = iQuad2
                mQuadTreeOp3.Insert(mOp)
                iQuad += 1
            Next
            mCadreOp3.Add(mOp1)
        Next

        ' Définition des puce
        B1.Interieur.Opacite = 50
        B1.Bord.Opacite = 50
        B2.Interieur.Opacite = 50
        B2.Bord.Opacite = 50

        ' If this changes the box, IsEtiquette_CheckedChanged redraws; the working lists are
        ' already built by this point.
        IsEtiquette.Checked = True
        mCarteActive = mC1
        ' C1's first ring starts selected, so C1 must have at least one ring here.
        mSelPoints = mCadreOp1(0)
        SetListeZone()
        Redraw()
    End Sub

#End Region

#Region "Coordonnée Matricielle"
    ''' <summary>
    ''' Pixel to map. Inverts GetTransformDotNetMatrix, whose third row holds the translation, and
    ''' adds that translation to the upper-left 2×2 block times the column (x, y). The block is
    ''' diagonal (a flip and two scales), so the column form gives the same result as the row form.
    ''' </summary>
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint
        Dim Matrix As GeneralMatrix = GetTransformDotNetMatrix()
        Matrix = Matrix.Inverse
        Dim TranX As Double = Matrix.GetElement(2, 0)
        Dim TranY As Double = Matrix.GetElement(2, 1)
        Dim m2 As GeneralMatrix = Matrix.GetMatrix(0, 1, 0, 1)
        Dim M3 As New GeneralMatrix(2, 1)
        M3.SetElement(0, 0, x)
        M3.SetElement(1, 0, y)
        Dim m4 As GeneralMatrix = m2.Multiply(M3)
        Return New MyTriPoint(m4.GetElement(0, 0) + TranX, m4.GetElement(1, 0) + TranY)
    End Function

    ''' <summary>
    ''' Map to pixel without matrices. Each axis is scaled by CadreBounds over OrigineBounds, and y
    ''' is flipped so that larger map y lies higher in the picture. Example: Origine left 1000 and
    ''' width 2000, Cadre left 0 and width 800, x = 1500 gives 500 × 0.4 = 200.
    ''' </summary>
    Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF
        Dim x As Double = CadreBounds.Left + (Pt.X - OrigineBounds.Left) * CadreBounds.Width / OrigineBounds.Width
        Dim y As Double = CadreBounds.Top - (Pt.Y - OrigineBounds.Bottom) * CadreBounds.Height / OrigineBounds.Height
        Dim res As New PointF(x, y)
        Return res
    End Function

    ''' <summary>
    ''' The square of Demi pixels each side of a vertex, in the picture's pixels.
    ''' </summary>
    Private Function GetRectanglePixels(ByVal Pt As MyTriPoint, ByVal Demi As Integer) As Rectangle
        Dim Centre As PointF = GetPTPBoxFromReelCoordonnees(Pt)
        ' Example: Demi 2 around pixel (200, 150) gives a 4-pixel square starting at (198, 148).
        Return New Rectangle(CInt(Centre.X) - Demi, CInt(Centre.Y) - Demi, 2 * Demi, 2 * Demi)
    End Function

    ''' <summary>
    ''' The view chain as a GDI+ matrix for the rings' paths: shift to the extent's corner, flip y,
    ''' scale by frame over extent, then move to the frame's lower-left corner. Each step is
    ''' appended, so the steps apply in that order.
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix
        Dim M As New Drawing2D.Matrix
        M.Translate(-OrigineBounds.X, -OrigineBounds.Y, MatrixOrder.Append)
        M.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), MatrixOrder.Append)
        M.Scale(CadreBounds.Width / OrigineBounds.Width, CadreBounds.Height / OrigineBounds.Height, MatrixOrder.Append)
        M.Translate(CadreBounds.X, CadreBounds.Bottom, MatrixOrder.Append)
        Return M
    End Function

    ''' <summary>
    ''' The same chain as GetTransformMatrix in GeneralMatrix form, for points written as row
    ''' vectors (x, y, 1). Only GetReelCoordonneesFromPTPBox uses it, after inverting it.
    ''' </summary>
    Public Function GetTransformDotNetMatrix() As GeneralMatrix
        Dim M1 As New GeneralMatrix(3, 3)
        M1.SetElement(0, 0, 1)
        M1.SetElement(0, 1, 0)
        M1.SetElement(0, 2, 0)
        M1.SetElement(1, 0, 0)
        M1.SetElement(1, 1, 1)
        M1.SetElement(1, 2, 0)
        M1.SetElement(2, 0, -OrigineBounds.X)
        M1.SetElement(2, 1, -OrigineBounds.Y)
        ' M1's last diagonal entry is 0, and M4 is added rather than multiplied. M4 supplies that
        ' 1 and the final shift, so the third row becomes (Cadre.X − X·sx, Cadre.Bottom + Y·sy,
        ' 1).
        M1.SetElement(2, 2, 0)
        Dim M2 As New GeneralMatrix(3, 3)
        M2.SetElement(0, 0, 1)
        M2.SetElement(0, 1, 0)
        M2.SetElement(0, 2, 0)
        M2.SetElement(1, 0, 0)
        M2.SetElement(1, 1, -1)
        M2.SetElement(1, 2, 0)
        M2.SetElement(2, 0, 0)
        M2.SetElement(2, 1, 0)
        M2.SetElement(2, 2, 1)
        Dim M3 As New GeneralMatrix(3, 3)
        M3.SetElement(0, 0, CadreBounds.Width / OrigineBounds.Width)
        M3.SetElement(0, 1, 0)
        M3.SetElement(0, 2, 0)
        M3.SetElement(1, 0, 0)
        M3.SetElement(1, 1, CadreBounds.Height / OrigineBounds.Height)
        M3.SetElement(1, 2, 0)
        M3.SetElement(2, 0, 0)
        M3.SetElement(2, 1, 0)
        M3.SetElement(2, 2, 1)
        Dim M4 As New GeneralMatrix(3, 3)
        M4.SetElement(0, 0, 0)
        M4.SetElement(0, 1, 0)
        M4.SetElement(0, 2, 0)
        M4.SetElement(1, 0, 0)
        M4.SetElement(1, 1, 0)
        M4.SetElement(1, 2, 0)
        M4.SetElement(2, 0, CadreBounds.X)
        M4.SetElement(2, 1, CadreBounds.Bottom)
        M4.SetElement(2, 2, 1)
        Dim Mres As GeneralMatrix = M1.Multiply(M2)
        Mres = Mres.Multiply(M3)
        Mres = Mres.Add(M4)
        Return Mres
    End Function

    ''' <summary>
    ''' Map units per pixel along x. The vertex tests multiply it by 2 to get a 2-pixel reach in map
    ''' units; for example, 2000 units over 800 pixels gives 2.5, so the reach is ±5 units.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single
        Return OrigineBounds.Width / CadreBounds.Width
    End Function

#End Region

#Region "Dessin"
    ''' <summary>
    ''' Copies mBmp to the picture and then draws the cursor-dependent markers over it. During a pan
    ''' drag the whole picture is shifted by mPoint2 − mPoint, so it follows the mouse without a
    ''' Redraw; the shift needs both of mPoint's coordinates to be non-zero.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        While LockBMP = True
            Thread.Sleep(50)
        End While
        LockBMP = True
        If mBmp Is Nothing Then Redraw()
        If Mode = ModeEnum.Main Then
            If mPoint.X <> 0 And mPoint.Y <> 0 Then
                Dim Tx As Integer = mPoint2.X - mPoint.X
                Dim Ty As Integer = mPoint2.Y - mPoint.Y
                e.Graphics.TranslateTransform(Tx, Ty)
            End If
        End If
        e.Graphics.Clear(Color.White)
        e.Graphics.DrawImage(mBmp, 0, 0)
        ' The markers are drawn over the copied bitmap, so a cursor move needs only a repaint, not
        ' a Redraw.
        DrawPoints(e.Graphics)
        'Redessine les points sélectionnés
        LockBMP = False
    End Sub

    ''' <summary>
    ''' Rebuilds mBmp in this order: raster, the selected ring at full opacity, C1's rings in B1,
    ''' the neighbours' rings in B2, and finally markers on the selected ring's shared vertices.
    ''' Each ring shows its vertices as small discs and, with labels on, a map/ring label. Ends by
    ''' invalidating the picture.
    ''' </summary>
    Private Sub Redraw()
        While LockBMP = True
            Thread.Sleep(50)
        End While
        LockBMP = True
        mBmp = New Bitmap(P.Width, P.Height)
        Dim g As Graphics = Graphics.FromImage(mBmp)

        g.Clear(Color.White)
        Dim state As GraphicsState = g.Save()

        'Affichage des fonds Rasters
        If CC.mCarte.mOpenRaster.IsActive Then
            ' The raster draws itself through this dialog's two conversions, so it follows the
            ' current pan and zoom.
            CC.mCarte.mOpenRaster.GetFirstActiveRaster().Draw(g, P.Width, P.Height, AddressOf Me.GetReelCoordonneesFromPTPBox, AddressOf Me.GetPTPBoxFromReelCoordonnees)
        End If

        ' Outlines and vertices are drawn in the picture's pixels, the rings' paths turned by the
        ' map transform, so that pens and discs keep their size in pixels whatever the map's unit.
        Dim M As Drawing2D.Matrix = GetTransformMatrix()
        Dim State1 As GraphicsState = g.Save()

        g.SmoothingMode = SmoothingMode.AntiAlias
        If Not mSelPoints Is Nothing Then
            ' The selected ring is filled first. The loops below skip its fill and outline, but
            ' they still draw its vertices.
            Dim Op As Drawing2D.GraphicsPath = mSelPoints.GetPath()
            Op.Transform(M)
            BSel.Interieur.Opacite = 100
            BSel.Interieur.Draw(g, Op)
            BSel.Bord.Draw(g, Op, True)
        End If
        For i1 As Integer = 0 To mCadreOp1.Count - 1
            Dim mOp As MyTriPointArray = mCadreOp1(i1)
            If Not mOp Is mSelPoints Then
                Dim Op As Drawing2D.GraphicsPath = mOp.GetPath()
                Op.Transform(M)
                B1.Interieur.Draw(g, Op)
                B1.Bord.Draw(g, Op, True)
            End If
            For i2 As Integer = 0 To mOp.Count - 1
                'Affichage du numéro
                If IsEtiquette.Checked = True AndAlso (i2 = 0 Or i2 = 1) Then
                    Dim pt As PointF = GetPTPBoxFromReelCoordonnees(mOp(i2))
                    ' Numbers sit 5 pixels right for C1's rings and 10 pixels left for the
                    ' neighbours', so a shared vertex shows both numbers apart.
                    pt = New PointF(pt.X + 5, pt.Y)
                    g.DrawString(i2.ToString(), New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Red), pt)
                End If
                Dim rect As Rectangle = GetRectanglePixels(mOp(i2), 2)
                B1.Interieur.DrawDisque(g, rect)
                B1.Bord.DrawDisque(g, rect)
            Next

            'Affichage de l'étiquette
            If IsEtiquette.Checked = True Then
                ' The "identifier/position" label is centred on the ring's centroid by moving it
                ' back half its measured size.
                Dim SizeF1 As SizeF = g.MeasureString(mC1.Identifiant & "/" & i1.ToString, New Font("Arial", 10, FontStyle.Bold))
                Dim pt2 As PointF = GetPTPBoxFromReelCoordonnees(mOp.Centroid)
                pt2 = New PointF(pt2.X - SizeF1.Width / 2, pt2.Y - SizeF1.Height / 2)
                g.DrawString(mC1.Identifiant & "/" & i1.ToString, New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Brown), pt2)
            End If
        Next

        For i1 As Integer = 0 To mCadreOp2.Count - 1
            Dim mC As MyCarte = mVoisins(i1)
            For i2 As Integer = 0 To mCadreOp2(i1).Count - 1
                Dim mOp As MyTriPointArray = mCadreOp2(i1)(i2)
                If Not mOp Is mSelPoints Then
                    Dim Op As Drawing2D.GraphicsPath = mOp.GetPath()
                    Op.Transform(M)
                    B2.Interieur.Draw(g, Op)
                    B2.Bord.Draw(g, Op, True)
                End If
                For i3 As Integer = 0 To mOp.Count - 1
                    If IsEtiquette.Checked = True AndAlso (i3 = 0 Or i3 = 1) Then
                        Dim pt As PointF = GetPTPBoxFromReelCoordonnees(mOp(i3))
                        pt = New PointF(pt.X - 10, pt.Y)
                        g.DrawString(i3.ToString(), New Font("Arial", 7, FontStyle.Regular), New SolidBrush(Color.Red), pt)
                    End If
                    Dim rect As Rectangle = GetRectanglePixels(mOp(i3), 2)
                    B2.Interieur.DrawDisque(g, rect)
                    B2.Bord.DrawDisque(g, rect)
                Next

                'Affichage de l'étiquette
                If IsEtiquette.Checked = True Then
                    Dim SizeF1 As SizeF = g.MeasureString(mC.Identifiant & "/" & i2.ToString, New Font("Arial", 10, FontStyle.Bold))
                    Dim pt2 As PointF = GetPTPBoxFromReelCoordonnees(mOp.Centroid)
                    pt2 = New PointF(pt2.X - SizeF1.Width / 2, pt2.Y - SizeF1.Height / 2)
                    g.DrawString(mC.Identifiant & "/" & i2.ToString, New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.Navy), pt2)
                End If
            Next
        Next

        'Dessin des points MyTriPointArray Sélectionnés
        If Not mSelPoints Is Nothing Then
            ' Each vertex of the selected ring that has an exact copy in another ring
            ' (GetOtherPointsExact) gets a marker: Puce2 when it has one copy, and a larger Puce3
            ' when it has more.
            For i1 As Integer = 0 To mSelPoints.Count - 1
                Dim pt As MyTriPoint = mSelPoints(i1)
                Dim mPts_O As List(Of MyTriPoint) = GetOtherPointsExact(pt)
                If mPts_O.Count > 0 Then
                    Dim rect As Rectangle = GetRectanglePixels(pt, 2)
                    Dim Puce As Utilities.Dessin.MyPuce
                    If mPts_O.Count = 1 Then
                        Puce = Puce2
                    Else
                        Puce = Puce3
                        rect = GetRectanglePixels(pt, 3)
                    End If
                    Puce.Back.Interieur.DrawDisque(g, rect)
                    Puce.Back.Bord.DrawDisque(g, rect)
                End If
            Next
        End If

        g.Dispose()
        LockBMP = False
        ' Asks for a paint so the new bitmap shows, including when Redraw ran on its own thread.
        Me.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws the markers that follow the mode and cursor, at 4 pixels each side. These are the
    ''' vertices framing an insert (Puce3 after, Puce2 before), the vertex being moved (Puce1, 2 or
    ''' 3 by its number of copies), the last picked vertex in Deplacer1, the points of the last
    ''' check, and mSelPoint.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)

        Dim Puce As Utilities.Dessin.MyPuce
        'Dessiné le point précédent
        If Not mSelPoints Is Nothing Then
            If Mode = ModeEnum.InsererPointAfter1 Or
                    Mode = ModeEnum.InsererPointAfter2 Or
                    Mode = ModeEnum.InsererPointBefore1 Or
                    Mode = ModeEnum.InsererPointBefore2 Then
                If Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                    ' The indexes are checked against the ring's size, because a deletion or a new
                    ' selection can leave them past the end.
                    If IndexPointAfter > -1 AndAlso IndexPointAfter < mSelPoints.Count Then
                        Dim pt As MyTriPoint = mSelPoints(IndexPointAfter)
                        Dim rect As Rectangle = GetRectanglePixels(pt, 4)
                        Puce = Puce3
                        Puce.Back.Interieur.DrawDisque(g, rect)
                        Puce.Back.Bord.DrawDisque(g, rect)
                    End If
                    If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                        Dim pt As MyTriPoint = mSelPoints(IndexPointBefore)
                        Dim rect As Rectangle = GetRectanglePixels(pt, 4)
                        Puce = Puce2
                        Puce.Back.Interieur.DrawDisque(g, rect)
                        Puce.Back.Bord.DrawDisque(g, rect)
                    End If
                End If
            ElseIf Mode = ModeEnum.Deplacer2 Then
                'dessine le point qui va se déplacer
                If IndexPointBefore > -1 Then
                    If IndexPointBefore < mSelPoints.Count Then
                        Dim pt As MyTriPoint = mSelPoints(IndexPointBefore)
                        Dim rect As Rectangle = GetRectanglePixels(pt, 4)
                        Puce = Puce1
                        If Not mIsOnPointSimultane Is Nothing Then
                            If mIsOnPointSimultane.Count = 1 Then
                                Puce = Puce2
                            Else
                                Puce = Puce3
                            End If
                        End If
                        Puce.Back.Interieur.DrawDisque(g, rect)
                        Puce.Back.Bord.DrawDisque(g, rect)
                    End If
                End If
            ElseIf Mode = ModeEnum.Deplacer1 Then
                'dessine le point qui va se déplacer
                If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                    Dim pt As MyTriPoint = mSelPoints(IndexPointBefore)
                    Dim rect As Rectangle = GetRectanglePixels(pt, 4)
                    Puce = Puce3
                    Puce.Back.Interieur.DrawDisque(g, rect)
                    Puce.Back.Bord.DrawDisque(g, rect)
                End If
            End If
        End If

        'Affiche des points isolés en couleur bleue
        If Not mPtsIsoles Is Nothing Then
            For i As Integer = 0 To mPtsIsoles.Count - 1
                Dim pt As MyTriPoint = mPtsIsoles(i)
                Dim rect As Rectangle = GetRectanglePixels(pt, 4)
                Puce = Puce3
                Puce.Back.Interieur.DrawDisque(g, rect)
                Puce.Back.Bord.DrawDisque(g, rect)
            Next
        End If

        'affichage du pointSel en blanc
        If Not mSelPoint Is Nothing Then
            Dim pt As MyTriPoint = mSelPoint
            Dim rect As Rectangle = GetRectanglePixels(pt, 4)
            Puce = Puce3
            Puce.Back.Interieur.DrawDisque(g, rect)
            Puce.Back.Bord.DrawDisque(g, rect)
        End If

    End Sub

    ''' <summary>
    ''' Shows the cursor's map coordinates. With a projection it adds the unit and long/lat, and
    ''' with a DEM it also adds the altitude; without a projection it shows only X and Y. Any
    ''' failure leaves the labels as they were.
    ''' </summary>
    Friend Sub AfficheDonnesPanel(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim Pt As MyTriPoint = GetReelCoordonneesFromPTPBox(x, y)

            'Affichage des coordonnées matricielle
            If Not Cs.Projection Is Nothing Then
                If Not Cs.mDem Is Nothing Then
                    Dim Pt3 As MyTriPoint = CC.GetLongLat(Pt)
                    Dim Alti As Short = 0
                    Alti = Cs.mDem.GetAltitude(Pt3)
                    XY.Text = "Z= " & Format(Alti, "# ##0") & " ; X= " & Format(Pt.X, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite) & " ; Y= " & Format(Pt.Y, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite)
                Else
                    XY.Text = "X= " & Format(Pt.X, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite) & " ; Y= " & Format(Pt.Y, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(Cs.Projection.Unite)
                End If
                Dim Pt2 As MyTriPoint = CC.GetLongLat(Pt)
                LL.Text = "Long= " & Format(Pt2.X, "0.00000") & " ; Lat= " & Format(Pt2.Y, "0.00000")
            Else
                XY.Text = "X= " & Format(Pt.X, "# ### ##0.00") & " ; Y= " & Format(Pt.Y, "# ### ##0.00")
                LL.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The box changes which rings GetOtherPointsExact searches, so the shared-vertex markers in
    ''' the bitmap are rebuilt.
    ''' </summary>
    Private Sub IsDeplaceAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDeplaceAll.CheckedChanged
        Redraw()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the zone chosen in the Zone list from the active map's working
    ''' rings, and that map's first remaining ring becomes the selection. The map itself changes
    ''' only through Button1.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mCarteActive Is Nothing Then Exit Sub
        If MsgBox("Voulez-vous définitivement supprimer la zone " & Zone.Text & " ?", MsgBoxStyle.OkCancel, "Modification du dessin") = MsgBoxResult.Ok Then
            ' Positions in the Zone list match positions in the active map's ring list, because
            ' SetListeZone fills the list in that order.
            Dim N As Integer = Zone.SelectedIndex
            If mCarteActive Is mC1 Then
                'Suppression de l'opération1
                If N < mCadreOp1.Count Then
                    mCadreOp1.RemoveAt(N)
                    If mCadreOp1.Count > 0 Then
                        mSelPoints = mCadreOp1(0)
                    Else
                        mSelPoints = Nothing
                    End If
                End If
            Else
                'Suppression de l'opération2
                For i As Integer = 0 To mCadreOp2.Count - 1
                    If mVoisins(i) Is mCarteActive Then
                        If N < mCadreOp2(i).Count Then
                            mCadreOp2(i).RemoveAt(N)
                            If mCadreOp2(i).Count > 0 Then
                                mSelPoints = mCadreOp2(i)(0)
                            Else
                                mSelPoints = Nothing
                            End If
                        End If
                        Exit For
                    End If
                Next
            End If
            ' Lock stops the refill from selecting again through Zone_SelectedIndexChanged.
            Lock = True
            SetListeZone()
            Lock = False
            ' Redraw runs on a new thread and ends by invalidating the picture.
            Dim T As New Threading.Thread(AddressOf Redraw)
            T.Start()
        End If
    End Sub

    ''' <summary>
    ''' Selects the ring picked in the Zone list among the active map's rings; an index past the end
    ''' keeps the current selection.
    ''' </summary>
    Private Sub Zone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zone.SelectedIndexChanged
        If Lock = True Then Exit Sub
        Dim N As Integer = Zone.SelectedIndex
        If mCarteActive Is mC1 Then
            'Change pour l'opération1
            If N < mCadreOp1.Count Then mSelPoints = mCadreOp1(N)
        Else
            'Change pour l'opération2
            For i As Integer = 0 To mCadreOp2.Count - 1
                If mVoisins(i) Is mCarteActive Then
                    If N < mCadreOp2(i).Count Then mSelPoints = mCadreOp2(i)(N)
                    Exit For
                End If
            Next
        End If
        Dim T As New Threading.Thread(AddressOf Redraw)
        T.Start()
    End Sub

    Private Sub IsEtiquette_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsEtiquette.CheckedChanged
        Redraw()
        P.Invalidate()
    End Sub

#End Region

#Region "Action"
    ''' <summary>
    ''' Shows the current mode as a prompt in Label1; the two steps of an insert or a move each have
    ''' their own prompt.
    ''' </summary>
    Private Sub AfficheMode()
        Select Case Mode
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
    ''' Inserts Pt at IndexPointAfter, between the two vertices picked in the first step, and
    ''' refreshes the bounds. If the ring has since shrunk so that the index is past its end,
    ''' nothing is inserted.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If IndexPointAfter < mSelPoints.Count Then
            mSelPoints.Insert(IndexPointAfter, Pt)
            mSelPoints.CalculBounds()
        End If
    End Sub

    ''' <summary>
    ''' Where a placed point lands: on a vertex of another ring within 2 pixels (GetOtherPointsRound),
    ''' other than the vertices being moved with it, otherwise at the cursor.
    ''' </summary>
    Private Function GetPointPose(ByVal PtReel As MyTriPoint) As MyTriPoint
        For Each pt As MyTriPoint In GetOtherPointsRound(PtReel)
            ' Skipping the moved vertex's own copies stops the vertex from snapping onto itself
            ' during a move.
            If mIsOnPointSimultane Is Nothing OrElse Not mIsOnPointSimultane.Contains(pt) Then Return New MyTriPoint(pt.X, pt.Y)
        Next
        Return PtReel
    End Function

    ''' <summary>
    ''' Puts the vertex picked in Deplacer1 at Pt, together with its copies in the other rings that
    ''' were found when it was picked, so shared borders stay joined.
    ''' </summary>
    Private Sub DeplacePoint(ByVal Pt As MyTriPoint)
        ' X and Y are set on the existing objects, so mIsOnPointSimultane still holds the same
        ' copies at the next mouse move.
        Dim Pts As New List(Of MyTriPoint) From {mSelPoints(IndexPointBefore)}
        If mIsOnPointSimultane IsNot Nothing Then Pts.AddRange(mIsOnPointSimultane)
        For Each pt2 As MyTriPoint In Pts
            pt2.X = Pt.X
            pt2.Y = Pt.Y
        Next
    End Sub

    ''' <summary>
    ''' Only the pan needs the press: it records where the drag starts, and P_Paint shifts the
    ''' picture by mPoint2 - mPoint until the release.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Mode = ModeEnum.Main AndAlso e.Button = MouseButtons.Left Then
            mPoint = e.Location
            mPoint2 = e.Location
        End If
    End Sub

    ''' <summary>
    ''' Shows the coordinates under the cursor. In the pan the picture follows the drag. In the modes
    ''' that pick a vertex the one under the cursor is marked; in the second step of an insert the
    ''' spot where the point would land is marked, and in the second step of a move the vertex
    ''' follows the cursor.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The readout comes first, so it updates in every mode, even with no ring selected.
        AfficheDonnesPanel(e.X, e.Y)
        If Mode = ModeEnum.Main Then
            ' mPoint stays Point.Empty until a press in pan mode, so moves before a press change
            ' nothing.
            If e.Button = MouseButtons.Left AndAlso mPoint <> Point.Empty Then
                mPoint2 = e.Location
                P.Invalidate()
            End If
            Exit Sub
        End If
        If mSelPoints Is Nothing Then Exit Sub
        Dim PtReel As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
        ' Cleared first so that the hover marker disappears once the cursor leaves every vertex;
        ' GetSelPoint returns Nothing when none is in reach.
        mSelPoint = Nothing
        Select Case Mode
            Case ModeEnum.SupprimePoint, ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1, ModeEnum.Deplacer1
                mSelPoint = GetSelPoint(PtReel)
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                mSelPoint = GetPointPose(PtReel)
            Case ModeEnum.Deplacer2
                ' During a move, the vertex and its copies follow the cursor live and snap as they
                ' go; the click only ends the move.
                DeplacePoint(GetPointPose(PtReel))
        End Select
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' A click acts by mode. The normal mode selects the ring under it; the point modes take the
    ''' vertex of the selected ring within 2 pixels (a click elsewhere does nothing); the second
    ''' step of an insert or a move places the point as GetPointPose says and goes back to picking a
    ''' point. The pan moves the frame by the drag, and the zoom modes zoom about the click.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim PtReel As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
        Select Case Mode
            Case ModeEnum.Aucun
                ' A normal-mode click only selects a ring, and SelecPathPoint redraws by itself.
                SelecPathPoint(PtReel)
                Exit Sub
            Case ModeEnum.Main
                If mPoint = Point.Empty Then Exit Sub
                ' The frame moves by the whole drag and the pan state is reset, so P_Paint stops
                ' shifting the picture. Example: a press at (100, 100) and a release at (130, 90)
                ' move the frame by +30 and −10 pixels.
                TranslatePoints(New Point(e.X - mPoint.X, e.Y - mPoint.Y), False)
                mPoint = New Point
                mPoint2 = New Point
                Redraw()
                Exit Sub
            Case ModeEnum.ZoomPlus, ModeEnum.ZoomMoins
                mPoint = e.Location
                ' ZoomPlus and ZoomMoins read the click point from mPoint as their centre.
                If Mode = ModeEnum.ZoomPlus Then ZoomPlus() Else ZoomMoins()
                Exit Sub
        End Select
        If mSelPoints Is Nothing Then Exit Sub
        ' Position of the selected ring's vertex within 2 pixels of the click, taking the first in
        ' ring order when several are close, or −1 when none is.
        Dim Index As Integer = GetSelPointIndex(PtReel)
        Select Case Mode
            Case ModeEnum.SupprimePoint
                ' A ring keeps at least three vertices.
                If Index = -1 OrElse mSelPoints.Count < 4 Then Exit Sub
                ' RemoveSelPoint searches from the end, so when two vertices are in reach it
                ' removes the later one, not the one at Index.
                RemoveSelPoint(PtReel)
                mSelPoints.CalculBounds()
                Redraw()
            Case ModeEnum.InsererPointAfter1
                If Index = -1 Then Exit Sub
                ' Insert cannot append, so nothing goes after the last vertex.
                If Index + 1 = mSelPoints.Count Then
                    LANGMESSAGES.GetAvertissement("Carte.151")
                Else
                    IndexPointBefore = Index
                    ' Example: clicking vertex 3 gives before = 3 and after = 4, so the new point
                    ' goes in at 4, between them.
                    IndexPointAfter = Index + 1
                    Mode = ModeEnum.InsererPointAfter2
                End If
            Case ModeEnum.InsererPointBefore1
                If Index = -1 Then Exit Sub
                If Index = 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.152")
                Else
                    ' Example: clicking vertex 3 gives before = 2 and after = 3, so the new point
                    ' goes in at 3, again between them.
                    IndexPointBefore = Index - 1
                    IndexPointAfter = Index
                    Mode = ModeEnum.InsererPointBefore2
                End If
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                Insert(GetPointPose(PtReel))
                mSelPoint = Nothing
                ' Returns to the first step of the same insert, so several points can be added in
                ' a row.
                Mode = If(Mode = ModeEnum.InsererPointBefore2, ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1)
                Redraw()
            Case ModeEnum.Deplacer1
                If Index = -1 Then Exit Sub
                IndexPointBefore = Index
                ' Copies are looked up once, by exact coordinates, and then move with the vertex
                ' until the click that places it.
                mIsOnPointSimultane = GetOtherPointsExact(mSelPoints(Index))
                ' No copy elsewhere gives the plain marker in DrawPoints.
                If mIsOnPointSimultane.Count = 0 Then mIsOnPointSimultane = Nothing
                Mode = ModeEnum.Deplacer2
            Case ModeEnum.Deplacer2
                DeplacePoint(GetPointPose(PtReel))
                ' Only the selected ring's bounds are refreshed here; Button1 recomputes every
                ' ring's bounds when it saves.
                mSelPoints.CalculBounds()
                mIsOnPointSimultane = Nothing
                Mode = ModeEnum.Deplacer1
                Redraw()
        End Select
        AfficheMode()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The wheel zooms about the cursor, in whatever mode.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        mPoint = e.Location
        If e.Delta > 0 Then ZoomPlus() Else ZoomMoins()
        ' Reset after the zoom so that P_Paint and the pan see no drag in progress.
        mPoint = New Point
        mPoint2 = New Point
    End Sub

    ''' <summary>
    ''' True when the point lies within 2 pixels of a vertex of a C1 ring that the quad index
    ''' returns for that point; otherwise it falls through to False.
    ''' </summary>
    Private Function IsOnCadre1(ByVal PtReel As MyTriPoint) As Boolean
        Dim Rap As Single = GetTransformRapportTrait()
        Dim mCs As List(Of MyTriPointArray) = mQuadTreeOp1.Query(PtReel)
        For i As Integer = 0 To mCs.Count - 1
            For j As Integer = 0 To mCs(i).Count - 1
                Dim pt As MyTriPoint = mCs(i)(j)
                Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                If Rect.Contains(PtReel) = True Then Return True
            Next
        Next
    End Function

    ''' <summary>
    ''' True when GetOtherPointsRound finds any vertex of another ring within 2 pixels of the point.
    ''' </summary>
    Private Function IsOnOtherPoint(ByVal PtReel As MyTriPoint) As Boolean
        Dim Ls As List(Of MyTriPoint) = GetOtherPointsRound(PtReel)
        If Ls Is Nothing Then Return False
        If Ls.Count > 0 Then Return True
    End Function

    ''' <summary>
    ''' True when the point lies within 2 pixels of a vertex of the selected ring. The test boxes
    ''' are built in map units, 2 × GetTransformRapportTrait on each side.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal PtReel As MyTriPoint) As Boolean
        'Teste si un pointSélectionné est compris dans la zone
        Dim Rap As Single = GetTransformRapportTrait()
        Dim Pf As PointF = GetPTPBoxFromReelCoordonnees(PtReel)
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim pt As MyTriPoint = mSelPoints(i)
            Dim pf1 As PointF = GetPTPBoxFromReelCoordonnees(pt)
            Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
            If Rect.Contains(PtReel) = True Then Return True
        Next
    End Function

    ''' <summary>
    ''' Returns the first vertex of the selected ring in ring order whose 2-pixel box holds the
    ''' point, or Nothing.
    ''' </summary>
    Private Function GetSelPoint(ByVal PtReel As MyTriPoint) As MyTriPoint
        Dim Rap As Single = GetTransformRapportTrait()
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim pt As MyTriPoint = mSelPoints(i)
            Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
            If Rect.Contains(PtReel) = True Then Return pt
        Next
    End Function

    ''' <summary>
    ''' Same test as GetSelPoint, but returns the position in the ring instead of the vertex, and −1
    ''' when none matches.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal PtReel As MyTriPoint) As Integer
        Dim Rap As Single = GetTransformRapportTrait()
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim pt As MyTriPoint = mSelPoints(i)
            Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
            If Rect.Contains(PtReel) = True Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes the first match found while scanning from the end. Going down means RemoveAt cannot
    ''' shift vertices that are still to be tested.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal PtReel As MyTriPoint)
        Dim Rap As Single = GetTransformRapportTrait()
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            Dim pt As MyTriPoint = mSelPoints(i)
            Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
            If Rect.Contains(PtReel) = True Then
                mSelPoints.RemoveAt(i)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The rings searched depend on where the selected ring sits (GetIndexSelPoints) and on
    ''' IsDeplaceAll, as in GetOtherPointsExact. With the box off, C1's vertices use a 2-pixel box
    ''' and the neighbours' a 1-pixel box; with it on, both use 1 pixel.
    ''' </summary>
    Private Function IsOtherPoint(ByVal PtReel As MyTriPoint) As Boolean
        Dim Rap As Single = GetTransformRapportTrait()
        Dim Index As Integer = GetIndexSelPoints()
        If Index = -1 Then Return False
        If IsDeplaceAll.Checked = False Then
            'Si le déplacement se trouve seulement sur la zone principale 
            For i As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1(i) Then
                    For j As Integer = 0 To mCadreOp1(i).Count - 1
                        Dim pt As MyTriPoint = mCadreOp1(i)(j)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(PtReel) = True Then Return True
                    Next
                End If
            Next
            For i As Integer = 0 To mCadreOp2.Count - 1
                For j As Integer = 0 To mCadreOp2(i).Count - 1
                    If Not mSelPoints Is mCadreOp2(i)(j) Then
                        For iP As Integer = 0 To mCadreOp2(i)(j).Count - 1
                            Dim pt As MyTriPoint = mCadreOp2(i)(j)(iP)
                            Dim Rect As New MyRectangleF(pt.X - 1 * Rap, pt.Y - 1 * Rap, 2 * Rap, 2 * Rap)
                            If Rect.Contains(PtReel) = True Then Return True
                        Next
                    End If
                Next
            Next
        ElseIf Index = 2 Then
            'Si le déplacement se trouve seulement sur les zones limitrophes
            For i As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1(i) Then
                    For j As Integer = 0 To mCadreOp1(i).Count - 1
                        Dim pt As MyTriPoint = mCadreOp1(i)(j)
                        Dim Rect As New MyRectangleF(pt.X - 1 * Rap, pt.Y - 1 * Rap, 2 * Rap, 2 * Rap)
                        If Rect.Contains(PtReel) = True Then Return True
                    Next
                End If
            Next
        ElseIf Index = 1 Then
            'Si le déplacement se trouve seulement sur la zone voisine
            For i As Integer = 0 To mCadreOp2.Count - 1
                For j As Integer = 0 To mCadreOp2(i).Count - 1
                    For iP As Integer = 0 To mCadreOp2(i)(j).Count - 1
                        Dim pt As MyTriPoint = mCadreOp2(i)(j)(iP)
                        Dim Rect As New MyRectangleF(pt.X - 1 * Rap, pt.Y - 1 * Rap, 2 * Rap, 2 * Rap)
                        If Rect.Contains(PtReel) = True Then Return True
                    Next
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' Collects the vertices of other rings that EqualsRound(x, 9) matches. With IsDeplaceAll off,
    ''' it searches C1's other rings, the neighbours' other rings and the hidden maps in
    ''' mVoisinsNonVisibles. With it on, a neighbour's selected ring searches only C1's rings, and a
    ''' C1 ring searches only the neighbours'; the list is empty when no listed ring is selected.
    ''' </summary>
    Private Function GetOtherPointsExact(ByVal x As MyTriPoint) As List(Of MyTriPoint)
        Dim index As Integer = GetIndexSelPoints()
        Dim res As New List(Of MyTriPoint)
        If index = -1 Then Return res
        If IsDeplaceAll.Checked = False Then
            'Si le déplacement se trouve seulement sur la zone principale 
            For i As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1(i) Then
                    For j As Integer = 0 To mCadreOp1(i).Count - 1
                        Dim pt As MyTriPoint = mCadreOp1(i)(j)
                        If pt.EqualsRound(x, 9) = True Then
                            res.Add(pt)
                        End If
                    Next
                End If
            Next
            For i As Integer = 0 To mCadreOp2.Count - 1
                For j As Integer = 0 To mCadreOp2(i).Count - 1
                    If Not mSelPoints Is mCadreOp2(i)(j) Then
                        For iP As Integer = 0 To mCadreOp2(i)(j).Count - 1
                            Dim pt As MyTriPoint = mCadreOp2(i)(j)(iP)
                            If pt.EqualsRound(x, 9) = True Then
                                res.Add(pt)
                            End If
                        Next
                    End If
                Next
            Next
            ' Hidden maps are reached through mVoisinsNonVisibles, which holds indexes into
            ' mCadreOp3.
            For k As Integer = 0 To mVoisinsNonVisibles.Count - 1
                Dim l As Integer = mVoisinsNonVisibles(k)
                For j As Integer = 0 To mCadreOp3(l).Count - 1
                    For iP As Integer = 0 To mCadreOp3(l)(j).Count - 1
                        Dim pt As MyTriPoint = mCadreOp3(l)(j)(iP)
                        If pt.EqualsRound(x, 9) = True Then
                            res.Add(pt)
                        End If
                    Next
                Next
            Next
        ElseIf index = 2 Then
            'Si le déplacement se trouve seulement sur les zones limitrophes
            For i As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1(i) Then
                    For j As Integer = 0 To mCadreOp1(i).Count - 1
                        Dim pt As MyTriPoint = mCadreOp1(i)(j)
                        If pt.EqualsRound(x, 9) = True Then
                            res.Add(pt)
                        End If
                    Next
                End If
            Next
        ElseIf index = 1 Then
            'Si le déplacement se trouve seulement sur la zone voisine
            For i As Integer = 0 To mCadreOp2.Count - 1
                For j As Integer = 0 To mCadreOp2(i).Count - 1
                    For iP As Integer = 0 To mCadreOp2(i)(j).Count - 1
                        Dim pt As MyTriPoint = mCadreOp2(i)(j)(iP)
                        If pt.EqualsRound(x, 9) = True Then
                            res.Add(pt)
                        End If
                    Next
                Next
            Next
        End If
        Return res
    End Function

    ''' <summary>
    ''' Like GetOtherPointsExact, but matches by distance: each vertex whose 2-pixel box holds
    ''' ptReel. With IsDeplaceAll off, C1's and the neighbours' rings come from the quad indexes
    ''' queried with the selected ring's bounds, so only nearby rings are tested, while the listed
    ''' hidden maps are scanned in full.
    ''' </summary>
    Private Function GetOtherPointsRound(ByVal ptReel As MyTriPoint) As List(Of MyTriPoint)
        Dim Rap As Single = GetTransformRapportTrait()
        Dim index As Integer = GetIndexSelPoints()
        Dim mRes As New List(Of MyTriPoint)
        If index = -1 Then Return mRes
        If IsDeplaceAll.Checked = False Then
            'Si le déplacement se trouve seulement sur la zone principale 
            Dim mOp As List(Of MyTriPointArray) = mQuadTreeOp1.Query(mSelPoints.Bounds)
            For i As Integer = 0 To mOp.Count - 1
                If Not mSelPoints Is mOp(i) Then
                    For j As Integer = 0 To mOp(i).Count - 1
                        Dim pt As MyTriPoint = mOp(i)(j)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(ptReel) Then
                            mRes.Add(pt)
                        End If
                    Next
                End If
            Next

            mOp = mQuadTreeOp2.Query(mSelPoints.Bounds)
            For i As Integer = 0 To mOp.Count - 1
                If Not mSelPoints Is mOp(i) Then
                    For j As Integer = 0 To mOp(i).Count - 1
                        Dim pt As MyTriPoint = mOp(i)(j)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(ptReel) Then
                            mRes.Add(pt)
                        End If
                    Next
                End If
            Next
            For k As Integer = 0 To mVoisinsNonVisibles.Count - 1
                Dim l As Integer = mVoisinsNonVisibles(k)
                For j As Integer = 0 To mCadreOp3(l).Count - 1
                    For iP As Integer = 0 To mCadreOp3(l)(j).Count - 1
                        Dim pt As MyTriPoint = mCadreOp3(l)(j)(iP)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(ptReel) Then
                            mRes.Add(pt)
                        End If
                    Next
                Next
            Next
        ElseIf index = 2 Then
            'Si le déplacement se trouve seulement sur les zones limitrophes
            For i As Integer = 0 To mCadreOp1.Count - 1
                If Not mSelPoints Is mCadreOp1(i) Then
                    For j As Integer = 0 To mCadreOp1(i).Count - 1
                        Dim pt As MyTriPoint = mCadreOp1(i)(j)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(ptReel) Then
                            mRes.Add(pt)
                        End If
                    Next
                End If
            Next
        ElseIf index = 1 Then
            'Si le déplacement se trouve seulement sur la zone voisine
            For i As Integer = 0 To mCadreOp2.Count - 1
                For j As Integer = 0 To mCadreOp2(i).Count - 1
                    For iP As Integer = 0 To mCadreOp2(i)(j).Count - 1
                        Dim pt As MyTriPoint = mCadreOp2(i)(j)(iP)
                        Dim Rect As New MyRectangleF(pt.X - 2 * Rap, pt.Y - 2 * Rap, 4 * Rap, 4 * Rap)
                        If Rect.Contains(ptReel) Then
                            mRes.Add(pt)
                        End If
                    Next
                Next
            Next
        End If
        Return mRes
    End Function

    ''' <summary>
    ''' Where the selected ring sits, found by reference: 1 among C1's rings, 2 among the
    ''' neighbours' rings, and −1 when it is Nothing or elsewhere.
    ''' </summary>
    Private Function GetIndexSelPoints() As Integer
        For i As Integer = 0 To mCadreOp1.Count - 1
            If mSelPoints Is mCadreOp1(i) Then Return (1)
        Next
        For i As Integer = 0 To mCadreOp2.Count - 1
            For j As Integer = 0 To mCadreOp2(i).Count - 1
                If mSelPoints Is mCadreOp2(i)(j) Then Return (2)
            Next
        Next
        Return (-1)
    End Function

    ''' <summary>
    ''' Normal-mode click. Selects the first ring whose filled path holds the point, trying C1's
    ''' rings before the neighbours', both through the quad indexes, and then refreshes the list and
    ''' the bitmap.
    ''' </summary>
    Private Sub SelecPathPoint(ByVal PtReel As MyTriPoint)
        Dim mOrgines As List(Of MyTriPointArray) = mQuadTreeOp1.Query(PtReel)
        For i As Integer = 0 To mOrgines.Count - 1
            Dim op As Drawing2D.GraphicsPath = mOrgines(i).GetPath()
            If op.IsVisible(PtReel.ToPointF) Then
                mSelPoints = mCadreOp1(mOrgines(i).Row)
                mCarteActive = mC1
                Lock = True
                SetListeZone()
                Lock = False
                Dim t As New Threading.Thread(AddressOf Redraw)
                t.Start()
                Exit Sub
            End If
        Next

        Dim mVoisin As List(Of MyTriPointArray) = mQuadTreeOp2.Query(PtReel)
        For i As Integer = 0 To mVoisin.Count - 1
            Dim op As Drawing2D.GraphicsPath = mVoisin(i).GetPath()
            If op.IsVisible(PtReel.ToPointF) Then
                mSelPoints = mVoisin(i)
                ' The ring's running number is turned back into its neighbour map and its
                ' position; Pt.X picks the map that becomes active.
                Dim Pt As Point = GetCoupleIndiceOp2(mVoisin(i).Row)
                mCarteActive = mVoisins(Pt.X)
                Lock = True
                SetListeZone()
                Lock = False
                Dim t As New Threading.Thread(AddressOf Redraw)
                t.Start()
                Exit Sub
            End If
        Next
        ' When no ring is hit, no ring and no map are active, so SetListeZone leaves the Zone list
        ' empty.
        mCarteActive = Nothing
        mSelPoints = Nothing
        SetListeZone()
        Redraw()
    End Sub

    ''' <summary>
    ''' Turns a running number over all neighbour rings, in the order Load numbered them, into
    ''' (neighbour index, ring index). Example: with 3 and 2 rings, number 4 gives (1, 1). A number
    ''' past the end gives the default Point (0, 0).
    ''' </summary>
    Private Function GetCoupleIndiceOp2(ByVal i As Integer) As Point
        Dim n As Integer = 0
        For i1 = 0 To mCadreOp2.Count - 1
            For i2 = 0 To mCadreOp2(i1).Count - 1
                If n = i Then
                    Dim Pt As New Point(i1, i2)
                    Return Pt
                End If
                n += 1
            Next
        Next
    End Function

    ''' <summary>
    ''' Refills the Zone list with "identifier / position" for each ring of the active map and shows
    ''' the entry of the selected ring. When the selected ring is not among them, the text shows
    ''' position 0.
    ''' </summary>
    Private Sub SetListeZone()
        Zone.Items.Clear()
        If mCarteActive Is mC1 Then
            Dim i1, i2 As Integer
            For i1 = 0 To mCadreOp1.Count - 1
                If mCadreOp1(i1) Is mSelPoints Then i2 = i1
                Zone.Items.Add(mCarteActive.Identifiant & " / " & i1.ToString)
            Next
            Zone.Text = mCarteActive.Identifiant & " / " & i2.ToString
            Exit Sub
        Else
            For i1 = 0 To mCadreOp2.Count - 1
                If mCarteActive Is mVoisins(i1) Then
                    Dim i2 As Integer
                    For i3 = 0 To mCadreOp2(i1).Count - 1
                        If mCadreOp2(i1)(i3) Is mSelPoints Then i2 = i3
                        Zone.Items.Add(mCarteActive.Identifiant & " / " & i3.ToString)
                    Next
                    Zone.Text = mCarteActive.Identifiant & " / " & i2.ToString
                End If
            Next
        End If
    End Sub

#End Region

#Region "Code de base-analyse"
    Private Sub RemoveLastPoint(ByVal mOp As MyTriPointArray)
        'Supprime le dernier point s'il est le meme que le premier
        If mOp(0).Equals(mOp(mOp.Count - 1)) = True Then
            mOp.RemoveAt(mOp.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Closes a ring by appending its first vertex, unless it already ends on an equal vertex.
    ''' </summary>
    Private Sub AddLastPoint(ByVal mOp As MyTriPointArray)
        If mOp(0).Equals(mOp(mOp.Count - 1)) = False Then
            mOp.AddSansBounds(mOp(0))
        End If
    End Sub

    ''' <summary>
    ''' Moves the view, not the rings: only CadreBounds shifts by T pixels, and every conversion
    ''' follows it. Redraws only when asked.
    ''' </summary>
    Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
        CadreBounds = New MyRectangleF(CadreBounds.X + T.X, CadreBounds.Y + T.Y, CadreBounds.Width, CadreBounds.Height)
        If IsRedraw Then
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Zooms in by R = 1 + Facteur/100 about mPoint: the frame is shifted so mPoint is its origin,
    ''' scaled, then moved by half the picture. Example: R = 1.2, a frame at x 0 of width 800
    ''' clicked at 400 becomes x −480 and width 960, then x −80, so the clicked spot lands at 400.
    ''' </summary>
    Private Sub ZoomPlus()
        Dim R As Single = 1 + Facteur.Value / 100
        Dim T As New Point(-mPoint.X, -mPoint.Y)
        TranslatePoints(T, False)
        CadreBounds = New MyRectangleF(CadreBounds.X * R, CadreBounds.Y * R, CadreBounds.Width * R, CadreBounds.Height * R)
        T = New Point(P.Width / 2, P.Height / 2)
        TranslatePoints(T, False)
        Redraw()
    End Sub

    ''' <summary>
    ''' Zooms out by the same R: shift so mPoint is the origin, divide by R, then shift by mPoint /
    ''' R. Example: R = 1.2, a frame at x 0 of width 960 clicked at 600 becomes x −600, then x −500
    ''' and width 800, then x 0, with the clicked spot at pixel 500.
    ''' </summary>
    Private Sub ZoomMoins()
        Dim R As Single = 1 + Facteur.Value / 100
        Dim T As New Point(-mPoint.X, -mPoint.Y)
        TranslatePoints(T, False)
        CadreBounds = New MyRectangleF(CadreBounds.X / R, CadreBounds.Y / R, CadreBounds.Width / R, CadreBounds.Height / R)
        T = New Point(mPoint.X / R, mPoint.Y / R)
        TranslatePoints(T, False)
        Redraw()
    End Sub

    ''' <summary>
    ''' For each edge of mOp1, including the closing edge from the last vertex to the first, with
    ''' exactly one end in mOp2, tries that end's neighbours in mOp2. A neighbour that passes the
    ''' range test, is not in mOp1 and lies on the edge's line is recorded in mPtsIsoles; when
    ''' Insert is set, a clone also goes into mOp1 at position i, between the edge's ends.
    ''' </summary>
    Public Sub RechercheIsoles(ByVal mOp1 As MyTriPointArray, ByVal mOp2 As MyTriPointArray, ByVal Insert As Boolean)
        'Vérifier que MyOp2 appartient à Mop1
        Dim Avant, Apres, Test As Boolean
        Dim li, li1, li2, Test2 As Integer
        For i As Integer = 0 To mOp1.Count - 1
            'Il y a-t-il un point manquant ?
            If i = 0 Then
                li1 = mOp1.Count - 1
                li2 = 0
            Else
                li1 = i - 1
                li2 = i
            End If
            Dim pt1 As MyTriPoint = mOp1(li1)
            Dim pt2 As MyTriPoint = mOp1(li2)
            'Recherche si les sommets de la première zone appartiennent
            Avant = mOp2.Contains(pt1)
            Apres = mOp2.Contains(pt2)

            li = 1 'Indique là ou doit être placé le point
            'Recherche si le point avant ou après appartient à la zone
            Dim Ptx As MyTriPoint = Nothing
            Test = False
            If Avant = True And Apres = False Then
                Test2 = mOp2.GetIndexTriPoint(pt1)
                ' The vertex after the shared one is tried first, without wrapping. The vertex
                ' before it, wrapping to the last vertex, is tried only if the first try fails.
                If Test2 < mOp2.Count - 1 Then
                    Ptx = mOp2(Test2 + 1)
                    If (Ptx.X > pt1.X And Ptx.X < pt2.X) Or
                                    (Ptx.X < pt1.X And Ptx.X > pt2.X And
                                    (Ptx.Y > pt1.Y And Ptx.Y < pt2.Y)) Or
                                    (Ptx.Y < pt1.Y And Ptx.Y > pt2.Y) Then
                        If mOp1.Contains(Ptx) Then
                            Test = False
                        Else
                            Test = True
                        End If
                    End If
                End If
                If Test = False Then
                    If Test2 > 0 Then
                        Ptx = mOp2(Test2 - 1)
                    Else
                        Ptx = mOp2(mOp2.Count - 1)
                    End If
                    If (Ptx.X > pt1.X And Ptx.X < pt2.X) Or
                                (Ptx.X < pt1.X And Ptx.X > pt2.X And
                                (Ptx.Y > pt1.Y And Ptx.Y < pt2.Y)) Or
                                (Ptx.Y < pt1.Y And Ptx.Y > pt2.Y) Then
                        If mOp1.Contains(Ptx) Then
                            Test = False
                        Else
                            Test = True
                        End If
                    End If
                End If
            ElseIf Apres = True And Avant = False Then
                li = 2
                Test2 = mOp2.GetIndexTriPoint(pt2)
                If Test2 < mOp2.Count - 1 Then
                    Ptx = mOp2(Test2 + 1)
                    If (Ptx.X > pt1.X And Ptx.X < pt2.X) Or
                            (Ptx.X < pt1.X And Ptx.X > pt2.X And
                            (Ptx.Y > pt1.Y And Ptx.Y < pt2.Y)) Or
                            (Ptx.Y < pt1.Y And Ptx.Y > pt2.Y) Then
                        If mOp1.Contains(Ptx) Then
                            Test = False
                        Else
                            Test = True
                        End If
                    End If
                End If
                If Test = False Then
                    If Test2 > 0 Then
                        Ptx = mOp2(Test2 - 1)
                    Else
                        Ptx = mOp2(mOp2.Count - 1)
                    End If
                    'Il faut vérifier qu'il soit avant ou après les points de mOp1.
                    'interpoler pour trouver la coordonnées corespondantes.
                    If (Ptx.X > pt1.X And Ptx.X < pt2.X) Or
                            (Ptx.X < pt1.X And Ptx.X > pt2.X And
                            (Ptx.Y > pt1.Y And Ptx.Y < pt2.Y)) Or
                            (Ptx.Y < pt1.Y And Ptx.Y > pt2.Y) Then
                        If mOp1.Contains(Ptx) Then
                            Test = False
                        Else
                            Test = True
                        End If
                    End If
                End If
            End If

            If Not Ptx Is Nothing And Test = True Then
                ' Twice the signed area of the triangle pt1, Ptx, pt2; near zero means Ptx lies on
                ' the edge's line. Example: with pt1 (0,0) and pt2 (10,0), Ptx (4,0) gives 0 and
                ' is taken, while Ptx (4,1) gives −10 and is not.
                Dim c As Double = pt1.X * (Ptx.Y - pt2.Y) + Ptx.X * (pt2.Y - pt1.Y) + pt2.X * (pt1.Y - Ptx.Y)
                If Math.Abs(c) < 1.0 / 100 Then
                    If Insert = True Then
                        mOp1.Insert(i, Ptx.Clone)
                    End If
                    ' A point already recorded is not added again, however many edges find it.
                    If mPtsIsoles.Contains(Ptx) = False Then
                        mPtsIsoles.AddSansBounds(Ptx)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the pair check both ways on every pair of neighbouring rings (IsVoisin) where the first
    ''' ring has a vertex the second lacks. The pairs are each C1 ring with each neighbour ring,
    ''' then neighbour rings of different maps; rings of the same map and hidden maps are not
    ''' paired.
    ''' </summary>
    Public Sub RechercheIsoles(ByVal Insert As Boolean)
        'Recherche des points isolés et placement de ces points sur les lignes
        mPtsIsoles = New MyTriPointArray

        For i1 As Integer = 0 To mCadreOp1.Count - 1
            For i2 As Integer = 0 To mCadreOp2.Count - 1
                For i3 As Integer = 0 To mCadreOp2(i2).Count - 1
                    If mCadreOp1(i1).IsVoisin(mCadreOp2(i2)(i3)) = True Then
                        For i4 As Integer = 0 To mCadreOp1(i1).Count - 1
                            If mCadreOp2(i2)(i3).Contains(mCadreOp1(i1)(i4)) = False Then
                                RechercheIsoles(mCadreOp1(i1), mCadreOp2(i2)(i3), Insert)
                                RechercheIsoles(mCadreOp2(i2)(i3), mCadreOp1(i1), Insert)
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
        Next

        For i2 As Integer = 0 To mCadreOp2.Count - 1
            For i3 As Integer = 0 To mCadreOp2(i2).Count - 1
                Dim mOp1 As MyTriPointArray = mCadreOp2(i2)(i3)
                For i4 As Integer = i2 + 1 To mCadreOp2.Count - 1
                    For i6 As Integer = 0 To mCadreOp2(i4).Count - 1
                        Dim mOp2 As MyTriPointArray = mCadreOp2(i4)(i6)
                        If mOp1.IsVoisin(mOp2) = True Then
                            For i5 As Integer = 0 To mOp1.Count - 1
                                If mOp2.Contains(mOp1(i5)) = False Then
                                    RechercheIsoles(mOp1, mOp2, Insert)
                                    RechercheIsoles(mOp2, mOp1, Insert)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Snaps vertices for each pair of rings whose bounds meet: each C1 ring with each neighbour
    ''' ring, then neighbour rings of different maps. The first ring of a pair is never changed.
    ''' </summary>
    Public Sub Aimante(ByVal Precision As Integer)
        'Recherche des points isolés et placement de ces points sur les lignes proches
        mPtsIsoles = New MyTriPointArray()

        For i1 As Integer = 0 To mCadreOp1.Count - 1
            For i2 As Integer = 0 To mCadreOp2.Count - 1
                For i3 As Integer = 0 To mCadreOp2(i2).Count - 1
                    If mCadreOp1(i1).Bounds.IntersectWith(mCadreOp2(i2)(i3).Bounds) Then
                        Aimante(mCadreOp1(i1), mCadreOp2(i2)(i3), Precision, mCadreOp1(i1).Bounds.Width, mCadreOp1(i1).Bounds.Height)
                    End If
                Next
            Next
        Next

        For i2 As Integer = 0 To mCadreOp2.Count - 1
            For i3 As Integer = 0 To mCadreOp2(i2).Count - 1
                Dim mOp1 As MyTriPointArray = mCadreOp2(i2)(i3)
                For i4 As Integer = i2 + 1 To mCadreOp2.Count - 1
                    For i6 As Integer = 0 To mCadreOp2(i4).Count - 1
                        Dim mOp2 As MyTriPointArray = mCadreOp2(i4)(i6)
                        If mOp1.Bounds.IntersectWith(mOp2.Bounds) Then
                            Aimante(mOp1, mOp2, Precision, mOp1.Bounds.Width, mOp1.Bounds.Height)
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each vertex of mOp2 that EqualsRound, given the precision and the first ring's bounds size,
    ''' judges equal to a vertex of mOp1 but not exactly equal is replaced by a clone of it. The
    ''' mOp1 vertex is recorded in mPtsIsoles.
    ''' </summary>
    Public Sub Aimante(ByVal mOp1 As MyTriPointArray, ByVal mOp2 As MyTriPointArray, ByVal Precision As Integer, ByVal Width As Double, ByVal Height As Double)
        'Déplacement des points proches
        For i1 = 0 To mOp1.Count - 1
            Dim Pt1 As MyTriPoint = mOp1(i1)
            For i2 = 0 To mOp2.Count - 1
                Dim Pt2 As MyTriPoint = mOp2(i2)
                If Pt2.EqualsRound(Pt1, Precision, Width, Height) = True And Pt2.Equals(Pt1) = False Then
                    mOp2(i2) = Pt1.Clone
                    If mPtsIsoles.Contains(Pt1) = False Then mPtsIsoles.AddSansBounds(Pt1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes consecutive near-duplicate vertices from every C1 and neighbour ring; hidden maps'
    ''' rings are left as they are.
    ''' </summary>
    Public Sub ElimineDoublons(ByVal Precision As Integer)
        'Recherche et élimination des points isolés dans les objets
        mPtsIsoles = New MyTriPointArray()

        For i1 As Integer = 0 To mCadreOp1.Count - 1
            ElimineDoublons(mCadreOp1(i1), Precision)
        Next

        For i2 As Integer = 0 To mCadreOp2.Count - 1
            For i3 As Integer = 0 To mCadreOp2(i2).Count - 1
                Dim mOp1 As MyTriPointArray = mCadreOp2(i2)(i3)
                ElimineDoublons(mOp1, Precision)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Walks from the end, comparing each vertex with the one before it and removing the later
    ''' vertex of a close pair. Example: A, B, B', C with B' close to B drops B' and records B. The
    ''' last and first vertices are not compared.
    ''' </summary>
    Public Sub ElimineDoublons(ByVal mOp1 As MyTriPointArray, ByVal Precision As Integer)
        'Recherche et élimination des points isolés dans les objets
        For i2 As Integer = mOp1.Count - 1 To 1 Step -1
            Dim Pt1 As MyTriPoint = mOp1(i2 - 1)
            Dim Pt2 As MyTriPoint = mOp1(i2)
            If Pt1.EqualsRound(Pt2, Precision) = True Then
                mOp1.RemoveAt(i2)
                If mPtsIsoles.Contains(Pt1) = False Then mPtsIsoles.AddSansBounds(Pt1)
            End If
        Next
    End Sub

#End Region

#Region "Commande"

    ''' <summary>
    ''' One handler for all the tool buttons, dispatched on each button's Tag; every press first
    ''' clears the points marked by the last check.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton11.Click, HoverGradientButton12.Click, HoverGradientButton9.Click, HoverGradientButton8.Click, HoverGradientButton7.Click, HoverGradientButton6.Click, HoverGradientButton5.Click, HoverGradientButton4.Click, HoverGradientButton3.Click, HoverGradientButton2.Click, HoverGradientButton10.Click, HoverGradientButton1.Click
        Dim bt As HoverGradientButton = sender
        mPtsIsoles = Nothing
        Select Case bt.Tag.ToString
            Case "C_NORMAL"
                Mode = ModeEnum.Aucun
                P.Cursor = Cursors.Default
                AfficheMode()
                P.Invalidate()
            Case "C_MAIN"
                Mode = ModeEnum.Main
                ' Entering pan mode forgets any old drag, so P_Paint does not shift the picture.
                mPoint = New Point
                mPoint2 = New Point
                P.Cursor = Cursors.Hand
                AfficheMode()
                P.Invalidate()
            Case "C_ZOOMPLUS"
                Mode = ModeEnum.ZoomPlus
                P.Cursor = Cursors.Hand
                AfficheMode()
                P.Invalidate()
            Case "C_ZOOMMOINS"
                Mode = ModeEnum.ZoomMoins
                P.Cursor = Cursors.Hand
                AfficheMode()
                P.Invalidate()
            Case "C_INSERTAV"
                If mSelPoints IsNot Nothing Then
                    ' An insert needs a vertex on each side of the new point, so the ring must
                    ' have at least two vertices.
                    If mSelPoints.Count > 1 Then
                        Mode = ModeEnum.InsererPointBefore1
                        P.Cursor = Cursors.Cross
                        AfficheMode()
                        P.Invalidate()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                End If
            Case "C_INSERTAP"
                If mSelPoints IsNot Nothing Then
                    If mSelPoints.Count > 1 Then
                        Mode = ModeEnum.InsererPointAfter1
                        P.Cursor = Cursors.Cross
                        AfficheMode()
                        P.Invalidate()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                End If
            Case "C_DEPLACER"
                If mSelPoints IsNot Nothing Then
                    If mSelPoints.Count > 0 Then
                        Mode = ModeEnum.Deplacer1
                        P.Cursor = Cursors.Cross
                        AfficheMode()
                        P.Invalidate()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.154")
                    End If
                End If
            ' Point deletion can be chosen with no ring selected; P_MouseUp then does nothing.
            Case "C_SUPPRPT"
                Mode = ModeEnum.SupprimePoint
                P.Cursor = Cursors.Cross
                AfficheMode()
                P.Invalidate()
            Case "C_ISOLE"
                ' Only finds and marks points; the rings are not changed.
                RechercheIsoles(False)
                Dim n As Integer = 0
                If mPtsIsoles IsNot Nothing Then n = mPtsIsoles.Count
                MsgBox(n.ToString & " incohérence(s) trouvée(s)", MsgBoxStyle.Information, "Information")
                P.Invalidate()
            Case "C_NON_CONNECTES"
                ' Same search, but the points found are also inserted into the rings. The markers
                ' show at once through DrawPoints, and the rings' bitmap is rebuilt at the next
                ' Redraw.
                RechercheIsoles(True)
                Dim n As Integer = 0
                If mPtsIsoles IsNot Nothing Then n = mPtsIsoles.Count
                MsgBox(n.ToString & " connexion(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                P.Invalidate()
            Case "C_AIMANTE"
                ' The counts shown by this command and the next are mPtsIsoles.Count after the
                ' repair.
                Aimante(4)
                Dim n As Integer = 0
                If mPtsIsoles IsNot Nothing Then n = mPtsIsoles.Count
                MsgBox(n.ToString & " incohérence(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                P.Invalidate()
            Case "C_ELIMINE_DOUBLONS"
                ElimineDoublons(2)
                Dim n As Integer = 0
                If mPtsIsoles IsNot Nothing Then n = mPtsIsoles.Count
                MsgBox(n.ToString & " incohérence(s) corrigée(s)", MsgBoxStyle.Information, "Information")
                P.Invalidate()
        End Select
    End Sub
#End Region

End Class
End Namespace
