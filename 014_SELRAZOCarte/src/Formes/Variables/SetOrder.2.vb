' Reorders a cloned variable collection. The list view shows each variable by position with its
' name, format and label. The two move buttons swap the Index of the first selected variable with
' its neighbour, then rebuild the list and reselect the moved row. OK and Cancel only set
' DialogResult, leaving the caller to read the reordered mVs.
Imports SELRAZO.Carte.Base.Variables

Namespace Formes.Variables
Public Class SetOrder
    Inherits SELRAZO.Windows.Forms.MyToolBoxstyle

    Public mVs As Base.Variables.MyVariables

    Sub New(ByVal Vs As Base.Variables.MyVariables)
        MyBase.New()
        InitializeComponent()
        mVs = Vs.Clone
    End Sub


    Private Sub SetOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListeVariables()
    End Sub

    ''' <summary>
    ''' Columns and rows are rebuilt from scratch on each call, so the displayed order always
    ''' follows ItemByPosition. BeginUpdate and EndUpdate batch the redraw.
    ''' </summary>
    Private Function ListeVariables()
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        ListVar.Columns.Add("Format", 50, HorizontalAlignment.Left)
        ListVar.Columns.Add("Label", 150, HorizontalAlignment.Left)
        Dim i As Integer
        Dim lstitem As ListViewItem
        Dim d As MyVariable
        For i = 0 To mVs.Count - 1
            d = mVs.ItemByPosition(i)
            lstitem = New ListViewItem(d.Nom)
            lstitem.SubItems.Add(d.mFormat)
            lstitem.SubItems.Add(d.Label)
            ListVar.Items.Add(lstitem).ImageIndex = 0
        Next
        ListVar.EndUpdate()
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only the first selected row moves, because Return ends the loop after one swap. Example:
        ' with A, B, C at positions 0, 1, 2 and B selected, B gets Index 0 and A gets 1. The list
        ' is rebuilt as B, A, C and row 0 is selected.
        For i As Integer = 0 To ListVar.Items.Count - 1
            Dim itm As ListViewItem = ListVar.Items(i)
            If itm.Selected = True Then
                Dim v As MyVariable
                Dim v2 As MyVariable
                v = mVs.Variable(itm.Text)
                ' A variable at Index 0 is already first, so nothing changes.
                If v.Index > 0 Then
                    v2 = mVs.ItemByPosition(v.Index - 1)
                    If Not v2 Is Nothing Then
                        v2.Index = v.Index
                        v.Index = v.Index - 1
                        Call ListeVariables()
                        ' This relies on row i showing the variable at position i, as
                        ' ListeVariables builds it.
                        ListVar.Items(i - 1).Selected = True
                        Return
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For i As Integer = 0 To ListVar.Items.Count - 1
            Dim itm As ListViewItem = ListVar.Items(i)
            If itm.Selected = True Then
                Dim v As MyVariable
                Dim v2 As MyVariable
                v = mVs.Variable(itm.Text)
                ' The bound is the row count, so the last row cannot move down.
                If v.Index < ListVar.Items.Count - 1 Then
                    v2 = mVs.ItemByPosition(v.Index + 1)
                    If Not v2 Is Nothing Then
                        v2.Index = v.Index
                        v.Index = v.Index + 1
                        Call ListeVariables()
                        ListVar.Items(i + 1).Selected = True
                        Return
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
