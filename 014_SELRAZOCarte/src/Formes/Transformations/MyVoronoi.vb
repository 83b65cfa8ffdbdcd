' Builds a Voronoi diagram around the points of a towns layer. The result is either drawn on the
' map control or exported as a polygon layer saved to a mesh file. The run button checks the
' options and, when intersection is chosen, drops points that fall in no polygon of a background
' file. It then runs Fortune's algorithm on the screen points and converts each cell back to map
' coordinates. Each cell is clipped against the polygon holding its point and written out, and the
' layer's attribute table is copied so its rows follow the kept points in order.
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Base
Imports System.IO
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Transformations
Public Class MyVoronoi
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Map control that stores the computed graph and draws it in Voronoi mode; its map supplies
    ''' the bounds and the screen-to-map conversion.
    ''' </summary>
    Public CC As CartesControl
    ''' <summary>
    ''' Towns layer whose points are the Voronoi sites and whose table becomes the exported layer's
    ''' table.
    ''' </summary>
    Private mVs As Selrazo.Carte.Couches.MyVilles

    Public Sub New(ByVal Cs As CartesControl, ByVal Vs As Selrazo.Carte.Couches.MyVilles)

        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        CC = Cs
        mVs = Vs

    End Sub

    ''' <summary>
    ''' Checks the options before a run and shows a message for the first problem found. Export
    ''' needs an output name. Intersection needs a background file that exists under the .msh
    ''' extension, can be read and holds polygons; a read error counts as invalid.
    ''' </summary>
    Private Function IsValide() As Boolean
        If IsExport.Checked Then
            If FondExport.Text = "" Then
                MsgBox("Vous devez spécifier un fond de carte pour exporter le résultat.", MsgBoxStyle.Information, "Diagramme de Voronoï")
                Return False
            End If
        End If
        If IsIntersection.Checked Then
            If Fond.Text = "" Then
                MsgBox("Vous devez spécifier un fond de carte pour faire une intersection.", MsgBoxStyle.Information, "Diagramme de Voronoï")
                Return False
            End If

            If File.Exists(Selrazo.Config.Fonctions.RenvoiFichier(Fond.Text, ".msh", False)) Then
                Dim mInfo As New Formats.MSH.MyMSHInfo
                Try
                    mInfo.Lance(Selrazo.Config.Fonctions.RenvoiFichier(Fond.Text, ".msh", False))
                    If mInfo.Shape <> Formats.MSH.MyMSHInfo.ShapesEnum.Polygon Then
                        MsgBox("Le fichier " + Fond.Text + " n'est pas un fichier de polygônes.", MsgBoxStyle.Information, "Diagramme de Voronoï")
                        Return False
                    End If
                Catch ex As Exception
                    MsgBox("Le fichier " + Fond.Text + " n'est pas valide.", MsgBoxStyle.Information, "Diagramme de Voronoï")
                    Return False
                End Try
            Else
                MsgBox("Le fichier " & Fond.Text + " n'existe pas.", MsgBoxStyle.Information, "Diagramme de Voronoï")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Also handles the graph's ProgressMax event, so the graph can size the bar for its own steps.
    ''' </summary>
    Private Sub ProgressMax(ByVal max As Integer)
        ProgressBar.Maximum = max
        ProgressBar.Minimum = 0
    End Sub

    ''' <summary>
    ''' Also handles the graph's Progress event. Callers keep n between 0 and the maximum, since the
    ''' bar rejects values outside its range. DoEvents repaints the dialog during long loops.
    ''' </summary>
    Private Sub progress(ByVal Message As String, ByVal n As Integer)
        Me.Message.Text = Message
        ProgressBar.Value = n
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Not IsValide() Then
            Exit Sub
        End If

        ' sp holds screen points fed to Fortune and p the map points tested against the background
        ' polygons; both share indices, so every removal is applied to both.
        Dim sp As MyTriPointArray = mVs.GetScreenPoints(CC.mCarte)
        Dim p As MyTriPointArray = mVs.GetPoints

        ' PolyIndex gives, per kept point, the index in Polys of its clip polygon; IndexVisible
        ' collects the 1-based table rows of dropped points.
        Dim PolyIndex As New List(Of Integer)
        Dim IndexVisible As New List(Of Integer)
        Dim Polys As New List(Of MyTriPointArray)

        If IsIntersection.Checked Then
            Dim X As New Formats.MSH.MyMSH
            X.Lance(Selrazo.Config.Fonctions.RenvoiFichier(Fond.Text, ".msh", False), "", False)
            Dim mcs As MyCartes = X.Cs
            mcs.SetOrigineBounds()

            For i As Integer = 0 To mcs.Count - 1
                Dim c As MyCarte = mcs(i)
                For j As Integer = 0 To c.mPts.Count - 1
                    Dim op As MyTriPointArray = c.mPts(j).mOp
                    ' Only clockwise rings become clip polygons; their bounds are computed here
                    ' for the bounding-box fallback below.
                    If op.ClockWise Then
                        Polys.Add(op)
                        op.CalculBounds()
                    End If
                Next
            Next

            ' One entry per point, starting at polygon 0, so PolyIndex can be indexed like sp and
            ' p.
            For i As Integer = sp.Count - 1 To 0 Step -1
                PolyIndex.Add(0)
            Next

            ProgressMax(p.Count - 1)

            ' Walks backward so RemoveAt(i) only shifts points already handled: with 5 points and
            ' index 3 dropped, index 4 moves to 3 after it was processed.
            For i As Integer = p.Count - 1 To 0 Step -1
                ' The bar value runs from 0 to Count - 1, matching the maximum just set.
                progress("Visibilité de l'intersection avec les points : " & (p.Count - i).ToString & " / " & p.Count.ToString, p.Count - i - 1)

                Dim op2 As Boolean = False

                ' The first polygon whose IsVisible accepts the point wins.
                For j As Integer = 0 To Polys.Count - 1

                    Dim po As MyTriPointArray = Polys(j)
                    If po.IsVisible(p(i)) Then
                        op2 = True
                        PolyIndex(i) = j
                        Exit For
                    End If
                Next

                ' Fallback on bounding boxes, searched from the last polygon, so the last box
                ' containing the point wins.
                If Not op2 Then
                    For j As Integer = Polys.Count - 1 To 0 Step -1
                        Dim po As MyTriPointArray = Polys(j)
                        If po.Bounds.Contains(p(i)) Then
                            op2 = True
                            PolyIndex(i) = j
                            Exit For
                        End If
                    Next

                    ' A point in no box is removed from all three lists, and i + 1 is stored as
                    ' its table row: index 0 is row 1.
                    If Not op2 Then
                        sp.RemoveAt(i)
                        p.RemoveAt(i)
                        PolyIndex.RemoveAt(i)
                        IndexVisible.Add(i + 1)
                    End If
                End If

            Next

        End If


        ' The graph is built from screen points, so cell vertices are in screen coordinates until
        ' converted below. The handlers are attached afterwards, so they report later work on the
        ' graph such as SetPolygonesTriPointArray.
        CC.mVoronoiGraph = Selrazo.Parseur.GeoProjections.Voronoi.Mathematics.Fortune.ComputeVoronoiGraph(sp)
        AddHandler CC.mVoronoiGraph.Progress, AddressOf progress
        AddHandler CC.mVoronoiGraph.ProgressMax, AddressOf ProgressMax

        If IsExport.Checked Then
            ' Bounds is set before SetPolygonesTriPointArray, which fills the Meshes read below by
            ' site index.
            CC.mVoronoiGraph.Bounds = CC.mCarte.Bounds
            CC.mVoronoiGraph.SetPolygonesTriPointArray()

            Dim mPolygones As New Couches.MyPolygones
            mPolygones.SetParentCarte(CC.mCarte)

            ProgressMax(sp.Count - 1)

            For X As Integer = 0 To sp.Count - 1
                progress("Export et intersection des zones : " & X.ToString & " / " & sp.Count.ToString, X)

                Dim mPolygone As New Couches.MyPolygone
                ' The identifier is the zero-based site index, so it matches the kept point's
                ' position in sp.
                mPolygone.Identifiant = X.ToString
                mPolygone.Parent = mPolygones
                mPolygone.IsDessine = True
                Dim mtp As New ArrayList
                ' mtp holds this cell's rings: it starts with mesh X and is replaced by the
                ' clipped rings when an intersection is done.
                mtp.Add(CType(CC.mVoronoiGraph.Meshes(X), MyTriPointArray).Clone)

                Dim zone As MyTriPointArray = mtp(0)

                ' Each vertex goes from screen to map coordinates, the space of the background
                ' polygons and of the saved layer.
                For Y As Integer = 0 To zone.Count - 1
                    zone(Y) = CC.mCarte.GetReelCoordonneesFromPTPBox(zone(Y).ToPointF)
                Next
                zone.CalculBounds()
                ' Cells are made clockwise like the clip polygons, and bounds are recomputed after
                ' reversing.
                If Not zone.ClockWise Then
                    zone.Reverse()
                    zone.CalculBounds()
                End If

                If IsIntersection.Checked Then
                    If Polys.Count <> 0 Then
                        ' Clips against the polygon chosen for this point; PolyIndex still lines
                        ' up with sp after the removals.
                        Dim mp As ArrayList = Selrazo.Parseur.GeoProjections.MyIntersection.IntersectArray(zone, Polys(PolyIndex(X)))

                        ' No result keeps the whole cell.
                        If mp Is Nothing Then
                            mp = New ArrayList
                            mp.Add(mtp(0))
                        Else
                            ' With six or more rings all are kept and made clockwise. With fewer,
                            ' rings of two points or less are dropped: three rings with one of two
                            ' points leave two. An empty result keeps the whole cell.
                            If CType(mp, ArrayList).Count >= 6 Then

                                For Y As Integer = 0 To mp.Count - 1
                                    Dim ptp As MyTriPointArray = mp(Y)
                                    If Not ptp.ClockWise Then
                                        ptp.Reverse()
                                        ptp.CalculBounds()
                                    End If
                                Next

                            ElseIf CType(mp, ArrayList).Count = 0 Then
                                CType(mp, ArrayList).Add(mtp(0))
                            Else
                                Dim ok As Object = True
                                For Y As Integer = mp.Count - 1 To 0 Step -1
                                    Dim ptp As MyTriPointArray = mp(Y)
                                    If ptp.Count <= 2 Then
                                        ok = False
                                        CType(mp, ArrayList).RemoveAt(Y)
                                    ElseIf Not ptp.ClockWise Then
                                        ptp.Reverse()
                                        ptp.CalculBounds()
                                    End If
                                Next
                                ' ok turns False whenever a ring was removed, so this only fires
                                ' when every ring was degenerate, and the whole cell is kept
                                ' instead.
                                If Not ok And CType(mp, ArrayList).Count = 0 Then
                                    CType(mp, ArrayList).Clear()
                                    CType(mp, ArrayList).Add(mtp(0))
                                End If
                            End If

                        End If
                        mtp = mp
                    End If
                End If

                ' Each ring becomes one part of the polygon.
                For Y As Integer = 0 To mtp.Count - 1
                    ' The zones keep the map's coordinates, as the layers hold and draw them.
                    Dim ptp As MyTriPointArray = mtp(Y)
                    Dim mPoint As New MyPoint
                    mPoint.mOp = ptp
                    mPolygone.mPts.Add(mPoint)
                Next

                mPolygones.AddMSH(mPolygone, False, False)
            Next

            ' The layer is named after the towns layer: "Villes" gives "Villes_VORONOI".
            mPolygones.NomCouche = Me.mVs.NomCouche & "_VORONOI"
            mPolygones.SauverMSH(Selrazo.Config.Fonctions.RenvoiFichier(FondExport.Text, ".msh", False))
            If IsSuperpose.Checked Then CC.mCarte.mListeCouches.Add(Me.mVs.NomCouche & "_VORONOI", mPolygones)

            If Me.mVs.TableSELRAZO IsNot Nothing Then
                ' With no dropped point, rows match cells one to one, so the table file is copied
                ' whole, overwriting the target.
                If IndexVisible.Count = 0 Then
                    File.Copy(Me.mVs.TableSELRAZO.Fichier, mPolygones.TableSELRAZO.Fichier, True)
                Else
                    ' Otherwise the table is rebuilt with the same variables, skipping dropped
                    ' rows: if row 3 was dropped, rows 1, 2, 4 become rows 1, 2, 3, matching
                    ' polygons 0, 1, 2.
                    Dim FN As String = mPolygones.TableSELRAZO.Fichier
                    File.Delete(FN)
                    mPolygones.TableSELRAZO = New Selrazo.Data.MyTable
                    mPolygones.TableSELRAZO.NouveauFichier = FN
                    mPolygones.TableSELRAZO.InitTab(Me.mVs.TableSELRAZO.mVariables)

                    For X As Integer = 1 To Me.mVs.TableSELRAZO.N
                        If Not IndexVisible.Contains(X) Then
                            mPolygones.TableSELRAZO.RempliBrut(Me.mVs.TableSELRAZO.RecupLigne(X))
                        End If
                    Next
                    mPolygones.TableSELRAZO.RempliFin()
                    mPolygones.TableSELRAZO.CloseTable()

                End If

                ' A superposed layer is bound to its table, given the towns layer's ID index and
                ' redrawn on the map.
                If IsSuperpose.Checked Then
                    mPolygones.SetParentCarte(CC.mCarte)
                    mPolygones.DataBind(False)
                    mPolygones.SetIDIndex(Me.mVs.IDIndex)
                    ' The zones take the layer's style, as a layer opened from its file does (a new
                    ' zone has neither border nor fill).
                    mPolygones.ChangeProprietesItems()
                    mPolygones.ReDrawIA()
                    CC.mCarte.RedrawBMPFinal()
                    CC.P.Invalidate()
                End If
            End If
        Else
            ' Without export, the drawing option switches the control to Voronoi mode, so its next
            ' paint shows the graph stored in mVoronoiGraph.
            If IsDessin.Checked Then
                CC.Mode = Fonctions.ModificationMode.Voronoi
                CC.P.Invalidate()
                System.Windows.Forms.Application.DoEvents()
            End If
        End If

        ' The dialog closes only when the close option is ticked; otherwise it stays open for
        ' another run.
        If IsFermer.Checked Then DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Reads the selected variable for every table row as a number. It returns Nothing if the
    ''' variable is absent, including the blank list entry, or if any value is not numeric.
    ''' </summary>
    Private Function GetArrayWeight() As ArrayList
        If Me.mVs.TableSELRAZO.mVariables.VariableExiste(LVar.Text) Then
            Dim mVar As MyVariable = Me.mVs.TableSELRAZO.mVariables.Variable(LVar.Text)
            Dim iV As Integer = Me.mVs.TableSELRAZO.mVariables.IndiceVariable(LVar.Text)

            Dim Val As New ArrayList

            For n As Integer = 1 To Me.mVs.TableSELRAZO.N
                Dim StV() As String = Me.mVs.TableSELRAZO.RecupLigneTexte(n)
                Dim V As Double

                ' Commas become dots before the test and the parse, so both decimal separators are
                ' accepted. The first non-numeric value closes the table and gives Nothing.
                If IsNumeric(StV(iV).Replace(",", ".")) Then
                    V = Double.Parse(StV(iV).Replace(",", "."))
                    Val.Add(V)
                Else
                    Me.mVs.TableSELRAZO.CloseTable()
                    Return Nothing
                End If
            Next
            Return Val
        End If
        Return Nothing
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Fills the variable list with a blank entry, then only numeric variables; without a table the
    ''' list stays unchanged.
    ''' </summary>
    Private Sub MyVoronoi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.mVs.TableSELRAZO IsNot Nothing Then
            Dim mV As MyVariables = Me.mVs.TableSELRAZO.mVariables
            Me.LVar.Items.Clear()
            Me.LVar.Items.Add("")
            For i As Integer = 0 To mV.Count - 1
                Dim V As MyVariable = mV(i)
                If MyVariable.IsTypeNumeric(V.mType) Then
                    LVar.Items.Add(V.Nom)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picks the background file for the intersection. The field stores the form returned by
    ''' Get_Librairie_Dot_Nom_FromFile, which RenvoiFichier resolves with the .msh extension.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim mFile As New Selrazo.Windows.Forms.Librairies.OpenFile
        mFile.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")

        If mFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Fond.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mFile.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Picks the export target; the dialog checks that the name is valid as a layer name.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim mFile As New Selrazo.Windows.Forms.Librairies.SaveFile
        mFile.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        mFile.IsValideNameCouche = True

        If mFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            FondExport.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mFile.FileName)
        End If
    End Sub

End Class
End Namespace
