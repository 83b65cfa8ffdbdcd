' A dialog for picking, from a variable set, the two variables that hold X and Y coordinates, and
' optionally a source projection. The constructor assigns the variable set, which fills the list
' view. AddLong and AddLat copy a selected variable name into TX or TY. Button2 replaces mPr
' through a projection chooser. Button4 closes with OK only after IsOKForSuivant accepts both
' names, and Button3 cancels. mVars and mPr are the state these handlers share.
Imports Selrazo.Parseur

Namespace Formes.Variables
Public Class ChoixXYID
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mVars As MyVariables
    ''' <summary>
    ''' Holds Pr.Clone from the constructor or the chooser's result; stays Nothing when no
    ''' projection was given or chosen.
    ''' </summary>
    Public mPr As GeoProjections.IProjection
    Friend Property Variables() As MyVariables
        Get
            Return mVars
        End Get
        Set(ByVal value As MyVariables)
            ' Assigning rebuilds the list at once, so the value must not be Nothing, because
            ' ListeVariables reads mVars.Count.
            mVars = value
            ListeVariables()
        End Set
    End Property
    Friend Property Projection() As GeoProjections.IProjection
        Get
            Return mPr
        End Get
        Set(ByVal value As GeoProjections.IProjection)
            mPr = value
        End Set
    End Property

    Friend Property IsProj() As Boolean
        Get
            Return IsProjection.Checked
        End Get
        Set(ByVal value As Boolean)
            IsProjection.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' When Vars is Nothing, nothing is set: the list stays empty, Pr is ignored and the projection
    ''' labels keep their designer values.
    ''' </summary>
    Sub New(ByVal Vars As MyVariables, ByVal Pr As GeoProjections.IProjection)
        InitializeComponent()
        If Not Vars Is Nothing Then
            Variables = Vars
            If Not Pr Is Nothing Then
                mPr = Pr.Clone
                IsProjection.Checked = True
                ProjectionSource.Text = mPr.Nom
                CoordSource.Text = mPr.TypeCoord.ToString
            Else
                IsProjection.Checked = False
                ProjectionSource.Text = "Aucune"
                CoordSource.Text = ""
            End If
        End If
    End Sub

    Private Sub ListeVariables()
        ' Columns are cleared too, so assigning Variables again rebuilds the four columns instead
        ' of appending duplicates.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        'Création des colonnes
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        Dim strText As String
        Dim mItem As ListViewItem
        Dim i As Integer
        For i = 0 To mVars.Count - 1
            strText = mVars(i).Nom
            mItem = New ListViewItem(strText)
            Dim t As String = mVars(i).mType.ToString
            mItem.SubItems.Add(t)
            mItem.SubItems.Add(mVars(i).mFormat)
            mItem.SubItems.Add(mVars(i).Label)
            ' Only types whose text is "N" or "C" reach the list; an item built for any other type
            ' is never added, so that variable cannot be picked.
            Select Case t
                Case "N"
                    ListVar.Items.Add(mItem).ImageIndex = 0
                Case "C"
                    ListVar.Items.Add(mItem).ImageIndex = 1
            End Select
        Next
        ListVar.EndUpdate()
    End Sub

    Private Sub AddLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLong.Click
        Dim i As Integer
        Dim it As ListViewItem
        ' All items are scanned, so with several selected the last selected one in list order
        ' wins; with none selected TX is unchanged.
        For i = 0 To ListVar.Items.Count - 1
            it = ListVar.Items(i)
            If it.Selected Then TX.Text = it.Text
        Next i
    End Sub

    Private Sub AddLat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLat.Click
        Dim i As Integer
        Dim it As ListViewItem
        For i = 0 To ListVar.Items.Count - 1
            it = ListVar.Items(i)
            If it.Selected Then TY.Text = it.Text
        Next i
    End Sub

    ''' <summary>
    ''' Returns the empty string when valid, otherwise the first failing message; existence is
    ''' checked before sameness, and "lat" versus "LAT" counts as the same name.
    ''' </summary>
    Private Function IsOKForSuivant() As String
        If Not mVars.VariableExiste(TX.Text) Then Return "La variable '" & TX.Text & "' n'existe pas"
        If Not mVars.VariableExiste(TY.Text) Then Return "La variable '" & TY.Text & "' n'existe pas"
        If TX.Text.ToUpper = TY.Text.ToUpper Then Return "Les 2 variables ne peuvent pas avoir le même nom"
        Return ""
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Boîte de dialogue pour sélectionner une projection
        Dim f As New Selrazo.Carte.Formes.Transformations.ChoixProj(Nothing)
        With f
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' On OK, mPr is replaced even if the chooser returned Nothing; on any other result
                ' mPr and the labels stay as they were.
                mPr = .mPr
                If Not mPr Is Nothing Then
                    ProjectionSource.Text = mPr.Nom
                    CoordSource.Text = mPr.TypeCoord.ToString
                Else
                    ProjectionSource.Text = "Aucune"
                    CoordSource.Text = ""
                End If
            End If
        End With
        ' Disposed only after its mPr has been read.
        f.Dispose()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim msg As String = IsOKForSuivant()
        If msg <> "" Then
            System.Windows.Forms.MessageBox.Show(msg)
            ' None keeps the dialog open so the user can correct TX or TY.
            DialogResult = System.Windows.Forms.DialogResult.None
            Return
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
