''' <summary>
''' Constitue une boite de dialogue d'assistance graphique.
''' </summary>
Public Class AssistGraph
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Raised with the generated code when the user launches a diagram; it always fires before
    ''' AffichePGM, and both events receive the same string.
    ''' </summary>
    Public Event Compile(ByVal Code As String)

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Disposing closes the dialog without raising Compile or AffichePGM, so nothing generated
        ' here reaches the caller.
        Me.Dispose()
    End Sub

    Private Sub AssistGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every TableDrop is set up before any diagram is used. The handlers below pair TableDrop1
        ' with DiagBatons1, TableDrop2 with DiagSerie1 and TableDrop3 with DiagNuage1; each
        ' diagram's requests read only its own table's list.
        TableDrop1.Init_Explorateur()
        TableDrop2.Init_Explorateur()
        TableDrop3.Init_Explorateur()
        TableDrop4.Init_Explorateur()

        ' The diagrams are initialised after the tables, so any variable requests they raise can
        ' be answered from tables that are already set up.
        DiagBatons1.Init()
        DiagSerie1.Init()
        DiagNuage1.Init()
        DiagFonc1.Init()
    End Sub

    '-------------------- >>> Evènements liés à l'onglet 1 ------------------------
    'Méthode appelée à l'initialisation du DiagBatons1.VarOrdo
    Private Sub DiagBatons2_GetVarOrdo() Handles DiagBatons1.GetVarOrdo
        ' temp starts as Nothing and grows by one slot for each selected item, so the selected
        ' names keep their list order. For example, with items A, B and C where A and C are
        ' selected, temp becomes {"A","C"} and i ends at 2.
        Dim i As Short = 0
        Dim temp() As String

        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                ' ReDim Preserve copies the existing entries into the larger array, so earlier
                ' names are kept as each new one is added.
                ReDim Preserve temp(i)
                temp(i) = item.Text
                i += 1
            End If

        Next

        ' If no item is selected, temp stays Nothing and SetVarOrdo is skipped, leaving whatever
        ' ordinate variables the diagram already held.
        If Not IsNothing(temp) Then
            DiagBatons1.SetVarOrdo(temp)
        End If

        ' The library and table names are copied on every ordinate request, even when nothing is
        ' selected. This handler is the only place in the tab that sets them, so the other
        ' variable handlers rely on it having run.
        SetLibAndTableBaton()

    End Sub

    'Méthode appelée à l'initialisation du DiagBatons1.VarAbscisse
    Private Sub DiagBatons2_GetVarAbscisse() Handles DiagBatons1.GetVarAbscisse

        ' Only the first selected item in list order is passed on; further selections are ignored.
        ' If nothing is selected, no setter is called. The other single-variable handlers below
        ' follow the same pattern.
        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                DiagBatons1.SetVarAbscisse(item.Text)
                Exit Sub
            End If
        Next

    End Sub

    'Méthode appelée à l'initialisation du DiagBatons1.VarGroupe
    Private Sub DiagBatons2_GetVarGroupe() Handles DiagBatons1.GetVarGroupe

        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                DiagBatons1.SetVarGroupe(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagBatons1.VarLab
    Private Sub DiagBatons1_GetVarLab() Handles DiagBatons1.GetVarLab

        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                DiagBatons1.SetVarLab(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagBatons1.VarLabX
    Private Sub DiagBatons1_GetVarLabX() Handles DiagBatons1.GetVarLabX

        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                DiagBatons1.SetVarLabX(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagBatons1.VarLabY
    Private Sub DiagBatons1_GetVarLabY() Handles DiagBatons1.GetVarLabY

        For Each item As ListViewItem In TableDrop1.ListVar.Items
            If item.Selected Then
                DiagBatons1.SetVarLabY(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode permettant le renseignement des membres Lib et Table
    Private Sub SetLibAndTableBaton()
        ' mLib takes the library name and mFile takes the table name as currently typed in
        ' TableDrop1, read at the moment of the call.
        DiagBatons1.mLib = TableDrop1.NomLib.Text
        DiagBatons1.mFile = TableDrop1.NomTab.Text
    End Sub
    '-------------------- <<< Evènements liés à l'onglet 1 ------------------------

    '-------------------- >>> Evènements liés à l'onglet 2 ------------------------
    'Méthode appelée à l'initialisation du DiagSerie1.VarOrdo
    Private Sub DiagSerie1_GetVarOrdo() Handles DiagSerie1.GetVarOrdo
        ' Works the same way as the tab 1 ordinate handler, but gathers the selected names from
        ' TableDrop2 for DiagSerie1.
        Dim i As Short = 0
        Dim temp() As String

        For Each item As ListViewItem In TableDrop2.ListVar.Items
            If item.Selected Then
                ReDim Preserve temp(i)
                temp(i) = item.Text
                i += 1
            End If

        Next

        ' With no selection, DiagSerie1 keeps its previous ordinates, but the library and table
        ' names are still refreshed just after.
        If Not IsNothing(temp) Then
            DiagSerie1.SetVarOrdo(temp)
        End If

        SetLibAndTableSerie()

    End Sub

    'Méthode appelée à l'initialisation du DiagSerie1.VarAbscisse
    Private Sub DiagSerie1_GetVarAbscisse() Handles DiagSerie1.GetVarAbscisse

        For Each item As ListViewItem In TableDrop2.ListVar.Items
            If item.Selected Then
                DiagSerie1.SetVarAbscisse(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagSerie1.VarLab
    Private Sub DiagSerie1_GetVarLab() Handles DiagSerie1.GetVarLab

        For Each item As ListViewItem In TableDrop2.ListVar.Items
            If item.Selected Then
                DiagSerie1.SetVarLab(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagSerie1.VarLabX
    Private Sub DiagSerie1_GetVarLabX() Handles DiagSerie1.GetVarLabX

        For Each item As ListViewItem In TableDrop2.ListVar.Items
            If item.Selected Then
                DiagSerie1.SetVarLabX(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagSerie1.VarLabY
    Private Sub DiagSerie1_GetVarLabY() Handles DiagSerie1.GetVarLabY

        For Each item As ListViewItem In TableDrop2.ListVar.Items
            If item.Selected Then
                DiagSerie1.SetVarLabY(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode permettant le renseignement des membres Lib et Table
    Private Sub SetLibAndTableSerie()
        DiagSerie1.mLib = TableDrop2.NomLib.Text
        DiagSerie1.mFile = TableDrop2.NomTab.Text
    End Sub
    '-------------------- <<< Evènements liés à l'onglet 2 ------------------------

    '-------------------- >>> Evènements liés à l'onglet 3 ------------------------
    'Méthode appelée à l'initialisation du DiagNuage1.VarOrdo
    Private Sub DiagNuage1_GetVarOrdo() Handles DiagNuage1.GetVarOrdo
        ' Same gathering of every selected name, in list order, this time from TableDrop3 for
        ' DiagNuage1.
        Dim i As Short = 0
        Dim temp() As String

        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                ReDim Preserve temp(i)
                temp(i) = item.Text
                i += 1
            End If

        Next

        If Not IsNothing(temp) Then
            DiagNuage1.SetVarOrdo(temp)
        End If

        SetLibAndTableNuage()

    End Sub

    'Méthode appelée à l'initialisation du DiagNuage1.VarAbscisse
    Private Sub DiagNuage1_GetVarAbscisse() Handles DiagNuage1.GetVarAbscisse

        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                DiagNuage1.SetVarAbscisse(item.Text)
                Exit Sub
            End If
        Next

    End Sub

    'Méthode appelée à l'initialisation du DiagNuage1.VarRayon
    Private Sub DiagNuage1_GetVarRayon() Handles DiagNuage1.GetVarRayon

        ' The radius variable is the first selected item of TableDrop3. With no selection,
        ' DiagNuage1 keeps whatever radius variable it already had.
        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                DiagNuage1.SetVarRayon(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagNuage1.VarLab
    Private Sub DiagNuage1_GetVarLab() Handles DiagNuage1.GetVarLab

        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                DiagNuage1.SetVarLab(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagNuage1.VarLabX
    Private Sub DiagNuage1_GetVarLabX() Handles DiagNuage1.GetVarLabX

        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                DiagNuage1.SetVarLabX(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode appelée à l'initialisation du DiagNuage1.VarLabY
    Private Sub DiagNuage1_GetVarLabY() Handles DiagNuage1.GetVarLabY

        For Each item As ListViewItem In TableDrop3.ListVar.Items
            If item.Selected Then
                DiagNuage1.SetVarLabY(item.Text)
                Exit Sub
            End If
        Next

    End Sub
    'Méthode permettant le renseignement des membres Lib et Table
    Private Sub SetLibAndTableNuage()
        DiagNuage1.mLib = TableDrop3.NomLib.Text
        DiagNuage1.mFile = TableDrop3.NomTab.Text
    End Sub
    '-------------------- <<< Evènements liés à l'onglet 3 ------------------------

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click 'Lancer
        ' An empty string signals that no code was produced; it decides below whether events are
        ' raised or a message is shown.
        Dim Syntaxe As String = ""

        ' The pages are tested in index order, and the first page reporting Visible decides which
        ' diagram builds the code; in a TabControl, that is the page currently shown.
        If TabControl1.TabPages(0).Visible Then  'Diag Bâtons
            Syntaxe = DiagBatons1.GetSyntaxe()
        ElseIf TabControl1.TabPages(1).Visible Then  'Nuage
            Syntaxe = DiagNuage1.GetSyntaxe()
        ElseIf TabControl1.TabPages(2).Visible Then  'Serie
            Syntaxe = DiagSerie1.GetSyntaxe()
        ElseIf TabControl1.TabPages(3).Visible Then  'Camembert

        ElseIf TabControl1.TabPages(4).Visible Then  'Fonc
            Syntaxe = DiagFonc1.GetSyntaxe()
        End If

        ' Any non-empty syntax counts as success; the generated text is not checked here beyond
        ' being non-empty.
        If Syntaxe <> "" Then

            ' Compile runs before AffichePGM, so a subscriber to AffichePGM sees the code only
            ' after compilation handlers have returned.
            RaiseEvent Compile(Syntaxe)
            RaiseEvent AffichePGM(Syntaxe)

            ' The dialog is disposed only after both events return. When no code is produced it
            ' stays open, so the user can change the selection and try again.
            Me.Dispose()
        Else
            ' Reached when the chosen diagram's GetSyntaxe returned an empty string, or when no
            ' diagram produced any code.
            MsgBox("Aucun code n'a été généré !")
        End If

    End Sub

    ''' <summary>
    ''' Carries the same code string as Compile and is raised right after it, letting a second
    ''' listener display the generated program.
    ''' </summary>
    Public Event AffichePGM(ByVal Code As String)

End Class
