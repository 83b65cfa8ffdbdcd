' A user control that pairs a tree of graph items with XP-style command panels, and forwards file,
' object, creation and selection commands to an attached GraphControl held in mGR. The nested
' MyGraphTreenode stores each node's item kind, factory object, graph, owning control (oT) and
' parent. Its TypeObjet selects both the node's icon and the context menu it installs. Call
' SetGraphControl with a control whose Graph is set before using the panels or the tree: the file,
' object and selection handlers return early while mGR or its Graph is Nothing. ReinitTree
' installs a prepared root and stamps oT on it and the levels below, which SetContextMenu and
' MenuTreeView_Click dereference.
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Symboles

Namespace Formes

Partial Public Class GraphToolControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A tree node tied to one graph item or to a group of items of one kind; root nodes carry no
    ''' GR_Object, while item nodes carry the factory object they were built from.
    ''' </summary>
    Public Class MyGraphTreenode
        Inherits System.Windows.Forms.TreeNode
        ''' <summary>
        ''' Filled by SetLabelEdit with the text held just before an edit was requested.
        ''' </summary>
        Public OldText As String
        ''' <summary>
        ''' Group kinds are numbered 0 to 15 and item kinds 16 to 30, with Radar/Pie as 31-34 pairs,
        ''' so most item kinds equal their Racine variant plus 15 (RacineLigne 1, Ligne 16). The
        ''' names follow a "Racine" plus item-name pattern that the TypeItem constructor parses, so
        ''' a new item kind needs both spellings.
        ''' </summary>
        Public Enum GraphNodeItem
            Racine = 0
            RacineLigne
            RacineAbscisse
            RacineOrdonnee
            RacineGradX
            RacineGradY
            RacineSpline
            RacineLabel
            RacineLabelAbscisse
            RacineLabelOrdonnee
            RacineTitre
            RacineBarre
            RacineCercle
            RacinePoint
            RacineSlice
            RacineCadre
            RacineRadar = 31
            RacinePie = 33

            Ligne = 16
            Abscisse
            Ordonnee
            GradX
            GradY
            Spline
            Label
            LabelAbscisse
            LabelOrdonnee
            Titre
            Barre
            Cercle
            Point
            Slice
            Cadre
            Radar = 32
            Pie = 34

        End Enum
        ''' <summary>
        ''' The parameterless constructor leaves this at Racine, which is how the "Graph" root
        ''' created on Load gets its root icon.
        ''' </summary>
        Public TypeObjet As GraphNodeItem = GraphNodeItem.Racine
        ''' <summary>
        ''' Nothing for group nodes; for item nodes this supplies the Type and Groupe used when the
        ''' group is removed from the graph.
        ''' </summary>
        Public GR_Object As MyGraphItemFactory
        ''' <summary>
        ''' Must be set before SetContextMenu or the Abscisse removal in MenuTreeView_Click runs,
        ''' since both go through it to reach TreeView1 and mGR.
        ''' </summary>
        Public oT As GraphToolControl
        Public mParentNode As MyGraphTreenode
        Public IsOpen As Boolean = False
        Public Graph As MyGraph

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds a group node: the text is the item kind's name and the type is "Racine" plus that
        ''' name, matched case-insensitively. Enum.Parse throws if no such member exists.
        ''' </summary>
        Public Sub New(ByVal T As IGraphItem.TypeItem, ByVal Gr As MyGraph, ByVal ParentNode As MyGraphTreenode)
            Me.Text = T.ToString
            Me.TypeObjet = [Enum].Parse(GetType(GraphNodeItem), "Racine" + T.ToString, True)

            Me.GR_Object = Nothing
            Me.Graph = Gr
            Me.mParentNode = ParentNode
            Me.SetImageIndex()
        End Sub

        ''' <summary>
        ''' Builds an item node whose kind comes straight from the factory object's Type name, so
        ''' that name must match a non-Racine member of GraphNodeItem.
        ''' </summary>
        Public Sub New(ByVal [Text] As String, ByVal Gr As MyGraph, ByVal OB As MyGraphItemFactory, ByVal ParentNode As MyGraphTreenode)
            Me.Text = [Text]
            Me.TypeObjet = [Enum].Parse(GetType(GraphNodeItem), OB.Type.ToString, True)

            Me.GR_Object = OB
            Me.Graph = Gr
            Me.mParentNode = ParentNode

            Me.SetImageIndex()
        End Sub

        ''' <summary>
        ''' Saves the current text and then cancels the edit, so a label edit routed here never
        ''' starts.
        ''' </summary>
        Public Sub SetLabelEdit(ByRef e As System.Windows.Forms.NodeLabelEditEventArgs)
            OldText = Text
            e.CancelEdit = True
        End Sub

        ''' <summary>
        ''' Both branches set CancelEdit, so whatever NewName holds, the node keeps its current
        ''' text.
        ''' </summary>
        Public Sub Rename(ByVal NewName As String, ByRef e As System.Windows.Forms.NodeLabelEditEventArgs)
            Select Case TypeObjet
                Case 99
                    e.CancelEdit = True
                Case Else
                    e.CancelEdit = True
            End Select

        End Sub

        Public Sub onDoubleClick(ByVal IsCollapse As Boolean)

        End Sub

        ''' <summary>
        ''' Group and item variants of one kind share an icon; for example, RacinePie and Pie both
        ''' get 12. The axis and grid kinds share 3, and all label and title kinds share 5. The
        ''' numbers are positions in the order the control constructor appends bitmaps to
        ''' ImageList2.
        ''' </summary>
        Public Sub SetImageIndex()
            Select Case TypeObjet
                Case GraphNodeItem.Racine
                    Me.ImageIndex = 0
                Case GraphNodeItem.RacineCadre, GraphNodeItem.Cadre
                    Me.ImageIndex = 1
                Case GraphNodeItem.RacineLigne, GraphNodeItem.Ligne
                    Me.ImageIndex = 2
                Case GraphNodeItem.RacineAbscisse, GraphNodeItem.Abscisse
                    Me.ImageIndex = 3
                Case GraphNodeItem.RacineOrdonnee, GraphNodeItem.Ordonnee
                    Me.ImageIndex = 3
                Case GraphNodeItem.RacineGradX, GraphNodeItem.GradX
                    Me.ImageIndex = 3
                Case GraphNodeItem.RacineGradY, GraphNodeItem.GradY
                    Me.ImageIndex = 3
                Case GraphNodeItem.RacineSpline, GraphNodeItem.Spline
                    Me.ImageIndex = 4
                Case GraphNodeItem.RacineLabel, GraphNodeItem.Label
                    Me.ImageIndex = 5
                Case GraphNodeItem.RacineLabelAbscisse, GraphNodeItem.LabelAbscisse
                    Me.ImageIndex = 5
                Case GraphNodeItem.RacineLabelOrdonnee, GraphNodeItem.LabelOrdonnee
                    Me.ImageIndex = 5
                Case GraphNodeItem.RacineTitre, GraphNodeItem.Titre
                    Me.ImageIndex = 5
                Case GraphNodeItem.RacineBarre, GraphNodeItem.Barre
                    Me.ImageIndex = 0
                Case GraphNodeItem.RacineCercle, GraphNodeItem.Cercle
                    Me.ImageIndex = 6
                Case GraphNodeItem.RacinePoint, GraphNodeItem.Point
                    Me.ImageIndex = 7
                Case GraphNodeItem.RacineSlice, GraphNodeItem.Slice
                    Me.ImageIndex = 8
                Case GraphNodeItem.RacineRadar, GraphNodeItem.Radar
                    Me.ImageIndex = 9
                Case GraphNodeItem.RacinePie, GraphNodeItem.Pie
                    Me.ImageIndex = 12
            End Select
            ' The selected icon is kept equal to the normal one, so selecting a node does not
            ' change its picture.
            Me.SelectedImageIndex = Me.ImageIndex
        End Sub

        ''' <summary>
        ''' Builds a fresh menu on each call and assigns it to the whole TreeView1 of oT rather than
        ''' to this node, so the most recent caller decides the tree's menu. Every entry is wired to
        ''' this node's MenuTreeView_Click.
        ''' </summary>
        Public Sub SetContextMenu()
            Dim handler As New System.EventHandler(AddressOf MenuTreeView_Click)
            Dim MenuContextuel As New ContextMenuStrip

            ' Ligne, Abscisse and Ordonnee nodes get three entries (Context.1, .3, .4); Racine and
            ' every other kind get two (Context.1, .2). The texts are looked up by key in the
            ' language table.
            Select Case TypeObjet
                Case GraphNodeItem.Racine
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.1"), handler, Keys.None))
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.2"), handler, Keys.None))
                Case GraphNodeItem.Ligne, GraphNodeItem.Abscisse, GraphNodeItem.Ordonnee
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.1"), handler, Keys.None))
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.3"), handler, Keys.None))
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.4"), handler, Keys.None))
                Case Else
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.1"), handler, Keys.None))
                    MenuContextuel.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("GRAPH.Context.2"), handler, Keys.None))
            End Select
            ' Replaces any menu assigned by an earlier call.
            oT.TreeView1.ContextMenuStrip = MenuContextuel
        End Sub

        ''' <summary>
        ''' The clicked entry's position in its menu selects the action. Only an Abscisse node acts,
        ''' and only on the third entry; the other cases are empty.
        ''' </summary>
        Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim CurrentParentNodeHere As ToolStripMenuItem, objectToSelect As Integer
            Dim GR_Object As MyGraphItemFactory

            Select Case TypeObjet
                Case GraphNodeItem.Racine
                Case GraphNodeItem.Abscisse
                    GR_Object = Me.GR_Object
                    CurrentParentNodeHere = DirectCast(sender, ToolStripMenuItem)
                    ' GetCurrentParent returns the menu that owns the entry, and IndexOf gives its
                    ' 0-based position. In the Abscisse menu [Context.1, Context.3, Context.4],
                    ' clicking Context.4 yields 2.
                    objectToSelect = CurrentParentNodeHere.GetCurrentParent().Items.IndexOf(CurrentParentNodeHere)
                    Select Case objectToSelect
                        Case 0
                        Case 1

                        ' Removes every item of this node's type and group from the graph's
                        ' collection, then takes this node out of TreeView1's Nodes collection.
                        Case 2
                            oT.mGR.Graph.mItems.RemoveGroupe(GR_Object.Type, GR_Object.Groupe)
                            oT.TreeView1.Nodes.Remove(Me)
                    End Select
            End Select
        End Sub

#Region "Clone"

        ''' <summary>
        ''' Child nodes are cloned too, not shared. IsOpen is not carried over.
        ''' </summary>
        Public Function Clone() As Object
            Dim OU As New MyGraphTreenode, NO2 As MyGraphTreenode

            ' Each child is cloned by a recursive call, so the copy gets a whole new subtree.
            For Each NO2 In Me.Nodes
                OU.Nodes.Add(DirectCast(NO2.Clone(), MyGraphTreenode))
            Next

            OU.Text = Me.Text
            OU.TypeObjet = Me.TypeObjet
            OU.GR_Object = Me.GR_Object
            OU.Graph = Me.Graph
            OU.oT = Me.oT
            ' The copy keeps the source's parent reference, not the node it is later added under.
            OU.mParentNode = Me.mParentNode
            OU.SetImageIndex()
            ' SetImageIndex already derived the same icon from the copied TypeObjet, so this
            ' assignment leaves the selected icon equal to the source's.
            OU.SelectedImageIndex = Me.ImageIndex

            Return OU
        End Function

#End Region

    End Class

#Region "Var"

    ''' <summary>
    ''' Starts True; only the IsCollection property reads or writes it.
    ''' </summary>
    Private mIsCollection As Boolean = True

#End Region

    ''' <summary>
    ''' The paint styles are set before InitializeComponent. With UserPaint and
    ''' AllPaintingInWmPaint, the control paints all of itself double-buffered.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        Me.SetStyle( _
            ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.ContainerControl Or _
            ControlStyles.UserPaint Or _
            ControlStyles.Selectable Or _
            ControlStyles.DoubleBuffer, True)
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après ' l'appel InitializeComponent().
        ImageList2.Images.Add(MySymbole.GetBitmap("Barres3D", True, New RectangleF(0, 0, 16, 16)))
        ' Order matters here: each bitmap's position is the ImageIndex that SetImageIndex assigns,
        ' so inserting one shifts every later icon.
        ImageList2.Images.Add(MySymbole.GetBitmap("ArrierePlan", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Courbe", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Grille", True, New RectangleF(0, 0, 12, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Spline", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Etiquettes", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Disques", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Extrusion", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Oursins", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Points", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Bordures", True, New RectangleF(0, 0, 16, 16)))
        ' The thirteenth bitmap added, which makes it index 12, the value SetImageIndex gives Pie
        ' nodes. That method uses no index 10 or 11.
        ImageList2.Images.Add(MySymbole.GetBitmap("Camembert", True, New RectangleF(0, 0, 16, 16)))

    End Sub

#Region "PROPRIETES"

    ''' <summary>
    ''' No backing field: the state is whether XpFile is currently in XpBar1's controls. The setter
    ''' adds or removes it only when that changes, then redraws the bar.
    ''' </summary>
    Public Property IsXPFile() As Boolean
        Set(ByVal value As Boolean)
            If value = False Then
                If XpBar1.Controls.Contains(XpFile) Then
                    XpBar1.Controls.Remove(XpFile)
                    XpBar1.Redraw()
                End If
            Else
                If Not XpBar1.Controls.Contains(XpFile) Then
                    XpBar1.Controls.Add(XpFile)
                    XpBar1.Redraw()
                End If
            End If
        End Set
        Get
            ' Reports visibility as membership, so a panel removed by other code also reads False.
            Return XpBar1.Controls.Contains(XpFile)
        End Get
    End Property

    Public Property IsXPGraph() As Boolean
        Set(ByVal value As Boolean)
            If value = False Then
                If XpBar1.Controls.Contains(XpGraph) Then
                    XpBar1.Controls.Remove(XpGraph)
                    XpBar1.Redraw()
                End If
            Else
                If Not XpBar1.Controls.Contains(XpGraph) Then
                    XpBar1.Controls.Add(XpGraph)
                    XpBar1.Redraw()
                End If
            End If
        End Set
        Get
            Return XpBar1.Controls.Contains(XpGraph)
        End Get
    End Property

    Public Property IsXPCree() As Boolean
        Set(ByVal value As Boolean)
            If value = False Then
                If XpBar1.Controls.Contains(XpCree) Then
                    XpBar1.Controls.Remove(XpCree)
                    XpBar1.Redraw()
                End If
            Else
                If Not XpBar1.Controls.Contains(XpCree) Then
                    XpBar1.Controls.Add(XpCree)
                    XpBar1.Redraw()
                End If
            End If
        End Set
        Get
            Return XpBar1.Controls.Contains(XpCree)
        End Get
    End Property

    Public Property IsXPObj() As Boolean
        Set(ByVal value As Boolean)
            If value = False Then
                If XpBar1.Controls.Contains(XpObj) Then
                    XpBar1.Controls.Remove(XpObj)
                    XpBar1.Redraw()
                End If
            Else
                If Not XpBar1.Controls.Contains(XpObj) Then
                    XpBar1.Controls.Add(XpObj)
                    XpBar1.Redraw()
                End If
            End If
        End Set
        Get
            Return XpBar1.Controls.Contains(XpObj)
        End Get
    End Property

    ''' <summary>
    ''' A plain flag kept in mIsCollection; no code in this control acts on it.
    ''' </summary>
    Public Property IsCollection() As Boolean
        Set(ByVal value As Boolean)
            mIsCollection = value
        End Set
        Get
            Return mIsCollection
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Resets the tree to one parameterless root node titled "Graph". That node's oT stays unset
    ''' until ReinitTree stamps it.
    ''' </summary>
    Private Sub GraphTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        Me.TreeView1.Nodes.Clear()
        Dim tn As New MyGraphTreenode
        Me.TreeView1.Nodes.Add(tn)
        ' The root is reached by index because only one node was just added.
        Me.TreeView1.Nodes.Item(0).Text = "Graph"
        Me.TreeView1.Nodes.Item(0).Nodes.Clear()

    End Sub

#Region "VARIABLES"

    ''' <summary>
    ''' The graph control that all panel commands are forwarded to. It is Nothing until
    ''' SetGraphControl attaches one, and tree nodes reach it through oT.
    ''' </summary>
    Private mGR As GraphControl

#End Region

    ''' <summary>
    ''' The first attach ignores Nothing but accepts a control even when its Graph is Nothing. Once
    ''' one is attached, any different value replaces it, and a replacement whose Graph is Nothing
    ''' leaves mGR Nothing. For example, with A attached, passing B whose Graph is Nothing detaches
    ''' both.
    ''' </summary>
    Public Sub SetGraphControl(ByVal GR As GraphControl)
        If Me.mGR Is Nothing Then
            If GR Is Nothing = False Then
                Me.mGR = GR
                Dim OB As MyGraph = GR.Graph
            End If
        Else
            ' Passing the control that is already attached does nothing.
            If GR Is Me.mGR = False Then
                Dim OB As MyGraph = Me.mGR.Graph
                Me.mGR = GR
                If Me.mGR Is Nothing Then
                Else
                    If Me.mGR.Graph Is Nothing Then
                        Me.mGR = Nothing
                    Else
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends an entry to the graph panel; clicking it later raises XPGraphClick with that entry's
    ''' index. Invalidate repaints the panel with the new entry.
    ''' </summary>
    Public Sub AddGraph(ByVal Titre As String)
        XpGraph.Items.Add(New XPItem(Titre, SystemColors.ActiveCaption, "Bitmap"))
        XpGraph.Invalidate()
    End Sub

    ''' <summary>
    ''' Does nothing without an attached graph control or a node. It stamps this control as oT on
    ''' the root and the three levels beneath it; deeper nodes keep their previous oT.
    ''' </summary>
    Public Sub ReinitTree(ByVal N As MyGraphTreenode)
        If Me.mGR Is Nothing Then Exit Sub

        If N Is Nothing Then Exit Sub
        N.oT = Me
        Dim NODE As MyGraphTreenode
        Dim SNODE As MyGraphTreenode
        Dim SSNODE As MyGraphTreenode

        ' The For Each loops cast each child to MyGraphTreenode, so every node in those levels
        ' must be of that type.
        For Each NODE In N.Nodes
            NODE.oT = Me
            For Each SNODE In NODE.Nodes
                SNODE.oT = Me
                For Each SSNODE In SNODE.Nodes
                    SSNODE.oT = Me
                Next
            Next
        Next
        ' The old tree is discarded and N becomes the only top-level node.
        Me.TreeView1.Nodes.Clear()
        Me.TreeView1.Nodes.Add(N)
    End Sub

    Private Sub Splitter2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter2.MouseUp
        ' The tree panel is shown only while the splitter orientation is Haut.
        If Splitter2.Orientation = MySplitterHorizontal.Oriente.Haut Then
            Me.Panel2.Visible = True
        Else
            Me.Panel2.Visible = False
        End If

        Me.Splitter2.Invalidate()
    End Sub

#Region "XP SELECTION"


    ''' <summary>
    ''' The entry index picks the action: 0 opens a graph, 1 overlays one, 2 saves, 3 saves under a
    ''' new name, 4 exports a bitmap, and 5-7 are print setup, preview and print. These numbers must
    ''' follow the order of the items in XpFile.
    ''' </summary>
    Private Sub XpFile_ItemClick(ByVal sender As Object, ByVal e As XPItemEventArgs) Handles XpFile.ItemClick

        If Me.mGR Is Nothing Then Exit Sub
        If Me.mGR.Graph Is Nothing Then Exit Sub
        Select Case e.XPItem.Index
            Case 0
                Dim tmp As New OpenFile
                tmp.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.11")
                If tmp.ShowDialog() = DialogResult.OK Then
                    Me.mGR.OuvrirGraph(tmp.FileName)
                End If
            Case 1
                Dim tmp As New OpenFile
                tmp.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.11")
                If tmp.ShowDialog() = DialogResult.OK Then
                    Me.mGR.SuperposeGraph(tmp.FileName)
                End If
            Case 2
                ' Saves in place only when the graph's recorded path names an existing file;
                ' otherwise it asks for a name, as Save As does.
                If System.IO.File.Exists(Me.mGR.Graph.Fichier) Then
                    Me.mGR.Graph.SaveAs(Me.mGR.Graph.Fichier)
                Else
                    Dim tmp As New SaveFile
                    tmp.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.11")
                    If tmp.ShowDialog() = DialogResult.OK Then
                        Me.mGR.Graph.SaveAs(tmp.FileName)
                    End If
                End If
            Case 3
                Dim tmp As New SaveFile
                tmp.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.11")
                If tmp.ShowDialog() = DialogResult.OK Then
                    Me.mGR.Graph.SaveAs(tmp.FileName)
                End If
            Case 4
                Dim tmp As New SaveFile, BMP As System.Drawing.Bitmap
                tmp.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.12")
                If tmp.ShowDialog() = DialogResult.OK Then
                    ' The export size comes from the graph's BMP_WIDTH and BMP_HEIGHT. A Nothing
                    ' bitmap ends the handler without writing anything.
                    BMP = Me.mGR.Graph.GetBitmap(Me.mGR.Graph.BMP_WIDTH, Me.mGR.Graph.BMP_HEIGHT)
                    If BMP Is Nothing Then
                        Exit Sub
                    End If
                    ' Finally disposes the bitmap even when Save throws, and the exception still
                    ' propagates to the caller.
                    Try
                        BMP.Save(tmp.FileName)
                    Finally
                        BMP.Dispose()
                    End Try
                End If
            Case 5
                Me.mGR.ConfigImprimerGRAPH()
            Case 6
                Me.mGR.ApercuImprimerGRAPH()
            Case 7
                Me.mGR.ImprimerGRAPH()

        End Select
    End Sub

    ''' <summary>
    ''' Maps XpObj entry positions to the graph control's operations: copy, paste, delete, undo,
    ''' redo, properties, data source, disconnect source and fit frame, at 0 to 8. Both mGR and its
    ''' Graph must be present.
    ''' </summary>
    Private Sub XpObj_ItemClick(ByVal sender As Object, _
            ByVal e As Windows.Forms.XPItemEventArgs) _
            Handles XpObj.ItemClick


        If Me.mGR Is Nothing Then Exit Sub
        If Me.mGR.Graph Is Nothing Then Exit Sub
        Select Case e.XPItem.Index
            Case 0
                Me.mGR.CopierLesObjets()
            Case 1
                Me.mGR.CollerLesObjets()
            Case 2
                Me.mGR.SupprimerLesObjets()
            Case 3
                Me.mGR.Undo()
            Case 4
                Me.mGR.Redo()
            Case 5
                Me.mGR.ProprietesObjetSelectionne()
            Case 6
                Me.mGR.SourceDeDonneesObjetSelectionne()
            Case 7
                Me.mGR.DeconnecterSourceDeDonneesObjetSelectionne()
            Case 8
                Me.mGR.AjusterCadreObjetSelectionne()
        End Select
    End Sub

    ''' <summary>
    ''' Raised for clicks in the graph panel. The control does nothing else with them, so containers
    ''' decide what each index means; the item index is narrowed to Short.
    ''' </summary>
    Public Event XPGraphClick(ByVal Index As Short)

    Private Sub XpGraph_ItemClick(ByVal sender As Object, ByVal e As XPItemEventArgs) Handles XpGraph.ItemClick
        RaiseEvent XPGraphClick(e.XPItem.Index)
    End Sub

    ''' <summary>
    ''' Needs only an attached control, not a loaded Graph. The entry's position is passed as the
    ''' kind of object to create next.
    ''' </summary>
    Private Sub XpCree_ItemClick(ByVal sender As Object, ByVal e As XPItemEventArgs) Handles XpCree.ItemClick

        If Me.mGR Is Nothing = False Then
            Me.mGR.SetCreation(e.XPItem.Index)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Mirrors tree selection onto the graph, then invalidates the control's P so the selection is
    ''' redrawn; nothing happens without a loaded Graph.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Me.mGR Is Nothing Then Exit Sub

        If Me.mGR.Graph Is Nothing = False Then
            ' The selected node itself is passed as e.Node, so SelectObj receives the node rather
            ' than its GR_Object.
            Me.mGR.Graph.SelectObj(e.Node)
            Me.mGR.P.Invalidate()
        End If

    End Sub

End Class


End Namespace
