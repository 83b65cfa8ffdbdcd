' Lists a table's numeric attribute variables in a floating tool window, shows descriptive
' statistics for the variable the user clicks, and can add those statistics to the selected layer
' as a report. The constructor and SetTable capture the table and the layer; ListeVariables fills
' the list. A click maps the row's name back to a variable index and passes it to AfficheStats,
' which reads the table rows and fills the result labels. VarIndexActif keeps the last shown
' variable for RafraichirStat, SetTable and the report button, and the report's filter comes from
' the map's current selection.
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Formes.Base

Namespace Formes.Variables
Public Class StatsSelection
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Stays an empty collection when the form is built without a table.
    ''' </summary>
    Private Vars As New Parseur.MyVariables
    Public mTA As MyTable
    Public Event ChangeID(ByVal NomVar As String)
    Public mCC As CartesControl
    Public mIR As IRapportable
    ''' <summary>
    ''' -1 means no statistics have been shown yet; RafraichirStat and the report button test for
    ''' it.
    ''' </summary>
    Public VarIndexActif As Integer = -1

    Public Sub New(ByVal Appliform As System.Windows.Forms.Form, ByVal Ta As MyTable, ByVal CC As CartesControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.mCC = CC
        Me.mIR = mCC.GetCoucheFactorySelected
        Me.mTA = Ta
        If Me.mTA IsNot Nothing Then
            Vars = Me.mTA.VariablesAttributs
        End If
        ' TopMost plus Owner keep the tool window above the application form.
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub
    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListeVariables()
    End Sub

    ''' <summary>
    ''' Every selected row is processed in turn, so with several selected the last one stays
    ''' displayed and recorded in VarIndexActif.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        Dim i As Integer
        Dim Index As Integer
        Dim Nom As String
        For i = 0 To ListVar.Items.Count - 1
            If ListVar.Items(i).Selected Then
                Nom = ListVar.Items(i).Text
                ' The index is used both in Vars and as the column position in the row arrays read
                ' by AfficheStats, so variable order must match column order.
                Index = Vars.IndiceVariable(Nom)
                AfficheStats(Index)
            End If
        Next
    End Sub

    Private Sub ListeVariables()
        Dim i As Integer
        Dim VarTitre As String
        Dim item1 As ListViewItem
        Dim PreviousVar As String = ""

        ' Columns are cleared and rebuilt on each call, so a refresh from SetTable does not add
        ' duplicate columns.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()

        ListVar.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        ListVar.Columns.Add("Type", 50, HorizontalAlignment.Left)
        ListVar.Columns.Add("Format", 50, HorizontalAlignment.Left)
        ListVar.Columns.Add("Label", 150, HorizontalAlignment.Left)

        For i = 0 To Vars.Count - 1
            VarTitre = Vars(i).Nom
            ' Only numeric variables are listed, so list positions differ from Vars indices and
            ' names are used to map back.
            If Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
                item1 = New ListViewItem(VarTitre)

                If VarTitre = PreviousVar Then
                    item1.ForeColor = Color.Red
                End If

                Dim strType As String = Vars(i).mType.ToString
                item1.SubItems.Add(strType)
                item1.SubItems.Add(Vars(i).mFormat)
                item1.SubItems.Add(Vars(i).Label)

                ListVar.Items.Add(item1).ImageIndex = 0
            End If
        Next

        ListVar.EndUpdate()

    End Sub

    ''' <summary>
    ''' Gathers the variable's numeric values from every row, computes the statistics through
    ''' MyStat, then writes them to the labels.
    ''' </summary>
    Private Sub AfficheStats(ByVal Index As Integer)
        Dim mStat As MyStat
        Dim Donnees As New ArrayList

        VarIndexActif = Index

        Dim v As Parseur.MyVariable = Vars(Index)

        For i As Integer = 1 To Me.mTA.N
            Dim strparse() As String = mTA.RecupLigneTexte(i)
            ' Blank or text cells are skipped, so N counts only numeric values: 10 rows with 2
            ' blanks give N = 8.
            If IsNumeric(strparse(Index)) Then
                Donnees.Add(CDbl(strparse(Index)))
            End If
        Next

        Me.mTA.CloseTable()

        mStat = New MyStat
        mStat.AddValue(Donnees)
        Donnees.Clear()

        ' A variable with a format pattern is shown through it; otherwise values are rounded to 6
        ' decimals.
        If v.mFormat <> "" Then
            Me.Min.Text = Format(mStat.Min, v.mFormat)
            Me.Max.Text = Format(mStat.Max, v.mFormat)
            Me.N.Text = mStat.N.ToString
            Me.Var.Text = Format(mStat.Variance, v.mFormat)
            Me.Et.Text = Format(mStat.Std, v.mFormat)
            Me.Moy.Text = Format(mStat.Moyenne, v.mFormat)
            ' The sum is derived as mean times count: a mean of 2.5 over N = 4 shows 10.
            Me.Somme.Text = Format(mStat.Moyenne * mStat.N, v.mFormat)
        Else
            Me.Min.Text = Math.Round(mStat.Min, 6).ToString
            Me.Max.Text = Math.Round(mStat.Max, 6).ToString
            Me.N.Text = mStat.N.ToString
            Me.Var.Text = Math.Round(mStat.Variance, 6).ToString
            Me.Et.Text = Math.Round(mStat.Std, 6).ToString
            Me.Moy.Text = Math.Round(mStat.Moyenne, 6).ToString
            Me.Somme.Text = Math.Round(mStat.Moyenne * mStat.N, 6).ToString
        End If

        mStat.Dispose()
    End Sub
    ''' <summary>
    ''' Rebinds the form to another table and reselects the previously active variable by name when
    ''' the new table still lists it.
    ''' </summary>
    Friend Sub SetTable(ByVal Ta As MyTable)
        Me.mIR = mCC.GetCoucheFactorySelected
        Me.mTA = Ta

        If Me.mTA IsNot Nothing Then
            Vars = Me.mTA.VariablesAttributs
        Else
            ' With no table the window is hidden through the close handler and nothing else runs.
            Button2_Click(Nothing, Nothing)
            Exit Sub
        End If

        Dim VarActive As String

        ' The old active index is applied to the new table's variables; a name is kept only when
        ' that variable is numeric.
        Dim Var As Parseur.MyVariable = Vars(VarIndexActif)
        If Var IsNot Nothing Then
            If Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                VarActive = Var.Nom
            End If
        End If

        ListeVariables()

        For i As Integer = 0 To Me.ListVar.Items.Count - 1
            If VarActive = Me.ListVar.Items(i).Text Then
                Me.ListVar.Items(i).Selected = True
                Dim Index As Integer = Vars.IndiceVariable(VarActive)
                AfficheStats(Index)
            End If
        Next
    End Sub
    Friend Sub RafraichirStat()
        If VarIndexActif > -1 Then
            AfficheStats(VarIndexActif)
        End If
    End Sub
    ''' <summary>
    ''' Hides the window instead of closing it so it can be shown again, and repaints the map panel.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Visible = False
        mCC.P.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A report needs at least one checked statistic and an active variable.
        If GetNbItems() > 0 AndAlso VarIndexActif > -1 Then

            Dim Rapport As New MyRapportStatistique

            If mIR.RapportStatistiques.RapportExiste(Vars(VarIndexActif).Nom) = False Then
                Rapport.ID = Vars(Me.VarIndexActif).Nom
            Else
                Dim i As Integer = 1
                ' Finds the first free suffix: if "POP" and "POP 1" exist, the ID becomes "POP 2".
                While mIR.RapportStatistiques.RapportExiste(Vars(Me.VarIndexActif).Nom & " " & i.ToString)
                    i += 1
                End While
                Rapport.ID = Vars(Me.VarIndexActif).Nom & " " & i.ToString
            End If
            Rapport.Size = GetSizeRapport()
            Rapport.IsHisto = False
            Rapport.mBackground.Interieur.Opacite = 20
            Rapport.mBackground.Interieur.Col1 = Color.LightGray
            Rapport.mBackground.Bord.IsBord = True
            Rapport.mBackground.Bord.Color1 = Color.Orange
            Rapport.Fichier = mIR.TableSELRAZO.Fichier
            Rapport.Var = Vars(Me.VarIndexActif).Nom

            ' Without an ID variable the filter matches file row indices through "_N_"; otherwise
            ' it matches values of the ID variable. Both produce a list such as "(3,7,12)".
            If mIR.IDIndex = -1 Then
                Rapport.FiltreOp = "IN"
                Rapport.FiltreVar = "_N_"
                Rapport.FiltreValue = "(" & Me.GetListeSelection & ")"
            Else
                Rapport.FiltreOp = "IN"
                Rapport.FiltreVar = Vars(mIR.IDIndex).Nom
                Rapport.FiltreValue = "(" & Me.GetListeSelection & ")"
            End If

            ' Statistics are computed before the chosen items are attached and the report is
            ' added, then the layer reports and the final map bitmap are redrawn.
            Rapport.SetStat()

            AddItemsToRapport(Rapport)

            mIR.RapportStatistiques.Add(Rapport)

            mIR.RedrawRapports()

            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Joins the selected file indices or IDs, matching the filter chosen in the report button,
    ''' into a comma-separated string.
    ''' </summary>
    Private Function GetListeSelection() As String
        Dim Liste As String = ""

        Dim array1 As ArrayList
        If mIR.IDIndex = -1 Then
            array1 = mCC.GetArrayFichierIndexSelection
        Else
            array1 = mCC.GetArrayIDSelection
        End If
        If array1 Is Nothing Then
            '1- il n'y a pas de polygones sélectionnés
            Return ""
        End If

        For i As Integer = 0 To array1.Count - 1
            Liste &= CType(array1(i), String) & ","
        Next

        ' Drops the trailing comma left by the loop.
        Liste = Liste.Substring(0, Liste.Length - 1)

        Return Liste
    End Function
    Private Sub AddItemsToRapport(ByVal Rapport As MyRapportStatistique)
        ' The title is passed only when its checkbox is ticked.
        Tools.Stats.AddItemsToRapport(Rapport, If(IsTitre.Checked, Titre.Text, Nothing), GroupBox2.Controls)
    End Sub
    Private Function GetNbItems()
        Dim mC As Control
        Dim Count As Integer = 0
        ' Only checkboxes placed directly in GroupBox2 are counted.
        For Each mC In Me.GroupBox2.Controls
            If TypeOf (mC) Is CheckBox Then
                Dim ch As CheckBox = CType(mC, CheckBox)
                If ch.Checked Then
                    Count += 1
                End If
            End If
        Next
        Return Count
    End Function
    Private Function GetSizeRapport() As Size
        ' Height allows 20 pixels per checked item plus four extra rows: 3 items give 250 x 140.
        Dim Size1 As New Size(250, 20 * (GetNbItems() + 4))
        Return Size1
    End Function
End Class
End Namespace
