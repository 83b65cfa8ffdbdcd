' Dialog for editing the settings of an isochrone computation held in a MyIsochrone copy. Load
' fills the point and network lists from the keys of oC.mVilles and oC.mReseaux, selects the
' entries whose source file matches the copy, and copies its other settings into the controls.
' Choosing a point layer refills the weighting variable list with that layer's numeric attributes.
' The OK button runs IsValide, which checks the entries and writes them back into the copy, and
' only a full pass closes the dialog with OK; the close button returns Cancel.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Drawing
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Isochrones
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Imports System.Xml.XPath
Imports System.Collections
Imports SELRAZO.Windows.Forms
#End Region

Namespace Formes.Dessin.Isochrones
Public Class DessinIsochrone
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

#Region "Déclarations"
    ''' <summary>
    ''' Working copy edited by the dialog; a caller reads the chosen settings from it once the
    ''' dialog returns OK.
    ''' </summary>
    Friend mIso As SELRAZO.Carte.Couches.Isochrones.MyIsochrone
    ''' <summary>
    ''' Cleared at the end of Load, after every control has been filled from mIso.
    ''' </summary>
    Dim IsLock As Boolean = True
#End Region

#Region "Constructeur"
    Public Sub New(ByVal Iso As SELRAZO.Carte.Couches.Isochrones.MyIsochrone)
        InitializeComponent()
        ' Edits go to the object that Clone returns, so IsValide never writes into Iso itself.
        mIso = Iso.Clone()
        oC = mIso.Oc
    End Sub

#End Region


#Region "Load"

    Private Sub DessinIsochrone_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ListeVilles.Items.Clear()
        For Each DictionaryObj As DictionaryEntry In oC.mVilles
            'Nom de la ville
            Dim Obj As DictionaryEntry = DictionaryObj
            'Nom de la table ville
            ListeVilles.Items.Add(Obj.Key)
        Next

        ListeReseaux.Items.Clear()
        For Each DictionaryObj As DictionaryEntry In oC.mReseaux
            'Nom du reseau
            Dim Obj As DictionaryEntry = DictionaryObj
            'Nom de la table réseau
            ListeReseaux.Items.Add(Obj.Key)
        Next

        ' Selects the point layer whose source file equals mIso.FichierPoints, compared
        ' case-insensitively through ToUpper; with several matches the last one wins, and with
        ' none the text stays as it was.
        For Each DictionaryObj As DictionaryEntry In oC.mVilles
            'Nom de la ville
            Dim Obj As DictionaryEntry = DictionaryObj
            'Nom de la table ville
            Dim MyVille As MyVilles = Obj.Value
            If MyVille.FichierSourceMSH.ToUpper = mIso.FichierPoints.ToUpper Then
                ListeVilles.Text = MyVille.NomCouche
            End If
        Next
        ' Same matching for the network, against mIso.FichierReseau.
        For Each DictionaryObj As DictionaryEntry In oC.mReseaux
            'Nom du reseau
            Dim Obj As DictionaryEntry = DictionaryObj
            'Nom de la table routiere
            Dim MyReseau As MyReseaux = Obj.Value
            If MyReseau.FichierSourceMSH.ToUpper = mIso.FichierReseau.ToUpper Then
                ListeReseaux.Text = MyReseau.NomCouche
            End If
        Next

        'Ano 396
        IsVitesse.Checked = mIso.IsVitesse
        Vitesse.Value = mIso.Vitesse
        ' Set after the point layer has been chosen above, so the variable list refilled on that
        ' selection is already in place.
        ListeVars.Text = mIso.VarPoids
        IsReseau.Checked = mIso.IsReseau
        ' The weighting box is ticked exactly when a variable name is stored.
        IsPoids.Checked = Not (mIso.VarPoids = "")
        FichierSortie.Text = mIso.FichierPolygones
        Bornes.Text = mIso.Bornes

        InitListeSchemasCouleurs(mIso.mSchema)

        IsLock = False

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim SaveFileDialog1 As New SELRAZO.Windows.Forms.Librairies.SaveFile
        SaveFileDialog1.InitialDirectory = Config.CONFIG.GENERAL.LastDirectoryVisited
        SaveFileDialog1.Filter = "Fichier .msh (*.msh)|*.msh"
        SaveFileDialog1.IsValideNameCouche = True
        If SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Only a confirmed dialog changes the output name; Config converts the chosen path
            ' before it is shown.
            FichierSortie.Text = Config.Get_Librairie_Dot_Nom_FromFile(SaveFileDialog1.FileName)
        End If
    End Sub

    Private Sub ListeVilles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeVilles.SelectedIndexChanged
        ' Looks the layer up by the text shown; if no layer comes back, the variable list is left
        ' empty.
        Dim MyVille As MyVilles = oC.mVilles.Item(ListeVilles.Text)
        ListeVars.Items.Clear()
        If Not MyVille Is Nothing Then
            Dim MyVar As MyVariable
            For i As Integer = 0 To MyVille.TableSELRAZO.VariablesAttributs.Count - 1
                MyVar = MyVille.TableSELRAZO.VariablesAttributs.Item(i)
                ' Only numeric attributes are offered as weights.
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(MyVar.mType) Then
                    ListeVars.Items.Add(MyVar.Nom)
                End If
            Next
        End If
    End Sub

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        'Liste des images et des schémas
        Dim L = MySchemaCouleurs.GetListe(False)
        Dim LImage = MySchemaCouleurs.ImageListeImages
        Dim ImageList1 As New ImageList
        ' The first image sets the size of every entry, so the image list must hold at least one
        ' image.
        Dim SCI As Bitmap = LImage.Item(0)
        ImageList1.ImageSize = SCI.Size
        ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.SchCoul.ImageList = ImageList1
        Me.SchCoul.ItemHeight = SCI.Height

        'Initialisation de la liste des schémas
        Me.SchCoul.Items.Clear()
        For i = 0 To L.Count - 1
            ImageList1.Images.Add(LImage.Item(i))
            ' Item i carries index i, which pairs each schema name with the image added just
            ' before it.
            Me.SchCoul.Items.Add(New MyComboBoxItem(L(i), i))
        Next
        ' In Visual Basic a string compared with Nothing is compared as empty, so an empty default
        ' also leaves the selection unchanged.
        If Defaut <> Nothing Then
            Me.SchCoul.Text = Defaut
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and each accepted field is written into mIso as it goes, so a later
    ''' failure returns False with the earlier fields already changed in mIso.
    ''' </summary>
    Private Function IsValide() As Boolean
        If Not oC.mVilles.CleExiste(ListeVilles.Text) OrElse ListeVilles.Text = "" Then
            MsgBox("Les points choisis n'existent pas ou ne sont pas ouverts.", MsgBoxStyle.Information, "Saisie invalide")
            Return False
        End If
        mIso.mSchema = Me.SchCoul.Text
        mIso.FichierPoints = oC.mVilles.Item(ListeVilles.Text).FichierSourceMSH
        ' With no network named, IsReseau and FichierReseau keep their previous values.
        If ListeReseaux.Text <> "" Then
            If Not oC.mReseaux.CleExiste(ListeReseaux.Text) Then
                MsgBox("Le réseau choisi n'existe pas ou n'est pas ouvert.", MsgBoxStyle.Information, "Saisie invalide")
                Return False
            End If
            mIso.IsReseau = IsReseau.Checked
            mIso.FichierReseau = oC.mReseaux.Item(ListeReseaux.Text).FichierSourceMSH
        End If
        ' With the box unchecked, VarPoids is cleared; with no variable named, it keeps its
        ' previous value. An unknown variable fails without a message.
        If IsPoids.Checked AndAlso ListeVars.Text <> "" Then
            Dim MonVille = oC.mVilles.Item(ListeVilles.Text)
            If Not MonVille.TableSELRAZO.VariablesAttributs.VariableExiste(ListeVars.Text) Then
                Return False
            End If
            mIso.VarPoids = ListeVars.Text
        ElseIf Not IsPoids.Checked Then
            mIso.VarPoids = ""
        End If

        'Ano 396
        mIso.IsVitesse = IsVitesse.Checked

        mIso.Vitesse = Vitesse.Value


        If Bornes.Text = "" Then
            MsgBox("Vous devez saisir les bornes des isochrones.", MsgBoxStyle.Information, "Saisie invalide")
            Return False
        Else
            mIso.Bornes = Bornes.Text
            ' Each part between semicolons must be numeric: "5;10;15" gives three numeric parts
            ' and passes, while "5;;10" or a trailing ";" yields an empty part that IsNumeric
            ' rejects.
            Dim Borne() As String = mIso.Bornes.Split(";")
            For i = 0 To Borne.Length - 1
                If Not IsNumeric(Borne(i)) Then
                    MsgBox("Les bornes doivent être numériques séparées pas des "";"".", MsgBoxStyle.Information, "Saisie invalide")
                    Return False
                End If
            Next
        End If
        If FichierSortie.Text = "" Then
            MsgBox("Vous devez spécifier un fichier de sortie.", MsgBoxStyle.Information, "Saisie invalide")
            Return False
        Else
            mIso.FichierPolygones = FichierSortie.Text
        End If
        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On failure DialogResult is not set and the dialog stays open; setting it on a modal form
        ' closes the form.
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub


#End Region

#Region "Fermer"

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Cancel closes the dialog; any fields that IsValide already wrote stay in mIso.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

End Class
End Namespace
