' A transparent user control that shows every variable of a MyVariables collection in a list and
' lets the user pick two of them, one into TID and one into TVAL. Assigning Variables rebuilds the
' list. Each Add button copies the selected item's name into its text box, then runs the shared
' check, which either raises OKForSuivant or shows a message in Info and raises NotOKForSuivant.
' Variables must be assigned before either button is clicked, because the check reads Vars.
Option Strict Off
Option Explicit On 

Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Carte.Base.Variables

Public Class MMTSelectValeur
    Inherits System.Windows.Forms.UserControl

    Private Vars As Parseur.MyVariables

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' WinForms only accepts Color.Transparent as BackColor once this style is enabled;
        ' otherwise the next line throws.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()

    Friend Property Variables() As Parseur.MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal Value As Parseur.MyVariables)
            Vars = Value
            ' Every assignment repopulates the list, so Value must not be Nothing, since
            ' ListeVariables reads Vars.Count.
            ListeVariables()
        End Set
    End Property

    Private Function ListeVariables()
        Dim i As Integer
        Dim ItemNew As System.Windows.Forms.ListViewItem
        Dim StrTmp1 As String
        Dim nom As String

        ' Columns are cleared as well as items so that repeated assignments do not stack duplicate
        ' headers.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()                                                           'Suppression des variables
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        For i = 0 To Vars.Count - 1 'Vars est un objet MyVariables contenant les variables
            nom = CStr(Vars.Item(i).Nom)
            ItemNew = New System.Windows.Forms.ListViewItem(nom) 'Nom
            StrTmp1 = CStr(Vars.Item(i).mType.ToString)    'Type num/alpha
            ItemNew.SubItems.Add(StrTmp1)
            ItemNew.SubItems.Add(Vars.Item(i).mFormat)  'Format D/N/B/H
            ItemNew.SubItems.Add(Vars.Item(i).Label)    'Label
            ' Image 0 marks numeric variables and image 1 marks all other types.
            If Parseur.MyVariable.IsTypeNumeric(Vars.Item(i).mType) Then
                ListVar.Items.Add(ItemNew).ImageIndex = 0
            Else
                ListVar.Items.Add(ItemNew).ImageIndex = 1
            End If
        Next i
        ListVar.EndUpdate()
    End Function

    Private Sub AddID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddID.Click
        Dim i As Integer
        Dim ItemNew As System.Windows.Forms.ListViewItem
        Dim s As String

        ' If several items are selected, the last one wins. If none is selected, TID keeps its
        ' previous text, but the check still runs.
        For i = 0 To ListVar.Items.Count - 1 'Variable source
            ItemNew = ListVar.Items.Item(i)
            If ItemNew.Selected Then
                TID.Text = ItemNew.Text
            End If
        Next

        s = IsOKForSuivant()
        ' In VB, = treats Nothing and an empty string as equal, so either result counts as valid.
        If s = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Info.Text = s
            RaiseEvent NotOKForSuivant()
        End If

    End Sub

    Private Sub AddValeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddValeur.Click
        Dim i As Integer
        Dim ItemNew As System.Windows.Forms.ListViewItem
        Dim s As String

        For i = 0 To ListVar.Items.Count - 1 'Variable source
            ItemNew = ListVar.Items.Item(i)
            If ItemNew.Selected Then
                TVAL.Text = ItemNew.Text
            End If
        Next

        s = IsOKForSuivant()
        If s = Nothing Then
            RaiseEvent OKForSuivant()
        Else
            Info.Text = s
            RaiseEvent NotOKForSuivant()
        End If

    End Sub

    Private Function IsOKForSuivant() As String
        Dim s As String

        ' Only the first failing rule is reported, in this order: TID exists, TVAL exists, names
        ' differ.
        If Not Vars.VariableExiste(TID.Text) Then
            s = "La variable '" & TID.Text & "' n'existe pas"
        ElseIf Not Vars.VariableExiste(TVAL.Text) Then
            s = "La variable '" & TVAL.Text & "' n'existe pas"
        ElseIf TVAL.Text.ToUpper = TID.Text.ToUpper Then
            s = "Les 2 variables ne peuvent pas avoir le même nom"
        Else
            Return Nothing
        End If

        Return s
    End Function
End Class
