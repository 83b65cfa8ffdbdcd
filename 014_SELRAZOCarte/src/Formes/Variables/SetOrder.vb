' Opens a dialog that lists the variables from mVs in position order and lets the user move the
' selected one up or down. A move swaps the Index of that variable with its neighbour's, then
' rebuilds the whole list and reselects the moved row. The OK and close buttons only set
' DialogResult, and the reordered indexes stay in mVs.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Config.Déclarations

Namespace Formes.Variables
    Public Class SetOrder
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle
        Public mVs As MyVariables
        Sub New(ByVal Vs As MyVariables)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' When Vs is Nothing, mVs stays Nothing, and ListeVariables then fails on mVs.Count at
            ' load.
            If Not Vs Is Nothing Then
                mVs = CType(Vs.Clone, MyVariables)
            End If

        End Sub

        Private Sub SetOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ListeVariables()
        End Sub
        ''' <summary>
        ''' Rebuilds the columns and rows from scratch in position order, so row i shows the
        ''' variable at position i. The move handlers rely on this to reselect row i-1 or i+1.
        ''' </summary>
        Private Function ListeVariables()
            ListVar.Columns.Clear()
            ListVar.BeginUpdate()
            ListVar.Items.Clear()
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
            For i As Integer = 0 To mVs.Count - 1
                Dim V As MyVariable = mVs.ItemByPosition(i)
                Dim LVI As New System.Windows.Forms.ListViewItem(V.Nom)
                LVI.SubItems.Add(V.mFormat)
                LVI.SubItems.Add(V.Label)
                Me.ListVar.Items.Add(LVI).ImageIndex = 0
            Next
            ListVar.EndUpdate()
        End Function

        ''' <summary>
        ''' Only the first selected row is moved, because of the Return. For example, with the
        ''' variable at index 3, its neighbour at position 2 gets index 3 and the variable gets
        ''' index 2. The rows are then rebuilt.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            For i As Integer = 0 To Me.ListVar.Items.Count - 1
                Dim lvi As System.Windows.Forms.ListViewItem = Me.ListVar.Items(i)
                If (lvi.Selected = True) Then
                    Dim V As MyVariable = mVs.Variable(lvi.Text)
                    If V.Index > 0 Then
                        Dim yV As MyVariable = mVs.ItemByPosition(V.Index - 1)
                        If Not yV Is Nothing Then
                            yV.Index = V.Index
                            V.Index -= 1
                            ListeVariables()
                            Me.ListVar.Items(i - 1).Selected = True
                            Return
                        End If
                    End If
                End If
            Next


        End Sub

        ''' <summary>
        ''' The upper bound uses the row count, which equals mVs.Count after ListeVariables, so the
        ''' last variable cannot move down.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
            For i As Integer = 0 To Me.ListVar.Items.Count - 1
                Dim lvi As System.Windows.Forms.ListViewItem = Me.ListVar.Items(i)
                If (lvi.Selected = True) Then
                    Dim V As MyVariable = mVs.Variable(lvi.Text)
                    If V.Index < Me.ListVar.Items.Count - 1 Then
                        Dim yV As MyVariable = mVs.ItemByPosition(V.Index + 1)
                        If Not yV Is Nothing Then
                            yV.Index = V.Index
                            V.Index += 1
                            ListeVariables()
                            Me.ListVar.Items(i + 1).Selected = True
                            Return
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Setting DialogResult closes a modal dialog with OK here and with Cancel in Fermer_Click.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

    End Class
End Namespace
