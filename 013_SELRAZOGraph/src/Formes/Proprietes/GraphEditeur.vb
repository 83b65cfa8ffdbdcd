' Hosts an editor window for one MyGraph. The constructor hands the graph to the GR control, and
' Load wires the tool, layer and property panels to that control and builds the File menu. File
' menu clicks are routed by item position to the load, overlay, save, print and image-export
' routines, which mostly delegate to GR or to the graph it holds. Events raised by GR update the
' tree, the layer panel and the property grid. Edits made in the grid flow back: the changed
' item's style is copied to its group, a snapshot is taken and that group is redrawn.
Imports Selrazo.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports Selrazo.Config
Imports System.Drawing.Imaging
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Arithmétique
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Utilities.Dessin
Namespace Formes.Proprietes
    Public Class GraphEditeur
        Inherits MyForme

        ''' <summary>
        ''' Graph passed to the constructor; Load assigns it to GR.Graph.
        ''' </summary>
        Dim mGR As MyGraph
        ''' <summary>
        ''' Font size of the label last selected in the grid or last used as a group source,
        ''' recorded from the label's mPoliceValeurs.
        ''' </summary>
        Dim mTailleLabelOrigine As Single
        Sub New()
            ' Cet appel est requis par le concepteur.
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' Links both ways: the graph is told which control draws it, and the control is given the
        ''' graph.
        ''' </summary>
        Sub New(ByVal G As MyGraph)
            ' Cet appel est requis par le concepteur.
            InitializeComponent()
            mGR = G
            mGR.setGraphControl(Me.GR)
            Me.GR.Graph = mGR
        End Sub

        ''' <summary>
        ''' Docks the property grid and the tool tabs into their panels, builds the menu, then
        ''' reassigns the graph, unlocks the control and refreshes the drawing and the item tree.
        ''' </summary>
        Private Sub Graphique_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Text = "GRAPHIQUES"
            Me.GraphToolControl.SetGraphControl(GR)
            Me.GraphCalqueControl.SetGraphControl(Me.GR)
            Me.PanelProperties.AddControl(PG)
            Me.PanelProperties.ChangeDock()
            Me.PanelOutils.AddControl(TabControl3)
            Me.PanelOutils.Flottant = False
            ' The pinned, docked tool panel is limited to the configured explorer width.
            Me.PanelOutils.DimensionMax = Déclarations.CONFIG.GENERAL.ExplorateurWidth
            Me.PanelOutils.Epingle = True
            CreeMenu()

            Me.GR.Graph = mGR
            Me.GR.IsLock = False
            GR.RefreshGraph()
            GR.Graph.ReInitTree()
        End Sub

        ''' <summary>
        ''' Builds the File menu. Its items sit at the positions that MenuFichier_Click,
        ''' SubMenu1Fichier_Click and SubMenu2Fichier_Click dispatch on.
        ''' </summary>
        Private Sub CreeMenu()
            Dim MS As New MenuStrip
            Dim MenuFic As New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.1"))
            Dim aMenuFicHandler As EventHandler = AddressOf MenuFichier_Click
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.2"), aMenuFicHandler, Keys.Control Or Keys.O))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.3"), aMenuFicHandler, Keys.None))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.4"), aMenuFicHandler, Keys.Control Or Keys.S))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.5"), aMenuFicHandler, Keys.None))
            ' Separators also take a position, so the later items sit at 5, 6, 8, 9, 10 and 12.
            MenuFic.DropDownItems.Add(New ToolStripSeparator)
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.6"), aMenuFicHandler, Keys.None))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.7"), aMenuFicHandler, Keys.None))
            MenuFic.DropDownItems.Add(New ToolStripSeparator)
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.8"), aMenuFicHandler, Keys.None))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.9"), aMenuFicHandler, Keys.None))
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.10"), aMenuFicHandler, Keys.Control Or Keys.P))
            MenuFic.DropDownItems.Add(New ToolStripSeparator)
            MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.11"), aMenuFicHandler, Keys.None))
            ' Items 5 and 6 each get one submenu entry per format, in this order; the two submenu
            ' handlers map an entry's position back to its format by the same order.
            For Each Fmt As String In New String() {"BMP", "JPG", "TIFF", "PNG", "ICO"}
                DirectCast(MenuFic.DropDownItems(5), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format " & Fmt, AddressOf SubMenu1Fichier_Click, Keys.None))
                DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format " & Fmt, AddressOf SubMenu2Fichier_Click, Keys.None))
            Next
            MS.Items.Add(MenuFic)
            Me.Controls.Add(MS)
            Me.MainMenuStrip = MS
        End Sub

        Private Sub Graphique_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        End Sub

        Private Sub PanelProperties_FenetreFlottante() Handles PanelProperties.FenetreFlottante
            ' Opens the property grid in a separate floating window built around this form, the
            ' panel and PG.
            Dim F As New MyProperties(Me, PanelProperties, PG)
            F.Show()
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' When the form is shown with ShowDialog, setting DialogResult closes it and returns
            ' this value to the caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        Private Sub Graphique_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' Empties the tool control's tree as the window closes.
            Me.GraphToolControl.TreeView1.Nodes.Clear()
        End Sub

        ''' <summary>
        ''' Saves to the graph's current file, or falls back to Save As when the graph has no file
        ''' yet.
        ''' </summary>
        Public Sub SaveATTRIBUTS()

            If IsNothing(GR.Graph.Fichier) Then
                SaveATTRIBUTSSous()
                Exit Sub
            End If
            ' A file name that is set but empty reaches the overload below and nothing is written.
            SaveATTRIBUTS(GR.Graph.Fichier)

        End Sub
        ''' <summary>
        ''' Asks for an .mmg file name, starting in the configured WORK folder.
        ''' </summary>
        Public Sub SaveATTRIBUTSSous()
            Dim BO As New SaveFile
            BO.InitialDirectory = Déclarations.CONFIG.GENERAL.Libs("WORK")
            BO.Filter = "Graphique Cynorel (*.mmg)|*.mmg"
            If BO.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                SaveATTRIBUTS(BO.FileName)
            End If

        End Sub
        ''' <summary>
        ''' Empty paths are ignored; otherwise the whole graph is written through SaveAs.
        ''' </summary>
        Public Sub SaveATTRIBUTS(ByVal Path As String)
            If Path = "" Then
                Exit Sub
            End If
            GR.Graph.SaveAs(Path)
        End Sub

        ''' <summary>
        ''' Same dialog as Save As, but the chosen file is opened through GR.OuvrirGraph.
        ''' </summary>
        Public Sub LoadATTRIBUTS()

            Dim BO As New OpenFile
            BO.InitialDirectory = Déclarations.CONFIG.GENERAL.Libs("WORK")
            BO.Filter = "Graphique Cynorel (*.mmg)|*.mmg"
            If BO.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                LoadATTRIBUTS(BO.FileName)
            End If

        End Sub
        Public Sub LoadATTRIBUTS(ByVal Path As String)
            If Path = "" Then
                Exit Sub
            End If

            GR.OuvrirGraph(Path)
        End Sub

        ''' <summary>
        ''' Like LoadATTRIBUTS, but the chosen file goes to GR.SuperposeGraph rather than being
        ''' opened in its place.
        ''' </summary>
        Public Sub SuperposeATTRIBUTS()

            Dim BO As New OpenFile
            BO.InitialDirectory = Déclarations.CONFIG.GENERAL.Libs("WORK")
            BO.Filter = "Graphique Cynorel (*.mmg)|*.mmg"
            If BO.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                SuperposeATTRIBUTS(BO.FileName)
            End If

        End Sub
        Public Sub SuperposeATTRIBUTS(ByVal Path As String)
            If Path = "" Then
                Exit Sub
            End If
            GR.SuperposeGraph(Path)
        End Sub

        ''' <summary>
        ''' GR raises this with a tree node, and the tool control rebuilds its tree from it.
        ''' </summary>
        Private Sub GraphCol_AddTreeNode(ByVal N As GraphToolControl.MyGraphTreenode) Handles GR.AddTreeNode
            GraphToolControl.ReinitTree(N)

        End Sub

        ''' <summary>
        ''' When the number of layers changes, the layer panel is rebuilt.
        ''' </summary>
        Private Sub CartesControl1_NbCalqueChanged() Handles GR.NbCalqueChanged
            GraphCalqueControl.Initialisation()

        End Sub

        ''' <summary>
        ''' Dispatches on the clicked item's position in its menu, so the cases must follow the
        ''' order in CreeMenu. Positions 4, 7 and 11 are separators, and 5 and 6 open the export
        ''' submenus, so none of these has a case.
        ''' </summary>
        Private Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim Ms As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim index As Integer = Ms.GetCurrentParent.Items.IndexOf(Ms)
            Select Case index
                Case 0
                    LoadATTRIBUTS()
                Case 1
                    SuperposeATTRIBUTS()
                Case 2
                    SaveATTRIBUTS()
                Case 3
                    SaveATTRIBUTSSous()
                Case 8
                    ConfigImprimerGRAPH()
                Case 9
                    ApercuImprimerGRAPH()
                Case 10
                    ImprimerGRAPH()
                Case 12
                    Me.Close()
            End Select
        End Sub
        ''' <summary>
        ''' Exports the active graph at its own size, in the format at the clicked entry's position
        ''' (0 = BMP through 4 = ICO).
        ''' </summary>
        Private Sub SubMenu1Fichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim Ms As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim index As Integer = Ms.GetCurrentParent.Items.IndexOf(Ms)
            Select Case index
                Case 0
                    ExporterGRAPH("BMP")
                Case 1
                    ExporterGRAPH("JPG")
                Case 2
                    ExporterGRAPH("TIFF")
                Case 3
                    ExporterGRAPH("PNG")
                Case 4
                    ExporterGRAPH("ICO")
            End Select
        End Sub
        ''' <summary>
        ''' Same positions as SubMenu1Fichier_Click, at a width and height asked for in pixels.
        ''' </summary>
        Private Sub SubMenu2Fichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Ms As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' The entry's position indexes a format array in the same order as CreeMenu's loop;
            ' for example, the fourth entry (index 3) gives "PNG".
            Dim Ext As String = New String() {"BMP", "JPG", "TIFF", "PNG", "ICO"}(Ms.GetCurrentParent.Items.IndexOf(Ms))
            ' Defaults are 800 by 600. A cancelled box returns an empty string, and CInt of text
            ' that is not a number throws. A value above 32767 overflows Int16 when assigned and
            ' also throws. In every such case the catch leaves without exporting.
            Dim X, Y As Int16
            Try
                X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
            Catch ex As Exception
                Exit Sub
            End Try
            ExporterGRAPH(Ext, X, Y)
        End Sub
        Sub CopierLesObjets()
            GR.CopierLesObjets()
        End Sub
        Sub CollerLesObjets()
            GR.CollerLesObjets()
        End Sub
        Sub SupprimerLesObjets()
            GR.SupprimerLesObjets()
        End Sub
        ''' <summary>
        ''' Returns at once when GR holds no graphs.
        ''' </summary>
        Sub OuvreOPTIONS()

            If GR.GraphCollec.Count = 0 Then
                Exit Sub
            End If

        End Sub

        ''' <summary>
        ''' Exports the active graph of GR.GraphCollec as an image at its own size. Ext builds the
        ''' dialog filter in lower case and chooses the encoder in upper case. For example, "tiff"
        ''' gives the filter "Graphique (*.tiff)|*.tiff" and matches the "TIF", "TIFF" case.
        ''' </summary>
        Public Sub ExporterGRAPH(ByVal Ext As String)

            Dim BO As New SaveFile
            BO.Filter = "Graphique (*." & Ext.ToLower & ")|*." & Ext.ToLower

            If BO.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Bmp is also the result for any extension the Select does not list.
                Dim Im As Imaging.ImageFormat = Imaging.ImageFormat.Bmp
                Select Case Ext.ToUpper
                    Case "BMP"
                        Im = Imaging.ImageFormat.Bmp
                    Case "JPG", "JPEG"
                        Im = Imaging.ImageFormat.Jpeg
                    Case "GIF"
                        Im = Imaging.ImageFormat.Gif
                    Case "TIF", "TIFF"
                        Im = Imaging.ImageFormat.Tiff
                    Case "PNG"
                        Im = Imaging.ImageFormat.Png
                    Case "ICO"
                        Im = Imaging.ImageFormat.Icon
                End Select
                GR.GraphCollec(GR.GraphCollec.ActiveIndex).SaveBMP(BO.FileName, Im)
            End If
        End Sub
        ''' <summary>
        ''' Same format choice as the overload above, but SaveBMP is also given the width and
        ''' height, which the menu path supplies in pixels.
        ''' </summary>
        Public Sub ExporterGRAPH(ByVal Ext As String, ByVal Width As Int16, ByVal Height As Int16)

            Dim BO As New SaveFile
            BO.Filter = "Graphique (*." & Ext.ToLower & ")|*." & Ext.ToLower

            If BO.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim Im As Imaging.ImageFormat = Imaging.ImageFormat.Bmp
                Select Case Ext.ToUpper
                    Case "BMP"
                        Im = Imaging.ImageFormat.Bmp
                    Case "JPG", "JPEG"
                        Im = Imaging.ImageFormat.Jpeg
                    Case "GIF"
                        Im = Imaging.ImageFormat.Gif
                    Case "TIF", "TIFF"
                        Im = Imaging.ImageFormat.Tiff
                    Case "PNG"
                        Im = Imaging.ImageFormat.Png
                    Case "ICO"
                        Im = Imaging.ImageFormat.Icon
                End Select
                GR.GraphCollec(GR.GraphCollec.ActiveIndex).SaveBMP(BO.FileName, Im, Width, Height)

            End If
        End Sub
        ''' <summary>
        ''' The print preview, print and page setup routines hand off to GR.
        ''' </summary>
        Sub ApercuImprimerGRAPH()
            GR.ApercuImprimerGRAPH()
        End Sub

        Sub ImprimerGRAPH()
            GR.ImprimerGRAPH()
        End Sub
        Sub ConfigImprimerGRAPH()
            GR.ConfigImprimerGRAPH()

        End Sub

        Private Sub GR_AffichePanel(ByVal Panel As Short, ByVal Text As String) Handles GR.AffichePanel

        End Sub

        ''' <summary>
        ''' Forces the drawing surface to repaint when the window regains focus.
        ''' </summary>
        Private Sub Graphique_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
            Me.GR.P.Invalidate()
        End Sub

        Private Sub GR_LoadATTRIBUTS(ByVal St As String)
            LoadATTRIBUTS(St)
        End Sub

        ''' <summary>
        ''' GR raises this to show or hide the property panel; each call flips its visibility.
        ''' </summary>
        Private Sub GR_PropertiesVisible() Handles GR.PropertiesVisible
            Me.PanelProperties.Visible = Not (Me.PanelProperties.Visible)
        End Sub

        ''' <summary>
        ''' The item GR reports as selected becomes the property grid's subject.
        ''' </summary>
        Private Sub GR_SelectGraphItem(ByVal It As IGraphItem) Handles GR.SelectGraphItem

            Me.PG.SelectedObject = It
        End Sub

        Private Sub propGrid_PropertyValueChanged( _
            ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) _
            Handles PG.PropertyValueChanged

            ' The grid's object is converted to MyGraphItemFactory, which ChangeGroupe and
            ' ReDrawPartiel need for Groupe and Type.
            Dim It As MyGraphItemFactory = PG.SelectedObject
            GR.Graph.mSelectedObj = It
            ' Copies the edited style to the group before SaveSnapshot runs, so the group is
            ' already updated when the snapshot is taken.
            ChangeGroupe(It, GR.Graph)
            GR.Graph.SaveSnapshot()
            ' Only the items of the edited object's group and type are redrawn; the invalidate
            ' then repaints the surface.
            GR.Graph.ReDrawPartiel(It.Groupe, It.Type)
            GR.P.Invalidate()

        End Sub

        ''' <summary>
        ''' Copies Ob's style to every other item in mGr.mItems that has the same Groupe and Type;
        ''' Ob itself is skipped. Which settings are copied depends on the type. Points copy
        ''' background and bullet, and labels copy value fonts. Lines and axes copy border, and
        ''' splines, circles and slices copy background. Bars copy bar type and background.
        ''' </summary>
        Private Sub ChangeGroupe(ByVal Ob As MyGraphItemFactory, ByVal mGr As MyGraph)
            For Each I As MyGraphItemFactory In mGr.mItems
                If I IsNot Ob AndAlso I.Groupe = Ob.Groupe AndAlso I.Type = Ob.Type Then
                    Select Case I.Type
                        Case IGraphItem.TypeItem.Point
                            Dim St1 As MyPoint = I
                            Dim St2 As MyPoint = Ob
                            St1.mBack.GetProprietesFrom(St2.mBack)
                            ' The bullet is cloned, so each point keeps its own copy.
                            St1.Puce = St2.Puce.Clone
                        Case IGraphItem.TypeItem.Label
                            Dim St1 As MyLabel = I
                            Dim St2 As MyLabel = Ob
                            ' Label cases also record the source font size in mTailleLabelOrigine.
                            St1.mPoliceValeurs.GetProprietesFrom(St2.mPoliceValeurs, True)
                            mTailleLabelOrigine = St2.mPoliceValeurs.F.Size

                        Case IGraphItem.TypeItem.LabelAbscisse
                            Dim St1 As MyLabelAbscisse = I
                            Dim St2 As MyLabelAbscisse = Ob
                            St1.mPoliceValeurs.GetProprietesFrom(St2.mPoliceValeurs, True)
                            mTailleLabelOrigine = St2.mPoliceValeurs.F.Size
                        Case IGraphItem.TypeItem.LabelOrdonnee
                            Dim St1 As MyLabelOrdonnee = I
                            Dim St2 As MyLabelOrdonnee = Ob
                            St1.mPoliceValeurs.GetProprietesFrom(St2.mPoliceValeurs, True)
                            mTailleLabelOrigine = St2.mPoliceValeurs.F.Size
                        Case IGraphItem.TypeItem.Ligne, IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Ordonnee
                            I.Bord.GetProprietesFrom(Ob.Bord)
                        Case IGraphItem.TypeItem.Spline, IGraphItem.TypeItem.Cercle, IGraphItem.TypeItem.Slice
                            I.mBack.GetProprietesFrom(Ob.mBack)
                        Case IGraphItem.TypeItem.Barre
                            Dim St1 As MyBarre = I
                            Dim St2 As MyBarre = Ob
                            St1.TypeBarre = St2.TypeBarre
                            St1.mBack.GetProprietesFrom(St2.mBack)
                    End Select
                End If
            Next
        End Sub

        Private Sub propGrid_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PG.SelectedObjectsChanged
            ' With no selection there is nothing to record; for non-label objects the stored size
            ' is kept.
            If Me.PG.SelectedObject Is Nothing Then
                Exit Sub
            End If
            ' Each of the three label types stores its value font size, so mTailleLabelOrigine
            ' follows the label the grid now shows.
            If TypeOf (Me.PG.SelectedObject) Is MyLabel Then
                mTailleLabelOrigine = CType(Me.PG.SelectedObject, MyLabel).mPoliceValeurs.F.Size
            ElseIf TypeOf (Me.PG.SelectedObject) Is MyLabelAbscisse Then
                mTailleLabelOrigine = CType(Me.PG.SelectedObject, MyLabelAbscisse).mPoliceValeurs.F.Size
            ElseIf TypeOf (Me.PG.SelectedObject) Is MyLabelOrdonnee Then
                mTailleLabelOrigine = CType(Me.PG.SelectedObject, MyLabelOrdonnee).mPoliceValeurs.F.Size
            End If
        End Sub
    End Class

End Namespace
