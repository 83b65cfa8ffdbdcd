' A user control that edits and displays graphs. It keeps a collection of graphs, paints the
' active one (mGraph) on the surface P, and turns mouse presses, moves and releases into
' selecting, moving objects or legends, and opening a context menu. A drag shares state through
' the global m_Declarations.mMode and mPoint. A left press on the already selected object sets
' DeplacementObjet and mPoint, each move updates mPoint and repaints a half-opaque preview, and
' the release translates the whole group, resets both, redraws and saves an undo snapshot. Editing
' commands work on the active graph and end with a redraw and P.Invalidate, and events tell the
' hosting form what to show.
Imports System.ComponentModel
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Graph.Formes.GraphToolControl
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Windows.Forms

Public Class GraphControl

    ''' <summary>
    ''' The collection of open graphs; ActiveIndex decides which one NouveauGraph and
    ''' AddGraphToCollec make current, and its AjouteGraph event is relayed to the host unchanged.
    ''' </summary>
    Public WithEvents GraphCollec As New MyGraphs(Me)
    ''' <summary>
    ''' Size at the last redraw caused by a resize. It is only updated when the redraw was not
    ''' locked, so a resize made while IsLockRedraw is True still redraws on the next size change.
    ''' </summary>
    Private LastSize As New Size
    ''' <summary>
    ''' The active graph, read by painting and by every mouse and menu handler; it is replaced by
    ''' the Graph setter and by NouveauGraph.
    ''' </summary>
    Private mGraph As New MyGraph
    ''' <summary>
    ''' Legend picked by clicking on the frame. While it is set, Paint outlines it in red instead of
    ''' drawing the selection handles, and DeplacementLegende moves reposition it.
    ''' </summary>
    Private mSelectedLegend As MyLegend
    ''' <summary>
    ''' Cursor position in surface pixels during an object drag; X = -1 means no drag, which is what
    ''' Paint tests before drawing the preview.
    ''' </summary>
    Private mPoint As Point
    ''' <summary>
    ''' Clones of the last copied group; it stays Nothing until the first copy and is replaced by
    ''' each new copy.
    ''' </summary>
    Private mObjCopie As MyGraphItems
    ''' <summary>
    ''' Cursor information window, toggled by F11 or ShowSouris; MouseMove fills its coordinates and
    ''' colour only while it is visible.
    ''' </summary>
    Private TSouris As New Mouse(Me.Parent)
    Private mXPMenuVisible As Boolean
    Public mImList As System.Windows.Forms.ImageList
    Public mIL16 As System.Windows.Forms.ImageList
    Public mNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' When True, both SizeChanged and RefreshGraph skip the redraw.
    ''' </summary>
    Public IsLockRedraw As Boolean = False
    ''' <summary>
    ''' Starts True, so RefreshGraph does nothing until the host sets it to False.
    ''' </summary>
    Public IsLock As Boolean = True

    Public Event LoadGRAPH(ByVal St As String)
    Public Event AjouteGraph(ByVal Nb As Short)
    ''' <summary>
    ''' Raised through ReInitTree so graph objects can hand tree nodes to the host.
    ''' </summary>
    Public Event AddTreeNode(ByVal N As Selrazo.Graph.Formes.GraphToolControl.MyGraphTreenode)
    Public Event NbCalqueChanged()
    ''' <summary>
    ''' Raised with Nothing on undo and redo so the host drops its view of the previous selection.
    ''' </summary>
    Public Event SelectGraphItem(ByVal It As IGraphItem)
    Public Event PropertiesVisible()
    ''' <summary>
    ''' Panel 0 gets screen pixels, panel 1 graph coordinates and panel 2 the file name, on every
    ''' mouse move.
    ''' </summary>
    Public Event AffichePanel(ByVal Panel As Short, ByVal Text As String)
    Public Event AffichePGM(ByVal Code As String)
    Public Event AfficheDonnees(ByVal Sender As Object, ByVal Path As String)
    Public Event Compile(ByVal Code As String, Silent As Boolean, Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Landscape is the default page orientation for printing and for the page setup dialog.
        PSetup.PageSettings.Landscape = True

        'Add any initialization after the InitializeComponent() call

        AddHandler Me.Load, AddressOf GraphControl_Load
    End Sub

#Region "Dessin Graph"
    ''' <summary>
    ''' Hidden from the designer and from code serialization because the graph is a runtime object.
    ''' The setter swaps the active graph and asks it to rebuild its tree, but it does not add the
    ''' graph to GraphCollec.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Graph() As MyGraph
        Get
            Return mGraph
        End Get
        Set(ByVal newGraph As MyGraph)
            mGraph = newGraph
            mGraph.ReInitTree()
        End Set
    End Property

    ''' <summary>
    ''' Friend so graph classes in the assembly can push tree nodes to the host form.
    ''' </summary>
    Friend Sub ReInitTree(ByVal N As MyGraphTreenode)
        RaiseEvent AddTreeNode(N)
    End Sub


    ''' <summary>
    ''' Builds a fresh menu on each right-click. Item positions matter: MenuObjet_Click dispatches
    ''' on the index, and the separators occupy indexes 4 and 7. Capture (3), undo (5) and redo (6)
    ''' are always enabled.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim EvH As New System.EventHandler(AddressOf MenuObjet_Click)
        Dim contexteMnu As New ContextMenuStrip
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.1"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.2"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.3"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.4"), EvH, Keys.None))
        contexteMnu.Items.Add(New ToolStripSeparator)
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.5"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.6"), EvH, Keys.None))
        contexteMnu.Items.Add(New ToolStripSeparator)
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.7"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.8"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.9"), EvH, Keys.None))
        contexteMnu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.10"), EvH, Keys.None))
        ' With no selection, copy, paste, delete and all four object commands are disabled. With a
        ' selection that is not a series, only the three series commands (data source, disconnect,
        ' fit frame) are disabled.
        If mGraph.mSelectedObj Is Nothing Then
            contexteMnu.Items(0).Enabled = False
            contexteMnu.Items(1).Enabled = False
            contexteMnu.Items(2).Enabled = False
            contexteMnu.Items(8).Enabled = False
            contexteMnu.Items(9).Enabled = False
            contexteMnu.Items(10).Enabled = False
            contexteMnu.Items(11).Enabled = False
        ElseIf Not TypeOf mGraph.mSelectedObj Is MyGraphItemSerie Then
            contexteMnu.Items(9).Enabled = False
            contexteMnu.Items(10).Enabled = False
            contexteMnu.Items(11).Enabled = False
        End If

        ' The previous menu is disposed once replaced so repeated right-clicks do not pile up
        ' menus; the identity test keeps the newly assigned one alive.
        Dim AncienMnu As ContextMenuStrip = P.ContextMenuStrip
        P.ContextMenuStrip = contexteMnu
        If AncienMnu IsNot Nothing AndAlso AncienMnu IsNot contexteMnu Then AncienMnu.Dispose()
    End Sub

    ''' <summary>
    ''' The clicked item's position in its strip selects the action, so inserting or reordering
    ''' items in ContexteMenu must be mirrored in these cases; the separator indexes 4 and 7 have no
    ''' case.
    ''' </summary>
    Private Sub MenuObjet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim FocusMnu As ToolStripMenuItem = sender
        Dim N = FocusMnu.GetCurrentParent().Items.IndexOf(FocusMnu)
        Select Case N
            Case 0
                CopierLesObjets()
            Case 1
                CollerLesObjets()
            Case 2
                SupprimerLesObjets()
            ' The graph is rendered at the current surface size and put on the clipboard; passing
            ' True asks for the data to remain after the application exits.
            Case 3  'CAPTUREZ LE BMP
                Dim BMP As Bitmap
                BMP = Graph.GetBitmap(P.Width, P.Height)
                If BMP Is Nothing Then
                    Exit Sub
                End If
                Clipboard.SetDataObject(BMP, True)
                BMP.Dispose()
            Case 5
                Undo()
            Case 6
                Redo()
            Case 8
                ProprietesObjetSelectionne()
            Case 9
                SourceDeDonneesObjetSelectionne()
            Case 10
                DeconnecterSourceDeDonneesObjetSelectionne()
            Case 11
                AjusterCadreObjetSelectionne()
        End Select

    End Sub

    ''' <summary>
    ''' Index chooses what to create: 0 to 13 are object kinds, 14 a blank graph. Each new object
    ''' gets the next group number for its type, for example with two Ligne groups present a new
    ''' line gets Groupe 3. It is added only if its properties dialog returns True. Except for index
    ''' 14, the graph is then redrawn and a snapshot saved.
    ''' </summary>
    Public Sub SetCreation(ByVal Index As Integer)
        ' A new graph is made active with a -10 to 10 range on both axes; this path returns before
        ' the snapshot.
        If Index = 14 Then
            NouveauGraph()
            Me.Graph.ReDraw()
            P.Invalidate()
            Exit Sub
        End If
        If Graph Is Nothing Then Exit Sub
        Dim Obj As MyGraphItemFactory = Nothing
        Select Case Index
            Case 0
                Obj = New MyBarre
                Dim Wbarre As Single = Graph.Max.X - Graph.Min.X
                Dim Hbarre As Single = Graph.Max.Y - Graph.Min.Y
                ' CountGroupe counts the existing groups of that type, so +1 gives the next free
                ' number as long as groups are numbered from 1 without gaps.
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Barre) + 1
                If Obj.SetProprietes() Then
                    Graph.AddItem(Obj)
                End If
            Case 1
                Obj = New MyAbscisse
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Abscisse) + 1
                ' Only the abscissa is made the selection before its dialog opens.
                Me.Graph.mSelectedObj = Obj
                If Obj.SetProprietes() Then
                    Graph.AddItem(Obj)
                End If
            Case 2
                Obj = New MyOrdonnee
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Ordonnee) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 3
                Obj = New MyLabel
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Label) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 4
                Obj = New MyLabelAbscisse
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 5
                Obj = New MyLabelOrdonnee
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.LabelOrdonnee) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 6
                Dim WLigne As Single = Graph.Max.X - Graph.Min.X
                Dim HLigne As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MyLigne
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Ligne) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 7
                Dim WSpline As Single = Graph.Max.X - Graph.Min.X
                Dim HSpline As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MySpline
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Spline) + 1
                If Obj.SetProprietes() Then
                    Graph.AddItem(Obj)
                End If
            Case 8
                Dim WPoint As Single = Graph.Max.X - Graph.Min.X
                Dim HPoint As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MyPoint
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Point) + 1
                If Obj.SetProprietes Then Graph.AddItem(Obj)
            Case 9
                Dim WCercle As Single = Graph.Max.X - Graph.Min.X
                Dim HCercle As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MyCercle
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Cercle) + 1
                If Obj.SetProprietes Then Graph.AddItem(Obj)
            Case 10
                Dim WSlice As Single = Graph.Max.X - Graph.Min.X
                Dim HSlice As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MySlice
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Slice) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 11
                Dim Wpie As Single = Graph.Max.X - Graph.Min.X
                Dim Hpie As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MyPie
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Pie) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 12
                Dim Wradar As Single = Graph.Max.X - Graph.Min.X
                Dim Hradar As Single = Graph.Max.Y - Graph.Min.Y
                Obj = New MyRadar
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Radar) + 1
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
            Case 13
                Obj = New MyLabelTitre
                Obj.Groupe = Me.Graph.mItems.CountGroupe(IGraphItem.TypeItem.Titre) + 1
                ' A title starts with the text instance "Titre" and the macro text "Titre" before
                ' its dialog is shown.
                CType(Obj, MyLabelTitre).Texte = MyTextes.Instance("Titre")
                CType(Obj, MyLabelTitre).Texte.MacroTexte = "Titre"
                If Obj.SetProprietes() Then Graph.AddItem(Obj)
        End Select
        ' Obj is Nothing only for an index outside 0 to 13; any object that was built becomes the
        ' selection.
        If Not Obj Is Nothing Then
            If TypeOf Obj Is MyCadre Then
                Me.Graph.ReDraw()
                P.Invalidate()
            Else
                Me.Graph.ReDraw()
                P.Invalidate()
            End If
            Me.Graph.SelectedObject = Obj
        Else

            Me.Graph.ReDraw()
            P.Invalidate()
        End If
        ' The snapshot taken after every creation lets undo return to the state before it.
        Me.Graph.SaveSnapshot()
    End Sub

    Private Sub GraphControl_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The cursor window was made before the control had a parent; now its form can own it.
        TSouris.CTL = Me
        ' No move in progress: Paint previews a move only while mPoint.X is above -1.
        mPoint = New Point(-1, -1)
    End Sub

    ''' <summary>
    ''' Resizes the control itself; that raises SizeChanged, which redraws unless IsLockRedraw is
    ''' set.
    ''' </summary>
    Public Sub SetPictureBoxBounds(ByVal x As Integer, ByVal y As Integer)
        Me.Width = x
        Me.Height = y
    End Sub

    ''' <summary>
    ''' Opens the file at the current surface size and makes the result the active graph through
    ''' AddGraphToCollec; a file that fails to open gives Nothing and nothing happens here.
    ''' </summary>
    Public Sub OuvrirGraph(ByVal Path As String)
        Dim Gr As MyGraph

        'On va vérifier si c'est un fichier mmg avec l'entete.
        Gr = MyGraph.Open(Path, P.Width, P.Height, True)
        'On traite le resultat
        If Gr IsNot Nothing Then
            Me.AddGraphToCollec(Gr)
            ' Le graphique tel qu'ouvert, dessiné (ses calques et ses légendes faits), est le premier état : la première modification peut être annulée.
            Gr.SaveSnapshot()
        End If

    End Sub

    ''' <summary>
    ''' Opens the file as a temporary graph, copies its objects into the active graph, finishes and
    ''' repaints, then disposes the temporary one. Unlike OuvrirGraph, it shows a message when the
    ''' file cannot be read, and it saves no snapshot.
    ''' </summary>
    Public Sub SuperposeGraph(ByVal Path As String)
        Dim Gr As MyGraph

        'On va vérifier si c'est un fichier mmg avec l'entete.
        Gr = MyGraph.Open(Path, P.Width, P.Height, False)

        'On traite le resultat
        If Gr IsNot Nothing Then
            Me.GraphCollec(GraphCollec.ActiveIndex).AddObjectsFromGraph(Gr)
            Graph.EndGraph()
            P.Invalidate()
            Gr.Dispose()
        Else
            MsgBox("Le fichier " & Path & " n'est pas un graphique MMG valide", MsgBoxStyle.Information, "Attention")
        End If

    End Sub

    ''' <summary>
    ''' The same toggle as F11.
    ''' </summary>
    Public Sub ShowSouris()
        TSouris.Visible = Not TSouris.Visible
    End Sub

    ''' <summary>
    ''' Assigns mGraph directly instead of going through the Graph setter, so neither
    ''' setGraphControl nor ReInitTree runs for this graph. The active graph is whichever one
    ''' ActiveIndex designates after Add. Returns the control so calls can be chained.
    ''' </summary>
    Public Function NouveauGraph() As GraphControl
        Dim g As New MyGraph
        GraphCollec.Add(g)
        g.InitMinMax(-10, -10, 10, 10)
        mGraph = GraphCollec(GraphCollec.ActiveIndex)
        Return (Me)
    End Function

    ''' <summary>
    ''' Links the graph to this control before adding it, then goes through the Graph setter so the
    ''' tree is rebuilt for the new active graph.
    ''' </summary>
    Public Function AddGraphToCollec(ByVal Gr As MyGraph) As GraphControl
        Gr.setGraphControl(Me)
        GraphCollec.Add(Gr)
        Me.Graph = GraphCollec(GraphCollec.ActiveIndex)
        Return (Me)
    End Function

    Private Sub GraphCollec_AjouteGraph(ByVal Nb As Short) Handles GraphCollec.AjouteGraph
        RaiseEvent AjouteGraph(Nb)
    End Sub

    ''' <summary>
    ''' The selection is cleared both in the host (through the event) and in the graph before the
    ''' earlier state is restored; nothing happens when the graph reports no undo step.
    ''' </summary>
    Public Sub Undo()
        If mGraph.UndoEnabled Then
            onSelectGraphItem(Nothing)
            mGraph.SelectedObject = Nothing
            mGraph.Undo()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors Undo, using the redo history.
    ''' </summary>
    Public Sub Redo()
        If mGraph.RedoEnabled Then
            onSelectGraphItem(Nothing)
            mGraph.SelectedObject = Nothing
            mGraph.Redo()
        End If
    End Sub

    ''' <summary>
    ''' After the dialog returns True, only the selected object's group and the final bitmap are
    ''' redrawn. For a series, its value bounds are checked against the graph range: if the
    ''' intersection has zero width or height, for example values 100 to 200 in X while the graph
    ''' spans -10 to 10, the user is offered AjusterISerie. If the dialog returns False, the host is
    ''' asked to show its properties panel.
    ''' </summary>
    Public Sub ProprietesObjetSelectionne()
        If Graph.mSelectedObj IsNot Nothing Then
            If Graph.mSelectedObj.SetProprietes() Then
                With Graph
                    .RedrawGroupe(.mSelectedObj.Groupe, .mSelectedObj.Type, P.Width, P.Height)
                    .RedrawBMPFinal(P.Width, P.Height)
                End With
                P.Invalidate()
                If TypeOf (Me.Graph.mSelectedObj) Is MyGraphItemSerie Then
                    Dim Obj As MyGraphItemSerie = Me.Graph.mSelectedObj
                    Dim RectMesure As RectangleF = Obj.GetBoundsSeries
                    ' A series with a zero-width or zero-height extent, such as a single point,
                    ' skips the range check.
                    If (RectMesure.Width > 0 And RectMesure.Height > 0) Then
                        Dim GraphRect, InGraphRect As RectangleF
                        ' The graph range as a rectangle from Min to Max, compared in graph units
                        ' with the series bounds.
                        GraphRect = New RectangleF(Graph.Min.X, Graph.Min.Y, Graph.Max.X - Graph.Min.X, Graph.Max.Y - Graph.Min.Y)
                        InGraphRect = RectMesure
                        InGraphRect.Intersect(GraphRect)
                        If InGraphRect.Width = 0 Or InGraphRect.Height = 0 Then
                            If MsgBox("Les dimensions de l'objet sont en dehors du cadre du graphique." & vbCrLf & _
                            "Voulez-vous ajuster la taille du cadre ?", MsgBoxStyle.OkCancel, "Graphique") = MsgBoxResult.Ok Then
                                AjusterISerie(Obj)
                            End If
                        End If
                    End If
                End If
            Else
                onPropertiesVisible()
            End If
        Else
            MsgBox("Vous devez d'abord sélectionner un objet." & vbCrLf & _
                   "Pour sélectionner un objet, vous pouvez cliquer dessus " & vbCrLf & _
                   "ou bien utiliser l'arbre du graphique.", MsgBoxStyle.Information, "Graphique")
        End If

    End Sub

    ''' <summary>
    ''' After the data source dialog returns True, the series reloads its values from the source and
    ''' its group is redrawn. The same out-of-range check as in ProprietesObjetSelectionne then
    ''' offers to fit the frame.
    ''' </summary>
    Public Sub SourceDeDonneesObjetSelectionne()
        If Graph.mSelectedObj IsNot Nothing Then
            If TypeOf Graph.mSelectedObj Is MyGraphItemSerie Then

                Dim Obj As MyGraphItemSerie = Graph.mSelectedObj
                If Obj.mDataSource.SetProprietes Then
                    Obj.mSeries.GetDataFromDataSource(Obj.mDataSource)
                    With Graph
                        .RedrawGroupe(Obj.Groupe, Obj.Type, P.Width, P.Height)
                        .RedrawBMPFinal(P.Width, P.Height)
                    End With
                    P.Invalidate()
                    Dim RectMesure As RectangleF = Obj.GetBoundsSeries
                    'Vérifier si les dimension du graphique sont suffisantes
                    'on va vérifier si l'objet dépasse les limites du cadre du graphique
                    If (RectMesure.Width > 0 And RectMesure.Height > 0) Then
                        Dim GraphRect, InGraphRect As RectangleF
                        GraphRect = New RectangleF(Graph.Min.X, Graph.Min.Y, Graph.Max.X - Graph.Min.X, Graph.Max.Y - Graph.Min.Y)
                        InGraphRect = RectMesure
                        InGraphRect.Intersect(GraphRect)
                        If InGraphRect.Width = 0 Or InGraphRect.Height = 0 Then
                            If MsgBox("Les dimensions de l'objet sont en dehors du cadre du graphique." & vbCrLf & _
                            "Voulez-vous ajuster la taille du cadre ?", MsgBoxStyle.OkCancel, "Graphique") = MsgBoxResult.Ok Then
                                AjusterISerie(Obj)
                            End If
                        End If
                    End If
                End If
            Else
                MsgBox("Vous devez sélectionner un objet de type Série (Spline, Ligne, Pie ...).", MsgBoxStyle.Information, "Graphique")
            End If
        Else
            MsgBox("Vous devez d'abord sélectionner un objet." & vbCrLf & _
                   "Pour sélectionner un objet, vous pouvez cliquer dessus " & vbCrLf & _
                   "ou bien utiliser l'arbre du graphique.", MsgBoxStyle.Information, "Graphique")
        End If

    End Sub

    ''' <summary>
    ''' The source is cleared only when it has a table; this method does no redraw and saves no
    ''' snapshot.
    ''' </summary>
    Public Sub DeconnecterSourceDeDonneesObjetSelectionne()
        If Graph.mSelectedObj IsNot Nothing Then
            If TypeOf Graph.mSelectedObj Is MyGraphItemSerie Then

                Dim Obj As MyGraphItemSerie = Graph.mSelectedObj
                If Obj.mDataSource.Table IsNot Nothing Then
                    Obj.mDataSource.Clear()
                Else
                    MsgBox("Aucune source de données n'est associé à l'objet.", MsgBoxStyle.Information, "Graphique")
                End If
            Else
                MsgBox("Vous devez sélectionner un objet de type Série (Spline, Ligne, Pie ...).", MsgBoxStyle.Information, "Graphique")
            End If
        Else
            MsgBox("Vous devez d'abord sélectionner un objet." & vbCrLf & _
                   "Pour sélectionner un objet, vous pouvez cliquer dessus " & vbCrLf & _
                   "ou bien utiliser l'arbre du graphique.", MsgBoxStyle.Information, "Graphique")
        End If

    End Sub

    ''' <summary>
    ''' Fits the graph range to the selected series, or explains which selection is needed.
    ''' </summary>
    Public Sub AjusterCadreObjetSelectionne()
        If Graph.mSelectedObj IsNot Nothing Then
            If TypeOf Graph.mSelectedObj Is MyGraphItemSerie Then
                AjusterISerie(Graph.mSelectedObj)
            Else
                MsgBox("Vous devez sélectionner un objet de type Série (Spline, Ligne, Pie ...).", MsgBoxStyle.Information, "Graphique")
            End If
        Else
            MsgBox("Vous devez d'abord sélectionner un objet." & vbCrLf & _
                   "Pour sélectionner un objet, vous pouvez cliquer dessus " & vbCrLf & _
                   "ou bien utiliser l'arbre du graphique.", MsgBoxStyle.Information, "Graphique")
        End If

    End Sub

    ''' <summary>
    ''' Paint order is the graph, then either the selected legend with a red border or the handles
    ''' of the selected object, then the drag preview on top. Any exception during drawing is
    ''' caught, so painting stops at that point without an error.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint

        'Méthode de dessin
        Try

            ' HighSpeed keeps repaints cheap, since every mouse move during a drag calls
            ' Invalidate.
            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
            mGraph.Draw(e.Graphics)

            If mSelectedLegend IsNot Nothing Then
                mSelectedLegend.Draw(e.Graphics, mGraph.mSelectedObj)
                Dim MyBord As New Utilities.Dessin.MyBord
                MyBord.Color1 = Color.Red
                MyBord.DWidth1 = 2
                MyBord.IsBord = True
                MyBord.DrawRectangle(e.Graphics, mSelectedLegend.GetBounds)
            ElseIf mGraph.SelectedObject IsNot Nothing Then
                Me.DessinObjetSelectionneTemporaire(e.Graphics)
            End If

            ' The preview is drawn only during an object drag (mPoint.X = -1 otherwise).
            If mPoint.X > -1 Then
                Me.DessinObjetEnDeplacement(e.Graphics)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each object of the selected group is cloned, set to opacity 50, shifted by the current
    ''' translation and drawn. The real objects stay where they are until the mouse is released.
    ''' </summary>
    Public Sub DessinObjetEnDeplacement(ByVal g As Graphics)
        Dim P As PointF = Me.GetTranslationObjet
        Dim Gr As MyGraphItems = mGraph.mItems.GetGraphItems(mGraph.SelectedObject.Type, mGraph.SelectedObject.Groupe)

        For Each Obj As MyGraphItemFactory In Gr
            Dim ObjTemp As MyGraphItemFactory = Obj.Clone
            ObjTemp.Back.Opacite = 50
            ObjTemp.Bord.Opacite = 50
            ObjTemp.Translate(P)
            ObjTemp.Draw(g)
        Next

    End Sub

    ''' <summary>
    ''' Draws the selection outline and four 2×2 handles just outside the corners. For the listed
    ''' object types, a translation is applied first, so Rect is read relative to that origin. The
    ''' graphics state is saved and restored so the translation does not carry over to later
    ''' drawing.
    ''' </summary>
    Public Sub DessinObjetSelectionneTemporaire(ByVal g As Graphics)
        'Positionne le rect de sélection
        Dim myRect As Rectangle = mGraph.SelectedObject.Rect

        'Positionne le repère
        Dim GraphState As Drawing2D.GraphicsState = g.Save

        Dim TabRect() As Rectangle

        If mSelectedLegend IsNot Nothing Then
            myRect = mSelectedLegend.GetBounds
            ' Handles for rect (10, 20, 30, 40) sit at (8, 18), (40, 18), (40, 60) and (8, 60).
            TabRect = New Rectangle() {myRect, _
                              New Rectangle(myRect.X - 2, myRect.Y - 2, 2, 2), _
                              New Rectangle(myRect.X + myRect.Width, myRect.Y - 2, 2, 2), _
                              New Rectangle(myRect.X + myRect.Width, myRect.Y + myRect.Height, 2, 2), _
                              New Rectangle(myRect.X - 2, myRect.Y + myRect.Height, 2, 2)}
            g.DrawRectangles(Pens.SteelBlue, TabRect)
        ElseIf TypeOf mGraph.SelectedObject Is MyLabel Or _
               TypeOf mGraph.SelectedObject Is MyLabelAbscisse Or _
               TypeOf mGraph.SelectedObject Is MyLabelOrdonnee Or _
               TypeOf mGraph.SelectedObject Is MyBarre Or _
               TypeOf mGraph.SelectedObject Is MyCercle Or _
               TypeOf mGraph.SelectedObject Is MyPoint Or _
               TypeOf mGraph.SelectedObject Is MyLigne Or _
               TypeOf mGraph.SelectedObject Is MyAbscisse Or _
               TypeOf mGraph.SelectedObject Is MyOrdonnee Or _
               TypeOf mGraph.SelectedObject Is MyGradX Or _
               TypeOf mGraph.SelectedObject Is MyGradY Or _
               TypeOf mGraph.SelectedObject Is MySlice Or _
               TypeOf mGraph.SelectedObject Is MySpline Then

            'Positionne le repère
            Dim Mt As New Drawing2D.Matrix
            ' The origin is the object's RectCentre divided by its Rapport; for example, Left 200
            ' with Rapport.X 2 shifts by 100.
            Dim XT As Single = mGraph.SelectedObject.RectCentre.Left / mGraph.SelectedObject.Rapport.X
            Dim YT As Single = mGraph.SelectedObject.RectCentre.Top / mGraph.SelectedObject.Rapport.Y
            Mt.Translate(XT, YT)
            If TypeOf mGraph.SelectedObject Is MyLabel Then
                myRect = CType(mGraph.SelectedObject, MyLabel).Rect
                XT = mGraph.SelectedObject.Rect.X
                YT = mGraph.SelectedObject.Rect.Y

            End If

            If TypeOf mGraph.SelectedObject Is MyLabelAbscisse Then
                myRect = CType(mGraph.SelectedObject, MyLabelAbscisse).Rect
                XT = mGraph.SelectedObject.Rect.X
                YT = mGraph.SelectedObject.Rect.Y
            End If

            If TypeOf mGraph.SelectedObject Is MyLabelOrdonnee Then
                myRect = CType(mGraph.SelectedObject, MyLabelOrdonnee).Rect
                XT = mGraph.SelectedObject.Rect.X
                YT = mGraph.SelectedObject.Rect.Y
            End If

            ' With the default Prepend order, the translation is applied before any transform
            ' already on g.
            g.MultiplyTransform(Mt)
            Mt.Dispose()
        End If

        'CALCUL DU RECTANGLE RECTANGLE DE SELECTION
        'Ecrit le contour de selection
        TabRect = New Rectangle() {myRect, _
                          New Rectangle(myRect.X - 2, myRect.Y - 2, 2, 2), _
                          New Rectangle(myRect.X + myRect.Width, myRect.Y - 2, 2, 2), _
                          New Rectangle(myRect.X + myRect.Width, myRect.Y + myRect.Height, 2, 2), _
                          New Rectangle(myRect.X - 2, myRect.Y + myRect.Height, 2, 2)}
        ' The outline uses whichever rectangle was chosen above: the legend bounds or the object's
        ' Rect.
        g.DrawRectangles(Pens.SteelBlue, TabRect)

        ' Restoring removes the translation added by MultiplyTransform.
        g.Restore(GraphState)
    End Sub

    ''' <summary>
    ''' Left-button branches are tried in order, and each ends the handler: selecting when nothing
    ''' is selected, acting on a selected legend, or acting on a selected object. Only then is the
    ''' right button checked for the menu. Double-click presses are left to P_DoubleClick.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        Dim Obj As MyGraphItemFactory

        If mGraph Is Nothing Then Exit Sub
        If e.Clicks = 2 Then
            Exit Sub
        End If
        ' Nothing is selected yet: the press selects what is under the cursor. When that is the
        ' frame and the cursor is over a legend, the legend is picked instead and the host is not
        ' told.
        If m_Declarations.mMode = m_Declarations.ModificationMode.Normal And mGraph.SelectedObject Is Nothing And e.Button = MouseButtons.Left Then
            mGraph.SelectObj(e.X, e.Y)     'TENTATIVE DE SELECTION DE L'OBJET

            If TypeOf mGraph.SelectedObject Is MyCadre Then
                'Je sélectionne une légende
                If mGraph.IsOnLegende(e.X, e.Y) Then
                    Dim Obj2 As MyGraphItemSerie = mGraph.GetLegendeObject(e.X, e.Y)
                    mSelectedLegend = Obj2.mLegend
                    P.Invalidate()
                Else
                    onSelectGraphItem(mGraph.SelectedObject)
                    mSelectedLegend = Nothing
                    P.Invalidate()
                End If
            Else
                onSelectGraphItem(mGraph.SelectedObject)
                mSelectedLegend = Nothing
                P.Invalidate()
            End If
            Exit Sub
        End If

        ' A legend is selected. The press starts a legend drag only when the series whose legend
        ' is under the cursor is the selected object; otherwise it selects what is under the
        ' cursor and drops the legend.
        If m_Declarations.mMode = m_Declarations.ModificationMode.Normal And Not (mSelectedLegend Is Nothing) And e.Button = MouseButtons.Left Then
            'TENTATIVE DE DEPLACEMENT DE LA LEGENDE
            Obj = mGraph.GetLegendeObject(e.X, e.Y)
            If mGraph.SelectedObject Is Obj Then
                m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementLegende
                P.Invalidate()
            Else               'TENTATIVE DE SELECTION D'UN AUTRE OBJET
                mGraph.SelectObj(e.X, e.Y)
                onSelectGraphItem(mGraph.SelectedObject)
                mSelectedLegend = Nothing
                P.Invalidate()
            End If
            Exit Sub
        End If

        ' An object is selected: a press on the frame picks a legend or reselects, and a press
        ' elsewhere either starts a drag or changes the selection.
        If m_Declarations.mMode = m_Declarations.ModificationMode.Normal And Not (mGraph.SelectedObject Is Nothing) And e.Button = MouseButtons.Left Then
            If TypeOf mGraph.SelectedObject Is MyCadre Then
                'Je sélectionne une légende
                If mGraph.IsOnLegende(e.X, e.Y) Then
                    Dim Obj2 As MyGraphItemSerie = mGraph.GetLegendeObject(e.X, e.Y)
                    mSelectedLegend = Obj2.mLegend
                    P.Invalidate()
                Else
                    mGraph.SelectObj(e.X, e.Y)     'TENTATIVE DE SELECTION DE L'OBJET
                    onSelectGraphItem(mGraph.SelectedObject)
                    mSelectedLegend = Nothing
                    P.Invalidate()
                End If
            Else

                Obj = mGraph.GetObject(e.X, e.Y)

                ' Pressing again on the object that is already selected starts the drag; the first
                ' press on an object only selects it.
                If mGraph.SelectedObject Is Obj Then        'TENTATIVE DE DEPLACEMENT D'UN OBJET
                    DefinitionDebutDeplacementObjet(e.X, e.Y)
                Else                                        'TENTATIVE DE SELECTION D'UN AUTRE OBJET
                    mGraph.SelectObj(e.X, e.Y)
                    onSelectGraphItem(mGraph.SelectedObject)
                    P.Invalidate()
                End If
            End If
            Exit Sub
        End If

        ' Reached for the right button in any mode, since each left-button branch exits first.
        If e.Button = MouseButtons.Right Then
            ContexteMenu()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The graph's inverse coordinate functions convert the pixel position into graph units for
    ''' panel 1.
    ''' </summary>
    Private Sub onAffichePanel(ByVal x As Integer, ByVal y As Integer)
        If mGraph Is Nothing Then Exit Sub
        Dim Pt As PointF = New PointF(mGraph.CoordInvX(x), mGraph.CoordInvY(y))
        RaiseEvent AffichePanel(2, "Fichier : " & mGraph.Fichier)
        RaiseEvent AffichePanel(1, "Position : " & Pt.X.ToString & " ; " & Pt.Y.ToString)
        RaiseEvent AffichePanel(0, "Ecran : " & x.ToString & " ; " & y.ToString)
    End Sub

    ''' <summary>
    ''' The status panels are updated on every move. The cursor window shows graph coordinates,
    ''' formatted with the first abscissa or ordinate label's value font when such a label exists
    ''' and raw otherwise. Drag handling follows, only while the left button is held.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove

        If mGraph Is Nothing Then Exit Sub
        If e.Clicks = 2 Then
            Exit Sub
        End If
        onAffichePanel(e.X, e.Y)
        If TSouris.Visible Then
            Dim P As PointF
            P = mGraph.GetCoordFromPetitGraph(e.X, e.Y)
            Dim Labx, Laby As MyGraphItems
            Labx = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.LabelAbscisse)
            Laby = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.LabelOrdonnee)
            If Labx.Count > 0 Then
                TSouris.X.Text = CType(Labx(0), MyLabelAbscisse).mPoliceValeurs.FormatTexte(P.X.ToString)
            Else
                TSouris.X.Text = P.X
            End If
            If Laby.Count > 0 Then
                TSouris.Y.Text = CType(Laby(0), MyLabelOrdonnee).mPoliceValeurs.FormatTexte(P.Y.ToString)
            Else
                TSouris.Y.Text = P.Y
            End If
            ' GetPixel throws outside the bitmap, so the colour pick is limited to pixels inside
            ' the final bitmap.
            If mGraph.BMPFinal.mBMP IsNot Nothing AndAlso e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < mGraph.BMPFinal.mBMP.Width AndAlso e.Y < mGraph.BMPFinal.mBMP.Height Then TSouris.Pipette.BackColor = mGraph.BMPFinal.mBMP.GetPixel(e.X, e.Y)
        End If
        If m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementObjet And e.Button = MouseButtons.Left Then
            DefinitionDeplacementObjetEnCours(e.X, e.Y)
        ElseIf m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementLegende And e.Button = MouseButtons.Left Then
            DefinitionDeplacementLegendeEnCours(e.X, e.Y)
        End If

    End Sub


    ''' <summary>
    ''' Ends whichever drag the mode records; a release in Normal mode does nothing.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp

        If mGraph Is Nothing Then Exit Sub
        If e.Clicks = 2 Then
            Exit Sub
        End If
        If m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementObjet And e.Button = MouseButtons.Left Then
            DefinitionDeplacementObjetFin()
        ElseIf m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementLegende And e.Button = MouseButtons.Left Then
            DefinitionDeplacementLegendeFin()
        End If
    End Sub


#End Region

#Region "Gestion des objets"

    ''' <summary>
    ''' The translation is the offset from the object's reference point to the cursor converted to
    ''' graph units. The reference point is the first point for a series and Coord1 otherwise; for
    ''' example, Coord1 (2, 3) with the cursor at (5, 1) gives (3, -2). For a title, the raw pixel
    ''' position in mPoint is used without conversion. The preview and the release both use this, so
    ''' the final move matches what was shown.
    ''' </summary>
    Public Function GetTranslationObjet() As PointF

        Dim P1 As PointF, P2 As PointF
        If TypeOf mGraph.SelectedObject Is ISerie Then
            P1 = CType(mGraph.SelectedObject, ISerie).GetFirstPoint
        Else
            P1 = mGraph.SelectedObject.Coord1
        End If

        P2 = mGraph.SelectedObject.GetCoordFromPetitGraph(mPoint.X, mPoint.Y)

        If TypeOf mGraph.SelectedObject Is MyLabelTitre Then
            Return New PointF(mPoint.X - P1.X, mPoint.Y - P1.Y)
        Else
            Return New PointF(P2.X - P1.X, P2.Y - P1.Y)
        End If
    End Function

    ''' <summary>
    ''' A press on the selected object: the move starts, and Paint previews it from mPoint.
    ''' </summary>
    Private Sub DefinitionDebutDeplacementObjet(ByVal x As Integer, ByVal y As Integer)
        ' The mode is set before the repaint so that the following moves and the release are
        ' routed to the object-drag handlers.
        m_Declarations.mMode = m_Declarations.ModificationMode.DeplacementObjet
        mPoint = New Point(x, y)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Only the cursor is recorded; the objects themselves are untouched until the release.
    ''' </summary>
    Private Sub DefinitionDeplacementObjetEnCours(ByVal x As Integer, ByVal y As Integer)
        mPoint = New Point(x, y)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The whole group of the selected object moves by the previewed translation, then the move
    ''' mark (mPoint.X = -1) is put back.
    ''' </summary>
    Private Sub DefinitionDeplacementObjetFin()
        ' Computed before mPoint is reset, because GetTranslationObjet reads it.
        Dim T As PointF = GetTranslationObjet()
        For Each Obj As MyGraphItemFactory In mGraph.mItems.GetGraphItems(mGraph.SelectedObject.Type, mGraph.SelectedObject.Groupe)
            Obj.Translate(T)
        Next
        m_Declarations.mMode = m_Declarations.ModificationMode.Normal
        mPoint = New Point(-1, -1)
        mGraph.ReDraw()
        ' The snapshot follows the redraw, so undo returns to the state after this move.
        mGraph.SaveSnapshot()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The selected legend follows the cursor, centred on it.
    ''' </summary>
    Private Sub DefinitionDeplacementLegendeEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Integer halves of the legend size centre it; an 80×20 legend at cursor (100, 50) gets
        ' position (60, 40).
        mSelectedLegend.mPosition = New Point(x - mSelectedLegend.mSize.Width \ 2, y - mSelectedLegend.mSize.Height \ 2)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The legend was already moved during the drag, so the release only ends the mode, redraws and
    ''' saves a snapshot; the legend stays selected.
    ''' </summary>
    Private Sub DefinitionDeplacementLegendeFin()
        m_Declarations.mMode = m_Declarations.ModificationMode.Normal
        mGraph.ReDraw()
        mGraph.SaveSnapshot()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Fits the graph range to the values of a series, with a tenth of each span added on both
    ''' sides.
    ''' </summary>
    Private Sub AjusterISerie(ByVal Obj As MyGraphItemSerie)
        Dim R As RectangleF = Obj.GetBoundsSeries
        ' A zero span would give zero margins and an empty range, so a flat series leaves the
        ' range unchanged.
        If R.Width <= 0 Or R.Height <= 0 Then Exit Sub
        ' For X values 0 to 50 and Y values 10 to 30, the margins are 5 and 2, giving X -5 to 55
        ' and Y 8 to 32.
        mGraph.InitMinMax(R.Left - R.Width / 10, R.Top - R.Height / 10, R.Right + R.Width / 10, R.Bottom + R.Height / 10)
        mGraph.ReDraw()
        mGraph.SaveSnapshot()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies every item that has the same type and group number as the selection, so a whole axis
    ''' or series group is copied, replacing any earlier copy.
    ''' </summary>
    Public Sub CopierLesObjets()
        Dim I As MyGraphItemFactory
        If mGraph.mSelectedObj Is Nothing Then Exit Sub
        mObjCopie = New MyGraphItems
        For Each I In mGraph.mItems
            If I.Type = mGraph.mSelectedObj.Type And I.Groupe = mGraph.mSelectedObj.Groupe Then mObjCopie.Add(I.Clone)
        Next
    End Sub

    ''' <summary>
    ''' mObjCopie is not cleared here, so repeated pastes pass the same list to the graph.
    ''' </summary>
    Public Sub CollerLesObjets()
        mGraph.CollerLesObjets(mObjCopie)
    End Sub

    Public Sub SupprimerLesObjets()
        mGraph.SupprimerLesObjets()
    End Sub

    ''' <summary>
    ''' Unlike the menu command, a dialog returning True triggers a full redraw, and no snapshot is
    ''' taken.
    ''' </summary>
    Private Sub P_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles P.DoubleClick
        If mGraph Is Nothing Then Exit Sub
        If mGraph.mSelectedObj Is Nothing Then Exit Sub
        If mGraph.mSelectedObj.SetProprietes() Then
            Me.Graph.ReDraw()
            P.Invalidate()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' KeyData must match exactly, so F11 or F12 with a modifier held does nothing.
    ''' </summary>
    Private Sub GraphControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Keys.F12 Then
            onPropertiesVisible()
        ElseIf e.KeyData = Keys.F11 Then
            TSouris.Visible = Not TSouris.Visible
        End If
    End Sub

    ''' <summary>
    ''' The size comparison skips events that do not change the size. LastSize is updated even when
    ''' RefreshGraph exits because IsLock is set.
    ''' </summary>
    Private Sub GraphControl_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged

        If Not LastSize.Equals(Me.Size) Then
            If Not IsLockRedraw Then
                RefreshGraph()
                LastSize = Me.Size
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both locks must be off and a graph present before anything is redrawn.
    ''' </summary>
    Public Sub RefreshGraph()
        If IsLock Then Exit Sub
        If Not IsLockRedraw Then
            If mGraph IsNot Nothing Then
                mGraph.ReDraw()
                P.Invalidate()
            End If
        End If
    End Sub

#Region "Impression"


    Public Sub ApercuImprimerGRAPH()
        'MODE APERCU
        PPrev.ShowDialog()

    End Sub

    Public Sub ImprimerGRAPH()
        PDoc.Print()

    End Sub

    Public Sub ConfigImprimerGRAPH()
        'CONFIGURATION DE LA PAGE
        PSetup.ShowDialog()

    End Sub

    ''' <summary>
    ''' Printable area is the page bounds minus 30 pixels in each direction. The graph bitmap is
    ''' requested at that size and centred within it: a 850×1100 page gives 820×1070, and an
    ''' 800×1000 bitmap would be drawn at (10, 35). HasMorePages is left False, so one page is
    ''' printed.
    ''' </summary>
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim B As Bitmap
        Dim Rect As Rectangle
        Rect = New Rectangle
        Rect.X = 0
        Rect.Y = 0
        Rect.Width = e.PageBounds.Width - 30
        Rect.Height = e.PageBounds.Height - 30
        B = Me.Graph.GetBitmap(Rect.Width, Rect.Height)
        e.Graphics.DrawImage(B, CInt((Rect.Width - B.Width) / 2), CInt((Rect.Height - B.Height) / 2))
        B.Dispose()
    End Sub

#End Region


    ''' <summary>
    ''' Only text data is accepted; any other drag keeps the effect None and cannot be dropped.
    ''' </summary>
    Private Sub GR_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent("Text") Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' The dropped text is treated as a path; only names ending in .MMG, in any letter case, are
    ''' passed to the host to load.
    ''' </summary>
    Private Sub GR_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        Dim St As String
        St = e.Data.GetData("System.String", True).ToString
        If St.ToUpper.EndsWith(".MMG") Then
            'On envoie le signal au fiche pour charger le fichier
            RaiseEvent LoadGRAPH(St)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Friend raisers let graph classes in the assembly notify the host form through this control.
    ''' </summary>
    Friend Sub onPropertiesVisible()
        RaiseEvent PropertiesVisible()
    End Sub

    Friend Sub onSelectGraphItem(ByVal It As IGraphItem)
        RaiseEvent SelectGraphItem(It)
    End Sub

#Region "Calcul du packing"
    ''' <summary>
    ''' Lets graph code tell the host that the number of layers changed.
    ''' </summary>
    Public Sub onChangeCalque()
        RaiseEvent NbCalqueChanged()
    End Sub


#End Region


End Class
