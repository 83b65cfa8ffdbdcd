' Shows a set of variables in a list and passes the user's selection to the StatDESC1 control
' whenever it raises GetVar or GetCla. Assigning the Variables property rebuilds the list. The OK
' button closes the dialog only once a set has been assigned. Cancel clears the set before
' closing.
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Parseur

Namespace Formes.Stats
Partial Public Class Descriptives
    Inherits MyToolBoxStyle

    Public ID As String

    Private Vars As MyVariables

    Private Sub Descriptives_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Friend Property Variables() As MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal value As MyVariables)
            ' Assigning Nothing stores it but leaves the existing rows on screen, because only a
            ' non-null set triggers a rebuild.
            Vars = value
            If value IsNot Nothing Then
                Call ListeVariables()
            End If

        End Set
    End Property

    Private Sub ListeVariables()
        If Vars Is Nothing Then Exit Sub

        ' Headers are cleared and re-added on every rebuild, so assigning a set twice does not
        ' duplicate columns.
        ListVar.Columns.Clear()

        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Dim i As Integer
        For i = 0 To Vars.Count - 1
            Dim name As String = Vars(i).Nom
            Dim ObjetListe As New ListViewItem(name)
            Dim str As String = Vars(i).mType.ToString
            ObjetListe.SubItems.Add(str)
            ObjetListe.SubItems.Add(Vars(i).mFormat)
            ObjetListe.SubItems.Add(Vars(i).Label)
            ' Only numeric and Datetime variables reach the list, with icon 0 or 1. Rows of any
            ' other type are built but never added, so they cannot be selected.
            If MyVariable.IsTypeNumeric(Vars(i).mType) Then
                ListVar.Items.Add(ObjetListe).ImageIndex = 0
            ElseIf Vars(i).mType = MyVariable.TypeDeVariable.Datetime Then
                ListVar.Items.Add(ObjetListe).ImageIndex = 1
            End If
        Next
        ListVar.EndUpdate()
    End Sub


    Private Sub StatDESC1_GetVar() Handles StatDESC1.GetVar
        Dim NombreObjetSelectionnés As Short
        NombreObjetSelectionnés = 0
        Dim ListeVars() As String
        Dim item As ListViewItem
        For Each item In ListVar.Items
            If item.Selected Then
                ' The array grows by one for each selected row. For example, two selected rows
                ' fill indices 0 and 1, and the count ends at 2.
                ReDim Preserve ListeVars(NombreObjetSelectionnés)
                ListeVars(NombreObjetSelectionnés) = item.Text
                NombreObjetSelectionnés += 1
            End If
        Next

        ' With nothing selected the array is never allocated, so SetVar is not called at all.
        If Not IsNothing(ListeVars) Then
            StatDESC1.SetVar(ListeVars)
        End If
    End Sub
    ''' <summary>
    ''' The selection is collected exactly as in GetVar but is handed to SetCla.
    ''' </summary>
    Private Sub StatDESC1_GetCla() Handles StatDESC1.GetCla
        Dim NombreObjetSelectionnés As Short
        NombreObjetSelectionnés = 0
        Dim ListeVars() As String
        Dim item As ListViewItem
        For Each item In ListVar.Items
            If item.Selected Then
                ReDim Preserve ListeVars(NombreObjetSelectionnés)
                ListeVars(NombreObjetSelectionnés) = item.Text
                NombreObjetSelectionnés += 1
            End If
        Next

        If Not IsNothing(ListeVars) Then
            StatDESC1.SetCla(ListeVars)
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Variables IsNot Nothing Then
            ' Without an assigned set, no DialogResult is set, so the dialog stays open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Variables IsNot Nothing Then
            ' This goes through the property setter, which skips the rebuild for Nothing.
            Variables = Nothing
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


End Class
End Namespace
