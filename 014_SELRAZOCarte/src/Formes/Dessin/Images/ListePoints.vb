' Shows a dialog listing image points beside their matching map points, one row per pair, and lets
' the user select a row and delete it with the Delete key. The constructor stores clones of the
' two lists in the Friend fields, and every edit goes to those clones, so the caller can read the
' result after OK. BindListePts rebuilds the whole list after each change, and the selected index
' drives both the highlight and the deletion.
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config.Déclarations

Namespace Formes.Dessin.Images
Public Class ListePoints
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Image points stored as PointF. Index i here pairs with index i in mPtsRef.
    ''' </summary>
    Friend mPts As New ArrayList
    Friend mPtsRef As New GeoProjections.MyTriPointArray
    ''' <summary>
    ''' Index of the selected pair; -1 means none, which blocks deletion.
    ''' </summary>
    Private mSelIndex As Integer = -1

    Public Sub New( _
        ByVal Pts As ArrayList, _
        ByVal PtsRef As GeoProjections.MyTriPointArray)
        MyBase.New

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' When Pts is Nothing, PtsRef is ignored and the list stays empty.
        If Not Pts Is Nothing Then
            Me.mpts = DirectCast(Pts.Clone, ArrayList)
            Me.mPtsRef = PtsRef.Clone
            BindListePts()
        End If
    End Sub

    Private Sub BindListePts()
        Me.ListPts.Columns.Clear
        Me.ListPts.BeginUpdate
        Me.ListPts.Items.Clear

        '- Nom des colonnes -
        '--------------------
        Me.ListPts.Columns.Add( _
            LANGMESSAGES.GetStringByNumber("Colonne.PointsImage"), _
            CInt(Me.ListPts.Width / 2), _
            HorizontalAlignment.Left)
        Me.ListPts.Columns.Add( _
            LANGMESSAGES.GetStringByNumber("Colonne.PointsCarte"), _
            CInt(Me.ListPts.Width / 2), _
            HorizontalAlignment.Left)

        ' Reads mPtsRef at each index of mPts, so mPtsRef needs at least as many items.
        For i As Integer = 0 To Me.mPts.Count - 1
            Dim PtImg As PointF = DirectCast(mPts.Item(i), PointF)
            Dim PtMap As MyTriPoint = Me.mPtsRef.Item(i)

            Dim COLONNE_Img As String = "( " & PtImg.X.ToString & " ; " & PtImg.Y.ToString & " )"
            Dim COLONNE_Map As String = "( " & PtMap.X.ToString & " ; " & PtMap.Y.ToString & " )"

            Dim ItemList As New ListViewItem(COLONNE_Img)
            ItemList.SubItems.Add(COLONNE_Map)
            ' The selected pair is drawn bold on grey.
            If i = Me.mSelIndex Then
                ItemList.BackColor = System.Drawing.Color.LightGray
                ItemList.Font = New Font( _
                    ItemList.Font.FontFamily, _
                    ItemList.Font.Size, FontStyle.Bold)
            End If
            Me.ListPts.Items.Add(ItemList)
        Next

        Me.ListPts.EndUpdate
    End Sub

    Private Sub ListPts_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles ListPts.Click
        ' Stores the index of the selected row, then rebuilds the list to show the highlight.
        For i As Integer = 0 To Me.ListPts.Items.Count - 1
            If Me.ListPts.Items.Item(i).Selected = True Then
                Me.mSelIndex = i
                Me.BindListePts()
            End If
        Next
    End Sub

    Private Sub ListPts_KeyUp( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListPts.KeyUp
        If e.KeyCode = Keys.Delete Then
            If Me.mSelIndex <= -1 Then Exit Sub
            ' Removes the pair at the same index from both lists so they stay aligned.
            Me.mPts.RemoveAt(Me.mSelIndex)
            Me.mPtsRef.RemoveAt(Me.mSelIndex)
            ' Keeps the index in range. With 3 points and index 2, deleting leaves 2 points and
            ' the index moves to 1. Deleting the only point moves it to -1.
            If Me.mSelIndex > (Me.mPts.Count - 1) Then
                Me.mSelIndex -= 1
            End If
            Me.BindListePts
        End If
    End Sub

    Private Sub Button1_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
