Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Cercles

Namespace Formes.Dessin.Points
''' <summary>
''' A partir d'un groupe de points , construit ou rempli une couche de cercles resident dans la memoire a partir des points du groupe courant
''' La couche de Cercles est vide au depart et la grandeur de leur rayon est ponderee par un champ numerique du groupe de points
''' </summary>
''' <remarks></remarks>
Public Class PointsVersCercles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Dim mCC As CartesControl
    Dim mCarte As SELRAZO.Carte.Base.MyCartes
    Dim Vs As MyVilles
    Dim VAdd As SELRAZO.Parseur.MyVariable

    Public Sub New(ByVal CC As CartesControl, ByVal Vs As MyVilles)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCC = CC
        mCarte = CC.mCarte
        Me.Vs = Vs
    End Sub

    Private Sub PointsVersCercles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim l As SELRAZO.Parseur.MyVariables
        Dim maj As Boolean
        Dim c As String

        'init les labels avec aucun choix
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If
        If Vs.TaSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        'Vue Ville
        l = Vs.TaSELRAZO.VariablesAttributs
        VPoids.Items.Clear()
        maj = False
        c = ""
        For i As Integer = 0 To l.Count - 1
            If Parseur.MyVariable.IsTypeNumeric(l.Item(i).mType) Then
                If Not maj Then
                    c = l.Item(i).Nom
                    maj = True
                End If
                VPoids.Items.Add(l.Item(i).Nom)
            End If
        Next
        ' Preselects the first numeric attribute; with none, the list stays empty.
        If c <> "" Then VPoids.Text = c
    End Sub
    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        Dim v As MyVille
        Dim c As MyCercle
        Dim cs As New MyCercles
        Dim l As SELRAZO.Parseur.MyVariables
        Dim nom As String
        Dim vsplit() As String
        Dim poids As SELRAZO.Parseur.MyVariable

        Dim r As Integer
        Dim Val As Double

        cs.SetParentCarte(mCC.mCarte)

        'On recup l'index de la table de variables des attributs 
        l = Vs.TaSELRAZO.VariablesAttributs
        poids = l.Variable(VPoids.Text)
        If poids Is Nothing Then Exit Sub

        ' Positions in the file are 1-based, from 1 to Count.
        For I As Integer = 1 To Vs.Count
            v = Vs.ItemByPositionDansFichier(I)

            vsplit = Vs.TaSELRAZO.RecupLigneTexte(v.IndexPostionDansFichier)

            l.SetValues(vsplit)

            c = New MyCercle
            c.ID = v.ID
            c.oP = cs
            c.Coord = v.Coord.Clone
            c.mBack.GetProprietesFromBackground(v.Puce.mPuce.mBack)

            Val = l.Variable(VPoids.Text).GetDouble
            If IsNumeric(Val) Then
                c.SetRayon(Val)
            End If

            cs.Add(c)
        Next
        cs.ReBuildSpatialIndex()

        nom = Vs.NomCouche & "_CERCLES"
        r = 1
        ' Finds the first unused layer name with a numeric suffix starting at 1, e.g.
        ' "Villes_CERCLES1", then "Villes_CERCLES2" if the first is taken.
        While mCC.mCarte.mCercles.CleExiste(nom & r.ToString)
            r += 1
        End While
        mCC.mCarte.mCercles.Add(nom & r.ToString, cs)

        If mCC.mCarte.mCercles.EnregistrerGroupeSous(nom & r.ToString) Then
            If Not cs.TableSELRAZO Is Nothing Then
                ' The circles' table is closed before the points' file overwrites its file, then
                ' DataBind reloads it.
                cs.TableSELRAZO.CloseTable()
                'copie du msh
                IO.File.Copy(Vs.TableSELRAZO.Fichier, cs.TableSELRAZO.Fichier, True)
                ' The index is looked up in the points' table because the circles' file is now a
                ' copy of it.
                cs.mRayonIndex = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VPoids.Text)
                cs.DataBind(False)

                ' Three steps, matching the three redraw calls below.
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                cs.Redraw()
                mCC.mCarte.mCercles.RedrawLegende()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
        End If
        ' OK is returned even when saving the layer fails.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    'Fermeture de la bote de dialogue
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
