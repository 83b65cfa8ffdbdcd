' Shows a table in the grid control DC inside a tool window kept above the map's application form,
' and passes the grid's export, properties, compile and copy requests on as its own events. The
' shown table holds one row per entry of the selected layer's SelectedIDs, and a second table
' holds the full source. Each time the grid saves, the edited rows are merged back into the source
' file at those IDs' positions. Selecting grid cells selects a map row, and the window's
' visibility and bounds are saved to the map configuration.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config

Namespace Formes.Tools

    Public Class Donnees

        ''' <summary>
        ''' Table shown in the grid; during the merge its row k is matched to the k-th entry of the
        ''' selected layer's SelectedIDs.
        ''' </summary>
        Private mTa As MyTable
        ''' <summary>
        ''' Full table whose file is overwritten by the merge; its row i stands for feature ID i -
        ''' 1.
        ''' </summary>
        Private mTaSource As MyTable
        ''' <summary>
        ''' Position, in the shown table's attribute variables, of the variable whose name is given
        ''' to the grid as the ID column.
        ''' </summary>
        Private mIDIndex As Integer
        Private TP As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte

#Region " Events "

        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean)
        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        Public Event ExporterTable(ByVal Path As String)
        Public Event ProprietesTable(ByVal Path As String)
        Public Event Saved(ByVal Ta As MyTable)

#End Region

        ''' <summary>
        ''' The owner is taken from CC.AppliForm, so CC must be set. The Closing and ResizeEnd
        ''' handlers are attached here rather than through Handles.
        ''' </summary>
        Public Sub New(ByVal Ta As MyTable, ByVal TaSource As MyTable, ByVal CC As CartesControl, ByVal IDIndex As Integer, ByVal TP As Fonctions.TypeDeParent)
            InitializeComponent()

            Key = ToolWindowEnum.Donnees
            mTa = Ta
            mTaSource = TaSource
            CarteControl = CC
            mIDIndex = IDIndex
            Me.TP = TP
            Me.TopMost = True
            Me.Owner = CC.AppliForm
            AddHandler Me.Closing, AddressOf DonneesSelection_Closing
            AddHandler Me.ResizeEnd, AddressOf Donnees_ResizeEnd
        End Sub

        Private Sub DonneesSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            SetTable(mTa)
            ' Cleared only after the table is loaded, so resize ends before this point are not
            ' written to the configuration.
            Me.IsLock = False
        End Sub

        Public Sub SetTable(ByVal Ta As MyTable)
            mTa = Ta
            DC.IsFond = True
            DC.OuvreDonnees(mTa.Fichier)
            Me.DC.HorizontalScroll.Visible = True
            ' On récupére le nom de la variable ID
            Dim V As MyVariable = Ta.VariablesAttributs()(mIDIndex)
            ' No ID column is set when the attribute list gives Nothing at mIDIndex.
            If Not V Is Nothing Then DC.SetID(V.Nom)
        End Sub

        Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
            RaiseEvent ExporterTable(Path)
        End Sub

        ''' <summary>
        ''' Every grid save triggers the merge back into the source table.
        ''' </summary>
        Private Sub DC_Saved() Handles DC.Saved
            UpdateTableFromDonneesSelection()
        End Sub

        Public Sub UpdateTableFromDonneesSelection()
            ' On met à jour la table après avoir sélectionné des cellules que dans une donnée
            Dim CCF As MyCoucheFactory = CarteControl.GetCoucheFactorySelected()
            If CCF Is Nothing Then Exit Sub
            Dim IND As Integer
            Dim Ta As MyTable
            Dim TaPath As String
            Dim V As MyVariables = mTaSource.VariablesAttributs()
            ' The merged table is built in a free temporary file, so the source file is replaced
            ' only once the merged table is complete.
            TaPath = GetFreeFile("TEMP", "_DonneesSelection", ".selrazo")
            Ta = New MyTable
            Ta.NouveauFichier = TaPath
            Ta.InitTab(V)
            ' Source rows are 1-based while selected IDs are 0-based, hence i - 1. For example,
            ' with SelectedIDs = {4, 1}, source row 5 takes row 1 of the shown table, source row 2
            ' takes its row 2, and every other row is copied raw.
            For i As Integer = 1 To mTaSource.N
                If CCF.SelectedIDs.Contains(i - 1) Then
                    IND = CCF.SelectedIDs.IndexOf(i - 1) + 1
                    Dim T() As String = mTa.RecupLigneTexte(IND)
                    ' V is reused for every edited row: its values are replaced by that row's text
                    ' before it is written.
                    V.SetValues(T)
                    Ta.RempliTab(V, True)
                Else
                    Ta.RempliBrut(mTaSource.RecupLigne(i))
                End If
            Next
            ' Both tables are finished and closed before the source file is overwritten by the
            ' copy and the temporary file deleted.
            Ta.RempliFin()
            Ta.CloseTable()
            mTaSource.CloseTable()
            IO.File.Copy(Ta.Fichier, mTaSource.Fichier, True)
            IO.File.Delete(Ta.Fichier)
            ' The map and the layer are rebound so they read the rewritten file.
            CarteControl.DCBind()
            CCF.DataBind(True)
        End Sub

        Private Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
            RaiseEvent ProprietesTable(Path)
        End Sub

        Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
            RaiseEvent Compile(StrCode, Silent)
        End Sub

        Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
            RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
        End Sub

        Private Sub DC_SelectedCellules(ByVal NomVar As String, ByVal NumLignes As MyRowIDArray) Handles DC.SelectedCellules
            ' Only the first selected row number is passed on to the map.
            Me.CarteControl.SelectLigneSelection(NumLignes(0))
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If DC.HasChanges Then DC.Enregistrer()
        End Sub

        ''' <summary>
        ''' Changes not saved are offered for saving; the window is then recorded as closed.
        ''' </summary>
        Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            If DC.HasChanges AndAlso MsgBox("Vous avez effectué des modifications, voulez-vous les enregistrer ?", MsgBoxStyle.YesNo, "Données") = MsgBoxResult.Yes Then
                DC.Enregistrer()
            End If
            ' The grid is closed whether or not the changes were saved, and the shared
            ' DToolsDonnees reference is cleared last.
            DC.Close()
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesVisible = False
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            onVisibilityChanged(False, ToolWindowEnum.Donnees)
            DToolsDonnees = Nothing
        End Sub

        Private Sub Donnees_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs)
            ' While the window is locked, bounds are not saved.
            If IsLock Then Exit Sub
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolDonneesLocation = Bounds
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End Sub

        Private Sub DonneesSelection_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            ' The grid is undocked and sized by hand to the client area minus Panel1's height,
            ' which leaves room for Panel1.
            DC.Dock = DockStyle.None
            DC.Height = ClientSize.Height - Panel1.Height
            DC.Width = ClientSize.Width
        End Sub

    End Class

End Namespace
