' A Windows Forms user control that lets the user choose which parsed variables act as longitude,
' latitude and an optional identifier. Assigning the Variables property fills the list view. Each
' of the three buttons copies the selected row's name into its text box, then runs the shared
' check in IsOKForSuivant. It then raises OKForSuivant or NotOKForSuivant and shows any message in
' Info. Variables has to be assigned before any button is used, because both the listing and the
' check read Vars.
Imports System.Windows.Forms

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur

''' <summary>
''' contrôle permettant de sélectionner les variables longitude / latitude
''' </summary>
''' <remarks></remarks>
Public Class MMTSelectLongLat
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Variables
    ''' </summary>
    ''' <remarks></remarks>
    Private Vars As Parseur.MyVariables
    ''' <summary>
    ''' Evènement : ok pour suivant
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OKForSuivant()
    ''' <summary>
    ''' Evènement : Pas OK pour suivant
    ''' </summary>
    ''' <remarks></remarks>
    Public Event NotOKForSuivant()
    ''' <summary>
    ''' Constructeur par défaut
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' The transparent colour is accepted only because SupportsTransparentBackColor was enabled
        ' just above; without that style WinForms rejects Color.Transparent.
        BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Définit ou retourne les variables
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property Variables() As Parseur.MyVariables
        Get
            Variables = Vars
        End Get
        Set(ByVal Value As Parseur.MyVariables)
            ' Each assignment replaces the list contents, so the rows always match the latest
            ' variable set.
            Vars = Value
            ListeVariables()
        End Set
    End Property
    ''' <summary>
    ''' Affiche les variables
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ListeVariables()
        Dim i As Integer
        Dim item As ListViewItem
        Dim Nom, Format, Type As String
        ' Columns are cleared as well as items, so assigning Variables twice does not stack a
        ' second set of headers.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        'add columns for the ListView
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        'add the items
        For i = 0 To Vars.Count - 1
            Nom = Vars(i).Nom
            item = New ListViewItem(Nom)
            Type = Vars(i).mType.ToString
            item.SubItems.Add(Type) 'SousItem Types
            item.SubItems.Add(Vars(i).mFormat) 'SousItem Formats
            item.SubItems.Add(Vars(i).Label) 'SousItem Label
            ' Numeric types get image 0 and all others image 1, which relies on the order of the
            ' list view's image list.
            If Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
                ListVar.Items.Add(item).ImageIndex = 0
            Else
                ListVar.Items.Add(item).ImageIndex = 1
            End If
        Next
        ListVar.EndUpdate()

    End Function
    ''' <summary>
    ''' longitude
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLong.Click
        Dim i As Integer
        Dim itemS As ListViewItem
        '
        For i = 0 To ListVar.Items.Count - 1
            itemS = ListVar.Items.Item(i)
            If itemS.Selected Then
                TLONG.Text = itemS.Text
            End If
        Next
        '
        Dim res As String
        '
        res = IsOKForSuivant()
        '
        If res = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = res
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    Private Sub AddLat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLat.Click
        Dim i As Integer
        Dim itemS As ListViewItem
        '
        For i = 0 To ListVar.Items.Count - 1
            itemS = ListVar.Items.Item(i)
            If itemS.Selected Then
                TLAT.Text = itemS.Text
            End If
        Next
        Dim res As String
        '
        res = IsOKForSuivant()
        '
        If res = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = res
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    ''' <summary>
    ''' This button fills the identifier box, which the check treats as optional.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim itemS As ListViewItem
        '
        For i = 0 To ListVar.Items.Count - 1
            itemS = ListVar.Items.Item(i)
            If itemS.Selected Then
                ID.Text = itemS.Text
            End If
        Next
        Dim res As String
        '
        res = IsOKForSuivant()
        '
        If res = Nothing Then
            Info.Text = ""
            RaiseEvent OKForSuivant()
        Else
            Info.Text = res
            RaiseEvent NotOKForSuivant()
        End If
    End Sub
    ''' <summary>
    ''' Retourne un message d'erreur, ou une chaîne vide si c'est ok pour suivant
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsOKForSuivant() As String
        ' Rules are tested in order and only the first failure is reported: longitude exists,
        ' latitude exists, identifier exists if not blank, then longitude differs from latitude.
        If Not Vars.VariableExiste(TLONG.Text) Then
            Return "La variable '" & TLONG.Text & "' n'existe pas"
        ElseIf Not Vars.VariableExiste(TLAT.Text) Then
            Return "La variable '" & TLAT.Text & "' n'existe pas"
        ElseIf Not ID.Text = "" And Not Vars.VariableExiste(ID.Text) Then
            Return "La variable '" & ID.Text & "' n'existe pas"
        ElseIf TLONG.Text.ToUpper = TLAT.Text.ToUpper Then
            Return "Les 2 variables ne peuvent pas avoir le même nom"
        Else
            Return ""
        End If
    End Function
End Class
