' Sets circle radii from a numeric attribute chosen in a list: on load the list is filled from the
' attribute variables of the layer's table, and the OK button applies the chosen attribute. With a
' selection passed to the second constructor, each selected circle gets the value read from its
' own attribute row and the map is redrawn here; without one, the attribute name is handed to the
' map control's SetRayonCercleVar. Both paths then close the dialog with OK.
Namespace Formes.Dessin.Cercles
Public Class ChoixRayonCercles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCC As CartesControl
    Private mCarte As Selrazo.Carte.Base.MyCartes
    Private Cs As Selrazo.Carte.Couches.MyCercles
    Private VR As Selrazo.Parseur.MyVariable
    Private ArraySelection As ArrayList

    Public Sub New(ByVal CC As CartesControl, ByVal Cs As Selrazo.Carte.Couches.MyCercles)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC Is Nothing = False Then
            mCC = CC
            mCarte = CC.mCarte
            Me.Cs = Cs
        End If
    End Sub

    ''' <summary>
    ''' Same as the first constructor but also keeps the selection, which switches the OK button to
    ''' per-circle mode.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Cs As Selrazo.Carte.Couches.MyCercles, ByVal ArraySelection As ArrayList)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC Is Nothing = False Then
            mCC = CC
            mCarte = CC.mCarte
            Me.Cs = Cs
            Me.ArraySelection = ArraySelection
        End If
    End Sub

#Region " Fonctions Personnelles "

#End Region


#Region " Liaison avec le controle "

    ''' <summary>
    ''' Both checks close the form before the list is filled, since the attributes come from
    ''' Cs.TableSELRAZO.
    ''' </summary>
    Private Sub ChoixRayonCercles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Rayon")
            Me.Close()
            Exit Sub
        End If
        If Cs.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Rayon")
            Me.Close()
            Exit Sub
        End If
        Dim lVarsR As Selrazo.Parseur.MyVariables = Cs.TableSELRAZO.VariablesAttributs
        VPoids.Items.Clear()

        ' Only numeric variables are listed, and the first one becomes the default text; for
        ' variables A (text), B and C (numeric), the list holds B and C and shows B, while with no
        ' numeric variable Str stays empty and the text is left as it was.
        Dim TobeSet As Boolean = False
        Dim Str As String = ""
        For k As Integer = 0 To lVarsR.Count - 1
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(lVarsR(k).mType) Then
                If TobeSet = False Then
                    Str = lVarsR(k).Nom
                    TobeSet = True
                End If
                VPoids.Items.Add(lVarsR(k).Nom)

            End If
        Next
        If Str <> "" Then VPoids.Text = Str

    End Sub

#End Region


    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        Dim MonVal As Double
        Dim LignesAttributs() As String
        Dim monCercle As Selrazo.Carte.Couches.MyCercle
        Dim VR As Selrazo.Parseur.MyVariable
        Dim lVarsR As Selrazo.Parseur.MyVariables = Cs.TableSELRAZO.VariablesAttributs
        VR = lVarsR.Variable(VPoids.Text)


        If Me.ArraySelection Is Nothing = False Then
            ' An attribute name that matches no variable returns before DialogResult is set, so
            ' the dialog stays open.
            If VR Is Nothing Then Exit Sub
            For k As Integer = 0 To ArraySelection.Count - 1
                ' Selection entries are positions in the file; a position that yields no circle is
                ' skipped.
                monCercle = Cs.ItemByPositionDansFichier(ArraySelection(k))
                If monCercle Is Nothing = False Then
                    LignesAttributs = Cs.TableSELRAZO.RecupLigneTexte(monCercle.IndexPostionDansFichier)
                    ' lVarsR is shared across the loop: SetValues loads this circle's attribute
                    ' row, so the read below returns this circle's value, not the previous one's.
                    lVarsR.SetValues(LignesAttributs)

                    MonVal = lVarsR.Variable(VPoids.Text).GetDouble


                    If IsNumeric(MonVal) Then monCercle.SetRayon(MonVal)
                End If
            Next
            ' Rebinding and redrawing run once after all radii are set, with the layer and map
            ' bitmap redraws wrapped between the start and end of the progress bar.
            Cs.DataBind(False)
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            Cs.ReDrawIA()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        Else

            mCC.SetRayonCercleVar(VPoids.Text)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class

End Namespace
