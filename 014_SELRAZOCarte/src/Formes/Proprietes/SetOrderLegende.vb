' Lets the user reorder the legends of a legend collection in a list. The constructor stores a
' clone of the given collection in mLs. The Load handler fills the list. The two arrow buttons
' swap the Index of the selected legend with its neighbour and then rebuild the list. OK or Cancel
' only set DialogResult, so mLs holds whatever order was edited.
Imports System.Windows.Forms
Imports Selrazo.Carte.Legendes

Namespace Formes.Proprietes
Public Class SetOrderLegende : Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Holds the result of Ls.Clone, and every reordering works on it. It stays Nothing when the
    ''' constructor receives Nothing.
    ''' </summary>
    Public mLs As Legendes.MyLegends

    Public Sub New(ByVal Ls As Legendes.MyLegends)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Not Ls Is Nothing Then
            mLs = Ls.Clone
        End If

    End Sub

#End Region

    Private Sub SetOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not mLs Is Nothing Then ListeLegendes()
    End Sub
    ''' <summary>
    ''' Rebuilds columns and rows from scratch, walking positions 0 to Count-1 through
    ''' ItemByPosition. Positions with no legend get no row. Begin/EndUpdate keep the list from
    ''' redrawing for each added row.
    ''' </summary>
    Private Function ListeLegendes()

        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add(Config.LANGMESSAGES.GetStringByNumber("Colonne.NouvellePosition"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.LANGMESSAGES.GetStringByNumber("Colonne.PositionOrigine"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.LANGMESSAGES.GetStringByNumber("Colonne.Texte"), 100, HorizontalAlignment.Left)

        ' Arrays(i) fills the "original position" column for position i, next to the current
        ' position i.
        Dim Arrays As ArrayList = mLs.GetArrayValeur
        For i As Integer = 0 To mLs.Count - 1
            Dim Leg As Legendes.MyLegend = mLs.ItemByPosition(i)
            If Not Leg Is Nothing Then
                ' The row text is the position as a string. The button and click handlers parse it
                ' back with CInt to find the legend.
                Dim LV As New ListViewItem(i.ToString)
                LV.SubItems.Add(Arrays(i))
                LV.SubItems.Add(Leg.GetTexte)
                LV.BackColor = Leg.mLeg.Back.Interieur.Col1
                ListVar.Items.Add(LV)
            End If
        Next
        ListVar.EndUpdate()
    End Function
    ''' <summary>
    ''' Moves the first selected legend up one place; Exit For stops after one move, even with
    ''' several rows selected.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        For i As Integer = 0 To ListVar.Items.Count - 1
            Dim Itm As ListViewItem = ListVar.Items(i)
            If Itm.Selected Then
                Dim Leg As MyLegend = mLs.ItemByPosition(CInt(Itm.Text))
                ' A legend at Index 0 is already first, so nothing happens. For example, Index 3
                ' is swapped with the legend at position 2, which takes 3 while this one takes 2.
                If Leg.Index > 0 Then
                    Dim Leg2 As Legendes.MyLegend = mLs.ItemByPosition(Leg.Index - 1)
                    If Not Leg2 Is Nothing Then
                        Leg2.Index = Leg.Index
                        Leg.Index = Leg.Index - 1
                        ListeLegendes()
                        ' The list was rebuilt and lost its selection, so the row above is
                        ' selected again to follow the moved legend.
                        ListVar.Items(i - 1).Selected = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        For i As Integer = 0 To ListVar.Items.Count - 1
            Dim Itm As ListViewItem = ListVar.Items(i)
            If Itm.Selected Then
                Dim Leg As MyLegend = mLs.ItemByPosition(CInt(Itm.Text))
                ' The upper bound is the row count, so the last row cannot move down.
                If Leg.Index < ListVar.Items.Count - 1 Then
                    Dim Leg2 As Legendes.MyLegend = mLs.ItemByPosition(Leg.Index + 1)
                    If Not Leg2 Is Nothing Then
                        Leg2.Index = Leg.Index
                        Leg.Index = Leg.Index + 1
                        ListeLegendes()
                        ListVar.Items(i + 1).Selected = True
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets each selected row's background back to its legend's interior colour.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        For i As Integer = 0 To ListVar.Items.Count - 1
            Dim Itm As ListViewItem = ListVar.Items(i)
            If Itm.Selected Then
                Dim Leg As MyLegend = mLs.ItemByPosition(CInt(Itm.Text))
                Itm.BackColor = Leg.mLeg.Back.Interieur.Col1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only closes with OK. The edited order stays in the public mLs for the caller.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
