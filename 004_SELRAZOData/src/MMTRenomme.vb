' A user control lets the user map the sheet's existing variable names to new names. Setting
' Variables fills the ListVar grid and the list of valid old names held by the nested MyRenommes
' collection. Clicking either list copies a pair into TOld and TNew, and the add and delete
' buttons call AddModif or Remove. They then show the outcome in Info, re-check every pair with
' IsOKForSuivant, raise OKForSuivant or NotOKForSuivant and redraw LOld. Names are stored
' upper-cased and lookups upper-case their argument, so matching ignores case.
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config

#Region "MMTRenomme"
''' <summary>
''' Contrôle de renommage des variables
''' </summary>
Public Class MMTRenomme
    Inherits System.Windows.Forms.UserControl
#Region "Déclarations"
    ''' <summary>
    ''' Variable set read by ListeVariables; it must be assigned through Variables before the
    ''' required-names list can fill the grids.
    ''' </summary>
    Dim Vs As MyVariables
#End Region

#Region "Handles"


    ''' <summary>
    ''' Raised after each add or delete when IsOKForSuivant finds no faulty pair; NotOKForSuivant is
    ''' raised otherwise.
    ''' </summary>
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
        ' The SupportsTransparentBackColor style must be set first, since a control without it
        ' rejects a transparent BackColor.
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub

#End Region

#Region "Classes Internes"
    ''' <summary>
    ''' One rename pair; both names are upper-cased here so that later comparisons against ToUpper
    ''' arguments match whatever case the user typed.
    ''' </summary>
    Friend Class MyRenomme
        Friend Ancienne As String
        Friend Nouvelle As String
        Public Sub New(ByVal OldVar As String, ByVal NewVar As String)
            Ancienne = OldVar.ToUpper
            Nouvelle = NewVar.ToUpper
        End Sub
    End Class
    ''' <summary>
    ''' ListeRenomme holds the pairs in order, ListeAncienne the upper-cased sheet variable names
    ''' used to validate old names, and ListeRequises the required new names given to SetRequises.
    ''' </summary>
    Friend Class MyRenommes
        Friend ListeRenomme As New ArrayList
        Friend ListeAncienne As New ArrayList
        Friend ListeRequises As New ArrayList
        ''' <summary>
        ''' Linear search returning the first pair with this old name, or Nothing; the setter
        ''' replaces every matching entry, not just the first.
        ''' </summary>
        Default Friend Property Item(ByVal OldVar As String) As MyRenomme
            Get
                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                    If Renomme.Ancienne = OldVar.ToUpper Then
                        Return Renomme
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyRenomme)
                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                    If Renomme.Ancienne = OldVar.ToUpper Then ListeRenomme.Item(i) = Value
                Next
            End Set
        End Property
        ''' <summary>
        ''' Same search keyed on the new name, used by AddModif to find a seeded required pair.
        ''' </summary>
        Friend Property ItemNouvelle(ByVal NewVar As String) As MyRenomme
            Get
                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme
                    Renomme = ListeRenomme.Item(i)
                    If Renomme.Nouvelle = NewVar.ToUpper Then Return Renomme
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyRenomme)
                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                    If Renomme.Nouvelle = NewVar.ToUpper Then ListeRenomme.Item(i) = Value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Drops all pairs and seeds one per comma-separated required name, with the placeholder
        ''' old name upper-cased by MyRenomme. For example "age, sexe" gives two pairs, with new
        ''' names AGE and SEXE. Unless a sheet variable bears the placeholder name, IsOKForSuivant
        ''' keeps reporting these pairs until the user assigns real old names. ListeRequises is not
        ''' cleared here, so repeated calls append to it.
        ''' </summary>
        Friend Function SetRequises(ByVal Requises As String)
            Dim i As Integer
            ListeRenomme.Clear()

            Dim Liste() As String = Requises.Split(",")
            For i = 0 To Liste.Length - 1
                ListeRenomme.Add(New MyRenomme("à changer", Liste(i).Trim.ToUpper))
                ListeRequises.Add(Liste(i).Trim.ToUpper)
            Next

        End Function
        ''' <summary>
        ''' Checks the new name, then the old name, then picks one of four cases. If the new name is
        ''' unused, it overwrites the new name of an existing pair for this old name or appends a
        ''' pair. If the new name is used, it refuses when the old name is already renamed,
        ''' otherwise it takes over that pair by setting its old name. For example, with seeded pair
        ''' (placeholder = AGE), TOld "v1" and TNew "age" turn it into V1 = AGE. Every path throws,
        ''' success included, so callers show the message.
        ''' </summary>
        Friend Function AddModif(ByVal OldVar As String, ByVal NewVar As String)
            If Not IsValidNomVariableMMT(NewVar.ToUpper) Then
                Throw New Exception("Le nom de la nouvelle variable n'est pas valide." & vbCrLf & _
                "Evitez les espaces et les caractères spéciaux.")
            End If
            If Not ListeAncienne.Contains(OldVar.ToUpper) Then
                Throw New Exception("Le nom de variable n'est pas dans la liste des variables disponibles.")
            End If
            If Not IsNouvelle(NewVar) Then
                If IsRenomme(OldVar) Then
                    Me.Item(OldVar).Nouvelle = NewVar.ToUpper
                    Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                Else
                    ListeRenomme.Add(New MyRenomme(OldVar, NewVar))
                    Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                End If
            Else
                If IsRenomme(OldVar) Then
                    Throw New Exception("La variable " & NewVar.ToUpper & " appartient déjà à la liste des variables renommées.")
                Else
                    Me.ItemNouvelle(NewVar).Ancienne = OldVar.ToUpper
                    Throw New Exception("La variable " & OldVar.ToUpper & " est renommée en " & NewVar.ToUpper & ".")
                End If
            End If
        End Function
        ''' <summary>
        ''' Scans from the end and removes the last pair matching both names, then reports it by
        ''' exception. If only the old name matches, the message quotes the new name of the
        ''' highest-index such pair. Every outcome is thrown.
        ''' </summary>
        Friend Function Remove(ByVal OldVar As String, ByVal NewVar As String) As Boolean
            Dim i As Integer
            Dim Trouve As MyRenomme = Nothing
            For i = ListeRenomme.Count - 1 To 0 Step -1
                Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                If Renomme.Ancienne = OldVar.ToUpper Then
                    If Renomme.Nouvelle = NewVar.ToUpper Then
                        ListeRenomme.RemoveAt(i)
                        Throw New Exception("La variable " & OldVar.ToUpper & " a été supprimée de la liste des variables renommées.")
                    ElseIf Trouve Is Nothing Then
                        Trouve = Renomme
                    End If
                End If
            Next
            If Not Trouve Is Nothing Then
                Throw New Exception("Le nom de la nouvelle variable " & NewVar.ToUpper & " ne correspond pas à celui de la liste " & Trouve.Nouvelle & ".")
            End If
            Throw New Exception("Le nom de l'ancienne variable " & OldVar.ToUpper & " ne correspond à aucun élément de la liste des variables renommées")

        End Function
        ''' <summary>
        ''' Returns an empty string when all pairs pass, otherwise the message for the first failing
        ''' pair. The old name is checked against the sheet variables before the new name's
        ''' validity.
        ''' </summary>
        Friend Function IsOKForSuivant() As String
            Dim i As Integer
            For i = 0 To ListeRenomme.Count - 1
                Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                If Not ListeAncienne.Contains(Renomme.Ancienne) Then
                    Return "La variable " & Renomme.Ancienne & " n'est pas dans la liste des variables de la feuille"
                ElseIf Not IsValidNomVariableMMT(Renomme.Nouvelle) Then
                    Return Renomme.Nouvelle & " n'est pas un nom de variable valide" & vbCrLf & _
                    "Evitez les espaces et les caractères spéciaux."
                End If
            Next
            Return ""
        End Function

        Friend Function IsRenomme(ByVal OldVar As String) As Boolean
            Dim i As Integer
            For i = 0 To ListeRenomme.Count - 1
                Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                If Renomme.Ancienne = OldVar.ToUpper Then Return True
            Next
            Return False
        End Function
        Friend Function IsNouvelle(ByVal NewVar As String) As Boolean
            Dim i As Integer
            For i = 0 To ListeRenomme.Count - 1
                Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                If Renomme.Nouvelle = NewVar.ToUpper Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Builds a Renomme ... FinRenomme block with one line per pair; returns Nothing when there
        ''' are no pairs or the check fails.
        ''' </summary>
        Friend Function GetSyntaxe_old() As String
            Dim s As String
            Dim Found As Boolean = False
            If Me.IsOKForSuivant = Nothing Then
                s += "  Renomme ;" & vbCrLf
                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                    s += Renomme.Ancienne & " = " & Renomme.Nouvelle & " ;" & vbCrLf
                    Found = True
                Next
                s += "  FinRenomme ;" & vbCrLf
            End If
            If Found Then Return s
            Return Nothing
        End Function

        ''' <summary>
        ''' Emits one Renommer statement per pair, e.g. V1 = AGE gives "  Renommer AncienNom = 'V1'
        ''' NouveauNom = 'AGE' ;". Returns an empty string when there are no pairs or the check
        ''' fails.
        ''' </summary>
        Friend Function GetSyntaxe2() As String
            Dim Found As Boolean
            Dim s As String = ""
            Found = False
            If Me.IsOKForSuivant = Nothing Then

                Dim i As Integer
                For i = 0 To ListeRenomme.Count - 1
                    Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                    s += "  Renommer AncienNom = " & "'" & Renomme.Ancienne & "'" & " NouveauNom = " & "'" & Renomme.Nouvelle & "'" & " ;" & vbCrLf
                    Found = True
                Next
            End If
            Return s
        End Function


        ''' <summary>
        ''' Sets Nom, in list order, on the variable looked up by each pair's old name, then returns
        ''' NewVars.
        ''' </summary>
        Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
            Dim NewVars As MyVariables = Vars
            Dim i As Integer
            For i = 0 To ListeRenomme.Count - 1
                Dim Renomme As MyRenomme = ListeRenomme.Item(i)
                NewVars.Variable(Renomme.Ancienne).Nom = Renomme.Nouvelle
            Next
            Return NewVars
        End Function

    End Class

#End Region

#Region "Déclarations Internes"
    ''' <summary>
    ''' Shared by every handler; the click, add and delete handlers all read and change this one
    ''' collection.
    ''' </summary>
    Friend mRenomme As New MyRenommes
    ''' <summary>
    ''' Raw comma-separated required names, applied by ListeVariables through SetRequises.
    ''' </summary>
    Friend mListeRequises As String
#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Setting stores the variables and rebuilds both grids; the getter returns Nothing when none
    ''' were set.
    ''' </summary>
    Friend Property Variables() As MyVariables
        Set(ByVal Value As MyVariables)
            Vs = Value
            ListeVariables()
        End Set
        Get
            If Not Vs Is Nothing Then Return Vs
        End Get
    End Property
    ''' <summary>
    ''' Also shows LabRequise. If variables are already set, the grids are rebuilt now; otherwise
    ''' ListeVariables applies the names once Variables is set.
    ''' </summary>
    Public WriteOnly Property ListeVariablesRequises() As String
        Set(ByVal Value As String)
            mListeRequises = Value
            LabRequise.Visible = True
            If Not Vs Is Nothing Then ListeVariables()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rebuilds ListVar columns and rows from Vs and refills ListeAncienne with every upper-cased
    ''' name. Only numeric types (icon 0) and type text "C" (icon 1) get a row, yet all names stay
    ''' valid old names. With required names set, it re-seeds through SetRequises, discarding
    ''' existing pairs, and redraws LOld.
    ''' </summary>
    Private Function ListeVariables()
        Dim i As Integer
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        mRenomme.ListeAncienne.Clear()
        For i = 0 To Vs.Count - 1
            Dim Lab As String = Vs.Item(i).Nom
            mRenomme.ListeAncienne.Add(Lab.ToUpper)

            Dim d As New ListViewItem(Lab)
            Dim s As String = Vs(i).mType.ToString
            d.SubItems.Add(s)
            d.SubItems.Add(Vs(i).mFormat)

            d.SubItems.Add(Vs(i).Label)
            If MyVariable.IsTypeNumeric(Vs(i).mType) Then ListVar.Items.Add(d).ImageIndex = 0 Else If s = "C" Then ListVar.Items.Add(d).ImageIndex = 1
        Next i
        If mListeRequises <> Nothing Then
            mRenomme.SetRequises(mListeRequises)
            Listes()
        End If
        ListVar.EndUpdate()

    End Function
    ''' <summary>
    ''' Redraws LOld in ListeRenomme order, which LOld_Click relies on. Each name column takes half
    ''' the width minus 10, e.g. width 300 gives 140, 10 and 140.
    ''' </summary>
    Private Function Listes()
        Dim i As Integer
        LOld.Columns.Clear()
        LOld.BeginUpdate()
        LOld.Items.Clear()
        LOld.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.AnciensNoms"), CInt(LOld.Width / 2) - 10, HorizontalAlignment.Left)
        LOld.Columns.Add("", 10, HorizontalAlignment.Center)
        LOld.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.NouveauxNoms"), CInt(LOld.Width / 2) - 10, HorizontalAlignment.Left)
        For i = 0 To mRenomme.ListeRenomme.Count - 1
            Dim Renomme As MyRenomme = mRenomme.ListeRenomme.Item(i)
            Dim d As New ListViewItem(Renomme.Ancienne)
            d.SubItems.Add("=")
            d.SubItems.Add(Renomme.Nouvelle).BackColor = Color.LightGray
            LOld.Items.Add(d)
        Next i

        LOld.EndUpdate()
    End Function
    ''' <summary>
    ''' Puts the clicked variable in TOld; only an already renamed variable also loads TNew,
    ''' otherwise TNew keeps its previous text.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        Dim OldVar As String = ListVar.FocusedItem.Text
        If mRenomme.IsRenomme(OldVar) Then
            Dim Renomme As MyRenomme = mRenomme.Item(OldVar)
            TOld.Text = Renomme.Ancienne
            TNew.Text = Renomme.Nouvelle
        Else
            TOld.Text = OldVar.ToUpper
        End If
    End Sub

    Private Sub LOld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LOld.Click
        Dim OldVar As String = LOld.FocusedItem.Text
        If mRenomme.IsRenomme(OldVar) Then
            ' The row index equals the ListeRenomme index because Listes adds rows in list order,
            ' so this picks the exact pair even when several share an old name.
            Dim Renomme As MyRenomme = mRenomme.ListeRenomme(LOld.FocusedItem.Index)
            TOld.Text = Renomme.Ancienne
            TNew.Text = Renomme.Nouvelle
        End If
    End Sub

    ''' <summary>
    ''' The caught message is the normal result of AddModif; a failing list check then replaces it
    ''' in Info.
    ''' </summary>
    Private Sub AddModif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddModif.Click
        Dim Message As String
        Try
            mRenomme.AddModif(TOld.Text, TNew.Text)
            Info.Text = ""
        Catch ex As Exception
            Info.Text = ex.Message
        End Try
        Message = mRenomme.IsOKForSuivant
        Select Case Message
            Case Nothing ' Cas général 
                RaiseEvent OKForSuivant()
            Case Else
                Info.Text = Message
                RaiseEvent NotOKForSuivant()
        End Select
        Listes()
    End Sub

    ''' <summary>
    ''' Same flow as AddModif_Click, with Remove's thrown message as the outcome.
    ''' </summary>
    Private Sub Suppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Suppr.Click
        Dim Message As String
        Try
            mRenomme.Remove(TOld.Text, TNew.Text)
            Info.Text = ""
        Catch ex As Exception
            Info.Text = ex.Message
        End Try
        Message = mRenomme.IsOKForSuivant
        Select Case Message
            Case Nothing ' Cas général 
                RaiseEvent OKForSuivant()
            Case Else
                Info.Text = Message
                RaiseEvent NotOKForSuivant()
        End Select
        Listes()
    End Sub
    ''' <summary>
    ''' Clears pairs and required names but leaves ListeAncienne and mListeRequises as they are, and
    ''' does not redraw LOld.
    ''' </summary>
    Friend Sub ClearModif()
        mRenomme.ListeRenomme.Clear()
        mRenomme.ListeRequises.Clear()
    End Sub

End Class
#End Region
