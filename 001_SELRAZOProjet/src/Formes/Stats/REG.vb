' Shows a set of variables in a ListView, with name, type, format and label columns, and answers
' requests from the embedded StatREG1 control by passing back the names of the selected rows.
' Assigning Variables fills the list. Each time StatREG1 raises GetVar, GetIndi, GetModal or
' GetReg, the matching handler reads the current selection. OK closes the dialog only once
' variables have been set, and Cancel clears them before closing.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Projet.Formes.Controls.Stats

Namespace Formes.Stats

Public Class REG : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Dim Vars As MyVariables

    Friend Property Variables() As MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal value As MyVariables)
            ' Setting Nothing clears the field but leaves the rows already shown in the list.
            Vars = value
            If value IsNot Nothing Then
                ListeVariables()
            End If
        End Set
    End Property

    Private Sub ListeVariables()
      If Vars Is Nothing Then Exit Sub

      Dim MonItem As ListViewItem  'item list
      Dim Varnom As String
      Dim VarType As String = ""

      ' Columns are cleared before they are added again, so assigning Variables more than once
      ' does not stack duplicate columns.
      ListVar.Columns.Clear()
      ListVar.BeginUpdate()
      ListVar.Items.Clear() ' Efface le contenu dans la ListBar
      'Ajoute les colonnes
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left) ' Type de variable
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left) ' Format de variable
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

      'Remplit le tableau des variables avec les icônes adéquates
      For i As Integer = 0 To Vars.Count - 1
        Varnom = Vars.Item(i).Nom
        MonItem = New ListViewItem(Varnom)
        VarType = Vars.Item(i).mType.ToString
        MonItem.SubItems.Add(VarType)
        MonItem.SubItems.Add(Vars.Item(i).mFormat)
        MonItem.SubItems.Add(Vars.Item(i).Label)
        ' Icône selon le type de la variable
        If MyVariable.IsTypeNumeric(Vars.Item(i).mType) Then
          ' Rows are added only inside these two branches, so a variable that is neither numeric
          ' nor of type C gets no row at all.
          ListVar.Items.Add(MonItem).ImageIndex = 0  'Val numérique
        ElseIf Vars.Item(i).mType = MyVariable.TypeDeVariable.C Then
          ListVar.Items.Add(MonItem).ImageIndex = 1  'Val caractère
        End If
      Next i

      ListVar.EndUpdate()

    End Sub

    Private Sub StatREG1_GetVar() Handles StatREG1.GetVar
      Dim VAR() As String
      Dim i As Short = 0
      For Each lv As ListViewItem In ListVar.Items
        If lv.Selected Then
          ' The array grows by one for each selected row, so three selected rows fill indexes 0 to
          ' 2 in list order. With no selection it stays Nothing and SetVar is skipped.
          ReDim Preserve VAR(i)
          VAR(i) = lv.Text
          i += 1S
        End If
      Next
      If Not IsNothing(VAR) Then
        StatREG1.SetVar(VAR)
      End If
    End Sub
    Private Sub StatREG1_GetIndi() Handles StatREG1.GetIndi
      Dim Indi As String = ""
      Dim i As Short

      For Each lv As ListViewItem In ListVar.Items
        If lv.Selected Then
          ' When several rows are selected, the last one in list order wins. With no selection
          ' Indi stays empty and SetIndi is not called.
          Indi = lv.Text
          i += 1S
        End If
      Next
      If Indi <> "" Then
        StatREG1.SetIndi(Indi)
      End If
    End Sub
    Private Sub StatREG1_GetModal() Handles StatREG1.GetModal
      Dim MODAL() As String
      Dim i As Short = 0
      For Each lv As ListViewItem In ListVar.Items
        If lv.Selected Then
          ' Builds the array in the same way as GetVar, and skips SetModal when nothing is
          ' selected.
          ReDim Preserve MODAL(i)
          MODAL(i) = lv.Text
          i += 1S
        End If
      Next
      If Not IsNothing(MODAL) Then
        StatREG1.SetModal(MODAL)
      End If
    End Sub
    Private Sub StatREG1_GetReg() Handles StatREG1.GetReg
      Dim Reg As String = ""
      Dim i As Short

      For Each lv As ListViewItem In ListVar.Items
        If lv.Selected Then
          ' Follows the same last-selected rule as GetIndi.
          Reg = lv.Text
          i += 1S
        End If
      Next
      If Reg <> "" Then
        StatREG1.SetReg(Reg)
      End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      ' Without variables the click does nothing and the dialog stays open.
      If Variables Is Nothing Then
        Exit Sub
      End If

      Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
      If Variables IsNot Nothing Then
        ' Clearing the property first means a caller that reads Variables after Cancel gets
        ' Nothing.
        Variables = Nothing
      End If
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
  End Class
End Namespace
