Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms

''' <summary>
''' Wizard step where the user maps data columns to the fields of the chosen geocoding search type.
''' After each change it raises OKForSuivant or NotOKForSuivant.
''' </summary>
Public Class MMTSelectCOMMCP
    Inherits System.Windows.Forms.UserControl
#Region " Déclarations des variables "
    ''' <summary>
    ''' Stays Nothing until the Variables property is set; until then every check fails.
    ''' </summary>
    Private Vars As Selrazo.Parseur.MyVariables

#End Region

#Region " Evènements spécifiques "
    ' Evènement survenu lorsque les propriétes saisies sont correctes
    Public Event OKForSuivant()

    ' Evènement survenu lorsque les propriétes saisies ne sont pas correctes
    Public Event NotOKForSuivant()
#End Region


#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ' Faire que le fond du controle soit transparent
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' WinForms refuses a transparent BackColor unless SupportsTransparentBackColor was set
        ' first, so these two lines must stay in this order.
        Me.BackColor = Color.Transparent

    End Sub

#End Region

#Region " Gestion des variables "
    ''' <summary>
    ''' Liste des variables
    ''' </summary>
    Public Property Variables() As MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal Value As MyVariables)
            Vars = Value
            ' The list is rebuilt on every set. Setting Nothing leaves the previous rows in place,
            ' because ListeVariables exits early.
            ListeVariables()
        End Set
    End Property

    ''' <summary>
    '''  Affichage de la liste des variables existantes
    ''' </summary>
    Private Sub ListeVariables()

        ' Lorsqu'aucune feuille excel n'est sélectionnée
        If Vars Is Nothing Then Exit Sub

        With ListVar
            Dim item As System.Windows.Forms.ListViewItem
            Dim strName, strType As String
            Dim cpt As Integer

            ' Effacement de la liste
            .Columns.Clear()
            .BeginUpdate()
            .Items.Clear()

            ' Affectation des colonnes
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

            ' Remplissage de la liste
            For cpt = 0 To Vars.Count - 1
                ' The item text is the variable name, which the Add buttons copy into the text
                ' boxes and IsOKForSuivant looks up with VariableExiste.
                strName = Vars(cpt).Nom
                item = New System.Windows.Forms.ListViewItem(strName)

                strType = Vars(cpt).mType.ToString
                item.SubItems.Add(strType)
                item.SubItems.Add(Vars(cpt).mFormat)
                item.SubItems.Add(Vars(cpt).Label)

                ' Mise à jour des variables
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(Vars(cpt).mType) Then
                    ' Image 0 of IL1 marks numeric variables and image 1 all others.
                    .Items.Add(item).ImageIndex = 0
                Else
                    .Items.Add(item).ImageIndex = 1
                End If
            Next cpt
            .EndUpdate()
        End With
    End Sub
#End Region

#Region " Gestion des clicks "
    Private Sub AddCommune_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCommune.Click
        Dim item As System.Windows.Forms.ListViewItem
        Dim cpt As Integer
        Dim strErreur As String

        ' Recherche de l'item sélectionné dans la listview
        For cpt = 0 To Me.ListVar.Items.Count - 1
            item = Me.ListVar.Items(cpt)
            ' If several items are selected, the last one wins. If none is selected, TCommune
            ' keeps its previous text but the step is still re-checked.
            If item.Selected Then
                Me.TCommune.Text = item.Text
            End If
        Next

        ' Pour indiquer que l'étape suivante est validée
        strErreur = IsOKForSuivant()
        ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty string, so
        ' the "" that IsOKForSuivant returns on success takes this branch.
        If strErreur = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = strErreur
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    Private Sub AddCodePostal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCodePostal.Click
        Dim item As System.Windows.Forms.ListViewItem
        Dim cpt As Integer
        Dim strErreur As String

        ' Recherche de l'item sélectionné dans la listview
        For cpt = 0 To Me.ListVar.Items.Count - 1
            item = Me.ListVar.Items(cpt)
            If item.Selected Then
                Me.TCP.Text = item.Text
            End If
        Next

        ' Pour indiquer que l'étape suivante est validée
        strErreur = IsOKForSuivant()
        If strErreur = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = strErreur
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    Private Sub AddAdresse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAdresse.Click
        Dim item As System.Windows.Forms.ListViewItem
        Dim cpt As Integer
        Dim strErreur As String

        ' Recherche de l'item sélectionné dans la listview
        For cpt = 0 To Me.ListVar.Items.Count - 1
            item = Me.ListVar.Items(cpt)
            If item.Selected Then
                Me.TAdresse.Text = item.Text
            End If
        Next

        ' Pour indiquer que l'étape suivante est validée
        strErreur = IsOKForSuivant()
        If strErreur = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = strErreur
            RaiseEvent NotOKForSuivant()
        End If

    End Sub

    Private Sub AddPays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPays.Click
        Dim item As System.Windows.Forms.ListViewItem
        Dim cpt As Integer
        Dim strErreur As String

        ' Recherche de l'item sélectionné dans la listview
        For cpt = 0 To Me.ListVar.Items.Count - 1
            item = Me.ListVar.Items(cpt)
            If item.Selected Then
                Me.TPays.Text = item.Text
            End If
        Next

        ' Pour indiquer que l'étape suivante est validée
        strErreur = IsOKForSuivant()
        If strErreur = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = strErreur
            RaiseEvent NotOKForSuivant()
        End If

    End Sub
#End Region


#Region " Fonctions privées "
    ''' <summary>
    ''' Fonction qui dit si oui ou non, l'utilisateur peut passer à l'étape suivante
    ''' </summary>
    ''' <returns>Une chaîne vide si tout est OK, le message si un problème de stotckage des propriétés</returns>
    Private Function IsOKForSuivant() As String
        ' TCommune is checked in every search type, TCP for commune and postal code and for commune
        ' and department, TAdresse for address. TCP and TPays may stay empty for an address: the
        ' geocoder then sends no postal code and the default country.
        If Not Vars Is Nothing Then
            If Not Vars.VariableExiste(TCommune.Text) Then Return "La variable '" & TCommune.Text & "' n'existe pas"

            If IsADRESSE.Checked AndAlso Not Vars.VariableExiste(TAdresse.Text) Then Return "La variable '" & TAdresse.Text & "' n'existe pas"

            If IsCOMMCP.Checked OrElse IsCOMMDEPT.Checked Then
                If Not Vars.VariableExiste(TCP.Text) Then Return "La variable '" & TCP.Text & "' n'existe pas"

                ' The comparison ignores case, so "Ville" and "VILLE" count as the same variable.
                If TCommune.Text.ToUpper = TCP.Text.ToUpper Then Return "Les 2 variables ne peuvent pas avoir le même nom"
            End If
        Else
            ' A non-empty message, so NotOKForSuivant is raised until Variables has been set.
            Return "Initialisation"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked. Picking IsADRESSE unchecks one of
    ''' the four handled buttons, so this runs for it too. The chain reads the Checked flags rather
    ''' than sender, so every run gives the same layout.
    ''' </summary>
    Private Sub IsCOMMCP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsCOMMCP.CheckedChanged, IsCOMM.CheckedChanged, IsCODECOMM.CheckedChanged, IsCOMMDEPT.CheckedChanged
        Dim strErreur As String

        If Me.IsCODECOMM.Checked = True Then
            AddCodePostal.Visible = False
            TCP.Visible = False
            AddAdresse.Visible = False
            TAdresse.Visible = False
            AddPays.Visible = False
            TPays.Visible = False
            AddCommune.Text = "Code commune >"
            Info.Text = "Le code commune est un code INSEE sur 4 ou 5 caractères"
            Titre.Text = "Sélectionnez la variable Code Commune"
        ElseIf Me.IsCOMMDEPT.Checked = True Then
            AddCodePostal.Visible = True
            TCP.Visible = True
            AddAdresse.Visible = False
            TAdresse.Visible = False
            AddPays.Visible = False
            TPays.Visible = False
            AddCommune.Text = "Commune >"
            AddCodePostal.Text = "Département >"
            Info.Text = ""
            Titre.Text = "Sélectionnez les variables Commune et Département"
        ElseIf Me.IsCOMMCP.Checked = True Then
            AddCodePostal.Visible = True
            TCP.Visible = True
            AddAdresse.Visible = False
            TAdresse.Visible = False
            AddPays.Visible = False
            TPays.Visible = False
            AddCommune.Text = "Commune >"
            AddCodePostal.Text = "Code postal >"
            Info.Text = ""
            Titre.Text = "Sélectionnez les variables Commune et Code Postal"
        ElseIf Me.IsCOMM.Checked = True Then
            AddCodePostal.Visible = False
            TCP.Visible = False
            AddAdresse.Visible = False
            TAdresse.Visible = False
            AddPays.Visible = False
            TPays.Visible = False
            AddCommune.Text = "Commune >"
            Info.Text = "Attention, cette solution peut engendrer des erreurs, puisque certains noms de communes sont identiques dans plusieurs départements"
            Titre.Text = "Sélectionnez la variable Commune"
        ElseIf Me.IsADRESSE.Checked = True Then
            AddCodePostal.Visible = True
            TCP.Visible = True
            AddAdresse.Visible = True
            TAdresse.Visible = True
            AddPays.Visible = True
            TPays.Visible = True
            AddCommune.Text = "Commune >"
            Info.Text = "Attention, cette solution nécessite une connexion internet"
            Titre.Text = "Sélectionnez les variables Commune, Code Postal, adresse et pays"
        End If

        ' Pour indiquer que l'étape suivante est validée
        strErreur = IsOKForSuivant()
        ' Either outcome overwrites the hint just written to Info by the branch above.
        If strErreur = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = strErreur
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
#End Region

End Class
