' A modal picker that lists variables and lets the user mark one as the ID variable, which the
' caller reads from iID after closing. The constructor fills the list from the variables handed
' in. A click on a row enables Button1, and Button1 records the selected variable's index and
' redraws the list so that name shows in red. Fermer only closes the dialog with OK; nothing is
' undone on close.
Namespace Formes.Variables
Public Class MMTChoixIDVars

    ''' <summary>
    ''' Starts as an empty collection, so when the constructor gets Nothing the list stays unfilled
    ''' and no row can enable Button1.
    ''' </summary>
    Private Vars As New Selrazo.Parseur.MyVariables

    ''' <summary>
    ''' Index into Vars of the chosen ID variable; -1 means none chosen yet, and ListeVariables then
    ''' skips the name lookup.
    ''' </summary>
    Public iID As Integer = -1

    Public Sub New(ByVal Vs As Selrazo.Parseur.MyVariables)
        MyBase.New()
        InitializeComponent()
        If Not Vs Is Nothing Then
            ' The form works on what Vs.Clone returns, not on Vs itself, so indices in iID refer
            ' to this clone.
            Vars = CType(Vs.Clone, Selrazo.Parseur.MyVariables)
            ListeVariables()
        End If
    End Sub

    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        Dim i As Integer
        Dim iV As Integer
        Dim V As Selrazo.Parseur.MyVariable

        ' Each selected row is mapped back to its variable by name, since row positions can differ
        ' from Vars indices when some variables are not listed.
        For i = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(i).Selected Then
                iV = Vars.IndiceVariable(Me.ListVar.Items(i).Text)
                V = Vars.Item(iV)
                If Not V Is Nothing Then
                    Me.Button1.Enabled = True
                End If
            End If
        Next
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim iV As Integer
        Dim V As Selrazo.Parseur.MyVariable

        ' With several rows selected, each one in turn overwrites iID, so the last selected
        ' variable found wins.
        For i = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(i).Selected Then
                iV = Vars.IndiceVariable(Me.ListVar.Items(i).Text)
                V = Vars.Item(iV)
                If Not V Is Nothing Then
                    Me.SetIDVar(V)
                    ListeVariables()
                End If
            End If
        Next
    End Sub

    Private Sub ListeVariables()
        Dim i As Integer
        Dim vItem As ListViewItem
        Dim Nom As String
        ' Columns are cleared and re-added on every call because this method also runs after each
        ' ID choice.
        Me.ListVar.Columns.Clear()
        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        Dim NomID As String = ""
        If iID > -1 Then
            NomID = Vars.Item(Me.iID).Nom
        End If
        For i = 0 To Me.Vars.Count - 1
            Nom = Vars.Item(i).Nom
            vItem = New ListViewItem(Nom)
            ' Comparing by name rather than index keeps the red mark on the right row even though
            ' some variables produce no row.
            If Nom = NomID Then
                vItem.ForeColor = Color.Red
            End If
            vItem.SubItems.Add(Vars.Item(i).mType.ToString)
            vItem.SubItems.Add(Vars.Item(i).mFormat)
            vItem.SubItems.Add(Vars.Item(i).Label)
            ' Only numeric variables (icon 0) and type C variables (icon 1) are added; an item
            ' built for any other type is dropped and never shown.
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(Vars.Item(i).mType) Then
                Me.ListVar.Items.Add(vItem).ImageIndex = 0
            ElseIf Vars.Item(i).mType = Selrazo.Parseur.MyVariable.TypeDeVariable.C Then
                Me.ListVar.Items.Add(vItem).ImageIndex = 1
            End If
        Next
        Me.ListVar.EndUpdate()
    End Sub

    Private Function SetIDVar(ByVal V As Selrazo.Parseur.MyVariable) As Boolean
        ' The index is looked up again by name in Vars rather than taken from the row, so iID
        ' always points into this form's own collection.
        Dim newIndice As Integer = Vars.IndiceVariable(V.Nom)
        iID = newIndice
        Return Nothing
    End Function

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
