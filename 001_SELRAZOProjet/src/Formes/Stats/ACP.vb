' Shows a dataset's variables in a list view and passes the user's selection to the embedded
' StatACP1 control. Callers assign Variables, whose setter rebuilds the list with name, type,
' format and label columns. When StatACP1 raises GetVar or GetIndi, the handlers read the selected
' rows and hand the names back through SetVar or SetIndi. Button1 closes with OK only once
' variables are set, and Button3 clears them and cancels.
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Projet.Formes.Controls.Stats


Namespace Formes.Stats
Public Class ACP
    Inherits MyToolBoxStyle
    Public ID As String

    Private Vars As MyVariables

    Private Sub Descriptives_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub


    Friend Property Variables() As MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal monassembly As MyVariables)
            ' Vars is stored before listing because ListeVariables reads the field, and assigning
            ' Nothing leaves the current rows in place.
            Vars = monassembly
            If monassembly IsNot Nothing Then
                Call ListeVariables()
            End If
        End Set
    End Property

    Private Sub ListeVariables()
        ' Listing des variables dans la liste
        If Vars Is Nothing Then Exit Sub
        ' Columns and items are cleared first so that assigning the property again does not
        ' duplicate them.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ' Colonne Label des variables
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ' Colonne Type de variable
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ' Colonne Format de la variable
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ' Colonne Description de la variable
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        Dim NbVars As Integer = Vars.Count - 1
        For CptVar As Integer = 0 To NbVars
            Dim LaCollec As String = Vars.Item(CptVar).Nom
            Dim OneLine As New ListViewItem(LaCollec)
            Dim TypeVar As String = Vars.Item(CptVar).mType.ToString
            OneLine.SubItems.Add(TypeVar)
            OneLine.SubItems.Add(Vars.Item(CptVar).mFormat)
            OneLine.SubItems.Add(Vars.Item(CptVar).Label)
            ' Only numeric variables (icon 0) and type C variables (icon 1) are listed, and other
            ' types are skipped.
            If (MyVariable.IsTypeNumeric(Vars.Item(CptVar).mType)) Then
                ListVar.Items.Add(OneLine).ImageIndex = 0
            ElseIf Vars.Item(CptVar).mType = MyVariable.TypeDeVariable.C Then
                ListVar.Items.Add(OneLine).ImageIndex = 1
            End If
        Next CptVar
        ListVar.EndUpdate()
    End Sub

    Private Sub StatACP1_GetVar() Handles StatACP1.GetVar
        Dim nbnumNum As Short = 0
        Dim NomVarQ1() As String

        For Each IT As ListViewItem In ListVar.Items
            If IT.Selected Then
                ' The array grows by one slot per selected row, so three selected rows fill
                ' indices 0 to 2.
                ReDim Preserve NomVarQ1(nbnumNum)
                NomVarQ1(nbnumNum) = IT.Text
                nbnumNum = nbnumNum + 1
            End If
        Next
        ' With no selection the array stays Nothing and SetVar is not called.
        If Not IsNothing(NomVarQ1) Then StatACP1.SetVar(NomVarQ1)
    End Sub

    Private Sub StatACP1_GetIndi() Handles StatACP1.GetIndi
        Dim NomVarQ1 As String = ""
        Dim nbnumNum As Short = 0

        For Each IT As ListViewItem In ListVar.Items
            If IT.Selected Then
                ' The last selected row wins, so selecting A and then C passes only C.
                NomVarQ1 = IT.Text
                nbnumNum = nbnumNum + 1
            End If
        Next
        If NomVarQ1 <> "" Then StatACP1.SetIndi(NomVarQ1)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Variables IsNot Nothing Then
            ' Setting DialogResult closes the modal form, and without variables the form stays
            ' open.
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If Variables IsNot Nothing Then
            Variables = Nothing
        End If
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
