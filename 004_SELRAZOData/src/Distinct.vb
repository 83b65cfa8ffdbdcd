' Two dialogs that show the values of an ArrayList in a list box, loading at most the first 10000
' entries and passing the full count to LANGMESSAGES.GetAvertissement under key Data.19 when there
' are more. Both close by setting DialogResult to OK. The second dialog also holds a
' DonneeControl: its Button1 turns the selected values into a condition on the variable, "Nom =
' value" for one value or "Nom IN (a,b)" for several, and passes it to RechercheMultiCriteres.
Imports Selrazo.Parseur
Imports Selrazo.Matrice
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Partial Public Class ValeursDistinct : Inherits MyToolBoxStyle

    Dim mT As ArrayList
    Dim mVar As MyVariable

    ''' <summary>
    ''' Var may be Nothing and only the title depends on it, but T is read on Load without a check,
    ''' so it must be set.
    ''' </summary>
    Public Sub New(ByVal Var As MyVariable, ByVal T As ArrayList)
        MyBase.New()
        InitializeComponent()
        mT = T
        mVar = Var
        If Not mVar Is Nothing Then
            Me.Text = "Valeurs distinctes de la variable " & mVar.Nom
        End If
    End Sub

    Private Sub ValeursDistinct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Liste.SuspendLayout()
        Me.Liste.Items.Clear()
        ' The loop visits every index but adds only indexes 0 to 9999, so a list of 25000 values
        ' shows 10000 items.
        For i As Integer = 0 To mT.Count - 1
            If i < 10000 Then
                Me.Liste.Items.Add(mT(i))
            End If
        Next
        If mT.Count > 10000 Then
            LANGMESSAGES.GetAvertissement("Data.19", "N", mT.Count.ToString)
        End If
        Me.Liste.ResumeLayout(False)
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class

Partial Public Class ValeursDistinctDC : Inherits MyToolBoxStyle

    Dim mT As ArrayList
    Dim mVar As MyVariable
    Dim mDC As DonneeControl

    ''' <summary>
    ''' GetPhrase reads mVar.Nom and mVar.mType without a check, so Var must not be Nothing if
    ''' Button1 is used.
    ''' </summary>
    Public Sub New(ByVal DC As DonneeControl, ByVal Var As MyVariable, ByVal T As ArrayList)
        MyBase.New()
        InitializeComponent()
        mT = T
        mVar = Var
        mDC = DC
    End Sub

    Private Sub ValeursDistinct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Liste.SuspendLayout()
        Me.Liste.Items.Clear()
        For i As Integer = 0 To mT.Count - 1
            If i < 10000 Then
                Me.Liste.Items.Add(mT(i))
            End If
        Next
        If mT.Count > 10000 Then
            LANGMESSAGES.GetAvertissement("Data.19", "N", mT.Count.ToString)
        End If
        Me.Liste.ResumeLayout(False)
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With no selection nothing is sent to mDC.
        If Me.Liste.SelectedIndices.Count > 0 Then
            Dim p As String = Me.GetPhrase()
            mDC.RechercheMultiCriteres(p)
        End If
    End Sub

    ''' <summary>
    ''' The result is an empty string when nothing is selected.
    ''' </summary>
    Private Function GetPhrase() As String
        Dim Ph As String = ""
        If Me.Liste.SelectedIndices.Count = 1 Then
            Ph = mVar.Nom & " = "
            If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
                ' Text values are wrapped in single quotes, with their own quotes escaped as \',
                ' and other types are inserted as they are, so one selected text value "l'eau"
                ' gives "Nom = 'l\'eau'".
                Ph = Ph + ("'" + Replace(Me.Liste.Items.Item(Me.Liste.SelectedIndices.Item(0)), "'", "\'") + "'")
            Else
                ' Values that are not text are added as their plain text, with no quotes.
                Ph = Ph + Me.Liste.Items.Item(Me.Liste.SelectedIndices.Item(0))
            End If

        ElseIf Me.Liste.SelectedIndices.Count > 1 Then
            Ph = mVar.Nom & " IN ("
            ' Values follow the SelectedIndices order, so numbers 3 and 7 selected give "Nom IN
            ' (3,7)".
            For i As Integer = 0 To Me.Liste.SelectedIndices.Count - 1
                If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
                    Ph = Ph + ("'" + Replace(Me.Liste.Items.Item(Me.Liste.SelectedIndices.Item(i)), "'", "\'") + "'")
                Else
                    Ph = Ph + Me.Liste.Items.Item(Me.Liste.SelectedIndices.Item(i))
                End If

                ' A comma goes only between values, never after the last one.
                If i < Me.Liste.SelectedIndices.Count - 1 Then
                    Ph = Ph + ","
                End If

            Next
            Ph = Ph + ")"
        End If
        Return Ph
    End Function

End Class
