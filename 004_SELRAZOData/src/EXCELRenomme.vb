' Lists the columns of the current Excel sheet and lets the user map old column names to new
' uppercased names. Setting BDD loads the columns into ListVar and into MyRenommes.ListeAncienne.
' Setting ListeVariablesRequises seeds a placeholder mapping for each required name, either at
' once or when BDD is later set. Clicking a row in either list fills TOld/TNew, the add and delete
' buttons edit the shared MyRenommes instance, redraw LOld and raise OKForSuivant or
' NotOKForSuivant from its validation, and GetSyntaxe turns the valid mappings into a Renomme …
' FinRenomme text block.
Imports SELRAZO.Config.Symboles
Imports SELRAZO.Data.Access
Imports System.Windows.Forms
Imports System.Drawing

Public Class EXCELRenomme
    Inherits UserControl

    ''' <summary>
    ''' Sheet access object. ListeVariables reads mBDD.Feuille from it, so it must be set before any
    ''' column listing happens.
    ''' </summary>
    Dim mBDD As MyDataAccessExcel

    ''' <summary>
    ''' Shared rename state: every button handler and both list views read and change this one
    ''' instance.
    ''' </summary>
    Friend mRenomme As New MyRenommes
    ''' <summary>
    ''' Comma-separated required names. It stays Nothing until ListeVariablesRequises is set, and
    ''' ListeVariables only seeds placeholders when it is non-empty.
    ''' </summary>
    Friend mListeRequises As String
    ''' <summary>
    ''' Raised after an add or delete when IsOKForSuivant returns an empty string; NotOKForSuivant
    ''' is raised otherwise.
    ''' </summary>
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()

    Public Sub New()
        InitializeComponent()

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

        ' The image order matters: ListeVariables uses index 0 for numeric columns and index 1 for
        ' character columns.
        IL1.Images.Clear()
        IL1.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New RectangleF(0, 0, 16, 16)))
    End Sub
    ''' <summary>
    ''' Setting this immediately rebuilds the column list, so a value set earlier through
    ''' ListeVariablesRequises is applied at this point.
    ''' </summary>
    Friend WriteOnly Property BDD() As MyDataAccessExcel
        Set(ByVal value As MyDataAccessExcel)
            mBDD = value
            ListeVariables()
        End Set
    End Property

    ''' <summary>
    ''' Either order of setting works: if BDD is not set yet, seeding waits until the BDD setter
    ''' calls ListeVariables.
    ''' </summary>
    Public WriteOnly Property ListeVariablesRequises() As String
        Set(ByVal value As String)
            mListeRequises = value
            LabRequise.Visible = True
            If Not mBDD Is Nothing Then
                ListeVariables()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds ListVar and ListeAncienne from the sheet's columns, then resets the mappings to
    ''' placeholders when required names exist. The inner Catch turns any data-access failure into a
    ''' message box, and the Finally always balances BeginUpdate with EndUpdate.
    ''' </summary>
    Private Sub ListeVariables()
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()

        Try
            Dim liste As List(Of Parseur.MyVariable)
            Dim Item As ListViewItem
            Dim cpt As Int16

            Try
                liste = mBDD.ListeColonnes(mBDD.Feuille)

                ListVar.Columns.Add("COLONNE", 200, HorizontalAlignment.Left)
                ListVar.Columns.Add("TYPE", 200, HorizontalAlignment.Left)
                ListVar.Columns.Add("LENGTH", 50, HorizontalAlignment.Left)

                'Remplir la listview de la liste qui doit correspondre à la classe Variables
                mRenomme.ListeAncienne.Clear()
                For cpt = CType(0, Int16) To CType(liste.Count - 1, Int16)
                    mRenomme.ListeAncienne.Add(liste(cpt).Nom.ToUpper)
                    Item = New ListViewItem(liste(cpt).Nom)
                    Item.SubItems.Add(liste(cpt).mType.ToString)
                    Item.SubItems.Add(liste(cpt).Longueur.ToString)
                    If Parseur.MyVariable.IsTypeNumeric(liste(cpt).mType) Then
                        ListVar.Items.Add(Item).ImageIndex = 0
                    Else
                        ListVar.Items.Add(Item).ImageIndex = 1
                    End If
                Next

                ' In VB an empty string equals Nothing, so both Nothing and "" skip the seeding.
                If Not mListeRequises = Nothing Then
                    ' SetRequises clears ListeRenomme first, so any mappings the user already made
                    ' are replaced by placeholders.
                    mRenomme.SetRequises(mListeRequises)
                    Listes()
                End If

            Catch ex As Exception
                MsgBox("Un problème d'accès aux données Excel est survenu !" & ControlChars.CrLf & "Essayer d'installer les pilotes correspondant à votre environnement (32 ou 64 bits) en suivant le lien ci-dessous :" & ControlChars.CrLf & "http://www.microsoft.com/fr-FR/download/details.aspx?id=13255", MsgBoxStyle.Exclamation, "Accès aux données")
            End Try

        Finally
            ListVar.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Redraws LOld from ListeRenomme in list order, so row i always shows ListeRenomme(i);
    ''' LOld_Click relies on this. With a width of 400, the columns come out as 190, 10 and 190.
    ''' </summary>
    Private Sub Listes()
        LOld.Columns.Clear()
        LOld.BeginUpdate()
        LOld.Items.Clear()

        LOld.Columns.Add("Anciens noms", CInt(LOld.Width / 2) - 10, HorizontalAlignment.Left)
        LOld.Columns.Add("", 10, HorizontalAlignment.Center)
        LOld.Columns.Add("Nouveaux noms", CInt(LOld.Width / 2) - 10, HorizontalAlignment.Left)

        Dim cpt As Integer
        For cpt = 0 To mRenomme.ListeRenomme.Count - 1
            Dim obj As MyRenomme = mRenomme.ListeRenomme(cpt)
            Dim Ligne As New ListViewItem(obj.Ancienne)
            Ligne.SubItems.Add("=")
            Ligne.SubItems.Add(obj.Nouvelle)
            LOld.Items.Add(Ligne)
        Next
        LOld.EndUpdate()
    End Sub


    ''' <summary>
    ''' Fills TOld from the clicked column. If that column already has a mapping, TNew is filled
    ''' from it too; otherwise TNew keeps its previous text.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click

        Dim Selection As String
        Selection = ListVar.FocusedItem.Text
        If mRenomme.IsRenomme(Selection) Then
            Dim obj As MyRenomme = mRenomme(Selection)
            TOld.Text = obj.Ancienne
            TNew.Text = obj.Nouvelle
        Else
            TOld.Text = Selection.ToUpper
        End If
    End Sub


#Region "Evenement sur les boutons"
    Private Sub LOld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LOld.Click
        Dim Selection As String
        Selection = LOld.FocusedItem.Text
        If mRenomme.IsRenomme(Selection) Then
            ' The row index is used directly as the index into ListeRenomme because Listes adds
            ' rows in the same order.
            Dim obj As MyRenomme = mRenomme.ListeRenomme(LOld.FocusedItem.Index)
            TOld.Text = obj.Ancienne
            TNew.Text = obj.Nouvelle
        End If
    End Sub

    ''' <summary>
    ''' AddModif reports success through an exception as well, so Info.Text ends up holding the
    ''' message it throws. The list is then revalidated and redrawn.
    ''' </summary>
    Private Sub AddModif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddModif.Click
        Try
            mRenomme.AddModif(TOld.Text, TNew.Text)
            Info.Text = ""
        Catch ex As Exception
            Info.Text = ex.Message
        End Try
        Dim ChaineError As String = mRenomme.IsOKForSuivant()
        ' IsOKForSuivant returns "" when everything is valid, and "" = Nothing is True in VB.
        If ChaineError = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Info.Text = ChaineError
            RaiseEvent NotOKForSuivant()
        End If
        Listes()
    End Sub

    ''' <summary>
    ''' Same flow as AddModif_Click: Remove always throws, its message goes into Info, and
    ''' validation then decides which event is raised.
    ''' </summary>
    Private Sub Suppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Suppr.Click
        Try
            mRenomme.Remove(TOld.Text, TNew.Text)
            Info.Text = ""
        Catch ex As Exception
            Info.Text = ex.Message
        End Try
        Dim ChaineError As String = mRenomme.IsOKForSuivant()
        If ChaineError = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Info.Text = ChaineError
            RaiseEvent NotOKForSuivant()
        End If
        Listes()
    End Sub
#End Region

#Region "Classes"
    ''' <summary>
    ''' Holds the old→new mappings (ListeRenomme, of MyRenomme), the sheet's uppercased column names
    ''' (ListeAncienne) and the required names (ListeRequises). All comparisons are made on
    ''' uppercased text.
    ''' </summary>
    Friend Class MyRenommes
        Friend ListeRenomme As New ArrayList
        Friend ListeAncienne As New ArrayList
        Friend ListeRequises As New ArrayList

        ''' <summary>
        ''' Returns the first mapping whose old name matches the argument uppercased, or Nothing.
        ''' The setter replaces every matching entry.
        ''' </summary>
        Default Friend Property Item(ByVal OldVar As String) As MyRenomme
            Get
                Dim cpt As Integer
                For cpt = 0 To ListeRenomme.Count - 1
                    Dim Z As MyRenomme = ListeRenomme(cpt)
                    If Z.Ancienne = OldVar.ToUpper Then
                        Return Z
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As MyRenomme)
                Dim cpt As Integer
                For cpt = 0 To ListeRenomme.Count - 1
                    Dim Z As MyRenomme = ListeRenomme(cpt)
                    If Z.Ancienne = OldVar.ToUpper Then
                        ListeRenomme(cpt) = value
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same lookup as Item, but matched on the new name; AddModif uses it to fill a
        ''' required-name placeholder.
        ''' </summary>
        Friend Property ItemNouvelle(ByVal NewVar As String) As MyRenomme
            Get
                Dim cpt As Integer
                For cpt = 0 To ListeRenomme.Count - 1
                    Dim Z As MyRenomme = ListeRenomme(cpt)
                    If Z.Nouvelle = NewVar.ToUpper Then
                        Return Z
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As MyRenomme)
                Dim cpt As Integer
                For cpt = 0 To ListeRenomme.Count - 1
                    Dim Z As MyRenomme = ListeRenomme(cpt)
                    If Z.Nouvelle = NewVar.ToUpper Then
                        ListeRenomme(cpt) = value
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Each required name becomes a mapping whose new name is fixed and whose old name is a
        ''' placeholder. For example, "id, age" gives placeholder→ID and placeholder→AGE. Because
        ''' the placeholder is not a sheet column, IsOKForSuivant fails until every one is
        ''' reassigned.
        ''' </summary>
        Friend Sub SetRequises(ByVal Requises As String)
            ListeRenomme.Clear()
            Dim Exp() As String = Requises.Split(New Char() {","c})
            Dim cpt As Integer
            For cpt = 0 To Exp.Length - 1
                ListeRenomme.Add(New MyRenomme("à changer", Exp(cpt).Trim.ToUpper))
                ListeRequises.Add(Exp(cpt).Trim.ToUpper)
            Next
        End Sub

        ''' <summary>
        ''' Validates the new name and checks that the old name is a sheet column, then does one of
        ''' three things. It retargets the existing mapping of OldVar, adds a new mapping, or, when
        ''' NewVar is already a target, such as a required name, puts OldVar into that mapping.
        ''' Every outcome ends in an exception whose message is meant for display.
        ''' </summary>
        Friend Sub AddModif(ByVal OldVar As String, ByVal NewVar As String)
            If SELRAZO.Config.Fonctions.IsValidNomVariableMMT(NewVar.ToUpper) Then
                If ListeAncienne.Contains(OldVar.ToUpper) Then
                    If IsNouvelle(NewVar) = False Then
                        If IsRenomme(OldVar) Then
                            Me(OldVar).Nouvelle = NewVar.ToUpper
                            Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                        Else
                            'renommmer la première variable en la deuxième
                            ListeRenomme.Add(New MyRenomme(OldVar, NewVar))
                            Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                            'Exception pour indiquer que ça se passe bien
                        End If
                    Else
                        ' OldVar already has a mapping and NewVar is another mapping's target, so
                        ' the call is refused. Otherwise, for example, AddModif("Num","ID") after
                        ' SetRequises("ID") turns placeholder→ID into NUM→ID.
                        If IsRenomme(OldVar) Then
                            Throw New Exception("La variable " & NewVar.ToUpper & " appartient déjà à la liste des variables renommées.")
                        Else
                            'renommer la première variable en celle qui existe déjà dans newvar
                            ItemNouvelle(NewVar).Ancienne = OldVar.ToUpper
                            Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                        End If
                    End If
                Else
                    Throw New Exception("Le nom de variable n'est pas dans la liste des variables disponibles.")
                End If
            Else
                Throw New Exception("Le nom de la nouvelle variable n'est pas valide." & ControlChars.CrLf & "Evitez les espaces et les caractères spéciaux.")
            End If
        End Sub

        ''' <summary>
        ''' Deletes the mapping whose old and new names both match, searching from the end, and
        ''' reports the result by exception. If only the old name matches, the message shows that
        ''' mapping's actual new name.
        ''' </summary>
        Friend Function Remove(ByVal OldVar As String, ByVal NewVar As String) As Boolean

            Dim cpt As Integer
            Dim Trouve As MyRenomme = Nothing
            For cpt = ListeRenomme.Count - 1 To 0 Step -1
                Dim z As MyRenomme = ListeRenomme(cpt)
                    ' Every mapping for the old name is looked at; the new name must match one
                    ' of them too.
                    If z.Ancienne = OldVar.ToUpper Then
                        If z.Nouvelle = NewVar.ToUpper Then
                            ListeRenomme.RemoveAt(cpt)
                            Throw New Exception("La variable " & OldVar.ToUpper & " a été supprimée de la liste des variables renommées.")
                        ElseIf Trouve Is Nothing Then
                            Trouve = z
                        End If
                    End If
            Next
            If Not Trouve Is Nothing Then
                Throw New Exception("Le nom de la nouvelle variable " & NewVar.ToUpper & " ne correspond pas à celui de la liste " & Trouve.Nouvelle & ".")
            End If
            Throw New Exception("Le nom de l'ancienne variable " & OldVar.ToUpper & " ne correspond à aucun élément de la liste des variables renommées")
        End Function

        ''' <summary>
        ''' Returns the first problem found in list order, either an old name that is not a sheet
        ''' column or an invalid new name. It returns "" when every mapping passes, and also when
        ''' the list is empty.
        ''' </summary>
        Friend Function IsOKForSuivant() As String
            Dim cpt As Integer
            For cpt = 0 To ListeRenomme.Count - 1
                Dim z As MyRenomme = ListeRenomme(cpt)
                If Not ListeAncienne.Contains(z.Ancienne) Then
                    Return "La variable " & z.Ancienne & " n'est pas dans la liste des variables de la feuille"
                Else
                    If Not SELRAZO.Config.Fonctions.IsValidNomVariableMMT(z.Nouvelle) Then
                        Return z.Nouvelle & " n'est pas un nom de variable valide" & ControlChars.CrLf & "Evitez les espaces et les caractères spéciaux."
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' True when any mapping has this old name; the match is case-insensitive because both
        ''' sides are uppercased.
        ''' </summary>
        Friend Function IsRenomme(ByVal OldVar As String) As Boolean
            Dim cpt As Integer
            For cpt = 0 To ListeRenomme.Count - 1
                Dim z As MyRenomme = ListeRenomme(cpt)
                If z.Ancienne = OldVar.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when any mapping already targets this new name, placeholders included.
        ''' </summary>
        Friend Function IsNouvelle(ByVal NewVar As String) As Boolean
            Dim cpt As Integer
            For cpt = 0 To ListeRenomme.Count - 1
                Dim z As MyRenomme = ListeRenomme(cpt)
                If z.Nouvelle = NewVar.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds the text block only when validation passes and at least one mapping exists;
        ''' otherwise it returns Nothing. For a single mapping NUM→ID, it yields "  Renomme ;", then
        ''' SetEchappement("NUM") &amp; " = ID ;", then "  FinRenomme ;", each followed by CRLF.
        ''' </summary>
        Friend Function GetSyntaxe() As String
            Dim RenommeOk As Boolean = False
            If IsOKForSuivant() = Nothing Then
                GetSyntaxe &= "  Renomme ;" & ControlChars.CrLf
                Dim cpt As Integer
                For cpt = 0 To ListeRenomme.Count - 1
                    Dim z As MyRenomme = ListeRenomme(cpt)
                    GetSyntaxe &= SELRAZO.Config.MyCodeFonctions.SetEchappement(z.Ancienne) & " = " & z.Nouvelle & " ;" & ControlChars.CrLf
                    RenommeOk = True
                Next

                GetSyntaxe &= "  FinRenomme ;" & ControlChars.CrLf
            End If
            If RenommeOk Then
                Return GetSyntaxe
            Else
                Return Nothing
            End If
        End Function
    End Class

    ''' <summary>
    ''' One rename pair. The constructor uppercases both names, so every lookup in MyRenommes can
    ''' compare with uppercased arguments.
    ''' </summary>
    Friend Class MyRenomme
        Friend Ancienne As String
        Friend Nouvelle As String
        Public Sub New(ByVal OldVar As String, ByVal NewVar As String)
            Ancienne = OldVar.ToUpper
            Nouvelle = NewVar.ToUpper
        End Sub
    End Class
#End Region

End Class
