' Lets the user pick columns from a table explorer and feed them to ten statistical procedure
' panels, then hands the active panel's generated code to the caller. Each panel raises request
' events such as GetVar, GetIndi, GetDate or GetClasse. The form answers each request from the
' current selection in TableDrop1.ListVar, passing it back through the panel's matching Set
' method. Most handlers also copy the explorer's library and table names into the panel's mLib and
' mFile. On confirmation, the caption of the selected tab decides which panel's GetSyntaxe
' supplies the code, which is then raised through Compile and optionally AffichePGM.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Graph
Public Class AssistSTAT
    ''' <summary>
    ''' Carries the generated code to the owner; raised only from Button2_Click and only when the
    ''' code is non-empty.
    ''' </summary>
    Public Event Compile(ByVal Code As String)
    ''' <summary>
    ''' Raised right after Compile, with the same code, and only when CheckBox2 is checked.
    ''' </summary>
    Public Event AffichePGM(ByVal Code As String)

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

#Region "Bouton"

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult on a modally shown form closes it, and Cancel tells the caller that
        ' no code was produced.
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

    Private Sub AssistGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the explorer on load, so ListVar has items to select when the panels start asking
        ' for variables.
        TableDrop1.Init_Explorateur()
    End Sub

#Region "Events"
    '1. Analyse Factorielle en Composante Principales
    Private Sub StatACP1_GetVar() Handles StatACP1.GetVar
        ' Ind counts the selected items, and because it is a Short the count is limited to 32767.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ' The array grows by one slot per selected item and keeps the earlier entries, so
                ' selections at rows 0, 2 and 5 give a three-element array in list order.
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        ' Tb stays Nothing when no item is selected; SetVar is then skipped and the panel keeps
        ' whatever variables it already had.
        If Not IsNothing(Tb) Then
            StatACP1.SetVar(Tb)
        End If
        ' The library and table are copied even when nothing was selected, so the panel always
        ' points at the table currently shown in the explorer.
        SetLibAndTableACP()
    End Sub

    Private Sub StatACP1_GetInd() Handles StatACP1.GetIndi
        ' Only the first selected item is passed, so if items A and C are both selected, SetIndi
        ' receives A.
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatACP1.SetIndi(itm.Text)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each panel has its own copy of this helper; all of them read the same two explorer text
    ''' fields.
    ''' </summary>
    Private Sub SetLibAndTableACP()
        StatACP1.mLib = TableDrop1.NomLib.Text
        StatACP1.mFile = TableDrop1.NomTab.Text
    End Sub

    '2. Analyse Factorielle Discriminante
    Private Sub StatAFD1_GetVar() Handles StatAFD1.GetVar
        ' Same multi-selection gathering as the ACP handler, sent to the discriminant analysis
        ' panel.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatAFD1.SetVar(Tb)
        End If
        SetLibAndTableAFD()
    End Sub

    Private Sub StatAFD1_GetInd() Handles StatAFD1.GetIndi
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatAFD1.SetIndi(itm.Text)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The class variable follows the same first-selected-item rule as the individual variable.
    ''' </summary>
    Private Sub StatAFD1_GetClasse() Handles StatAFD1.GetClasse
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatAFD1.SetClasse(itm.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTableAFD()
        StatAFD1.mLib = TableDrop1.NomLib.Text
        StatAFD1.mFile = TableDrop1.NomTab.Text
    End Sub

    '3. Analyse Factorielle des Correspondances
    Private Sub StatAFC1_GetVar() Handles StatAFC1.GetVar
        ' Same multi-selection gathering, sent to the correspondence analysis panel.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatAFC1.SetVar(Tb)
        End If
        SetLibAndTableAFC()
    End Sub

    Private Sub StatAFC1_GetInd() Handles StatAFC1.GetIndi
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatAFC1.SetIndi(itm.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTableAFC()
        StatAFC1.mLib = TableDrop1.NomLib.Text
        StatAFC1.mFile = TableDrop1.NomTab.Text
    End Sub

    '4. Régression
    Private Sub StatREG1_GetVar() Handles StatREG1.GetVar
        ' The regression panel receives the multi-selection twice over: once through GetVar here
        ' and once through GetModal, each filling a separate list.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatREG1.SetVar(Tb)
        End If
        SetLibAndTableREG()
    End Sub
    ''' <summary>
    ''' Uses the same growing-array pattern, but the result goes to SetModal instead of SetVar;
    ''' library and table are refreshed as well.
    ''' </summary>
    Private Sub StatREG1_GetModal() Handles StatREG1.GetModal
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatREG1.SetModal(Tb)
        End If
        SetLibAndTableREG()
    End Sub

    Private Sub StatREG1_GetInd() Handles StatREG1.GetIndi
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatREG1.SetIndi(itm.Text)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The regression target takes only the first selected item, like the individual variable.
    ''' </summary>
    Private Sub StatREG1_GetREG() Handles StatREG1.GetReg
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatREG1.SetReg(itm.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTableREG()
        StatREG1.mLib = TableDrop1.NomLib.Text
        StatREG1.mFile = TableDrop1.NomTab.Text
    End Sub

    '5. Statistiques Descriptives
    Private Sub StatDESC1_GetVar() Handles StatDESC1.GetVar
        ' Descriptive statistics takes two multi-selections, variables here and classes in GetCla,
        ' both built the same way.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatDESC1.SetVar(Tb)
        End If
        SetLibAndTableDESC()
    End Sub
    ''' <summary>
    ''' An empty selection leaves the class list untouched but still refreshes the library and
    ''' table.
    ''' </summary>
    Private Sub StatDESC1_GetCla() Handles StatDESC1.GetCla
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatDESC1.SetCla(Tb)
        End If
        SetLibAndTableDESC()
    End Sub

    Private Sub SetLibAndTableDESC()
        StatDESC1.mLib = TableDrop1.NomLib.Text
        StatDESC1.mFile = TableDrop1.NomTab.Text
    End Sub

    '6. Statistiques Corrélations
    Private Sub StatCORR1_GetVar() Handles StatCORR1.GetVar
        ' The correlation panel only requests variables; it has no single-item request.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatCORR1.SetVar(Tb)
        End If
        SetLibAndTableCORR()
    End Sub

    Private Sub SetLibAndTableCORR()
        StatCORR1.mLib = TableDrop1.NomLib.Text
        StatCORR1.mFile = TableDrop1.NomTab.Text
    End Sub

    '7. Statistiques Fréquences
    Private Sub StatFREQ1_GetVar() Handles StatFREQ1.GetVar
        ' The frequency panel likewise only requests a list of variables.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatFREQ1.SetVar(Tb)
        End If
        SetLibAndTableFREQ()
    End Sub

    Private Sub SetLibAndTableFREQ()
        StatFREQ1.mLib = TableDrop1.NomLib.Text
        StatFREQ1.mFile = TableDrop1.NomTab.Text
    End Sub

    '8. Correction des variations saisonnières
    Private Sub StatCVS1_GetVar() Handles StatCVS1.GetVar
        ' The seasonal adjustment panel takes a variable list here and a single date column in the
        ' GetDate handler below.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatCVS1.SetVar(Tb)
        End If
        SetLibAndTableCVS()
    End Sub

    ''' <summary>
    ''' Despite its name, this handles GetDate and passes the first selected item as the date
    ''' column.
    ''' </summary>
    Private Sub StatCVS1_GetInd() Handles StatCVS1.GetDate
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatCVS1.SetDate(itm.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTableCVS()
        StatCVS1.mLib = TableDrop1.NomLib.Text
        StatCVS1.mFile = TableDrop1.NomTab.Text
    End Sub

    '9. Prévisions
    Private Sub StatPREV1_GetVar() Handles StatPREV1.GetVar
        ' The forecasting panel follows the same pattern as the seasonal adjustment panel: a
        ' variable list plus one date column.
        Dim Ind As Short = 0
        Dim Tb() As String
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                ReDim Preserve Tb(Ind)
                Tb(Ind) = itm.Text
                Ind = Ind + 1
            End If
        Next
        If Not IsNothing(Tb) Then
            StatPREV1.SetVar(Tb)
        End If
        SetLibAndTablePREV()
    End Sub

    ''' <summary>
    ''' Handles GetDate, so only the first selected item becomes the date.
    ''' </summary>
    Private Sub StatPREV1_GetInd() Handles StatPREV1.GetDate
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatPREV1.SetDate(itm.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTablePREV()
        StatPREV1.mLib = TableDrop1.NomLib.Text
        StatPREV1.mFile = TableDrop1.NomTab.Text
    End Sub

    '10. Echantillons
    Private Sub StatECH1_GetInd() Handles StatECH1.GetIndi
        ' Unlike the other single-item handlers, there is no Exit For, so SetIndi is called once
        ' per selected item in list order. Each call also passes the whole table from GetTable and
        ' reassigns mLib and mFile. With no selection, nothing is called and the library and table
        ' are not copied.
        For Each itm As ListViewItem In TableDrop1.ListVar.Items
            If itm.Selected Then
                StatECH1.SetIndi(TableDrop1.GetTable, itm.Text)
                SetLibAndTableECH()
            End If
        Next
    End Sub

    Private Sub SetLibAndTableECH()
        StatECH1.mLib = TableDrop1.NomLib.Text
        StatECH1.mFile = TableDrop1.NomTab.Text
    End Sub

#End Region
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim mCode As String = ""
        ' The panel is chosen by matching the tab's caption text, so renaming a tab stops it from
        ' matching. An unmatched caption leaves mCode empty and leads to the warning below. The
        ' "Séries Chronologiques" tab maps to the forecasting panel.
        Select Case TabControl1.SelectedTab.Text
            Case "ACP"
                mCode = StatACP1.GetSyntaxe
            Case "AFC"
                mCode = StatAFC1.GetSyntaxe
            Case "AFD"
                mCode = StatAFD1.GetSyntaxe
            Case "Régression"
                mCode = StatREG1.GetSyntaxe
            Case "Descriptives"
                mCode = StatDESC1.GetSyntaxe
            Case "Fréquences"
                mCode = StatFREQ1.GetSyntaxe
            Case "Corrélations"
                mCode = StatCORR1.GetSyntaxe
            Case "Séries Chronologiques"
                mCode = StatPREV1.GetSyntaxe
            Case "Echantillons"
                mCode = StatECH1.GetSyntaxe
            Case "CVS"
                mCode = StatCVS1.GetSyntaxe
        End Select
        ' Empty code shows the warning keyed "Data.23" and leaves the dialog open so the user can
        ' complete the panel.
        If mCode <> "" Then
            RaiseEvent Compile(mCode)
            If CheckBox2.Checked Then RaiseEvent AffichePGM(mCode)
            ' Setting OK closes the form only after the events have been raised, so their handlers
            ' run while the dialog is still open.
            Me.DialogResult = DialogResult.OK
        Else
            LANGMESSAGES.GetAvertissement("Data.23")
        End If
    End Sub
End Class
