' Lets the user reorder the legends held in mLs, the object returned by Ls.Clone. ListeLegendes
' rebuilds the list view from scratch with one row per position. Each row shows the position
' number, the entry at the same index of GetArrayValeur, the legend text and the legend's back
' colour. The up and down buttons swap the Index of the selected legend with its neighbour,
' rebuild the list and reselect the moved row. OK and Cancel only set DialogResult, and the caller
' reads mLs.
Namespace Formes.Proprietes
Public Class SetOrderLegende
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public mLs As Carte.Legendes.MyLegends

#Region "Initialisations"
    Public Sub New(ByVal Ls As Carte.Legendes.MyLegends)
        InitializeComponent()

        mLs = Ls.Clone

    End Sub

    Private Sub SetOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ListeLegendes()
    End Sub

    ''' <summary>
    ''' Called after every move, so the rows always reflect the current Index values. A position for
    ''' which ItemByPosition returns Nothing gets no row.
    ''' </summary>
    Private Function ListeLegendes()
        Me.ListVar.Columns.Clear()
        ' BeginUpdate and EndUpdate suspend redrawing while all the rows are re-added.
        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()
        Me.ListVar.Columns.Add("Nouvelle position", 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Position d'origine", 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Texte", 100, HorizontalAlignment.Left)


        Dim Vs As ArrayList = Me.mLs.GetArrayValeur
        For I As Integer = 0 To Me.mLs.Count - 1

            Dim Leg As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(I)
            If Not Leg Is Nothing Then
                ' The row text is the legend's position, which the button handlers pass back to
                ' ItemByPosition through an implicit string-to-integer conversion.
                Dim Itm As New ListViewItem(I.ToString)
                Itm.SubItems.Add(Vs(I))
                Itm.SubItems.Add(Leg.GetTexte)
                Itm.BackColor = Leg.mLeg.Back.Col1
                Me.ListVar.Items.Add(Itm)
            End If
        Next
        Me.ListVar.EndUpdate()

    End Function


#End Region

#Region "Interface"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        For I As Integer = 0 To Me.ListVar.Items.Count - 1
            Dim Itm As ListViewItem = Me.ListVar.Items(I)
            If Itm.Selected Then
                Dim Leg As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(Itm.Text)
                ' Position 0 is the top row, so a legend already there cannot move up.
                If Leg.Index > 0 Then
                    Dim LegBefore As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(Leg.Index - 1)
                    If Not LegBefore Is Nothing Then
                        ' The two Index values are swapped. For example, a selected legend at 3
                        ' goes to 2, and the legend that was at 2 takes 3.
                        LegBefore.Index = Leg.Index
                        Leg.Index = Leg.Index - 1
                        Me.ListeLegendes()
                        ' After the rebuild, the moved legend sits one row higher, so the
                        ' selection follows it. Exit For means only the first selected row is
                        ' moved per click.
                        Me.ListVar.Items(I - 1).Selected = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        For I As Integer = 0 To Me.ListVar.Items.Count - 1
            Dim Itm As ListViewItem = Me.ListVar.Items(I)
            If Itm.Selected Then
                Dim Leg As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(Itm.Text)
                ' The upper bound is the row count minus one, so the last row cannot move down.
                If Leg.Index < Me.ListVar.Items.Count - 1 Then
                    Dim LegBefore As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(Leg.Index + 1)
                    If Not LegBefore Is Nothing Then
                        ' Despite its name, LegBefore here is the legend one position below. It
                        ' takes the selected legend's old Index.
                        LegBefore.Index = Leg.Index
                        Leg.Index = Leg.Index + 1
                        Me.ListeLegendes()
                        Me.ListVar.Items(I + 1).Selected = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets each selected row's background to its legend's back colour.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListVar.Click
        For I As Integer = 0 To Me.ListVar.Items.Count - 1
            Dim Itm As ListViewItem = Me.ListVar.Items(I)
            If Itm.Selected Then
                Dim Leg As Carte.Legendes.MyLegend = Me.mLs.ItemByPosition(Itm.Text)
                Itm.BackColor = Leg.mLeg.Back.Col1
            End If
        Next
    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


End Class
End Namespace
