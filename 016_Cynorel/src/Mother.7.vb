' Routes double-clicks from the Explo file explorer to the child window that handles each file
' kind, creating a window first when its collection is empty. It keeps the zoom, trace-info and
' clipboard panels bound to the active map or GPS window when their tab pages resize.
' Property-grid edits on a graph item are copied to every other item of the same group and type,
' then snapshotted and redrawn. The database dropdown is rebuilt and selected from the DataBases
' collection. Toolbar buttons for the graph and SQL windows dispatch on their Tag string.
#Region "Imports"

Imports SELRAZO.Utilities.Formes.Edition
Imports SELRAZO.Utilities.Formes.Proprietes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Symboles
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel.Design
Imports System.Windows
Imports System.Windows.Forms
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Parseur.MacroInstructions
Imports SELRAZO.Parseur.FonctionsGlobales
Imports SELRAZO.Utilities.Formes.Proprietes.PropEditor
Imports SELRAZO.Windows.Forms.MyWinForms
Imports SELRAZO.Config
Imports SELRAZO.Config.FonctionsGlobales
Imports SELRAZO.Data
Imports SELRAZO.Data.Database
Imports SELRAZO.Graph
Imports SELRAZO.Utilities.Dessin.Geometrie
Imports SELRAZO.Utilities.Formes.Edition.FonctionsGenerales.CURSEURS
Imports SELRAZO.Utilities.Formes.Edition.BlocGraphique
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Zoom

#End Region

Partial Public Class Mother
    Inherits System.Windows.Forms.Form

#Region "Constantes"

#End Region

    ''' <summary>
    ''' Path and Fichier are joined with no separator added, so Path must already end with one;
    ''' every explorer handler here builds the full name the same way.
    ''' </summary>
    Private Sub Explo_DBF_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.DBF_DblClick
        Me.AssistantImportDBFDirect(Path & Fichier)
    End Sub

    Private Sub Explo_MIS_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIS_DblClick
        ' Open can return Nothing, and the properties dialog is shown only when a symbol was
        ' actually loaded.
        Dim s As SELRAZO.Utilities.Symboles.MySymbole = SELRAZO.Utilities.Symboles.MySymbole.Open(Path & Fichier)
        If Not s Is Nothing Then
            Dim prop As New SELRAZO.Utilities.Formes.Proprietes.SymboleProprietes(s)
            prop.ShowDialog()
        End If
    End Sub

    Private Sub Explo_SELRAZO_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.SELRAZO_DblClick
        ' Creating a window only when the collection is empty guarantees that ActiveIndex points
        ' at a valid item; otherwise the file opens in whichever data window is active, not in a
        ' new one.
        If DonC.Count = 0 Then Me.NouvelleFENETREDonnees()
        DonC.Item(DonC.ActiveIndex).OuvreDONNEES(Path & Fichier)
        DonC.Item(DonC.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_RenameLibrairie(ByVal OldName As String, ByVal NewName As String) Handles Explo.RenameLibrairie
        ' The rename happens only for a known database; the entry is then looked up under NewName,
        ' so onChange receives the renamed database.
        If DataBases.DatabaseExiste(OldName) Then
            DataBases.RenameDB(OldName, NewName)
            Dim BD As MyDataBase = DataBases.Item(NewName)
            DataBases.onChange(BD)
        End If
    End Sub

    ''' <summary>
    ''' Answers the explorer's question through the ByRef flag: True only when DataBases already
    ''' holds a database of that name.
    ''' </summary>
    Private Sub GetIsDatabase(ByVal Name As String, ByRef IsDatabase As Boolean) Handles Explo.GetIsDatabase
        IsDatabase = DataBases.DatabaseExiste(Name)
    End Sub

    Private Sub Explo_MAT_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MAT_DblClick
        ' Same pattern as the data window: a program window is created only when none exists, then
        ' the file opens in the active one.
        If PGM.Count = 0 Then Me.NouvelleFENETREPGM()
        PGM.Item(PGM.ActiveIndex).OuvrePGM(Path & Fichier)
        PGM.Item(PGM.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_SQL_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.SQL_DblClick
        ' The SQL script opens in the active database window, which is created first when the BDD
        ' collection is empty.
        If BDD.Count = 0 Then Me.NouvelleFENETREBDD()
        BDD.Item(BDD.ActiveIndex).OuvrePGMSQL(Path & Fichier)
        BDD.Item(BDD.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_LOG_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.LOG_DblClick
        ' FileShare.ReadWrite lets the log be read while another process still has it open for
        ' writing, and the bytes are decoded as ISO-8859-1 (Latin-1).
        Dim fs As New FileStream(Path & Fichier, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim TexteLOG As New StreamReader(fs, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Text As String = TexteLOG.ReadToEnd
        TexteLOG.Close()
        fs.Close()
        InfoLog(Text)
    End Sub

    Private Sub Explo_MMG_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MMG_DblClick
        Try
            ' A single graph window is kept in Champs.Graph, created on first use as an MDI child
            ' of this form; any failure while creating it or loading the file shows a localized
            ' message instead of propagating.
            If Champs.Graph Is Nothing Then
                Champs.Graph = New Graphique()
                Champs.Graph.MdiParent = Me
                Champs.Graph.Show()
            End If
            Champs.Graph.LoadATTRIBUTS(Path & Fichier)
            Champs.Graph.BringToFront()
        Catch ex As Exception
            MsgBox(LANG.GetString("Mother.Message1"), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub Explo_RAPP_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.RAPP_DblClick
        ' RAPP files are added to the map control of the active map window rather than opened in a
        ' new window.
        If CC.Count = 0 Then Me.NouvelleFENETRECarte()
        CC.Item(CC.ActiveIndex).CartesControl1.AjouteRAPP(Path & Fichier)
        CC.Item(CC.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_MIGLGD_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIGLGD_DblClick
        If CC.Count = 0 Then Me.NouvelleFENETRECarte()
        CC.Item(CC.ActiveIndex).CartesControl1.OuvreMIGLGD(Path & Fichier)
        CC.Item(CC.ActiveIndex).BringToFront()
    End Sub

    ''' <summary>
    ''' Fires for three tab pages; it rebinds the side panels to whichever MDI child is active: a
    ''' GPS window gets zoom and trace info, a map window gets zoom and clipboard. Each step checks
    ''' for Nothing and for an empty collection, so it does nothing when neither window kind is
    ''' active.
    ''' </summary>
    Private Sub TabPage21_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles TabPage22.Resize, TabPage23.Resize, TabPage26.Resize

        If Me.ActiveMdiChild Is My.Forms.m_GPS Then
            If GPSC IsNot Nothing Then
                If GPSC.Count > 0 Then
                    If Not ZoomControl Is Nothing Then
                        ZoomControl.Visible = True
                        If Not GPSC.Item(GPSC.ActiveIndex) Is Nothing Then
                            ZoomControl.SetCarteControl(GPSC.Item(GPSC.ActiveIndex).CartesControl1)
                            ' The zoom panel is reinitialized after being pointed at the new map
                            ' control, so it reflects that map rather than the previous one.
                            ZoomControl.Init(Nothing, Nothing)
                            ZoomControl.Invalidate(True)
                        End If
                    End If
                    If Not TraceInfoControl Is Nothing Then
                        TraceInfoControl.Visible = True
                        If Not GPSC.Item(GPSC.ActiveIndex) Is Nothing Then
                            TraceInfoControl.SetCarteControl(GPSC.Item(GPSC.ActiveIndex).CartesControl1)
                            TraceInfoControl.Invalidate(True)
                        End If
                    End If
                End If
            End If

        ElseIf Me.ActiveMdiChild Is My.Forms.m_Cartes Then
            If Not CC Is Nothing Then
                If CC.Count > 0 Then
                    If Not ZoomControl Is Nothing Then
                        ZoomControl.Visible = True
                        If Not CC.Item(CC.ActiveIndex) Is Nothing Then
                            ZoomControl.SetCarteControl(CC.Item(CC.ActiveIndex).CartesControl1)
                            ZoomControl.Init(Nothing, Nothing)
                            ZoomControl.Invalidate(True)
                        End If
                    End If
                    If Not ClipBoardControl Is Nothing Then
                        ClipBoardControl.Visible = True
                        If Not CC.Item(CC.ActiveIndex) Is Nothing Then
                            ClipBoardControl.SetCarteControl(CC.Item(CC.ActiveIndex).CartesControl1)
                            ClipBoardControl.Invalidate(True)
                        End If
                    End If
                End If
            End If
        End If

    End Sub


    Private Sub propGrid_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) _
   Handles PG.PropertyValueChanged
        ' The selected object must be a MyGraphItemFactory, since DirectCast throws otherwise. The
        ' group copy runs before SaveSnapshot, so the snapshot includes the propagated changes;
        ' the redraw is limited to the edited item's group and type.
        Dim o As MyGraphItemFactory = DirectCast(Me.PG.SelectedObject, MyGraphItemFactory)
        Champs.Graph.GR.Graph.mSelectedObj = (o)
        ChangeGroupe(o, Champs.Graph.GR.Graph)
        Champs.Graph.GR.Graph.SaveSnapshot()
        Champs.Graph.GR.Graph.ReDrawPartiel(o.Groupe, o.Type)
        Champs.Graph.GR.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the style of Ob onto every other item with the same Groupe and Type; Ob itself is
    ''' skipped by reference. Type decides what is copied, and types not listed copy nothing. For
    ''' example, editing one bar in group 2 copies its TypeBarre and background to the other bars in
    ''' group 2 only.
    ''' </summary>
    Private Sub ChangeGroupe(ByVal Ob As MyGraphItemFactory, ByVal mGr As MyGraph)
        For Each mo As MyGraphItemFactory In mGr.mItems
            If mo Is Ob Then Continue For 'C'est l'objet actuel
            If mo.Groupe <> Ob.Groupe OrElse mo.Type <> Ob.Type Then Continue For

            Select Case mo.Type
                Case IGraphItem.TypeItem.Puce
                    Dim m As MyPoint = DirectCast(mo, MyPoint)
                    Dim mS As MyPoint = DirectCast(Ob, MyPoint)
                    m.mBack.GetProprietesFrom(mS.mBack)
                    ' The puce is taken from Clone, so each point gets its own MyPuce instead of
                    ' sharing a reference to the edited point's puce.
                    m.Puce = DirectCast(mS.Puce.Clone, MyPuce)
                Case IGraphItem.TypeItem.LabelOrdonnee
                    Dim m As MyLabel = DirectCast(mo, MyLabel)
                    Dim mS As MyLabel = DirectCast(Ob, MyLabel)
                    m.mPoliceValeurs.GetProprietesFromOpen(mS.mPoliceValeurs, True)
                    ' mTailleLabelOrigine records the source label's font size; the selection
                    ' handler below also sets it, so it always follows the last label edited or
                    ' selected.
                    mTailleLabelOrigine = mS.mPoliceValeurs.F.Size
                Case IGraphItem.TypeItem.LabelAbscisse
                    Dim m As MyLabelAbscisse = DirectCast(mo, MyLabelAbscisse)
                    Dim mS As MyLabelAbscisse = DirectCast(Ob, MyLabelAbscisse)
                    m.mPoliceValeurs.GetProprietesFromOpen(mS.mPoliceValeurs, True)
                    mTailleLabelOrigine = mS.mPoliceValeurs.F.Size
                Case IGraphItem.TypeItem.LabelLegende
                    Dim m As MyLabelOrdonnee = DirectCast(mo, MyLabelOrdonnee)
                    Dim mS As MyLabelOrdonnee = DirectCast(Ob, MyLabelOrdonnee)
                    m.mPoliceValeurs.GetProprietesFromOpen(mS.mPoliceValeurs, True)
                    mTailleLabelOrigine = mS.mPoliceValeurs.F.Size
                Case IGraphItem.TypeItem.LabelTitre
                    Dim m As MyLabelTitre = DirectCast(mo, MyLabelTitre)
                    Dim mS As MyLabelTitre = DirectCast(Ob, MyLabelTitre)
                    m.mTexte.GetProprietesFromOpen(mS.mTexte, True)
                ' Side window items copy only their border (Bord), while the plain window, line,
                ' area and text kinds in the next case copy only their background.
                Case IGraphItem.TypeItem.WindowLeft, IGraphItem.TypeItem.WindowBottom, IGraphItem.TypeItem.WindowRight
                    mo.Bord.GetProprietesFrom(Ob.Bord)
                Case IGraphItem.TypeItem.Window, IGraphItem.TypeItem.WindowBottomNoM, IGraphItem.TypeItem.WindowLeftNoM, _
                     IGraphItem.TypeItem.LineLeft, IGraphItem.TypeItem.LineBottom, IGraphItem.TypeItem.Area, _
                     IGraphItem.TypeItem.WindowText
                    mo.mBack.GetProprietesFrom(Ob.mBack)
                Case IGraphItem.TypeItem.Barre
                    Dim m As MyBarre = DirectCast(mo, MyBarre)
                    Dim mS As MyBarre = DirectCast(Ob, MyBarre)
                    ' Bars take both their bar type and their background from the edited bar.
                    m.TypeBarre = mS.TypeBarre
                    m.mBack.GetProprietesFrom(mS.mBack)
            End Select

        Next
    End Sub

    Private Sub propGrid_SelectedObjectsChanged(sender As Object, e As EventArgs) _
    Handles PG.SelectedObjectsChanged
        ' Only the three label types update mTailleLabelOrigine; selecting any other object leaves
        ' the previous size in place.
        If PG.SelectedObject Is Nothing Then Exit Sub
        If TypeOf PG.SelectedObject Is MyLabel Then
            mTailleLabelOrigine = DirectCast(PG.SelectedObject, MyLabel).mPoliceValeurs.F.Size
        ElseIf TypeOf PG.SelectedObject Is MyLabelAbscisse Then
            mTailleLabelOrigine = DirectCast(PG.SelectedObject, MyLabelAbscisse).mPoliceValeurs.F.Size
        ElseIf TypeOf PG.SelectedObject Is MyLabelOrdonnee Then
            mTailleLabelOrigine = DirectCast(PG.SelectedObject, MyLabelOrdonnee).mPoliceValeurs.F.Size
        End If
    End Sub

    ''' <summary>
    ''' Value is a zoom factor that is multiplied by 100 before ZoomTo; for example "1.5" becomes
    ''' 150. CSng parses with the current culture. A temporary MyZoom in Centre mode does the work
    ''' and is disposed afterwards. A bad number or a missing map window is silently ignored.
    ''' </summary>
    Private Sub HGButton122_SelectedIndexChanged(ByVal Value As String)
        Try
            Dim newV As Single = CSng(Value)
            Dim zc As New MyZoom(CC.Item(CC.ActiveIndex).CartesControl1, MyZoom.ModeEnum.Centre)
            zc.ZoomTo(newV * 100, True)
            zc.Dispose()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the dropdown from the DataBases dictionary. The names are sorted before insertion,
    ''' so the list is alphabetical whatever the dictionary's enumeration order.
    ''' </summary>
    Sub RefreshDatabase()
        Me.HGButton70.ClearListeItem()
        Dim LdatabaseName As New MyStringArray
        For Each de As DictionaryEntry In DataBases
            Dim DB As MyDataBase = DirectCast(de.Value, MyDataBase)
            Dim st As String = DB.DatabaseName
            LdatabaseName.Add(st)
        Next
        LdatabaseName.Sort()

        For i As Integer = 0 To LdatabaseName.Count - 1
            Me.HGButton70.AddListeItem(LdatabaseName(i))
        Next
    End Sub

    ''' <summary>
    ''' The list is refreshed first, so the new database's name exists in it before it is selected;
    ''' UseDatabase below only selects and expects the name to be listed already.
    ''' </summary>
    Sub AddDatabase(ByVal DB As MyDataBase)
        RefreshDatabase()
        Me.HGButton70.ListeText = DB.DatabaseName
    End Sub

    Sub UseDatabase(ByVal DB As MyDataBase)
        Me.HGButton70.ListeText = DB.DatabaseName
    End Sub

    ''' <summary>
    ''' The chosen database applies only to the BaseDeDonnees that is the active MDI child; if no
    ''' database window is active, nothing changes.
    ''' </summary>
    Private Sub HGButton70_SelectedIndexChanged(ByVal Value As String) Handles HGButton70.SelectedIndexChanged
        For Each cn As BaseDeDonnees In BDD
            If Me.ActiveMdiChild Is cn Then
                cn.BaseActive = Value
                Exit For
            End If
        Next
    End Sub

    Private Sub TBAR_GRAPH(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles HGButton81.Click, HGButton82.Click, HGButton83.Click, HGButton84.Click, _
         HGButton85.Click, HGButton86.Click, HGButton87.Click, HGButton88.Click, HGButton89.Click, _
         HGButton810.Click, HGButton811.Click

        ' Each button is identified by its Tag string, so Tag must be set; tags that are not
        ' listed are ignored. Every action goes through Champs.Graph and expects the graph window
        ' to exist.
        Dim b As SELRAZO.Windows.Forms.HoverGradientButton = DirectCast(sender, SELRAZO.Windows.Forms.HoverGradientButton)
        Select Case b.Tag.ToString
            Case "GRAPH_OUVRIR" : Champs.Graph.LoadATTRIBUTS()
            Case "GRAPH_SAVE" : Champs.Graph.SaveATTRIBUTS()
            Case "GRAPH_SUPERPOSE" : Champs.Graph.SuperposeATTRIBUTS()
            Case "GRAPH_EXPORTER" : Champs.Graph.ExporterGRAPH("BMP")
            Case "GRAPH_UNDO" : Champs.Graph.GR.Undo()
            Case "GRAPH_REDO" : Champs.Graph.GR.Redo()
            Case "GRAPH_IMPRIMER" : Champs.Graph.ImprimerGRAPH()
            Case "GRAPH_PROPRIETES" : Champs.Graph.GR.ProprietesObjetSelectionne()
            Case "GRAPH_SOURCE" : Champs.Graph.GR.SourceDeDonneesObjetSelectionne()
            Case "GRAPH_DECONNECTER" : Champs.Graph.GR.DeconnecterSourceDeDonneesObjetSelectionne()
            Case "GRAPH_AJUSTER" : Champs.Graph.GR.AjusterCadreObjetSelectionne()
        End Select
    End Sub

    Private Sub TBAR_BDD(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles HGButton71.Click, HGButton72.Click, HGButton73.Click, HGButton74.Click, _
         HGButton75.Click, HGButton76.Click, HGButton77.Click, HGButton78.Click, HGButton79.Click, _
         HGButton710.Click, HGButton711.Click
        ' The first four actions act on the database window that is the active MDI child and do
        ' nothing if none is. The rest use BDD.ActiveIndex (or DonC.ActiveIndex for opening a
        ' table), which can point at a different window than the one in front.
        Dim b As SELRAZO.Windows.Forms.HoverGradientButton = DirectCast(sender, SELRAZO.Windows.Forms.HoverGradientButton)
        Select Case b.Tag.ToString
            Case "BDD_OUVRIR"
                For Each cn As BaseDeDonnees In BDD
                    If Me.ActiveMdiChild Is cn Then
                        cn.OuvrePGMSQL()
                        Exit For
                    End If
                Next
            Case "BDD_NOUVEAU"
                For Each cn As BaseDeDonnees In BDD
                    If Me.ActiveMdiChild Is cn Then
                        cn.NouveauSQLEditor()
                        Exit For
                    End If
                Next
            Case "BDD_SAUVER"
                For Each cn As BaseDeDonnees In BDD
                    If Me.ActiveMdiChild Is cn Then
                        cn.EnregistrerUnPGMSQL()
                        Exit For
                    End If
                Next
            Case "BDD_IMPRIMER"
                For Each cn As BaseDeDonnees In BDD
                    If Me.ActiveMdiChild Is cn Then
                        cn.ApercuImprimerPGM()
                        Exit For
                    End If
                Next
            ' Execution and the editing commands go to the RT editor of the window at
            ' BDD.ActiveIndex, so the BDD collection must hold at least one window.
            Case "BDD_EXECUTER" : BDD.Item(BDD.ActiveIndex).DemarreExecution()
            Case "BDD_OUVRIRTABLE" : DonC.Item(DonC.ActiveIndex).OuvreDONNEES()
            Case "BDD_ANNULER" : BDD.Item(BDD.ActiveIndex).RT.Undo()
            Case "BDD_REFAIRE" : BDD.Item(BDD.ActiveIndex).RT.Redo()
            Case "BDD_COUPER" : BDD.Item(BDD.ActiveIndex).RT.Cut()
            Case "BDD_COPIER" : BDD.Item(BDD.ActiveIndex).RT.Copy()
            Case "BDD_COLLER" : BDD.Item(BDD.ActiveIndex).RT.Paste()
        End Select
    End Sub

End Class
