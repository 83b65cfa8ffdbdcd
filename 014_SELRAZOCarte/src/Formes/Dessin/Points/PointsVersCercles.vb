' Turns a point layer into a new circle layer, with each circle's radius read from a numeric
' attribute the user picks. On load, the form checks that a map and the points' attribute table
' exist, then fills the weight list. Applying builds one circle per point, with the point's
' identifier, a cloned coordinate and the point's symbol properties. It then adds the layer to the
' map under an unused name and saves it. Finally it overwrites the saved attribute file with the
' source table and redraws the map.
Namespace Formes.Dessin.Points
Public Class PointsVersCercles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mCC As CartesControl
    Private mCarte As Base.MyCartes
    Private Vs As Carte.Couches.MyVilles
    Private VAdd As Parseur.MyVariable

    ''' <summary>
    ''' When CC is Nothing, only the designer initialisation runs and every field stays unset.
    ''' </summary>
    Sub New(ByVal CC As CartesControl, Vs As Carte.Couches.MyVilles)
        MyBase.New()
        InitializeComponent()
        If CC Is Nothing Then Exit Sub
        mCC = CC
        mCarte = CC.mCarte
        Me.Vs = Vs
    End Sub

    Private Sub PointsVersCercles_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", vbInformation, "Pondération")
            Me.Close()
            Exit Sub
        End If
        If Vs.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", vbInformation, "Pondération")
            Me.Close()
            Exit Sub
        End If
        Dim Add As Boolean
        Dim Vars As Parseur.MyVariables = Vs.TableSELRAZO.VariablesAttributs
        VPoids.Items.Clear()
        Add = False
        Dim VVPoids As String = ""
        For i As Integer = 0 To Vars.Count - 1
            ' Only variables whose type is not C are offered as weights, and the first one found
            ' becomes the default selection.
            If Not Vars(i).mType = Parseur.MyVariable.TypeDeVariable.C Then
                If Not Add Then
                    VVPoids = Vars(i).Nom
                    Add = True
                End If
                VPoids.Items.Add(Vars(i).Nom)
            End If
        Next
        ' If no variable qualified, the list stays empty and the text is left unchanged.
        If Not VVPoids = "" Then VPoids.Text = VVPoids
    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        Dim NewC As New Couches.MyCercles
        NewC.SetParentCarte(mCC.mCarte)
        Dim OK As Boolean
        Dim NumCouche As Integer

        '*** Création de l'ensemble initial de cercles
        Dim NomTypeCouche As String
        Dim ChampsSelrazo() As String
        Dim V As Parseur.MyVariable
        Dim Variab As Parseur.MyVariables = Vs.TableSELRAZO.VariablesAttributs
        ' If the typed name matches no variable, the dialog stays open with no result set.
        V = Variab.Variable(VPoids.Text)
        If V Is Nothing Then Exit Sub
        ' Points are fetched by 1-based file position. Each point's record is loaded into Variab
        ' before its value is read, so the Variable lookup two steps later returns this point's
        ' weight.
        For i As Integer = 1 To Vs.Count
            Dim c As Carte.Couches.MyVille = Vs.ItemByPositionDansFichier(i)
            ChampsSelrazo = Vs.TableSELRAZO.RecupLigneTexte(c.IndexPostionDansFichier)
            Variab.SetValues(ChampsSelrazo)

            Dim newCercle As New Couches.MyCercle
            newCercle.Identifiant = c.Identifiant
            newCercle.Parent = NewC
            newCercle.Coord = c.Coord.Clone
            newCercle.GetProprietesFrom(c.Puce.mPuce.Back)
            Dim NewVal As Double = Variab.Variable(VPoids.Text).GetDouble
            If IsNumeric(NewVal) Then
                newCercle.SetRayon(NewVal)
            End If

            NewC.Add(newCercle)

        Next

        ' The spatial index is rebuilt once, after every circle has been added.
        NewC.ReBuildSpatialIndex()

        '*** Créer la couche en pdv dans la carte
        NomTypeCouche = Vs.NomCouche & "_CERCLES"
        ' Numbering starts at 1 and increases until the key is free; for example, with
        ' Villes_CERCLES1 taken, the layer becomes Villes_CERCLES2.
        NumCouche = 1
        While mCC.mCarte.mListeCouches.CleExiste(NomTypeCouche & NumCouche.ToString)
            NumCouche = NumCouche + 1
        End While
        mCC.mCarte.mListeCouches.Add(NomTypeCouche & NumCouche.ToString, NewC)

        '*** Exporter la couche en fichier msh
        OK = mCC.mCarte.mListeCouches.EnregistrerGroupeSous(NomTypeCouche & NumCouche.ToString)

        '*** Conserver la couche en mémoire sans la relire sur le disque
        If OK Then
            If NewC.TableSELRAZO IsNot Nothing Then
                ' The table is closed before the copy so its file can be overwritten. The copy
                ' gives the new layer the full source attribute set instead of what was just
                ' saved.
                NewC.TableSELRAZO.CloseTable()
                IO.File.Copy(Vs.TableSELRAZO.Fichier, NewC.TableSELRAZO.Fichier, True)

                NewC.mRayonIndex = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VPoids.Text)
                ' The layer's variables are those of the copied table, where that index points.
                NewC.Variables = New Base.Variables.MyVariables
                NewC.Variables.AddImport(Vs.TableSELRAZO.VariablesAttributs)

                'C'est OK pour la carte en cours mais il faudrait ouvrir le fichier enregistré pour que le export se 
                'fasse sur des données à jour et non en mémoire. Au prochain chargement, le fichier exporté sera 
                'lu donc les choix du widget sont en conséquence.
                NewC.DataBind(False)

                ' The progress bar is sized for the three redraw steps that follow.
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()

                NewC.ReDrawIA()
                mCC.mCarte.mListeCouches.RedrawLegende()
                mCC.mCarte.RedrawBMPFinal()

                mCC.onFinProgress()

                mCC.P.Invalidate()
            End If
        End If


        ' OK is set whether or not the save succeeded, which closes the dialog.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel closes the dialog without creating anything.
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
