' Hosts one GPS trace map window: a form wrapping the map control CartesControl1, plus the toolbar
' and menu wiring that drives it from the parent window Champs.Maman. LoadFlow builds a shared
' toolbar, and its shared handler TBAR_GPS acts on the control of the form at
' Champs.GPSC.ActiveIndex, whereas the menu handlers built by CreeMenu act on this form's own
' control. Each menu handler picks its action from the clicked item's position in its parent list,
' so item order in CreeMenu and the Case numbers must change together. Events raised by the
' control are relayed to the parent's status bar panels and progress bar, with mModeProgress
' tracking whether that bar is in text or progress layout.
Imports Selrazo
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Config.Déclarations
Imports MyToolStripButton = Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
Imports MyToolStripMenuItem = Selrazo.Windows.Forms.MyToolStripMenuItem


''' <summary>
''' Each instance is one GPS window: CartesControl1 does the map work, and this class routes
''' commands and events between it and the parent window.
''' </summary>
Public Class GPS
    Inherits Selrazo.Windows.Forms.MyForme
    ''' <summary>
    ''' Folder and file name of the last saved file, both filled by PathEtFile; mFile also feeds the
    ''' window title.
    ''' </summary>
    Private mPath As String
    Private mFile As String
    ''' <summary>
    ''' Indique si on a choisi le panel "donnees"
    ''' </summary>
    Private IsPanelDonnees As Boolean = True
    ''' <summary>
    ''' Indique que le panel donnees est visible
    ''' </summary>
    Public IsPanelDonneesVisible As Boolean = True
    ''' <summary>
    ''' Indique que le panel editeur est visible
    ''' </summary>
    Public IsPanelEditeurVisible As Boolean = False

    Private Const WM_SIZE As Integer = 5
    ''' <summary>
    ''' Shared by all GPS forms. It is the parent's ToolbarGPS panel, assigned in LoadFlow, so there
    ''' is one toolbar however many GPS windows are open.
    ''' </summary>
    Private Shared mFLOW As FlowLayoutPanel
    ''' <summary>
    ''' Fills the parent's GPS toolbar panel with three tool strips built from key lists, then hooks
    ''' each MyToolStripButton on them to TBAR_GPS. Layout is suspended on both the parent and the
    ''' panel while controls are added, so the panel is laid out once at the end.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolbarGPS
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        ' Height starts at 34, and GrowOnly lets the panel enlarge to fit the strips but not
        ' shrink below that.
        mFLOW.Height = 34
        mFLOW.AutoSizeMode = AutoSizeMode.GrowOnly

        ' Each list holds the keys of one strip, in display order. TBAR_GPS compares the item Tag
        ' against TRACE_-prefixed cases, so a key added here needs a matching Case there to
        ' trigger any action.
        Dim LTB_Ouvrir As New List(Of String)
        With LTB_Ouvrir
            .Add("TB_OUVRIR")
            .Add("TB_SAUVER")
            .Add("TB_PROPRIETES")
            .Add("TB_PROFIL")
            .Add("TB_ATTRIBUTS")
        End With
        Dim LTB_Edition As New List(Of String)
        With LTB_Edition
            .Add("L_Edition")
            .Add("TRACE_UNDO")
            .Add("TRACE_REDO")
            .Add("TRACE_IMPRIMER")
            .Add("TRACE_MEP")
        End With
        Dim LTB_Modes As New List(Of String)
        With LTB_Modes
            .Add("L_Modes")
            .Add("TRACE_ZOOM")
            .Add("TRACE_ZOOMPLUS")
            .Add("TRACE_ZOOMMOINS")
            .Add("TRACE_MAIN")
            .Add("TRACE_NORMAL")
            .Add("TRACE_DISTANCE")
        End With
        ' The strips are added in the order Ouvrir, Edition, Modes, which is also their order in
        ' the flow panel.
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Ouvrir", LTB_Ouvrir, "TRACE_"))
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Edition", LTB_Edition, "TRACE_"))
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Modes", LTB_Modes, "TRACE_"))

        ' Every control in the panel is treated as a ToolStrip here. Dock None with AutoSize lets
        ' the flow panel place each strip at its natural width.
        For Each TB As ToolStrip In mFLOW.Controls
            TB.Dock = DockStyle.None
            TB.ShowItemToolTips = True
            TB.AutoSize = True
            TB.GripStyle = ToolStripGripStyle.Visible
            TB.GripMargin = New System.Windows.Forms.Padding(2)

            ' Only MyToolStripButton items get the click handler; other item kinds on the strips
            ' stay unwired.
            For Each OBJ As ToolStripItem In TB.Items
                If TypeOf OBJ Is MyToolStripButton Then
                    AddHandler OBJ.Click, AddressOf TBAR_GPS
                End If
            Next

        Next
        ' ResumeLayout(False) ends the batch without forcing an immediate layout pass.
        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Shared click handler for all GPS toolbar buttons. Because it is shared it has no form of its
    ''' own, and it targets Champs.GPSC(Champs.GPSC.ActiveIndex), the control of whichever GPS form
    ''' that index points to. Each action sits in its own Try, so a failure, including in the lookup
    ''' of the active form, shows a warning instead of propagating.
    ''' </summary>
    Public Shared Sub TBAR_GPS(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim TBAR_TMP As ToolStripItem = sender
        ' Precondition: every wired button carries a Tag. ToString on a Nothing Tag would throw
        ' here, before any of the per-case Try blocks.
        Dim Sel As String = TBAR_TMP.Tag.ToString
        Select Case Sel


            Case "TRACE_OUVRIR"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.OuvreGPX()
                Catch ex As Exception
                    ' The cases from TRACE_OUVRIR to TRACE_ANNOTATIONS show only the fixed
                    ' Mother.1 warning and drop the exception details.
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_SAUVER"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.SaveTraces()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_PROPRIETES"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.ProprietesTraces()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_PROFIL"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.ProfilTraces()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_IMPRIMER"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.ImprimerCARTE()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_UNDO"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.Undo()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_REDO"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.Redo()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try

            Case "TRACE_ANNOTATIONS"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.MarkTraces()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "TRACE_ATTRIBUTS"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.AttributsTrace()
                Catch ex As Exception
                    ' From here on, the warning is the Mother.2 text followed by a new line and
                    ' ex.Message, so the user sees the actual error.
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try

            Case "TRACE_ZOOM"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.ZoomFactor()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_ZOOMPLUS"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Agrandir)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_ZOOMMOINS"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Reduire)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_MAIN"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.PassageModeMain()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_NORMAL"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.PassageModeNormal()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_DISTANCE"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.PassageModeDistanceLignes()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
            Case "TRACE_MEP"
                Try
                    Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.MiseEnPage()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Sets the title to GPS~[ plus the localized SansNom text, so a new window shows as unnamed
    ''' until PathEtFile renames it. IsInLoad stays True for the whole setup.
    ''' </summary>
    Private Sub Cartes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        IsInLoad = True
        Me.Text = "GPS~[" + LANGFORMS.GetStringByNumber("SansNom") + "]"
        ' The control is linked to the parent's shared panels only when the parent exists. The
        ' order is LoadControle first, then the window button, then the layer, projection, zoom
        ' and splitter controls.
        If Champs.Maman IsNot Nothing Then

            Me.CartesControl1.LoadControle(Champs.Maman, True)
            'on ajoute le calquescontrole
            Champs.Maman.ToolStripFenetre.AddButton(Me)
            Me.CartesControl1.AddCalqueControl(Champs.Maman.CalquesControl)
            Me.CartesControl1.AddProjectionZoomControl(Champs.Maman.ProjectionsControl, Champs.Maman.ZoomControl, Champs.Maman.SplitterCalque)
        End If

        ' The parent's menu bar is rebuilt for this GPS window on every load.
        CreeMenu()
        IsInLoad = False
    End Sub

#Region "Menu"

    ''' <summary>
    ''' Replaces the parent's menu bar with this window's five menus. ClearParentMenu empties it,
    ''' five top-level items are added from NEWLANG texts GPS.1 to GPS.5, their drop-downs are
    ''' filled, and AddParentMenu is called last. Handlers are bound to this instance, so the menus
    ''' drive this form's CartesControl1.
    ''' </summary>
    Friend Sub CreeMenu()
        Champs.Maman.SuspendLayout()
        Champs.Maman.MenuStrip1.SuspendLayout()

        Dim PMFichier, PMEdition, PMRasters, PMOutils, PMFenetre As ToolStripMenuItem

        Champs.Maman.ClearParentMenu()

        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GPS.1")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GPS.2")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GPS.3")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GPS.4")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GPS.5")))


        ' Items(0) to Items(4) are read back as the five menus just added. This holds only if the
        ' strip is empty after ClearParentMenu.
        PMFichier = Champs.Maman.MenuStrip1.Items(0)
        PMEdition = Champs.Maman.MenuStrip1.Items(1)
        PMRasters = Champs.Maman.MenuStrip1.Items(2)
        PMOutils = Champs.Maman.MenuStrip1.Items(3)
        PMFenetre = Champs.Maman.MenuStrip1.Items(4)

        'Menu Fichier
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1"), AddressOf MenuFichier_Click, Keys.Control Or Keys.N))
        ' With the Ctrl+N entry above at position 0, positions in this drop-down are the Case
        ' numbers of MenuFichier_Click: 0 to 4 for the first five entries, 5 for the separator, 6
        ' and 7 for the last two. Inserting or removing an entry shifts every later Case.
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1.1"), AddressOf MenuFichier_Click, Keys.None))
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1.2"), AddressOf MenuFichier_Click, Keys.None))
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.2"), AddressOf MenuFichier_Click, Keys.None))
        ' DropDownItems(3) and (4) must be the GPS.1.2 and GPS.1.3 entries just added. Their
        ' children go to MenuFichierSave_Click and MenuFichierPrint_Click, which number them from
        ' 0 within their own sub-list.
        CType(PMFichier.DropDownItems(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.2.1"), AddressOf MenuFichierSave_Click, Keys.None))
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3"), AddressOf MenuFichier_Click, Keys.None))
        CType(PMFichier.DropDownItems(4), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.1"), AddressOf MenuFichierPrint_Click, Keys.None))
        CType(PMFichier.DropDownItems(4), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.2"), AddressOf MenuFichierPrint_Click, Keys.None))
        CType(PMFichier.DropDownItems(4), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.3"), AddressOf MenuFichierPrint_Click, Keys.None))
        ' This separator takes position 5, which is why the last two entries are Cases 6 and 7.
        PMFichier.DropDownItems.Add(New ToolStripSeparator())
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.4"), AddressOf MenuFichier_Click, Keys.None))
        PMFichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.5"), AddressOf MenuFichier_Click, Keys.None))

        'menu Traces
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.1"), AddressOf MenuTraces_Click, Keys.None))
        ' The six trace entries, the one above included, are Cases 0 to 5 of MenuTraces_Click, in
        ' this order.
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.2"), AddressOf MenuTraces_Click, Keys.None))
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.3"), AddressOf MenuTraces_Click, Keys.None))
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.4"), AddressOf MenuTraces_Click, Keys.None))
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.5"), AddressOf MenuTraces_Click, Keys.None))
        PMEdition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.6"), AddressOf MenuTraces_Click, Keys.None))

        'menu Rasters
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Open Street Map ...", AddressOf MenuRasters_Click, Keys.None))
        ' Raster captions are fixed English text, not NEWLANG entries. Their order, with Open
        ' Street Map above at 0, is the TileTypeEnum mapping in MenuRasters_Click.
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Routes ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Satellite ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Roads ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Satellite ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Hybride ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Satellite ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Terrain ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Hybrid ...", AddressOf MenuRasters_Click, Keys.None))
        PMRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Roads ...", AddressOf MenuRasters_Click, Keys.None))

        'menu Outils
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1"), AddressOf MenuOutils_Click, Keys.None))
        ' Entry 0 of Outils is a submenu, and its seven children map to Cases 0 to 6 of
        ' MenuModes_Click. The submenu entry itself is also wired to MenuOutils_Click, where
        ' position 0 has no Case.
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.1"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.2"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.3"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.4"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.5"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.6"), AddressOf MenuModes_Click, Keys.None))
        CType(PMOutils.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.7"), AddressOf MenuModes_Click, Keys.None))
        ' GPS.4.2 to GPS.4.6 occupy positions 1 to 5 of MenuOutils_Click.
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.2"), AddressOf MenuOutils_Click, Keys.None))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.3"), AddressOf MenuOutils_Click, Keys.None))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.4"), AddressOf MenuOutils_Click, Keys.None))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.5"), AddressOf MenuOutils_Click, Keys.None))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.6"), AddressOf MenuOutils_Click, Keys.None))

        ' The separator is position 6, so the Ctrl+C, Ctrl+Z and Ctrl+Y entries are Cases 7, 8 and
        ' 9.
        PMOutils.DropDownItems.Add(New ToolStripSeparator())
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.7"), AddressOf MenuOutils_Click, Keys.Control Or Keys.C))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.8"), AddressOf MenuOutils_Click, Keys.Control Or Keys.Z))
        PMOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.9"), AddressOf MenuOutils_Click, Keys.Control Or Keys.Y))

        'menu FENETRE
        PMFenetre.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1"), Nothing, Keys.None))
        ' Entry 0 of Fenetre gets Nothing as its handler and carries the projection submenu, so
        ' GPS.5.2 to GPS.5.4 are Cases 1 to 3 of MenuTransformation_Click.
        PMFenetre.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.2"), AddressOf MenuTransformation_Click, Keys.None))
        PMFenetre.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.3"), AddressOf MenuTransformation_Click, Keys.None))
        PMFenetre.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.4"), AddressOf MenuTransformation_Click, Keys.None))

        ' Projection submenu positions are the Case numbers of SubMenuProjection_Click. The first
        ' five entries are 0 to 4, the separator is 5 and the rest are 6 to 9, so GPS.5.1.9 is
        ' Case 9.
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.1"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.2"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.3"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.4"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.5"), AddressOf SubMenuProjection_Click, Keys.None))

        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New ToolStripSeparator())
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.6"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.7"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.8"), AddressOf SubMenuProjection_Click, Keys.None))
        CType(PMFenetre.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.9"), AddressOf SubMenuProjection_Click, Keys.None))


        ' AddParentMenu runs after all local menus exist, and then layout resumes. PerformLayout
        ' on MenuStrip1 applies the new items at once.
        Champs.Maman.AddParentMenu()

        Champs.Maman.MenuStrip1.ResumeLayout(False)
        Champs.Maman.MenuStrip1.PerformLayout()
        Champs.Maman.ResumeLayout(False)

    End Sub

    Private Sub MenuFichierOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'Ouvrir la carte
                Me.CartesControl1.OuvreOpenStreetMap()

        End Select
    End Sub
    ''' <summary>
    ''' Index is the item's position among its siblings, so it counts within the GPS.1.2 sub-list,
    ''' not within the File menu.
    ''' </summary>
    Private Sub MenuFichierSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'Sauver la carte
                Me.CartesControl1.EnregistrerCarte()
        End Select
    End Sub
    ''' <summary>
    ''' Positions 0 to 2 of the GPS.1.3 submenu are page setup, preview and print, in that order.
    ''' </summary>
    Private Sub MenuFichierPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'Mise en page
                Me.CartesControl1.ConfigImprimerCARTE()
            Case 1 'Aperçu Carte
                Me.CartesControl1.ApercuImprimerCARTE()
            Case 2 'Imprimer
                Me.CartesControl1.ImprimerCARTE()
        End Select
    End Sub
    ''' <summary>
    ''' Resolves the action from the clicked item's position in its own drop-down, and separators
    ''' count as positions. For example, clicking GPS.1.4 gives index 6 because the separator sits
    ''' at 5. Case 3 is the GPS.1.2 parent entry itself. Case 6 closes only this form, while Case 7
    ''' closes the parent window.
    ''' </summary>
    Private Sub MenuFichier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'Nouveau
                Champs.Maman.NouvelleFENETREGPS()
            Case 1 'Ouvrir GPX
                Me.CartesControl1.OuvreGPX()
            Case 2 'Nouvelle trace
                Me.CartesControl1.DessinTraces()
            Case 3 'Sauver Trace
                Me.CartesControl1.SaveTraces()

            Case 6
                Me.Close()
            Case 7
                Champs.Maman.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Each of the six positions calls one action on this form's own control, not on the
    ''' active-index form used by TBAR_GPS.
    ''' </summary>
    Private Sub MenuTraces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'propriétés
                Me.CartesControl1.ProprietesTraces()
            Case 1 'Profil
                Me.CartesControl1.ProfilTraces()
            Case 2 'Modif des attributs
                Me.CartesControl1.AttributsTrace()
            Case 3 'Annotations
                Me.CartesControl1.MarkTraces()
            Case 4 'Supprimer la trace active
                Me.CartesControl1.SupprimerTrace()
            Case 5
                Me.CartesControl1.ZoomSelectedTrace()
        End Select
    End Sub
    ''' <summary>
    ''' Position 0 is the modes submenu and 6 is the separator. Neither has a Case, so clicks on
    ''' them do nothing here.
    ''' </summary>
    Private Sub MenuOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index

            Case 1 'Insérer du text
                Me.CartesControl1.Titres()
            Case 2 'Insérer une échelle
                Me.CartesControl1.Echelle()
            Case 3 'Insérer une flèche nord
                Me.CartesControl1.GestionFlecheNord()
            Case 4 'Insérer une boite
                Me.CartesControl1.DessinEncarts()
            Case 5 'mise en page
                Me.CartesControl1.MiseEnPage()

            Case 7
                Try
                    ' Copies the map bitmap to the clipboard only when a map is loaded. Any
                    ' exception from GetBitmap or the clipboard is caught and ignored.
                    If Me.CartesControl1.mCarte IsNot Nothing Then
                        Clipboard.SetDataObject(Me.CartesControl1.mCarte.GetBitmap(True))
                    End If
                Catch ex As Exception
                End Try
            Case 8 'annuler la derniere action
                Me.CartesControl1.Undo()
            Case 9 'refaire la derniere action
                Me.CartesControl1.Redo()

        End Select
    End Sub

    ''' <summary>
    ''' Maps each raster entry position to a TileTypeEnum value passed to ActiveOpenStreetMap. All
    ''' ten sources, not only Open Street Map, go through that one method.
    ''' </summary>
    Private Sub MenuRasters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 0 'Open Street Map
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.OpenStreetMap)
            Case 1 'Map Quest Routes
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestRoads)
            Case 2 'Map Quest Satellite 
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestSatellite)
            Case 3 'Virtual Earth Roads 
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads)
            Case 4 'Virtual Earth Satellite 
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial)
            Case 5 'Virtual Earth Hybrid 
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid)
            Case 6 'Here Satellite
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.HereSatellite)
            Case 7 'Here Terrain
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.HereTerrain)
            Case 8 'Here Hybrid 
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.HereHybride)
            Case 9 'Here Roads
                Me.CartesControl1.ActiveOpenStreetMap(Rasters.MyOpenStreetMap.TileTypeEnum.HereRoads)
        End Select
    End Sub


    ''' <summary>
    ''' Menu counterparts of the toolbar mode buttons, with one extra position, 6, which calls
    ''' PassageModeDeplacementPucesCarte.
    ''' </summary>
    Private Sub MenuModes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index

            Case 0 'Normal
                Me.CartesControl1.PassageModeNormal()
            Case 1 'Selection
                Me.CartesControl1.PassageModeMain()
            Case 2 'Zoom
                Me.CartesControl1.ZoomFactor()
            Case 3 'Grandir
                Me.CartesControl1.PassageModeZoom(ZoomSens.Agrandir)
            Case 4 'Retrecir
                Me.CartesControl1.PassageModeZoom(ZoomSens.Reduire)
            Case 5 'mesurer
                Me.CartesControl1.PassageModeDistanceLignes()
            Case 6 'deplacer puces
                Me.CartesControl1.PassageModeDeplacementPucesCarte()
        End Select
    End Sub
    ''' <summary>
    ''' Position 0 is the projection submenu entry, so actions start at 1. Case 3 passes the form's
    ''' current ClientSize to AjusterPage.
    ''' </summary>
    Private Sub MenuTransformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index
            Case 1 'Definir coordonnées
                Me.CartesControl1.DefinirCoordonnees()
            Case 2
                Me.CartesControl1.AjusterRapport()
            Case 3
                Me.CartesControl1.AjusterPage(Me.ClientSize, True)


        End Select
    End Sub

    ''' <summary>
    ''' Case 9 is the last entry, after the separator at 5, and calls the same GestionFlecheNord as
    ''' Outils position 3.
    ''' </summary>
    Private Sub SubMenuProjection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim toItem As ToolStripMenuItem = sender
        Dim Index As Integer = toItem.GetCurrentParent.Items.IndexOf(toItem)
        Select Case Index

            Case 0
                Me.CartesControl1.Projection()
            Case 1
                Me.CartesControl1.CreerProjection()
            Case 2
                Me.CartesControl1.CreerDatum()
            Case 3
                Me.CartesControl1.CreerEllipse()
            Case 4
                Me.CartesControl1.CreerPays()
            Case 9
                Me.CartesControl1.GestionFlecheNord()

        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Splits a full path into its folder and its file name. For example, "C:\Traces\a.gpx" gives
    ''' mFile "a.gpx" and mPath "C:\Traces".
    ''' </summary>
    Private Sub PathEtFile(ByVal Chemin As String)
        mFile = IO.Path.GetFileName(Chemin)
        mPath = IO.Path.GetDirectoryName(Chemin)
        ' The title prefix changes from the GPS~[ set on load to TRACE~[ once a file name is
        ' known.
        Me.Text = "TRACE~[" + mFile + "]"
    End Sub
    ''' <summary>
    ''' Raised by the control when it saves to Path. The folder and name are stored, the title is
    ''' updated, and the window is brought to the front.
    ''' </summary>
    Friend Sub CartesControl1_SaveMIC(ByVal Path As String) Handles CartesControl1.SaveMIC
        PathEtFile(Path)
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' The control has no access to the language services itself. Compile, copy and log requests
    ''' are forwarded to the shared Selrazo.Langage and Fonctions helpers.
    ''' </summary>
    Private Sub CartesControl1_Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean) Handles CartesControl1.Compile
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(Code, Silent, Forced)
    End Sub

    Private Sub CartesControl1_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles CartesControl1.CopieFicSansDecomp
        Selrazo.Langage.m_FonctionsDivers.CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    Private Sub CartesControl1_InfoLog(ByVal Info As String) Handles CartesControl1.InfoLog
        Fonctions.InfoLog(Info)
    End Sub

    Private LastSender As MyCarteGPS

    ''' <summary>
    ''' Status text from the control. It first restores the four-panel layout (P1 to P4, progress
    ''' bar off) whenever a progress run has left a different panel count. It then updates
    ''' mModeProgress, sets all four panels to Spring, and writes Text to panel Panel, which must be
    ''' 0 to 3.
    ''' </summary>
    Private Sub CartesControl1_AffichePanel(ByVal Sender As MyCarteGPS, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel) Handles CartesControl1.AffichePanel


        If LastSender Is Nothing Then LastSender = Sender

        ' Example: after InitProgresse the bar holds 2 panels, so the next call here clears it and
        ' re-adds all four.
        If Champs.Maman.St.Panels.Count <> 4 Then
            Champs.Maman.St.setProgressBarPanel = -1
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P1)
            Champs.Maman.St.Panels.Add(Champs.Maman.P2)
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)

            If Mode = ModeDonneesPanel.Normal Then
                Champs.Maman.P1.Style = StatusBarPanelStyle.Text
                Champs.Maman.P3.Style = StatusBarPanelStyle.Text

            End If

        End If
        ' mModeProgress is shared with the progress handlers. Only a change of mode toggles the
        ' bar, so repeated Normal calls leave it alone.
        If mModeProgress <> Mode Then
            mModeProgress = Mode
            If Mode = ModeDonneesPanel.Normal Then
                Champs.Maman.St.setProgressBarPanel = -1

                Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
            Else
                Champs.Maman.St.setProgressBarPanel = 0
            End If
        End If

        ' Spring on all four panels lets them share the bar width, replacing the fixed 75/25
        ' widths set by InitProgresse.
        Champs.Maman.St.Panels(0).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(1).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(2).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(3).AutoSize = StatusBarPanelAutoSize.Spring



        Champs.Maman.St.Panels(Panel).Text = Text
    End Sub
    ''' <summary>
    ''' Records whether text or progress layout is shown. It starts as Normal and is read and
    ''' written by the status handlers.
    ''' </summary>
    Private mModeProgress As ModeDonneesPanel = ModeDonneesPanel.Normal
    ''' <summary>
    ''' Status text during a progress run. Calls arriving on a thread other than the form's do
    ''' nothing. A switch away from Normal cuts the bar to P3 and P4 with the progress bar on panel
    ''' 0, and a switch to Normal turns the bar off. Panel must be valid for the resulting panel
    ''' count.
    ''' </summary>
    Private Sub CartesControl1_AffichePanelProgresse(ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel) Handles CartesControl1.AffichePanelProgresse
        If Me.InvokeRequired = False Then
            If mModeProgress <> Mode Then
                mModeProgress = Mode
                If Mode = ModeDonneesPanel.Normal Then
                    Champs.Maman.St.setProgressBarPanel = -1

                    Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
                Else
                    If Champs.Maman.St.Panels.Count <> 2 Then
                        Champs.Maman.St.Panels.Clear()
                        Champs.Maman.St.Panels.Add(Champs.Maman.P3)
                        Champs.Maman.St.Panels.Add(Champs.Maman.P4)
                    End If
                    Champs.Maman.St.setProgressBarPanel = 0
                End If

            End If

            ' Style is forced to Text before writing, so the panel shows the string whichever
            ' layout preceded it.
            Champs.Maman.St.Panels(Panel).Style = StatusBarPanelStyle.Text
            Champs.Maman.St.Panels(Panel).Text = Text

        End If
    End Sub
    ''' <summary>
    ''' Starts a progress run of Max steps: two panels with fixed widths, and the bar reset to 0.
    ''' For example, a bar 800 pixels wide gives panels of 600 and 200.
    ''' </summary>
    Private Sub CartesControl1_InitProgresse(ByVal Max As Integer) Handles CartesControl1.InitProgresse

        If Champs.Maman.St.Panels.Count <> 2 Then
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
        End If

        Champs.Maman.St.Panels(0).AutoSize = StatusBarPanelAutoSize.None
        Champs.Maman.St.Panels(1).AutoSize = StatusBarPanelAutoSize.None

        ' The products are Doubles converted to Integer widths on assignment, using VB's rounding
        ' rules.
        Champs.Maman.St.Panels(0).Width = 0.75 * Champs.Maman.St.Width
        Champs.Maman.St.Panels(1).Width = 0.25 * Champs.Maman.St.Width

        mModeProgress = ModeDonneesPanel.Progress
        Champs.Maman.St.setProgressBarPanel = 0
        Champs.Maman.St.progressBar.Minimum = 0
        Champs.Maman.St.progressBar.Maximum = Max
        Champs.Maman.St.progressBar.Value = 0
    End Sub
    ''' <summary>
    ''' Each call advances the bar by one step, whatever Value holds. Once the bar has reached
    ''' Maximum, the next call ends the run: the mode returns to Normal and the bar is turned off.
    ''' For example, with Max 3, calls one to three move the bar to 3, and the fourth restores text
    ''' layout.
    ''' </summary>
    Private Sub CartesControl1_IncrementeProgresse(ByVal Value As Integer) Handles CartesControl1.IncrementeProgresse
        If Champs.Maman.St.Panels.Count <> 2 Then
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
        End If

        If Champs.Maman.St.progressBar.Value < Champs.Maman.St.progressBar.Maximum Then
            mModeProgress = ModeDonneesPanel.Progress
            Champs.Maman.St.progressBar.Value += 1
        Else
            mModeProgress = ModeDonneesPanel.Normal
            Champs.Maman.St.setProgressBarPanel = -1
            Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
        End If
    End Sub

    ''' <summary>
    ''' Scroll positions saved before the control takes focus and restored after it.
    ''' </summary>
    Private OldYScrollValue As Integer
    Private OldXScrollValue As Integer
    Private DisplayScrollValue As Integer

    ''' <summary>
    ''' Records the form's scroll offsets so AfterFocused can undo any scrolling caused by focusing
    ''' the control.
    ''' </summary>
    Private Sub CartesControl1_BeforeFocused() Handles CartesControl1.BeforeFocused
        OldYScrollValue = Me.VerticalScroll.Value
        OldXScrollValue = Me.HorizontalScroll.Value
    End Sub
    Private Sub CartesControl1_AfterFocused(ByVal y As Integer) Handles CartesControl1.AfterFocused
        Me.VerticalScroll.Value = OldYScrollValue
        Me.VerticalScroll.Value = OldYScrollValue
        Me.HorizontalScroll.Value = OldXScrollValue
        Me.HorizontalScroll.Value = OldXScrollValue
    End Sub

    ''' <summary>
    ''' Calls Invalidate on P whenever the control changes size, queuing a repaint.
    ''' </summary>
    Private Sub CartesControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles CartesControl1.Resize
        Me.CartesControl1.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Registers this form as Champs.GPSC.SelectedGPS. Any exception is discarded, so activation
    ''' carries on.
    ''' </summary>
    Private Sub Cartes_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            Champs.GPSC.SelectedGPS = Me
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On close, removes the entry at Champs.GPSC.ActiveIndex, then removes this window's button
    ''' from the parent's window strip.
    ''' </summary>
    Private Sub Cartes_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Champs.GPSC.Remove(Champs.GPSC.ActiveIndex)
        Champs.Maman.ToolStripFenetre.RemoveButton(Me)
    End Sub
    ''' <summary>
    ''' A Close request from the control closes the parent window Champs.Maman, when one exists,
    ''' rather than only this form.
    ''' </summary>
    Private Sub CartesControl1_Close() Handles CartesControl1.Close
        If Champs.Maman IsNot Nothing Then
            Champs.Maman.Close()
        End If
    End Sub

    ''' <summary>
    ''' Accepts a drag as Copy only when it carries Text data. Otherwise Effect is left unchanged.
    ''' </summary>
    Private Sub CartesControl1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CartesControl1.DragEnter
        If e.Data.GetDataPresent("Text") Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub CartesControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CartesControl1.DragDrop
        Dim Fichier As String = e.Data.GetData("System.String", True).ToString
        If Fichier.ToUpper.EndsWith(".GPX") Then
        ElseIf Fichier.ToUpper.EndsWith(".MGP") Then
        ElseIf Fichier.ToUpper.EndsWith(".TCX") Then
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_SIZE Then
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Base activation runs inside Try, so an exception thrown while raising Activated, including
    ''' one from Cartes_Activated, is discarded.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Try
            MyBase.OnActivated(e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Always returns the image key Reseau, and the setter discards any value.
    ''' </summary>
    Public Overrides Property ImageString() As String
        Get
            Return "Reseau"
        End Get

        Set(ByVal value As String)

        End Set
    End Property
    ''' <summary>
    ''' Reports TypeDeFenetre.TraceGPS as this window's type.
    ''' </summary>
    Public Overrides ReadOnly Property TypeFenetre() As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre
        Get
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.TraceGPS
        End Get
    End Property


End Class
