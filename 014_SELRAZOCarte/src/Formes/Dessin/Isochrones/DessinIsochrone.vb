' Dialog that edits the settings of an isochrone layer held in mIso, which is set from Iso.Clone,
' while the caller reads the result back through the Friend field mIso. Load fills the point-layer
' list and the target list, then preselects entries whose source files match the paths stored in
' mIso. Choosing a point layer refills the list of numeric weight variables. OK runs IsValide,
' which writes each field into mIso as it checks it, and closes with OK only when every check
' passes.
Imports VB = Microsoft.VisualBasic
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Isochrones
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches.Urbain


Namespace Formes.Dessin.Isochrones
Public Class DessinIsochrone
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend mIso As MyIsochrone 'Couche sur lequel on travaille
    Dim oC As SELRAZO.Carte.Base.MyCartes

    Private IsLock As Boolean = True

    Public Sub New(ByVal Iso As MyIsochrone)
        MyBase.New()

        'Cet appel est requis par le concepteur
        InitializeComponent()
        If Iso IsNot Nothing Then
            mIso = Iso.Clone
            oC = mIso.Oc
        End If
        'Ajoutez tout code d'initialisation après l'appel à InitializeComponent

    End Sub

    Private Sub DessinIsochrone_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ListeVilles.Items.Clear()
        IsPolysCible.Checked = mIso.IsPolysCible
        IsDistance.Checked = mIso.IsDistance
        For Each oDe As DictionaryEntry In oC.Points
            ListeVilles.Items.Add(oDe.Key)
        Next

        ListePolysCibles.Items.Clear()
        ' "CARTE" (the map itself) is offered as a target only when the map holds elements.
        If oC.Count > 0 Then ListePolysCibles.Items.Add("CARTE")

        For Each oD As DictionaryEntry In oC.Polygones
            ListePolysCibles.Items.Add("POLYGONES." & oD.Key)
        Next


        ' With nothing to target, the target option cannot stay checked.
        If ListePolysCibles.Items.Count = 0 Then IsPolysCible.Checked = False

        ' Paths are compared without regard to case. A matching polygon layer in the loop below
        ' runs later and overrides "CARTE", so the last match wins.
        If oC.FichierSourceMSH IsNot Nothing AndAlso oC.FichierSourceMSH.ToUpper = mIso.FichierPolysCibles.ToUpper Then
            ListePolysCibles.Text = "CARTE"
        End If

        For Each oDv As DictionaryEntry In oC.Polygones
            Dim ocpoly As MyPolygones = oDv.Value
            If ocpoly.FichierSourceMSH.ToUpper = mIso.FichierPolysCibles.ToUpper Then
                ListePolysCibles.Text = "POLYGONES." & ocpoly.NomCouche
            End If
        Next


        ' The point layer is preselected before ListeVars.Text is set, so the weight variable is
        ' restored after the layer choice has been made.
        For Each oDv As DictionaryEntry In oC.Points
            Dim ocvil As MyVilles = oDv.Value
            If ocvil.FichierSourceMSH.ToUpper = mIso.FichierPoints.ToUpper Then
                ListeVilles.Text = CType(ocvil, MyVilles).NomCouche
            End If
        Next
        ListeVars.Text = mIso.VarPoids
        ' Weighting counts as enabled only when a weight variable name is stored.
        IsPoids.Checked = mIso.VarPoids <> ""
        FichierSortie.Text = mIso.FichierPolygones
        Bornes.Text = mIso.Bornes
        InitListeSchemasCouleurs(mIso.mSchema)
        IsLock = False
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim MySaveFile As New SaveFile
        MySaveFile.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        MySaveFile.IsValideNameCouche = True
        If MySaveFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Keeps the name returned by Get_Librairie_Dot_Nom_FromFile for the chosen file, not
            ' the raw path.
            FichierSortie.Text = Get_Librairie_Dot_Nom_FromFile(MySaveFile.FileName)
        End If
    End Sub


    Private Sub ListeVilles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListeVilles.SelectedIndexChanged
        ' Looks up the layer by its displayed key. An unknown key leaves the variable list empty.
        Dim VO As MyVilles = oC.Points.Item(ListeVilles.Text)
        ListeVars.Items.Clear()
        If VO Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To VO.TableSELRAZO.VariablesAttributs.Count - 1
            Dim VAR As MyVariable = CType(VO.TableSELRAZO.VariablesAttributs.Item(i), MyVariable)
            ' Only numeric attributes are offered, since they serve as weights.
            If MyVariable.IsTypeNumeric(VAR.mType) = True Then ListeVars.Items.Add(CType(VAR, MyVariable).Nom)
        Next
    End Sub

#Region "Configurations affichages"

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim Strs As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim Image As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Strs, Image, Defaut)
    End Sub


#End Region

    ''' <summary>
    ''' Fields are copied into mIso as each check passes. A later failure therefore leaves the
    ''' earlier fields already updated. Paths that end in Exit Function return the default False.
    ''' </summary>
    Private Function IsValide() As Boolean

        'Control du champ des points
        If Not oC.mListeCouches.CleExiste(ListeVilles.Text) Then
            MsgBox("Les points choisis n'existent pas ou ne sont pas ouverts.", MsgBoxStyle.Information, "Saisie invalide")
            Return False
        Else
            mIso.mSchema = SchCoul.Text
            mIso.IsDistance = IsDistance.Checked
            mIso.FichierPoints = oC.mListeCouches.Item(ListeVilles.Text).FichierSourceMSH
        End If

        'Control du champ des polygones ciblés
        If ListePolysCibles.Text <> "" Then

            Dim NomCouche As String
            If ListePolysCibles.Text = "CARTE" Then
                mIso.FichierPolysCibles = oC.FichierSourceMSH
            Else
                NomCouche = ListePolysCibles.Text
                ' Strips the 10-character "POLYGONES." prefix, so "POLYGONES.Communes" becomes the
                ' layer key "Communes".
                If NomCouche.StartsWith("POLYGONES.") Then NomCouche = NomCouche.Remove(0, 10)
                If Not oC.mListeCouches.CleExiste(NomCouche) Then
                    MsgBox("Les polygônes choisis n'existent pas ou ne sont pas ouverts.", MsgBoxStyle.Information, "Saisie invalide")
                    Return False
                Else
                    mIso.FichierPolysCibles = oC.mListeCouches.Item(NomCouche).FichierSourceMSH
                End If
            End If
            ' The checkbox is kept only when a target was chosen; otherwise targeting is forced
            ' off below.
            mIso.IsPolysCible = IsPolysCible.Checked
        Else
            mIso.IsPolysCible = False
        End If


        'Variable de poids
        If IsPoids.Checked = True AndAlso ListeVars.Text <> "" Then
            ' An unknown weight variable fails validation without showing a message.
            If Not oC.mListeCouches.Item(ListeVilles.Text).TableSELRAZO.VariablesAttributs.VariableExiste(ListeVars.Text) Then Return False
            mIso.VarPoids = ListeVars.Text
        Else
            mIso.VarPoids = ""
        End If

        'Control des bornes
        If Bornes.Text = "" Then
            MsgBox("Vous devez saisir les bornes des isochrones en minutes de temps de parcours.", MsgBoxStyle.Information, "Saisie invalide")
            Exit Function
        End If
        mIso.Bornes = Bornes.Text
        ' For example, "10;20;30" splits into three bounds. "10;;20" or a trailing ";" yields an
        ' empty part, which IsNumeric rejects.
        Dim TabBornes() As String = mIso.Bornes.Split(New Char() {";"c})
        Dim i As Integer
        For i = 0 To TabBornes.Length - 1
            If Not IsNumeric(TabBornes(i)) Then
                MsgBox("Les bornes doivent être numériques séparées pas des "";"".", MsgBoxStyle.Information, "Saisie invalide")
                Exit Function
            End If
        Next

        'Controle du champ du fichier de sortie
        If FichierSortie.Text = "" And mIso.IsPolysCible = False Then
            MsgBox("Vous devez spécifier un fichier de sortie.", MsgBoxStyle.Information, "Saisie invalide")
            Exit Function
        End If
        mIso.FichierPolygones = FichierSortie.Text
        Return True
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' On failure the dialog stays open so the entry can be corrected.
        If IsValide() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(sender As Object, e As EventArgs) Handles Fermer.Click
        ' Cancel does not undo fields that an earlier failed validation already wrote into mIso.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
