Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Cercles
Imports System.Windows.Forms

Namespace Formes.Dessin.Cercles
Public Class ChoixRayonCercles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Private mCC As SELRAZO.Carte.CartesControl
    Private mCarte As MyCartes

    Private Cs As MyCercles

    'Variable de rayon. Utils si on a une seule variable de rayon
    Private VR As SELRAZO.Parseur.MyVariable

    'Array de sélection de cercles. Utils si on affecte à une sélection de cercles
    Private ArraySelection As ArrayList

    ''' <summary>
    ''' Without a selection list, Appliquer applies the variable to every circle through
    ''' SetRayonCercleVar.
    ''' </summary>
    Public Sub New(ByVal CC As SELRAZO.Carte.CartesControl, ByVal Cs As MyCercles)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        mCarte = CC.mCarte
        Me.Cs = Cs

    End Sub

    ''' <summary>
    ''' With a selection list, only the circles at the listed file positions get a new radius.
    ''' </summary>
    Public Sub New(ByVal CC As SELRAZO.Carte.CartesControl, ByVal Cs As MyCercles, ByVal ArraySelection As ArrayList)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        mCarte = CC.mCarte
        Me.Cs = Cs
        Me.ArraySelection = ArraySelection

    End Sub

    Private Sub ChoixRayonCercles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'si une couche de Cercles n'est pas sélectionnée, l'initialisation ne se réalise pas : fermer la forme
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Rayon")
            Me.Close()
            Exit Sub
        End If

        ' Without TableSELRAZO there are no attributes to list, so loading stops here before
        ' VariablesAttributs is reached.
        If Cs.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Rayon")
            Me.Close()
            Exit Sub
        End If

        Dim vars As SELRAZO.Parseur.MyVariables
        vars = Cs.TableSELRAZO.VariablesAttributs()

        Dim b As Boolean

        VPoids.Items.Clear()
        b = False
        Dim VarSel As String = ""
        ' Only numeric variables are offered. The first one becomes the default, so VPoids stays
        ' empty when there are none.
        For i As Integer = 0 To vars.Count - 1
            'chargement des champs numériques
            If SELRAZO.Parseur.MyVariable.IsTypeNumeric(vars(i).mType) Then
                If Not b Then VarSel = vars(i).Nom : b = True
                VPoids.Items.Add(vars(i).Nom)
            End If
        Next


        If VarSel <> "" Then
            VPoids.Text = VarSel
        End If

    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        Dim vars As SELRAZO.Parseur.MyVariables = Cs.TableSELRAZO.VariablesAttributs
        Dim VR As SELRAZO.Parseur.MyVariable = vars.Variable(VPoids.Text)

        If ArraySelection IsNot Nothing Then
            Dim v() As String

            Dim mCer As MyCercle
            Dim R As Double
            For ObjSel As Integer = 0 To ArraySelection.Count - 1
                ' Entries are file positions. Positions with no matching circle are skipped.
                mCer = CType(Cs.ItemByPositionDansFichier(ArraySelection(ObjSel)), MyCercle)
                If mCer IsNot Nothing Then
                    v = Cs.TaSELRAZO.RecupLigneTexte(mCer.IndexPostionDansFichier)
                    ' The shared vars is loaded with this circle's own text row, so the lookup
                    ' below returns this circle's value.
                    vars.SetValues(v)
                    R = vars.Variable(VPoids.Text).GetDouble()
                    If IsNumeric(R) Then mCer.SetRayon(R)
                End If
            Next

            ' Rebinding and redrawing happen once, after all radii are set.
            Cs.DataBind(False)

            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()

            Cs.Redraw()
            mCC.mCarte.RedrawBMPFinal()

            mCC.onFinProgress()

            mCC.P.Invalidate()

        Else
            mCC.SetRayonCercleVar(VPoids.Text)
        End If

        ' OK is returned in both branches.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
End Namespace
