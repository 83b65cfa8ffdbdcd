' Weights a point layer against the zones of the open map: each point is assigned to the first
' zone whose outline contains it, and per-zone totals and counts are accumulated. The map's
' attribute table is then rewritten with one extra numeric column holding either the sum or the
' mean. Afterwards the map control is rebound and redrawn. The constructor stores the map control,
' its map and the point layer; Load then checks that all three have what weighting needs before
' Apply can run.
Imports SELRAZO.Config.Fonctions
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches

Namespace Formes.Dessin.Points
Public Class NPointsZones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control whose data panel, bindings and drawing surface are refreshed after the table is
    ''' rewritten.
    ''' </summary>
    Dim mCC As CartesControl
    Public Sub New(ByVal CC As CartesControl, ByVal Vs As MyVilles)
        ' Cet appel est requis par le Concepteur Windows Forms.
        InitializeComponent()

        ' Ajoutez du code d'initialisation après l'appel à InitializeComponent()
        mCC = CC
        mCarte = CC.mCarte
        Me.Vs = Vs
    End Sub

    ''' <summary>
    ''' Each failed precondition shows a message and closes the dialog, so Apply never runs without
    ''' a map, zones and both attribute tables.
    ''' </summary>
    Private Sub NPointsZones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        If mCC.mCarte.Count = 0 Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        If mCC.mCarte.TaSELRAZO Is Nothing Then
            MsgBox("Le fond de carte Cynorel ne possède pas de table d'attributs.", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        If Vs.TaSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        'Identification des variables numériques
        Dim VS_ As MyVariables = Vs.TaSELRAZO.VariablesAttributs
        VPoids.Items.Clear()
        Dim VPoidsOK As Boolean = False
        Dim fl As String = ""
        ' Only numeric point variables are offered as weights; the first one found becomes the
        ' default selection.
        For i = 0 To VS_.Count - 1
            If MyVariable.IsTypeNumeric(VS_(i).mType) Then
                If VPoidsOK = False Then
                    Dim s As String = VS_(i).Nom
                    fl = s
                    VPoidsOK = True
                End If
                VPoids.Items.Add(VS_(i).Nom)
            End If
        Next
        If fl <> "" Then VPoids.Text = fl

    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' Both tables are keyed by zone number from 1 to the map's count. TP holds the summed
        ' weights and TN holds the number of points per zone.
        Dim TP As New Hashtable
        Dim TN As New Hashtable
        For i = 1 To mCarte.Count
            TP.Add(i, 0)
            TN.Add(i, 0)
        Next

        Dim Vs_ As MyVariables = Vs.TaSELRAZO.VariablesAttributs
        Dim V As MyVariable = Vs_.Variable(VPoids.Text)

        ' The weight variable must exist unless counting by number. Without it, weighting
        ' stops with this message.
        If V IsNot Nothing OrElse BY_N.Checked Then
            Vs.SetParentCarte(mCarte)
            For i = 0 To Vs.Count - 1
                Dim P As MyVille = Vs(i)
                Dim ss() As String = Vs.TaSELRAZO.RecupLigneTexte(P.IndexPostionDansFichier)
                ' Loads this point's attribute row into the variables, so GetDouble below reads
                ' this point's own value.
                Vs_.SetValues(ss)

                Dim v_ As Double
                ' Counting by number gives each point weight 1, so the sum becomes a point count.
                ' Sum and mean read the same value here; they only differ when the column is
                ' written.
                If BY_N.Checked Then
                    v_ = 1.0
                ElseIf BY_Var.Checked Then
                    If Somme.Checked Then
                        v_ = Vs_.Variable(VPoids.Text).GetDouble
                    ElseIf Moyenne.Checked Then
                        v_ = Vs_.Variable(VPoids.Text).GetDouble
                    End If
                End If

                'Pos Spatiale du Point
                Dim Pos As MyTriPoint = P.GetPosition
                ' The quad-tree narrows the search to candidate zones, and the exact test is done
                ' on each zone's drawing paths.
                Dim al As List(Of IQuadObject) = mCarte.TreeQuadIndex.Query(Pos)

                For Each ab In al
                    Dim C As MyCarte = mCarte(ab.Row)

                    Dim Chemin() As Drawing2D.GraphicsPath = C.GetPath()
                    For j = 0 To Chemin.Length - 1
                        If Chemin(j).IsVisible(Pos.ToPointF) Then
                            TP(C.IndexPostionDansFichier) = TP(C.IndexPostionDansFichier) + v_
                            TN(C.IndexPostionDansFichier) = TN(C.IndexPostionDansFichier) + 1
                            ' Jumping to the outer loop stops at the first matching path, so a
                            ' point lying in overlapping zones is credited to one zone only.
                            GoTo SK
                        End If
                    Next

                Next


SK:
            Next
        Else
            MsgBox("La variable " & VPoids.Text & " n'existe pas.", MsgBoxStyle.Information, "Pondération")
            Exit Sub
        End If

        'Ajout de la variable à la table Cynorel
        Dim MTT As MyTable = New MyTable
        ' Rows are written to a temporary table first, because the original file is still being
        ' read row by row.
        MTT.NouveauFichier = GetFreeFile("TEMP", "_TempPondere", "selrazo")
        Vs_ = mCarte.TaSELRAZO.VariablesAttributs
        ' An empty name defaults to COMPTE_POINTS, and a name already in use is replaced by a free
        ' one.
        If NomVar.Text = "" Then NomVar.Text = "COMPTE_POINTS"
        If Vs_.VariableExiste(NomVar.Text) Then
            'Choix du nom
            NomVar.Text = Vs_.GetFreeName(NomVar.Text)

        End If

        Dim Nom As String = NomVar.Text
        Vs_.Add(Nom, MyVariable.TypeDeVariable.Numeric, "0.0", "Comptage de points de la couche " & Vs.NomCouche)
        MTT.InitTab(Vs_)

        'Entregistrement du nouveau fichier
        For j = 1 To mCarte.TaSELRAZO.N
            Dim V__ As String() = mCarte.TaSELRAZO.RecupLigneTexte(j)
            ' Grows the row by one cell for the new column; a 4-field row becomes 5 fields with
            ' index 4 free.
            ReDim Preserve V__(V__.Length)

            ' A zone with no points leaves the new cell unset. Example: weights 2, 4 and 9 give
            ' TP=15 and TN=3, so Sum writes 15 and Mean writes 5.
            If Somme.Checked Then
                If TN(j) > 0 Then V__(V__.Length - 1) = TP(j)
            ElseIf Moyenne.Checked Then
                If TN(j) > 0 Then
                    Dim val As Double = TP(j) / TN(j)
                    V__(V__.Length - 1) = val
                End If
            End If
            Vs_.SetValues(V__)

            MTT.RempliTab(Vs_, False)
        Next
        MTT.RempliFin()
        ' Both tables are closed before the copy, because the temporary file replaces the original
        ' file on disk.
        mCarte.TaSELRAZO.CloseTable()
        MTT.CloseTable()

        IO.File.Copy(MTT.Fichier, mCarte.TaSELRAZO.Fichier, True)
        IO.File.Delete(MTT.Fichier)

        mCarte.TaSELRAZO.Fichier = mCarte.TaSELRAZO.Fichier
        ' The rewritten file is reopened and rebound, and the new column is selected before the
        ' interior, contours, legend and final bitmap are redrawn.
        mCC.mDC.OuvreDonnees(mCarte.TaSELRAZO.Fichier)
        mCC.mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
        mCC.DataBind(False)
        mCC.DCBind()
        mCC.SetValeurVar(NomVar.Text)

        mCC.mCarte.RedrawInterieur()
        mCC.mCarte.RedrawContours()
        mCC.mCarte.RedrawLegende()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()


        DialogResult = DialogResult.OK

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Variable chosen through the add-variable dialog.
    ''' </summary>
    Dim VAdd As MyVariable

    ''' <summary>
    ''' Lets the user name the new column in a dialog; the chosen name fills NomVar.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim V As MyVariables = mCarte.TaSELRAZO.VariablesAttributs
        Dim D As New SELRAZO.Data.AjouterVariable(V, False)
        If D.ShowDialog = DialogResult.OK Then
            NomVar.Text = D.Nom.Text
            VAdd = V.Variable(NomVar.Text)

        End If

    End Sub

    ''' <summary>
    ''' Counting by number needs no weight variable, so its label and list are hidden.
    ''' </summary>
    Private Sub BY_N_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_N.CheckedChanged
        If BY_N.Checked Then
            LVPoids.Visible = False
            VPoids.Visible = False
        End If
    End Sub

    Private Sub BY_Var_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_Var.CheckedChanged
        If BY_Var.Checked = True Then
            LVPoids.Visible = True
            VPoids.Visible = True
        End If
    End Sub


End Class
End Namespace
