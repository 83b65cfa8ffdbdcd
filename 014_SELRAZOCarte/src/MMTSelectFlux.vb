' A user control for choosing a data flow's origin and destination. Two combo boxes list the
' parent kinds, and each change refills a group combo with the keys of the matching collection on
' the map set by SetCarte. The Variables property fills a list view with the available variables.
' Each Add button copies the selected variable's name into one of four text boxes, then validates
' them, shows any message in Info and raises OKForSuivant or NotOKForSuivant. SetCarte and
' Variables must both be set before the groups can fill and the buttons can validate.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Config


Partial Public Class MMTSelectFlux
    ''' <summary>
    ''' Stays Nothing until SetCarte is called, and both Bind methods do nothing while it is.
    ''' </summary>
    Private mCarte As MyCartes

    ''' <summary>
    ''' Assigned only through the Variables property, which also rebuilds the list view;
    ''' IsOKForSuivant reads it on every Add click.
    ''' </summary>
    Private Vars As MyVariables

    ''' <summary>
    ''' OKForSuivant is raised when IsOKForSuivant finds no problem after an Add click;
    ''' NotOKForSuivant is raised otherwise, after the message is shown in Info.
    ''' </summary>
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Forms.
        Me.InitializeComponent()
        ' The transparent-back-colour style must be enabled before BackColor is set to
        ' Transparent, or WinForms rejects the colour.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

    End Sub
    Public Sub SetCarte(ByVal Cs As MyCartes)
        mCarte = Cs
    End Sub

    Private Sub MMTSelectFlux_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str As String
        ParentORI.Items.Clear()
        ParentDEST.Items.Clear()

        ' Both combos get every name of the parent-type enum, so their text can always be parsed
        ' back to the enum in the Bind methods.
        For Each str In [Enum].GetNames(GetType(Fonctions.TypeDeParent))
            Me.ParentORI.Items.Add(str)
            Me.ParentDEST.Items.Add(str)
        Next

        ' Setting Text to a listed name selects that item, which can fire the SelectedIndexChanged
        ' handlers and bind the groups if a map is already set.
        ParentORI.Text = Fonctions.TypeDeParent.Carte.ToString
        ParentDEST.Text = Fonctions.TypeDeParent.Carte.ToString
    End Sub

    ''' <summary>
    ''' Assigning a variable set immediately rebuilds ListVar from it.
    ''' </summary>
    Friend Property Variables() As MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal value As MyVariables)
            Vars = value
            ListeVariables()
        End Set
    End Property

    Private Sub ParentDEST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentDEST.SelectedIndexChanged
        BindNomGroupesDEST()
    End Sub

    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        BindNomGroupesORI()
    End Sub


#Region "Filtering and events Bind group"
    
    ''' <summary>
    ''' Parses the chosen origin parent type, case-insensitively. It shows the group combo and its
    ''' label only for types other than Carte, then fills the combo with the keys of the matching
    ''' map collection. For example, choosing Polygone lists every key of mCarte.Polygones.
    ''' </summary>
    Public Sub BindNomGroupesORI()
        If mCarte Is Nothing Then Exit Sub
        Dim Dp As Fonctions.TypeDeParent
        Dp = DirectCast([Enum].Parse(GetType(Fonctions.TypeDeParent), Me.ParentORI.Text, True), Fonctions.TypeDeParent)

        GRORI.Items.Clear()

        If Dp = Fonctions.TypeDeParent.Carte Then
            Me.GRORI.Visible = False
            Me.LORI.Visible = False
        Else
            Me.GRORI.Visible = True
            Me.LORI.Visible = True
        End If

        Select Case Dp
            ' Carte has no named groups, so the combo is left empty and hidden.
            Case Fonctions.TypeDeParent.Carte
            Case Fonctions.TypeDeParent.Point

                For Each p As DictionaryEntry In mCarte.Points
                    Me.GRORI.Items.Add(p.Key)
                Next

            Case Fonctions.TypeDeParent.Flux

                For Each fl As DictionaryEntry In mCarte.Flux
                    Me.GRORI.Items.Add(fl.Key)
                Next

            Case Fonctions.TypeDeParent.Polygone

                For Each Pg As DictionaryEntry In mCarte.Polygones
                    Me.GRORI.Items.Add(Pg.Key)
                Next

            Case Fonctions.TypeDeParent.Reseau
                For Each R As DictionaryEntry In mCarte.Reseaux
                    Me.GRORI.Items.Add(R.Key)
                Next
        End Select

        ' Preselects the first key; the cast requires the collection keys to be strings.
        If Me.GRORI.Items.Count > 0 Then Me.GRORI.Text = DirectCast(Me.GRORI.Items(0), String)

    End Sub

    ''' <summary>
    ''' Same steps as BindNomGroupesORI, applied to the destination combo, its group list and its
    ''' label.
    ''' </summary>
    Public Sub BindNomGroupesDEST()
        If mCarte Is Nothing Then Exit Sub
        Dim Dp As Fonctions.TypeDeParent
        Dp = DirectCast([Enum].Parse(GetType(Fonctions.TypeDeParent), Me.ParentDEST.Text, True), Fonctions.TypeDeParent)

        GRDest.Items.Clear()

        If Dp = Fonctions.TypeDeParent.Carte Then
            Me.GRDest.Visible = False
            Me.LDest.Visible = False

        Else
            Me.GRDest.Visible = True
            Me.LDest.Visible = True
        End If


        Select Case Dp

            Case Fonctions.TypeDeParent.Carte

            Case Fonctions.TypeDeParent.Point

                For Each p As DictionaryEntry In mCarte.Points
                    Me.GRDest.Items.Add(p.Key)
                Next

            Case Fonctions.TypeDeParent.Flux

                For Each fl As DictionaryEntry In mCarte.Flux
                    Me.GRDest.Items.Add(fl.Key)
                Next

            Case Fonctions.TypeDeParent.Polygone

                For Each Pg As DictionaryEntry In mCarte.Polygones
                    Me.GRDest.Items.Add(Pg.Key)
                Next

            Case Fonctions.TypeDeParent.Reseau
                For Each R As DictionaryEntry In mCarte.Reseaux
                    Me.GRDest.Items.Add(R.Key)
                Next
        End Select

        If Me.GRDest.Items.Count > 0 Then Me.GRDest.Text = DirectCast(Me.GRDest.Items(0), String)

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the four columns and one row per variable. Numeric types get image 0 and all others
    ''' image 1. BeginUpdate/EndUpdate hold off repainting until every row is added.
    ''' </summary>
    Private Function ListeVariables()
        Me.ListVar.Columns.Clear()
        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        Dim i As Integer = 0
        For i = 0 To Vars.Count - 1
            Dim nom As String = Vars(i).Nom
            Dim Lvar As New ListViewItem(nom)
            Dim ty As String = Vars(i).mType.ToString
            Lvar.SubItems.Add(ty)
            Lvar.SubItems.Add(Vars(i).mFormat)
            Lvar.SubItems.Add(Vars(i).Label)
            If Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
                Me.ListVar.Items.Add(Lvar).ImageIndex = 0
            Else
                Me.ListVar.Items.Add(Lvar).ImageIndex = 1
            End If

        Next
        Me.ListVar.EndUpdate()
    End Function

    Private Sub AddID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddID.Click
        ' Ajout des attributs dans la liste des identifiants
        Dim i As Integer
        Dim lvi As ListViewItem
        ' Every item is scanned, so when several are selected the last one in list order wins. For
        ' example, with rows 1 and 3 selected, TID gets row 3's name.
        For i = 0 To Me.ListVar.Items.Count - 1
            lvi = Me.ListVar.Items.Item(i)
            If lvi.Selected Then
                Me.TID.Text = lvi.Text
            End If
        Next
        Dim A As String = IsOKForSuivant()
        ' In VB, comparing a string to Nothing also treats an empty string as equal, so only a
        ' non-empty message counts as a failure.
        If A = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Me.Info.Text = A
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    ''' <summary>
    ''' Same as AddID_Click, but fills the origin identifier box.
    ''' </summary>
    Private Sub AddIDORI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddIDOri.Click
        ' Ajout des attributs dans la liste des identifiants
        Dim i As Integer
        Dim lvi As ListViewItem
        For i = 0 To Me.ListVar.Items.Count - 1
            lvi = Me.ListVar.Items.Item(i)
            If lvi.Selected Then
                Me.TIDOri.Text = lvi.Text
            End If
        Next
        Dim A As String = IsOKForSuivant()
        If A = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Me.Info.Text = A
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    ''' <summary>
    ''' Same as AddID_Click, but fills the destination identifier box.
    ''' </summary>
    Private Sub AddIDDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddIDDest.Click
        ' Ajout des attributs dans la liste des identifiants
        Dim i As Integer
        Dim lvi As ListViewItem
        For i = 0 To Me.ListVar.Items.Count - 1
            lvi = Me.ListVar.Items.Item(i)
            If lvi.Selected Then
                Me.TIDDest.Text = lvi.Text
            End If
        Next
        Dim A As String = IsOKForSuivant()
        If A = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Me.Info.Text = A
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    ''' <summary>
    ''' Same as AddID_Click, but fills the value box.
    ''' </summary>
    Private Sub AddValeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddValeur.Click
        Dim i As Integer
        Dim lvi As ListViewItem
        For i = 0 To Me.ListVar.Items.Count - 1
            lvi = Me.ListVar.Items.Item(i)
            If lvi.Selected Then
                Me.TVAL.Text = lvi.Text
            End If
        Next
        Dim A As String = IsOKForSuivant()
        If A = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Me.Info.Text = A
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first problem found, or Nothing when all checks pass. The origin and destination
    ''' identifiers must name existing variables. The identifier in TID and the value in TVAL must
    ''' differ, ignoring case, unless TID is empty. For example, TID "Code" with TVAL "CODE" fails.
    ''' TID and TVAL themselves are not checked for existence.
    ''' </summary>
    Private Function IsOKForSuivant() As String
        If Not Vars.VariableExiste(Me.TIDOri.Text) Then
            Return "La variable '" & Me.TIDOri.Text & "' n'existe pas"
        ElseIf Not Vars.VariableExiste(Me.TIDDest.Text) Then
            Return "La variable '" & Me.TIDDest.Text & "' n'existe pas"
        ElseIf Me.TVAL.Text.ToUpper = Me.TID.Text.ToUpper And Not (Me.TID.Text = "") Then
            Return "Les 2 variables ne peuvent pas avoir le même nom"
        Else
            Return Nothing
        End If
    End Function

End Class
