' Computes shortest paths on a network layer with a MyDijkstra built from the network, and shows
' the results in a list and on the map. Load fills the variable and node combo boxes and switches
' the network into Dijkstra mode with vertices shown. FormClosing undoes those display changes,
' using oldIsSommet to know what Load changed. Button1 checks the chosen nodes and variable, then
' calls one of the two AfficheChemin overloads. These pass the text from SetCheminDijkstra to
' AddChemin and mark the result through the CartesControl selection lists. The list can be cleared
' or exported to a table, and the network's two label styles can be edited.
#Region "Imports"

Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Reseaux
Imports Selrazo.Carte.Formes.Dessin.Etiquettes
Imports Selrazo.Parseur

#End Region

Namespace Formes.Dessin.Reseaux
Partial Public Class Dijkstra
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control shared with the caller: this window writes its mSelSommets, mSelSommetsDest and
    ''' mSelPointsChemin lists and calls P.Invalidate so the map repaints.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Built once in the constructor; its oRs is the network whose display flags and selected IDs
    ''' this window changes.
    ''' </summary>
    Private Dij As MyDijkstra

    ''' <summary>
    ''' IsAllPoints goes to MyDijkstra and later decides both how a result is drawn (vertex points
    ''' or network segments) and how its value is formatted. Appliform must be a Form, or the CType
    ''' below throws.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Rs As MyReseaux, ByVal IsAllPoints As Boolean)
        MyBase.New()

        Me.InitializeComponent()
        'Ajouts des traitements d'initialisation après l'appel à InitializeComponent()
        mCC = CC
        Dij = New MyDijkstra(Rs, IsAllPoints)
        ' Only a warning here; Load then closes the window before anything is displayed.
        If Not Dij.IsInit Then
            MsgBox("Un problème est survenu lors de la création des noeuds.", MsgBoxStyle.Information, "Calcul du chemin le plus court")
        End If
        Me.TopMost = True
        Me.Owner = CType(Appliform, Form)
    End Sub

    ''' <summary>
    ''' Vertex display state of the network before Load switched it on; FormClosing turns vertices
    ''' back off only when this is False.
    ''' </summary>
    Dim oldIsSommet As Boolean = False

    Private Sub Dijkstra_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The highlighted path points are cleared on every close, even when the restore block
        ' below is skipped.
        mCC.mSelPointsChemin.Clear()
        mCC.P.Invalidate()

        Dij.oRs.IsModeFenetreDijkstra = False
        ' Restores the vertex display and selections only if this window switched vertices on. A
        ' network that already showed them is left as it was, and a map already closed needs none.
        If Dij.IsInit AndAlso Not oldIsSommet AndAlso mCC.mCarte IsNot Nothing Then
            Dij.oRs.IsSommet = False

            ' Origin and destination markers are removed before the redraw so they do not stay on
            ' the map.
            mCC.mSelSommets.Clear()
            mCC.mSelSommetsDest.Clear()

            'Reinitialise la carte bmp
            mCC.mCarte.RedrawReseaux(False)
            mCC.mCarte.RedrawBMPFinal()

            mCC.P.Invalidate()

            mCC.OpenPtsGroupeSelected()
        End If
    End Sub

    Private Sub Dijkstra_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FormClosing still runs after this Close, but its restore block is skipped because IsInit
        ' is False.
        If Not Dij.IsInit Then
            Me.Close()
            Return
        End If
        ' Without an attribute table the combo boxes stay empty and the network display is left
        ' unchanged; only the list columns are built.
        If Dij.oRs.TableSELRAZO IsNot Nothing Then
            Dim Vars As MyVariables = Dij.oRs.TableSELRAZO.VariablesAttributs
            Variables.Items.Clear()
            Dim prem As Boolean = False
            Dim vprem As String = ""
            ' Only numeric variables are offered, and the first becomes the default. For variables
            ' NAME (text), LONG (numeric) and TIME (numeric), the list holds LONG and TIME and
            ' Variables shows LONG.
            For I As Integer = 0 To Vars.Count - 1
                If MyVariable.IsTypeNumeric(Vars(I).mType) Then
                    If Not prem Then
                        vprem = Vars(I).Nom
                        prem = True
                    End If
                    Variables.Items.Add(Vars(I).Nom)
                End If
            Next
            ' When no variable is numeric, the Variables text is left as it was.
            If vprem <> "" Then Variables.Text = vprem
            NoeudA.Items.Clear()
            NoeudB.Items.Clear()
            Dim ListeSommet As DictionaryEntry
            Dim sommet As MyDijkstra.MySommet
            ' Both combo boxes receive the same vertex names, in the order mSommets enumerates
            ' them.
            For Each ListeSommet In Dij.mSommets
                sommet = CType(ListeSommet.Value, MyDijkstra.MySommet)
                NoeudA.Items.Add(sommet.Noeud)
                NoeudB.Items.Add(sommet.Noeud)
            Next

            If Dij.mSommets.HasErreurDoublons Then
                ' Duplicate vertices are shown through the origin-marker list, so the next origin
                ' choice replaces them.
                mCC.mSelSommets = Dij.mSommets.GetDoublons

                MsgBox("Le réseau possède des sommets en doublons, il est conseillé de corriger les données (destination, origine) " & _
                "ou bien les coordonnées des points afin d'obtenir des résultats corrects.", MsgBoxStyle.Information, "Chemin le plus court")
            End If

            ' Saved before the switch below, so FormClosing can tell whether this window turned
            ' vertices on.
            oldIsSommet = Dij.oRs.IsSommet

            Dij.oRs.IsModeFenetreDijkstra = True

            ' The map is redrawn only when the vertex display actually changes.
            If Not oldIsSommet Then
                Dij.oRs.IsSommet = True
                'Reinitialise la carte bmp
                mCC.mCarte.RedrawReseaux(False)
                mCC.mCarte.RedrawBMPFinal()
            End If

            mCC.P.Invalidate()
        End If
        ListeVariables()
    End Sub

    ''' <summary>
    ''' Rebuilds the three columns (variable, distance, path) with widths 50, 20 and 300 and empties
    ''' the rows. The columns are cleared before BeginUpdate.
    ''' </summary>
    Private Sub ListeVariables()
        ListeChemin.Columns.Clear()
        ListeChemin.BeginUpdate()
        ListeChemin.Items.Clear()

        ListeChemin.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variable"), 50, HorizontalAlignment.Left)
        ListeChemin.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Distance"), 20, HorizontalAlignment.Left)
        ListeChemin.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Path"), 300, HorizontalAlignment.Left)
        ListeChemin.EndUpdate()
    End Sub

    ''' <summary>
    ''' Result text is split into records on LF, and each record is split on CR into value and path
    ''' text. Records with fewer than two parts are skipped. Example: "12.5" CR "A-B-C" LF gives one
    ''' row: the current variable name, 12.50 in all-points mode, and A-B-C. The empty piece after
    ''' the final LF is ignored.
    ''' </summary>
    Private Sub AddChemin(ByVal Chemin As String)
        Dim ListChemin() As String = Chemin.Split(CChar(ControlChars.Lf))
        ListeChemin.BeginUpdate()
        For i As Integer = 0 To ListChemin.Length - 1
            If ListChemin(i) <> "" Then
                Dim Ch() As String = ListChemin(i).Split(CChar(ControlChars.Cr))
                If Ch.Length > 1 Then
                    Dim mItem As New ListViewItem(Variables.Text)
                    ' Looked up from the current Variables text, which also labels the row.
                    Dim Var As MyVariable = Dij.oRs.TableSELRAZO.VariablesAttributs.Variable(Variables.Text)
                    If Dij.IsAllPoints Then
                        ' In all-points mode the value comes from the segments' lengths, not
                        ' from the variable, so it keeps its decimals.
                        mItem.SubItems.Add(Format(CDbl(Ch(0)), "0.00"))
                    ElseIf Var IsNot Nothing Then
                        ' The value is written into the table's variable so that GetFormattedValue
                        ' applies that variable's own format.
                        Var.Valeur = Ch(0)
                        mItem.SubItems.Add(Var.GetFormattedValue)
                    Else
                        ' When the name matches no table variable, the raw value text is shown.
                        mItem.SubItems.Add(Ch(0))
                    End If
                    mItem.SubItems.Add(Ch(1))
                    ListeChemin.Items.Add(mItem)
                End If
            End If
        Next
        ListeChemin.EndUpdate()
    End Sub

    Private Sub ClearListe()
        ListeChemin.BeginUpdate()
        ListeChemin.Items.Clear()
        ListeChemin.EndUpdate()
    End Sub

    ''' <summary>
    ''' Writes the list's rows, variable, distance and path, to a .selrazo table chosen in the save
    ''' dialog.
    ''' </summary>
    Private Sub ExporterListe()
        ' An empty list opens no save dialog.
        If ListeChemin.Items.Count = 0 Then Exit Sub
        Dim SV As New Selrazo.Windows.Forms.Librairies.SaveFile
        SV.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If SV.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        ' Lv and Lc become the widths of the two text columns: the longest row label and the
        ' longest path. They start at 1 so a width is never zero. Paths A-B and A-B-C-D give Lc =
        ' 7.
        Dim Lv As Integer = 1, Lc As Integer = 1
        For Each It As ListViewItem In ListeChemin.Items
            Lv = Math.Max(Lv, It.Text.Length)
            Lc = Math.Max(Lc, It.SubItems(2).Text.Length)
        Next
        Dim Vars As New MyVariables
        Vars.Add("VARIABLE", MyVariable.TypeDeVariable.C, "", LANGMESSAGES.GetStringByNumber("Colonne.Variable"), Lv)
        ' Distance is stored as a number with format 0.00, whatever format the list showed.
        Vars.Add("DISTANCE", MyVariable.TypeDeVariable.Numeric, "0.00", LANGMESSAGES.GetStringByNumber("Colonne.Distance"))
        Vars.Add("CHEMIN", MyVariable.TypeDeVariable.C, "", LANGMESSAGES.GetStringByNumber("Colonne.Path"), Lc)
        Dim Ta As New Selrazo.Data.MyTable
        Ta.NouveauFichier = SV.FileName
        Ta.InitTab(Vars)
        For Each It As ListViewItem In ListeChemin.Items
            ' The values must follow the order of the Vars.Add calls above: VARIABLE, DISTANCE,
            ' CHEMIN.
            Vars.SetValues(New String() {It.Text, It.SubItems(1).Text, It.SubItems(2).Text})
            Ta.RempliTab(Vars, False)
        Next
        ' Ends the file after the last row, then closes it.
        Ta.RempliFin()
        Ta.CloseTable()
    End Sub

    ''' <summary>
    ''' Node names are read from the NoeudA and NoeudB combo boxes. Each variable index is
    ''' IndiceVar's result shifted down by one, and SetCheminDijkstra receives it.
    ''' </summary>
    Public Sub AfficheChemin(ByVal Noeud1 As String, ByVal Noeud2 As String, ByVal VDist As String, ByVal VVit As String)
        Dim VID As Integer = Dij.oRs.TableSELRAZO.IndiceVar(VDist) - 1
        Dim VIV As Integer = Dij.oRs.TableSELRAZO.IndiceVar(VVit) - 1
        Dim MySommet As MyDijkstra.MySommet = Dij.mSommets(NoeudA.Text)
        ' A marker is moved only when the lookup yields a vertex.
        If MySommet IsNot Nothing Then
            mCC.mSelSommets.Clear()
            mCC.mSelSommets.Add(MySommet.Coordonnees)
        End If
        MySommet = Dij.mSommets(NoeudB.Text)
        If MySommet IsNot Nothing Then
            mCC.mSelSommetsDest.Clear()
            mCC.mSelSommetsDest.Add(MySommet.Coordonnees)
        End If
        mCC.P.Invalidate()

        Dim Chemin As String = Dij.SetCheminDijkstra(NoeudA.Text, NoeudB.Text, VID, VIV)
        ' Rows are added whenever the returned text is non-empty, before FlagOK is tested.
        If Chemin <> "" Then
            AddChemin(Chemin)
        End If

        If Dij.FlagOK Then
            ' Earlier map selections are cleared before the new path is marked.
            mCC.ClearSelected(True)
            ' All-points mode marks each vertex of SommetMinimum.Chemin, looked up by its key
            ' text, as a path point.
            If Dij.IsAllPoints Then
                mCC.mSelPointsChemin.Clear()
                Dim i As Integer
                For i = 0 To Dij.SommetMinimum.Chemin.Count - 1
                    MySommet = Dij.mSommets(Dij.SommetMinimum.Chemin(i).ToString)
                    mCC.mSelPointsChemin.AddSansBounds(MySommet.Coordonnees)
                Next
            Else
                ' Network mode finds each segment of the minimum path in oRs by Identifiant and
                ' selects its index there. Exit For keeps only the first match, and the search
                ' costs segments times network size.
                Dim Reseaux As MyReseaux = Dij.GetReseauxCheminMinimum
                Dim i As Integer
                For i = 0 To Reseaux.Count - 1
                    Dim Res As MyReseau = CType(Reseaux(i), MyReseau)
                    Dim j As Integer
                    For j = 0 To Dij.oRs.Count - 1
                        Dim r As MyReseau = CType(Dij.oRs(j), MyReseau)
                        If Res.Identifiant = r.Identifiant Then
                            Dij.oRs.SelectedIDs.Add(j)
                            Exit For
                        End If
                    Next
                Next
            End If

            mCC.P.Invalidate()
        Else
            MsgBox("Aucun chemin n'a été trouvé pour aller de " & NoeudA.Text & " à " & NoeudB.Text, MsgBoxStyle.Information, "Chemin le plus court")
        End If
    End Sub

    ''' <summary>
    ''' Origin-only variant: only the origin marker is moved, and nothing is done unless the origin
    ''' key exists. Rows come from the returned text; this variant does no FlagOK test and no map
    ''' highlighting.
    ''' </summary>
    Public Sub AfficheChemin(ByVal Noeud1 As String, ByVal VDist As String, ByVal VVit As String)
        Dim VID As Integer = Dij.oRs.TableSELRAZO.IndiceVar(VDist) - 1
        Dim VIV As Integer = Dij.oRs.TableSELRAZO.IndiceVar(VVit) - 1
        Dim MySommet As MyDijkstra.MySommet
        If Dij.mSommets.CleExiste(NoeudA.Text) Then
            MySommet = Dij.mSommets(NoeudA.Text)
            If MySommet IsNot Nothing Then
                mCC.mSelSommets.Clear()
                mCC.mSelSommets.Add(MySommet.Coordonnees)
            End If
            mCC.P.Invalidate()
            Dim Chemin As String = Dij.SetCheminDijkstra(NoeudA.Text, VID, VIV)
            If Chemin <> "" Then AddChemin(Chemin)
        End If
    End Sub

    ''' <summary>
    ''' Order of checks: equal nodes are refused first, so two empty boxes give the "must differ"
    ''' message. An empty destination sends the request to the origin-only overload; otherwise both
    ''' nodes must exist.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If NoeudA.Text <> NoeudB.Text Then
            If NoeudB.Text <> "" Then
                If Dij.mSommets.CleExiste(NoeudA.Text) And Dij.mSommets.CleExiste(NoeudB.Text) Then
                    Dim VName As String = Variables.Text

                    If Dij.oRs.TableSELRAZO IsNot Nothing Then
                        Dim Vars As MyVariables = Dij.oRs.TableSELRAZO.VariablesAttributs
                        ' A name that is not a table variable is still used for the computation;
                        ' here no message is shown.
                        If Vars.VariableExiste(VName) Then
                            Dim v As MyVariable = Vars.Variable(VName)
                            If MyVariable.IsTypeNumeric(v.mType) Then
                                ' The second variable is always empty from this button.
                                AfficheChemin(NoeudA.Text, NoeudB.Text, VName, String.Empty)
                            Else
                                MsgBox("Vous devez choisir une variable numérique", MsgBoxStyle.Information, "Chemin le plus court")
                            End If
                        Else
                            AfficheChemin(NoeudA.Text, NoeudB.Text, VName, String.Empty)
                        End If
                    Else
                        ' Without an attribute table no computation is attempted.
                        MsgBox("Pour pouvoir calculer un chemin le plus court, vous devez enregistrer votre table au format msh", MsgBoxStyle.Information, "Chemin le plus court")
                    End If
                Else
                    MsgBox("Le noeud " & NoeudA.Text & " ou le noeud " & NoeudB.Text & " n'existe pas.", MsgBoxStyle.Information, "Chemin le plus court")
                End If
            Else
                If Dij.mSommets.CleExiste(NoeudA.Text) Then
                    Dim VName As String = Variables.Text
                    Dim VName2 As String = String.Empty
                    If Dij.oRs.TableSELRAZO IsNot Nothing Then
                        Dim Vars As MyVariables = Dij.oRs.TableSELRAZO.VariablesAttributs
                        If Vars.VariableExiste(VName) Then
                            Dim v As MyVariable = Vars.Variable(VName)
                            If MyVariable.IsTypeNumeric(v.mType) Then
                                AfficheChemin(NoeudA.Text, VName, VName2)
                            Else
                                MsgBox("Vous devez choisir une variable numérique", MsgBoxStyle.Information, "Chemin le plus court")
                            End If
                        Else
                            ' The computation runs first, then the unknown-variable warning is
                            ' shown.
                            AfficheChemin(NoeudA.Text, VName, VName2)
                            MsgBox("La variable " & VName & " n'existe pas !", MsgBoxStyle.Information, "Chemin le plus court")
                        End If
                    Else
                        MsgBox("Pour pouvoir calculer un chemin le plus court, vous devez enregistrer votre table au format msh", MsgBoxStyle.Information, "Chemin le plus court")
                    End If
                Else
                    MsgBox("Le noeud " & NoeudA.Text & " n'existe pas.", MsgBoxStyle.Information, "Chemin le plus court")
                End If
            End If
        Else
            MsgBox("Les noeuds d'origine et de destination doivent être différents.", MsgBoxStyle.Information, "Chemin le plus court")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The display is restored by the FormClosing handler.
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ClearListe()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ExporterListe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Label editing needs the table's variables, so nothing happens without a table.
        If Dij.oRs.TableSELRAZO Is Nothing Then Return
        Dim ftLegende As New DessinEtiquettesProprietes(Dij.oRs.EtiquetteA, Dij.oRs.TableSELRAZO.VariablesAttributs)
        If ftLegende.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The network keeps a clone of the dialog's label, not the dialog's own object, which
            ' is disposed below.
            Dij.oRs.EtiquetteA = CType(ftLegende.mEtiquette.Clone, MyEtiquette)

            ' Item properties are updated before the map is redrawn, so the new label style
            ' appears.
            Dij.oRs.ChangeProprietesItems()
            Redraw()
        End If
        ftLegende.Dispose()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Dij.oRs.TableSELRAZO Is Nothing Then Return
        Dim ftLegende As New DessinEtiquettesProprietes(Dij.oRs.EtiquetteB, Dij.oRs.TableSELRAZO.VariablesAttributs)
        If ftLegende.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dij.oRs.EtiquetteB = CType(ftLegende.mEtiquette.Clone, MyEtiquette)

            Dij.oRs.ChangeProprietesItems()
            Redraw()
        End If
        ftLegende.Dispose()
    End Sub


    Private Sub NoeudA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoeudA.SelectedIndexChanged
        ' Covers change events raised before the constructor assigns Dij, for instance while
        ' InitializeComponent runs.
        If Dij IsNot Nothing Then
            Dim SommetA As MyDijkstra.MySommet = Dij.mSommets(NoeudA.Text)
            If SommetA IsNot Nothing Then
                mCC.mSelSommets.Clear()
                mCC.mSelSommets.Add(SommetA.Coordonnees)
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    Private Sub NoeudB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoeudB.SelectedIndexChanged
        If Dij IsNot Nothing Then
            Dim SommetA As MyDijkstra.MySommet = Dij.mSommets(NoeudB.Text)
            If SommetA IsNot Nothing Then
                mCC.mSelSommetsDest.Clear()
                mCC.mSelSommetsDest.Add(SommetA.Coordonnees)
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same redraw sequence as in Load and FormClosing: rebuild the networks, compose the final
    ''' bitmap, repaint the panel.
    ''' </summary>
    Private Sub Redraw()
        mCC.mCarte.RedrawReseaux(False)
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
    End Sub

End Class
End Namespace
