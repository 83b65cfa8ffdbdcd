' Shows a dialog where the user picks variables from one list and builds an ordered selection in a
' second list. The selection is read back as one string of names. On load, ListVar is filled from
' the MyVariables passed to the constructor. Button2 copies the selected ListVar rows into
' ListeTri, skipping names already there, and Button3 deletes the selected ListeTri rows. Button1
' and Fermer set DialogResult to OK or Cancel, and callers read ByVars afterwards.
Imports SELRAZO.Parseur
Namespace Formes.Variables
Public Class MMTChoixByVars
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' The constructor replaces this empty instance; if Nothing is passed, the Load handler leaves
    ''' both lists empty.
    ''' </summary>
    Private Vars As New MyVariables

    Public Sub New(ByVal Vars As MyVariables)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Vars = Vars

    End Sub

    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Vars Is Nothing Then ListeVariables()
    End Sub

    Public ReadOnly Property ByVars() As String
        Get
            ' Joins ListeTri names in display order, uppercased and separated by single spaces:
            ' rows "age" and "sexe" give "AGE SEXE", and an empty ListeTri gives "".
            Dim Tmp As String = ""
            For I As Integer = 0 To ListeTri.Items.Count - 1
                Dim Item As ListViewItem = ListeTri.Items(I)
                Tmp &= Item.Text.ToUpper & " "
            Next
            Return Tmp.Trim
        End Get
    End Property

    Private Function ListeVariables() As Object
        ' Construit les colonnes des listes
        ListVar.Columns.Clear()
        ' Both lists are rebuilt with the same four columns, so rows copied by TryAdd line up with
        ' ListVar.
        ListeTri.Columns.Clear()
        ' Construit la liste des variables
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListeTri.Items.Clear()
        ListVar.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        ListVar.Columns.Add("Type", 50, HorizontalAlignment.Left)
        ListVar.Columns.Add("Format", 50, HorizontalAlignment.Left)
        ListVar.Columns.Add("Label", 150, HorizontalAlignment.Left)
        ListeTri.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        ListeTri.Columns.Add("Type", 50, HorizontalAlignment.Left)
        ListeTri.Columns.Add("Format", 50, HorizontalAlignment.Left)
        ListeTri.Columns.Add("Label", 150, HorizontalAlignment.Left)
        For I As Integer = 0 To Vars.Count - 1
            Dim V As String = Vars(I).Nom
            Dim Item As New ListViewItem(V)
            Dim TypeV As String = Vars(I).mType.ToString
            Item.SubItems.Add(TypeV)
            Item.SubItems.Add(Vars(I).mFormat)
            Item.SubItems.Add(Vars(I).Label)
            ' Icon 0 marks numeric types and icon 1 marks every other type.
            If Parseur.MyVariable.IsTypeNumeric(Vars(I).mType) Then
                ListVar.Items.Add(Item).ImageIndex = 0
            Else
                ListVar.Items.Add(Item).ImageIndex = 1
            End If
        Next
        ListVar.EndUpdate()
    End Function

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ListeTri.BeginUpdate()
        ' Selected rows are added in ListVar order, not in the order the user clicked them.
        For I As Integer = 0 To ListVar.Items.Count - 1
            Dim Item As ListViewItem = ListVar.Items(I)
            If Item.Selected Then
                TryAdd(Item.Text)
            End If
        Next
        ListeTri.EndUpdate()
        ListeTri.Refresh()
    End Sub

    Private Sub TryAdd(ByVal NomVar As String)
        If Not VarExiste(NomVar) Then
            ' The row is rebuilt from the variable collection by name rather than copied from the
            ' ListVar row.
            Dim V As MyVariable = Vars.Variable(NomVar)
            Dim Item As New ListViewItem(NomVar)
            Dim TypeV As String = V.mType.ToString
            Item.SubItems.Add(TypeV)
            Item.SubItems.Add(V.mFormat)
            Item.SubItems.Add(V.Label)
            ' The icon is chosen by the type's text, and a variable whose type text is neither "N"
            ' nor "C" is not added to ListeTri.
            If TypeV = "N" Then
                ListeTri.Items.Add(Item).ImageIndex = 0
            ElseIf TypeV = "C" Then
                ListeTri.Items.Add(Item).ImageIndex = 1
            End If
        End If
    End Sub

    Private Function VarExiste(ByVal NomVar As String) As Boolean
        For I As Integer = 0 To ListeTri.Items.Count - 1
            Dim Item As ListViewItem = ListeTri.Items(I)
            ' An exact, case-sensitive text match is what keeps duplicate names out of ListeTri.
            If Item.Text = NomVar Then Return True
        Next
        Return False
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ListeTri.BeginUpdate()
        ' Walking backwards lets RemoveAt drop a row without shifting the indexes of rows still to
        ' be checked.
        For I As Integer = ListeTri.Items.Count - 1 To 0 Step -1
            Dim Item As ListViewItem = ListeTri.Items(I)
            If Item.Selected Then
                ListeTri.Items.RemoveAt(I)
            End If
        Next
        ListeTri.EndUpdate()
        ListeTri.Refresh()

    End Sub
End Class
End Namespace
