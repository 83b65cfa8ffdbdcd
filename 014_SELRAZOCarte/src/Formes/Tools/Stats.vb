' Implements a tool window that lists a table's numeric attribute variables, computes descriptive
' statistics for the one the user picks, and can turn them into a statistics report on the
' selected layer. The constructor stores the map control, the selected layer and the table's
' variables, and Load fills the list. A click resolves the variable by name and AfficheStats reads
' every row, keeps the numeric cells and shows the results. VarIndexActif is the shared state that
' links the list to RafraichirStat, SetTable and report creation. SetTable swaps the table and
' reselects the same variable by name.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Formes.BaseObjets
Imports Selrazo.Carte.Formes.Dessins
Imports Selrazo.Carte.Formes.Cartographie
Imports Selrazo.Carte.Formes.Composites
Imports Selrazo.Carte.Formes.Parties
Imports Selrazo.Carte.Formes.Points
Imports Selrazo.Carte.Formes.Selection
Imports Selrazo.Carte.Formes.Tableaux
Imports Selrazo.Carte.Formes.Grilles
Imports Selrazo.Carte.Formes.Grilles.HexaTriGeo
Imports Selrazo.Carte.Formes.Themes
Imports Selrazo.Carte.Formes.Courbes
Imports Selrazo.Carte.Formes.Diagrammes
Imports Selrazo.Carte.Formes.Diagrammes.Coxcomb
Imports Selrazo.Carte.Formes.Diagrammes.RadarChart
Imports Selrazo.Carte.Formes.Diagrammes.Pie2D
Imports Selrazo.Carte.Formes.LiaisonPoints
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Index
Imports Selrazo.Utilities
Imports Selrazo.Editeur
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Data
Imports Selrazo.Parseur

Namespace Formes.Tools
Public Class Stats
	Inherits ToolWindowFactory

#Region "Variables"

	''' <summary>
	''' Holds the table's attribute variables; an index into it is also the column position in each
	''' row's text array.
	''' </summary>
	Dim Vars As New Parseur.MyVariables
	Public mTA As MyTable
	Event ChangeID(ByVal NomVar As String)
	Public mIR As IRapportable
	''' <summary>
	''' Index into Vars of the variable whose statistics are shown; -1 until one is picked, which
	''' blocks RafraichirStat and report creation.
	''' </summary>
	Public VarIndexActif As Integer = -1

#End Region

    Public Sub New(ByVal Appliform As Form, ByVal Ta As MyTable, ByVal CC As CartesControl)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Key = ToolWindowEnum.Stats
        'Add any initialization after the InitializeComponent() call
        If CC Is Nothing Then Exit Sub
        CarteControl = CC
        mIR = CarteControl.GetCoucheFactorySelected
        mTA = Ta
        If mTA IsNot Nothing Then
            Vars = mTA.VariablesAttributs()
        End If
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

#Region ""

	Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		ListeVariables()
		' IsLock is released only after the list is filled, so onMoveEnd ignores moves made before
		' the window has loaded.
		IsLock=False
	End Sub

#End Region

#Region "Detection de la variable selectionnée"
	''' <summary>
	''' Several items could be selected; each one found runs AfficheStats, so the last selected item
	''' is the one left on screen.
	''' </summary>
	Private Sub ListVar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListVar.Click
		Dim i As Integer

		For i = 0 To ListVar.Items.Count - 1
			If ListVar.Items.Item(i).Selected Then
				Dim j As Integer
				' The list shows only numeric variables, so a row's position differs from its
				' index in Vars; the index is looked up by name instead.
				j = vars.IndiceVariable(ListVar.Items.Item(i).Text)

				AfficheStats(j)
			End If
		Next
	End Sub
#End Region

#Region "Liste des variables selon les types"
	Private Sub ListeVariables()
		Dim i As Integer
		ListVar.Columns.Clear()
		ListVar.BeginUpdate()
		ListVar.Items.Clear()
		ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
		ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
		ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
		ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
		Dim ColID As String = ""
		For i = 0 To Vars.Count - 1
			Dim NvoItem As ListViewItem
			Dim Nvar As String
			Dim Typ As String
			Nvar = Vars(i).Nom
			' Non-numeric variables get no row, which is why selections are always resolved
			' through the variable name.
			If Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
				NvoItem = New ListViewItem(Nvar)
				If Nvar = ColID Then
					NvoItem.ForeColor = Color.Red
				End If
				' The type column shows the enum member name of the numeric type code.
				Typ = CType(Vars(i).mType, Parseur.MyVariable.TypeDeVariable).ToString
				NvoItem.SubItems.Add(Typ)
				NvoItem.SubItems.Add(Vars(i).mFormat)
				NvoItem.SubItems.Add(Vars(i).Label)

				ListVar.Items.Add(NvoItem).ImageIndex = 0
			End If
		Next i
		ListVar.EndUpdate()
	End Sub
#End Region

#Region "Creation et affichage des stats suivant l'attributs"

	''' <summary>
	''' Rows run from 1 to mTA.N. Only cells that IsNumeric accepts go into the sample, so empty or
	''' text cells are left out of N and of every statistic.
	''' </summary>
	Private Sub AfficheStats(ByVal Index As Integer)
		VarIndexActif = Index
        Dim Echantillon As New ArrayList
		Dim ValStat As Base.Variables.MyStat
		Dim v As Parseur.MyVariable = Vars(Index)
		Dim X As Integer
		For X = 1 To mTA.N
			Dim Exp As String() = mTA.RecupLigneTexte(X)
            If IsNumeric(Exp(Index)) Then
                Echantillon.Add(CDbl(Exp(Index)))
            End If
        Next
        ' The table is closed once every row has been read, before the statistics are computed.
        mTA.CloseTable()

        ValStat = New Base.Variables.MyStat
		ValStat.AddValue(Echantillon)
		Echantillon.Clear()

		' With a format string, every value except N uses it. Otherwise values are rounded to 6
		' decimals, e.g. 2.1234567 shows as 2.123457.
		If v.mFormat <> "" Then
			Min.Text = Format(ValStat.Min, v.mFormat)
			Max.Text = Format(ValStat.Max, v.mFormat)
			n.Text = ValStat.N.ToString
			Var.Text = Format(ValStat.Variance, v.mFormat)
			Et.Text = Format(ValStat.Std, v.mFormat)
			Moy.Text = Format(ValStat.Moyenne, v.mFormat)
			' The sum is rebuilt from mean times count, e.g. mean 2.5 over N = 4 gives 10.
			Somme.Text = Format(ValStat.Moyenne * ValStat.N, v.mFormat)
		Else
			Min.Text = Math.Round(ValStat.Min, 6).ToString
			Max.Text = Math.Round(ValStat.Max, 6).ToString
			N.Text = ValStat.N.ToString
			Var.Text = Math.Round(ValStat.Variance, 6).ToString
			Et.Text = Math.Round(ValStat.Std, 6).ToString
			Moy.Text = Math.Round(ValStat.Moyenne, 6).ToString
			Somme.Text = Math.Round(ValStat.Moyenne * ValStat.N, 6).ToString
		End If
		ValStat.Dispose()
	End Sub
#End Region

#Region "Change la table pour factory"

	''' <summary>
	''' The selected layer is read again because the table may belong to a different layer. A
	''' Nothing table closes the window, which OnFormClosing turns into a hide.
	''' </summary>
	Friend Sub SetTable(ByVal Ta As MyTable)
		mIR = CarteControl.GetCoucheFactorySelected
		mTA = Ta
        If mTA IsNot Nothing Then
            Vars = mTA.VariablesAttributs()
        Else
            Me.Close()
            Exit Sub
        End If


        ' The chosen variable is remembered by name, because its index in the new table's Vars may
        ' differ.
        Dim SelectedVariable As String
        Dim v As Parseur.MyVariable = Vars.Item(VarIndexActif)
        If v IsNot Nothing AndAlso Parseur.MyVariable.IsTypeNumeric(v.mType) Then
            SelectedVariable = v.Nom
        End If


        ListeVariables()

        ' Only a list row whose name matches is reselected and recomputed; if the new table lacks
        ' that variable, nothing is selected.
        For i As Integer = 0 To Me.ListVar.Items.Count - 1
            If SelectedVariable = ListVar.Items(i).Text Then
                ListVar.Items(i).Selected = True
                Dim j As Integer
                j = Vars.IndiceVariable(SelectedVariable)
                AfficheStats(j)
            End If
        Next

    End Sub

#End Region

#Region "ReClique sur la variable pour rafraichir"

	''' <summary>
	''' Recomputes the statistics for the current variable, for example after the table's data has
	''' changed.
	''' </summary>
	Friend Sub RafraichirStat()
		If VarIndexActif > -1 Then
			AfficheStats(VarIndexActif)
		End If
	End Sub

#End Region

#Region "Appels de la Gestion de la boîte de dialogue"

    ''' <summary>
    ''' Except on Windows shutdown or the owner closing, closing is cancelled and the window is
    ''' hidden, so the same instance is reused; its position and hidden state are saved first.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If e.CloseReason = CloseReason.WindowsShutDown OrElse e.CloseReason = CloseReason.FormOwnerClosing Then Exit Sub
        e.Cancel = True
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsLocation = Me.Location
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsVisible = False
        MyCONFIG.Save()
        Me.Visible = False
        ToolWindowFactory.onVisibilityChanged(False, ToolWindowEnum.Stats)
        CarteControl.P.Invalidate()
        CarteControl.Focus()
    End Sub

	''' <summary>
	''' Once loaded, each finished move is written to the configuration right away, so the window
	''' reopens where it was left.
	''' </summary>
	Public Overrides Sub onMoveEnd()
		If IsLock Then Exit Sub
		Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolStatsLocation = Me.Location
		MyCONFIG.Save()
	End Sub
#End Region

#Region " Création du rapport statistique "

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A report needs at least one ticked statistic and an active variable.
        If GetNbItems() <= 0 Then Exit Sub
        If VarIndexActif <= -1 Then
            Exit Sub
        Else
            Dim RS As New MyRapportStatistique
            'Set ID
            If mIR.RapportStatistiques.RapportExiste(Vars.Item(VarIndexActif).Nom) = False Then
                RS.ID = Vars.Item(VarIndexActif).Nom
            Else
                ' Finds a free ID by appending a counter, e.g. if "POP" and "POP 1" exist the
                ' report becomes "POP 2".
                Dim i As Integer = 1
                While mIR.RapportStatistiques.RapportExiste(Vars.Item(VarIndexActif).Nom & " " & i.ToString)
                    i += 1
                End While
                RS.ID = Vars.Item(VarIndexActif).Nom & " " & i.ToString
            End If

            RS.Size = GetSizeRapport()
            RS.IsHisto = False
            RS.mBackground.Interieur.Opacite = 20
            RS.mBackground.Interieur.Col1 = Color.LightGray
            RS.mBackground.Bord.IsBord = True
            RS.mBackground.Bord.Color1 = Color.Orange
            RS.Fichier = mIR.TableSELRAZO.Fichier
            RS.Var = Vars.Item(VarIndexActif).Nom
            ' Without an ID column (IDIndex = -1) the filter matches row numbers through "_N_";
            ' otherwise it matches the ID column's values. Either way the report covers only the
            ' selected features.
            If mIR.IDIndex = -1 Then
                RS.FiltreOp = "IN"
                RS.FiltreVar = "_N_"
                RS.FiltreValue = "(" & GetListeSelection() & ")"
            Else
                RS.FiltreOp = "IN"
                RS.FiltreVar = Vars.Item(mIR.IDIndex).Nom
                RS.FiltreValue = "(" & GetListeSelection() & ")"
            End If

            RS.SetStat()
            ' The title line is added only when IsTitre is ticked; its text comes from Titre.
            AddItemsToRapport(RS, If(IsTitre.Checked, Titre.Text, Nothing), GroupBox2.Controls)
            mIR.RapportStatistiques.Add(RS)
            mIR.RedrawRapports()
			CarteControl.mCarte.RedrawBMPFinal()
            CarteControl.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Gives the report one line per statistic whose check box (Cmin ... Csom in Checks) is
    ''' ticked, in the dialogs' order, under the title when there is one. Each line shows the
    ''' check box's text and the statistic in the variable's format; lines are 20 pixels apart,
    ''' as GetSizeRapport allows.
    ''' </summary>
    Friend Shared Sub AddItemsToRapport(ByVal Rapport As MyRapportStatistique, ByVal Titre As String, ByVal Checks As Control.ControlCollection)
        Dim Lignes As New List(Of String())
        If Titre IsNot Nothing Then Lignes.Add(New String() {"titre", Titre})
        ' Each pair maps a statistic ID to the name of its check box, and the array order sets the
        ' line order. A box missing from Checks casts to Nothing and is skipped.
        For Each Stat As String() In New String()() {New String() {"min", "Cmin"}, New String() {"max", "Cmax"}, New String() {"n", "Cn"}, New String() {"variance", "Cvar"}, New String() {"std", "Cstd"}, New String() {"moyenne", "Cmoy"}, New String() {"somme", "Csom"}}
            Dim Ch As CheckBox = CType(Checks(Stat(1)), CheckBox)
            If Ch IsNot Nothing AndAlso Ch.Checked Then
                ' N is a count, so its line shows the raw value instead of going through the
                ' variable's format.
                If Stat(0) = "n" Then
                    Lignes.Add(New String() {Stat(0), Ch.Text & " : &n"})
                Else
                    Lignes.Add(New String() {Stat(0), Ch.Text & " : %format(&" & Stat(0) & ",&format)"})
                End If
            End If
        Next
        For i As Integer = 0 To Lignes.Count - 1
            Dim It As New MyRapportStatistique.MyItem
            It.ID = Lignes(i)(0)
            It.MacroTexte = Lignes(i)(1)
            It.F = New Font("Arial", 8, If(It.ID = "titre", FontStyle.Bold, FontStyle.Regular))
            It.ColNom = Color.Black
            It.mBack = New Utilities.Dessin.MyBackground(False)
            It.Aligne = StringAlignment.Near
            It.Bounds = New Rectangle(0, 0, Rapport.Size.Width - 10, 16)
            ' Positions are relative to the report's centre. For a 250 x 140 report the first line
            ' sits at (-120, -60) and each next line is 20 pixels lower.
            It.Relative = New Point(5 - Rapport.Size.Width \ 2, 10 - Rapport.Size.Height \ 2 + 20 * i)
            Rapport.Items.Add(It)
        Next
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of the selected features, e.g. "3,7,12". It holds row IDs or,
    ''' with an ID column, each item's Identifiant.
    ''' </summary>
    Private Function GetListeSelection() As String
        Dim cf As MyCoucheFactory = CarteControl.GetCoucheFactorySelected
        If cf Is Nothing Then Exit Function

        Dim ids As MyRowIDArray = cf.SelectedIDs
        Dim liste As String = ""
        'Collecter les codes
        For i As Integer = 0 To ids.Count - 1
            Dim sid As String
            If mIR.IDIndex = -1 Then
                sid = ids.Item(i)
            Else
                sid = cf.item(ids.Item(i)).Identifiant
            End If

            liste &= sid & ","
        Next i
        ' Drops the trailing comma; with no selection the list stays empty.
        If liste.Length > 0 Then liste = liste.Substring(0, liste.Length - 1)
        Return liste

    End Function

    ''' <summary>
    ''' Counts every ticked CheckBox directly inside GroupBox2.
    ''' </summary>
    Private Function GetNbItems()
        Dim n As Integer = 0
        For Each Ctrl As Control In Me.GroupBox2.Controls
            If TypeOf Ctrl Is CheckBox AndAlso CType(Ctrl, CheckBox).Checked = True Then
                n += 1
            End If
        Next
        GetNbItems = n
    End Function
    Private Function GetSizeRapport() As Size
        ' The report is 250 pixels wide and 20 pixels high per line, plus four lines of margin;
        ' e.g. 3 ticked boxes give 250 x 140.
        GetSizeRapport = New Size(250, 20 * (GetNbItems() + 4))
    End Function

#End Region

End Class
End Namespace
