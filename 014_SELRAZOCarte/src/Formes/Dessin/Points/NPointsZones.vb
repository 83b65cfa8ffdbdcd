' Counts or weights the points of a point layer that fall inside each polygon of a chosen map or
' polygon layer, then writes the result as a new numeric column of that layer's table. On load,
' the form lists the target layers and the numeric variables of the point table. On apply,
' IsValide resolves the target into ActivePolygones. Each point is tested against the quadtree
' candidates of that target, and its value is accumulated per polygon. The target table is then
' rewritten with the extra column, and the control is rebound to it.
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches
Imports System.Drawing.Drawing2D
Imports Selrazo.Data
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports System.IO

Namespace Formes.Dessin.Points
Public Class NPointsZones
    Inherits MyToolBoxStyle
    Private mCC As CartesControl
    Dim mCarte As MyCartes
    Dim Vs As MyVilles
    Private VAdd As MyVariable
    ''' <summary>
    ''' Target layer, set only by IsValide and read by Appliquer_Click; it holds either the whole
    ''' map or one polygon layer.
    ''' </summary>
    Private ActivePolygones As ICoucheMSH


    Public Sub New(ByVal CC As CartesControl, ByVal Vs As MyVilles)
        InitializeComponent()
        If CC IsNot Nothing Then
            mCC = CC
            mCarte = CC.mCarte
            Me.Vs = Vs
        End If
    End Sub

    Private Sub NPointsZones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both checks close the form before any list is filled, because the later steps read the
        ' map and the point table without further null checks.
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If
        If Vs.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If
        ListePolysCibles.Items.Clear()
        ' Targets are listed as "CARTE" for the base map and "POLYGONES.<key>" for each polygon
        ' layer; IsValide depends on this exact prefix to find the layer again.
        If mCC.mCarte.Count > 0 Then
            ListePolysCibles.Items.Add("CARTE")
        End If
        Dim poly As DictionaryEntry
        For Each poly In mCC.mCarte.Polygones
            ListePolysCibles.Items.Add("POLYGONES." + poly.Key)
        Next
        If ListePolysCibles.Items.Count = 0 Then
            MsgBox("Vous devez d'abord ouvrir une couche de polygônes (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
        End If

        Dim Vars As MyVariables = Vs.TableSELRAZO.VariablesAttributs
        Dim i As Integer
        Dim flag As Boolean
        Dim Firstfound As String
        VPoids.Items.Clear()
        flag = False
        Firstfound = ""
        ' Only numeric variables can act as weights, and the first one found becomes the default
        ' selection.
        For i = 0 To Vars.Count - 1
            If MyVariable.IsTypeNumeric(Vars.Item(i).mType) Then
                If Not flag Then
                    Firstfound = Vars.Item(i).Nom
                    flag = True
                End If
                VPoids.Items.Add(Vars.Item(i).Nom)
            End If
        Next
        If Firstfound <> "" Then
            VPoids.Text = Firstfound
        End If
        ' Called once by hand so that the weight controls are hidden when counting by number is
        ' the initial choice.
        BY_N_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Function IsValide() As Boolean
        If ListePolysCibles.Text <> "" Then
            If ListePolysCibles.Text <> "CARTE" Then
                Dim Clef As String = ListePolysCibles.Text
                ' The prefix "POLYGONES." is 10 characters long, so a choice like
                ' "POLYGONES.Communes" becomes the key "Communes".
                If Clef.StartsWith("POLYGONES.") Then
                    Clef = Clef.Remove(0, 10)
                End If
                If Not mCarte.mListeCouches.CleExiste(Clef) Then
                    MsgBox("Les polygônes choisis n'existent pas ou ne sont pas ouverts.", MsgBoxStyle.Information, "Saisie invalide")
                    Return False
                Else
                    ActivePolygones = mCC.mCarte.mListeCouches.Item(Clef)
                End If
            Else
                ActivePolygones = mCC.mCarte
            End If
        End If
        ' An empty selection leaves ActivePolygones as it was, so a target resolved by an earlier
        ' click can still be used here.
        If ActivePolygones Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Private Sub Appliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If Not IsValide() Then Exit Sub
        ' stat holds the summed value and Factory holds the number of points, both keyed by
        ' polygon id from 1 to the layer count.
        Dim stat As New Hashtable
        Dim parent As MyCoucheFactory
        Dim Factory As New Hashtable
        ' These layer resources are opened before the loop and closed on both the success path and
        ' the error path below.
        ActivePolygones.OpenPTS()
        ActivePolygones.OpenPTSItems()
        parent = ActivePolygones

        'REM  ON INITIALISE STAT AVEC LES IDs
        For z = 1 To parent.Count
            stat.Add(z, 0)
            Factory.Add(z, 0)
        Next

        Dim vars As MyVariables = Vs.TableSELRAZO.VariablesAttributs
        Dim i As Integer

        ' Unless counting by number, VPoids must name an existing variable. Otherwise the message
        ' below is shown and nothing is written.
        Dim VarToAdd As MyVariable = vars.Variable(VPoids.Text)
        If VarToAdd IsNot Nothing OrElse BY_N.Checked Then
            Dim Ligne() As String
            Vs.SetParentCarte(mCarte)
            For i = 0 To Vs.Count - 1
                Dim ville As MyVille = Vs.Item(i)
                ' Loads the point's own attribute row into vars, so that GetDouble returns this
                ' point's weight.
                Ligne = Vs.TableSELRAZO.RecupLigneTexte(ville.IndexPostionDansFichier)
                vars.SetValues(Ligne)

                Dim Valeur As Double
                ' By number, each point adds 1, so the sum becomes a point count; Somme and
                ' Moyenne both read the same weight and differ only when the column is written.
                If BY_N.Checked Then
                    Valeur = 1
                ElseIf BY_Var.Checked Then
                    If Somme.Checked Then
                        Valeur = vars.Variable(VPoids.Text).GetDouble
                    ElseIf Moyenne.Checked Then
                        Valeur = vars.Variable(VPoids.Text).GetDouble
                    End If
                End If
                Dim TriPoint As MyTriPoint = ville.GetPosition
                ' The quadtree returns only candidate polygons whose bounds may contain the point;
                ' the exact test is done below with IsVisible.
                Dim Cel As List(Of IQuadObject) = parent.TreeQuadIndex.Query(TriPoint)
                Dim Row As Integer
                Dim Pathes() As GraphicsPath
                Dim Posch As Integer
                For Row = 0 To Cel.Count - 1
                    Posch = -1
                    ' Posch stays -1 when the candidate entity is missing, and such a candidate is
                    ' then skipped.
                    If parent.TypeParent = Fonctions.TypeDeParent.Carte Then
                        Dim entite As MyCarte = mCarte.Item(Cel.Item(Row).Row)
                        If entite IsNot Nothing Then
                            Pathes = entite.GetPath
                            Posch = entite.IndexPostionDansFichier 'ligne de la table dans le fichier - peut correspondre à la première ligne de la table en mémoire.
                        End If
                    ElseIf parent.TypeParent = Fonctions.TypeDeParent.Polygone Then
                        Dim entite As MyPolygone = CType(parent, MyPolygones).Item(Cel.Item(Row).Row)
                        If entite IsNot Nothing Then
                            Pathes = entite.GetPath
                            Posch = entite.IndexPostionDansFichier
                        End If
                    End If
                    If Posch > -1 Then

                        'REM    Sous chaque poly
                        Dim sp As Integer
                        For sp = 0 To Pathes.Length - 1
                            ' A polygon can have several paths, and the point is counted once at
                            ' the first path that contains it.
                            If Pathes(sp).IsVisible(TriPoint.ToPointF) Then
                                stat.Item(Posch) = stat.Item(Posch) + Valeur
                                Factory.Item(Posch) = Factory.Item(Posch) + 1
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
        Else
            MsgBox("La variable " & VPoids.Text & " n'existe pas.", MsgBoxStyle.Information, "Pondération")
            ActivePolygones.ClosePTSItems()
            ActivePolygones.ClosePTS()
            Exit Sub
        End If

        ActivePolygones.ClosePTSItems()
        ActivePolygones.ClosePTS()

        Dim MyTable As New MyTable
        ' The new table is built in a temporary file and then copied over the target table,
        ' because the target is read row by row while the new table is written.
        MyTable.NouveauFichier = GetFreeFile("TEMP", "_TempPondere", "selrazo")
        vars = parent.TableSELRAZO.VariablesAttributs()
        Dim Nom As String
        If NomVar.Text = "" Then
            NomVar.Text = "COMPTE_POINTS"
        End If
        ' A name already in the table is replaced by the one GetFreeName returns, so an existing
        ' column is never overwritten.
        If vars.VariableExiste(NomVar.Text) Then
            NomVar.Text = vars.GetFreeName(NomVar.Text)
        End If
        Nom = NomVar.Text
        vars.Add(Nom, MyVariable.TypeDeVariable.Numeric, "0.0", "Comptage de points de la couche " & Vs.NomCouche)
        MyTable.InitTab(vars)

        Dim LigneTable() As String

        ' Table rows are read from 1 to N and matched to stat and Factory by that same index.
        For i = 1 To parent.TableSELRAZO.N

            LigneTable = parent.TableSELRAZO.RecupLigneTexte(i)
            ' Grows the row by one slot: a 5-value row (indices 0 to 4) gets index 5, which
            ' receives the new column.
            ReDim Preserve LigneTable(LigneTable.Length)

            If Somme.Checked Then
                ' Polygons that received no point leave the new slot unset rather than writing 0.
                If Factory(i) > 0 Then
                    LigneTable(LigneTable.Length - 1) = stat(i)
                End If
            ElseIf Moyenne.Checked Then
                If Factory(i) > 0 Then
                    ' Average weight, for example 3 points with a summed weight of 12 give 4.
                    Dim val As Double = stat(i) / Factory(i)
                    LigneTable(LigneTable.Length - 1) = val
                End If
            End If

            vars.SetValues(LigneTable)
            MyTable.RempliTab(vars, False)

        Next

        MyTable.RempliFin()
        ' Both tables are closed before the file copy so that neither file is still held open.
        parent.TableSELRAZO.CloseTable()
        MyTable.CloseTable()
        File.Copy(MyTable.Fichier, parent.TableSELRAZO.Fichier, True)
        File.Delete(MyTable.Fichier)

        parent.TableSELRAZO.Fichier = parent.TableSELRAZO.Fichier
        ' Reopens the rewritten file and points the data panel at the map or at the named polygon
        ' layer, so that the new column appears after rebinding.
        mCC.mDC.OuvreDonnees(parent.TableSELRAZO.Fichier)
        If parent.TypeParent = Fonctions.TypeDeParent.Carte Then
            mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString()
        Else
            mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString()
            mCC.mPanelDC.NomGroupe.Text = parent.NomCouche
        End If
        mCC.DataBind(False)
        mCC.DCBind()
        ' Makes the new column the active variable of the layer once the data has been rebound.
        parent.SetValeurVar(NomVar.Text, True, True)
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Setting DialogResult closes the form when it is shown modally.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Vs As MyVariables = mCarte.TableSELRAZO.VariablesAttributs()
        Dim addVar As New AjouterVariable(Vs, False)
        If addVar.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            NomVar.Text = addVar.Nom.Text
            VAdd = Vs.Variable(NomVar.Text)
        End If
    End Sub

    Private Sub BY_N_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_N.CheckedChanged
        ' Each radio handler only reacts when its own button becomes checked, and together the two
        ' handlers toggle the weight controls.
        If BY_N.Checked Then
            LVPoids.Visible = False
            VPoids.Visible = False
        End If
    End Sub

    Private Sub BY_Var_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_Var.CheckedChanged
        If BY_Var.Checked Then
            LVPoids.Visible = True
            VPoids.Visible = True
        End If
    End Sub

End Class
End Namespace
