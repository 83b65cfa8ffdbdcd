' A search dialog, owned by the application form and kept on top, that finds rows in IDC either by
' one variable's value or by a multi-criteria syntax. In single mode each click asks IDC for the
' next match from iDeb and moves iDeb one step in the chosen direction. In multi mode the match
' list is fetched once per syntax and each click scrolls IDC to the next entry. oldSynt remembers
' which syntax filled ArrayMulti, and clearing it forces a fresh search. When a search runs past
' either end, the user is asked whether to continue from the other end.
Imports Selrazo.Parseur
Imports Selrazo.Config

Partial Class Rechercher
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private IDC As IDonneesControl
    Private Vs As MyVariables
    ''' <summary>
    ''' A 1-based cursor: the start row in single mode, and one more than the ArrayMulti index to
    ''' show next in multi mode.
    ''' </summary>
    Private iDeb As Integer
    Private Ta As MyTable
    Dim ArrayMulti As New ArrayList

    Public Sub New(ByVal Appliform As Form, ByVal IDC As IDonneesControl, ByVal Ta As MyTable, ByVal Vs As MyVariables)
        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.IDC = IDC
        Me.Vs = Vs
        Me.Ta = Ta
        TopMost = True
        Owner = Appliform
    End Sub

    Private Sub Rechercher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '        Partie Standard 
        GroupBox2.Visible = False
        GroupBox1.Visible = True
        iDeb = 1
        ChargeListe()
    End Sub


    Private Sub ChargeListe()
        Variables.Items.Clear()
        Dim i As Integer
        For i = 0 To Vs.Count - 1
            Variables.Items.Add(Vs(i).Nom)
        Next
        ' With no variables the list stays empty and no name is preselected.
        If Vs.Count > 0 Then
            Variables.Text = Vs(0).Nom
        End If
    End Sub
    Private oldSynt As String
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Multi.Checked Then
            If Syntaxe.Text <> "" Then
                ' The syntax is unchanged, so the cached hits are reused instead of searching
                ' again.
                If oldSynt = Syntaxe.Text Then
                    If ArrayMulti.Count > 0 Then
                        ' Example with 3 hits going down: the first search shows hit 0 and sets
                        ' iDeb to 2. Later clicks show hit 1 and hit 2, and iDeb then becomes 4,
                        ' which wraps to 1 after the prompt.
                        IDC.VerticalScroll.Value = CInt(ArrayMulti(iDeb - 1))
                        If Bas.Checked Then
                            iDeb += 1
                            If iDeb > ArrayMulti.Count Then
                                iDeb = 1
                                ' On OK, the recursive call shows the first hit at once.
                                If Déclarations.LANGMESSAGES.GetOkCancel("Data.14") = DialogResult.OK Then Button1_Click(sender, e)
                            End If
                        Else
                            iDeb -= 1
                            If iDeb = 0 Then
                                iDeb = ArrayMulti.Count
                                If Déclarations.LANGMESSAGES.GetOkCancel("Data.15") = DialogResult.OK Then Button1_Click(sender, e)
                            End If
                        End If
                    End If
                Else
                    ArrayMulti = IDC.RechercheMultiCriteres(MyEditeurFonctions.NettoyeSyntaxe(Syntaxe.Text, False))
                    oldSynt = Syntaxe.Text
                    If ArrayMulti.Count > 0 Then
                        IDC.VerticalScroll.Value = CInt(ArrayMulti(0))
                        ' Math.Min keeps iDeb at 1 when there is a single hit. Going up, iDeb is
                        ' set to the count so the next click shows the last hit.
                        If Bas.Checked Then iDeb = Math.Min(2, ArrayMulti.Count) Else iDeb = ArrayMulti.Count
                    End If
                End If
            End If
        Else
            If Valeur.Text <> "" Then
                If IDC.IsFondDeCarte Then
                    ' Map backgrounds show all matches at once, so iDeb is not moved.
                    IDC.RechercheTout(Variables.Text, Valeur.Text, CaseSensitive.Checked, Not MotEntier.Checked)
                Else
                    iDeb = IDC.RechercheUnElement(Variables.Text, Valeur.Text, iDeb, Bas.Checked, CaseSensitive.Checked, Not MotEntier.Checked)
                    Ta.CloseTable()
                    ' -1 means no match was found between iDeb and the end in that direction.
                    If iDeb = -1 Then
                        If Bas.Checked Then
                            iDeb = 1
                            If Déclarations.LANGMESSAGES.GetOkCancel("Data.14") = DialogResult.OK Then Button1_Click(sender, e)
                        Else
                            ' Searching up restarts from the last row, Ta.N.
                            iDeb = Ta.N
                            If Déclarations.LANGMESSAGES.GetOkCancel("Data.15") = DialogResult.OK Then Button1_Click(sender, e)
                        End If
                    Else
                        ' The cursor steps past the row just found so the next click does not find
                        ' it again.
                        If Bas.Checked Then
                            iDeb += 1
                        Else
                            iDeb -= 1
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Syntaxe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.TextChanged
        ' Any edit to the syntax voids the cached hits.
        oldSynt = ""
    End Sub

    Private Sub Multi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Multi.CheckedChanged
        oldSynt = ""
        GroupBox2.Visible = Multi.Checked
        GroupBox1.Visible = Not Multi.Checked
        ' Both groups share one position, and only one of them is visible at a time.
        GroupBox1.Location = New Point(3, 3)
        GroupBox2.Location = New Point(3, 3)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Assist As New AssistPHRASE(Vs)
        If Assist.ShowDialog() = DialogResult.OK Then
            Syntaxe.Text = Assist.GetSyntaxe()
        End If
        Assist.Close()
        Assist.Dispose()
    End Sub
End Class
