' Search dialog that moves the data view's vertical scroll position to records matching either one
' variable value or a multi-criteria expression. The constructor receives the data control, table
' and variable list, and Load fills the variable combo. Each click on Button1 runs one step of the
' search. In multi-criteria mode, the hit positions are computed once per expression and cached in
' ArrayMulti, keyed by oldSynt. In single-value mode, each step asks the data control for the next
' hit from the cursor iDeb.
Option Explicit On 

Imports SELRAZO.Parseur
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Config
Imports ADODB

Public Class Rechercher
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Private IDC As SELRAZO.Data.IDonneesControl
    Private Vs As MyVariables
    ''' <summary>
    ''' One-based search cursor: in multi mode, the index into ArrayMulti of the next hit to show;
    ''' in single mode, the start position passed to RechercheUnElement.
    ''' </summary>
    Private iDeb As Integer
    Private Ta As MyTable

    ''' <summary>
    ''' Scroll values of the hits for the last multi-criteria expression; oldSynt holds that
    ''' expression, and clearing it forces a new query on the next click.
    ''' </summary>
    Private ArrayMulti As New ArrayList
    Private oldSynt As String

    Public Sub New(ByVal Appliform As System.Windows.Forms.Form, ByVal IDC As IDonneesControl, ByVal Ta As MyTable, ByVal Vs As MyVariables)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.IDC = IDC
        Me.Vs = Vs
        Me.Ta = Ta

        ' Owner plus TopMost keep the dialog above the application form while the user searches
        ' through its data.
        Me.TopMost = True
        Me.Owner = Appliform
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Rechercher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each time the dialog opens, the search restarts from the first position.
        iDeb = 1
        ChargeListe()
    End Sub

    ''' <summary>
    ''' Fills the variable combo with the names from Vs in order and preselects the first; an empty
    ''' Vs leaves the combo empty.
    ''' </summary>
    Private Sub ChargeListe()
        Variables.Items.Clear()
        Dim i As Integer
        For i = 0 To Vs.Count - 1
            Variables.Items.Add(Vs(i).Nom)
        Next
        If Vs.Count > 0 Then
            Variables.Text = Vs(0).Nom
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Resultat As Integer
        If Multi.Checked Then
            If Syntaxe.Text <> "" Then
                ' Same expression as last time, so step through the cached hits instead of
                ' querying again.
                If oldSynt = Syntaxe.Text Then
                    If ArrayMulti.Count > 0 Then
                        IDC.VerticalScroll.Value = ArrayMulti(iDeb - 1)
                        If Bas.Checked Then
                            iDeb = iDeb + 1
                            ' With 3 hits going down, clicks show hits 0, 1 and 2 and leave iDeb
                            ' at 4, so it wraps to 1 and the user is asked; OK re-enters the
                            ' handler and shows hit 0.
                            If iDeb > ArrayMulti.Count Then
                                iDeb = 1
                                Resultat = MsgBox("La recherche a atteint le début des enregistrements, voulez-vous repartir depuis le début ?", MsgBoxStyle.OkCancel, "Recherche")
                                If Resultat = MsgBoxResult.Ok Then
                                    ' The recursive call reuses the wrapped cursor; after Cancel
                                    ' the cursor stays wrapped, so the next click starts there.
                                    Button1_Click(sender, e)
                                End If
                            End If
                        Else
                            iDeb = iDeb - 1
                            If iDeb = 0 Then
                                iDeb = ArrayMulti.Count
                                Resultat = MsgBox("La recherche a atteint le début des enregistrements, voulez-vous repartir depuis la fin ?", MsgBoxStyle.OkCancel, "Recherche")
                                If Resultat = MsgBoxResult.Ok Then
                                    Button1_Click(sender, e)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' New or changed expression: clean it, query all hits, and remember the text
                    ' so later clicks reuse the result.
                    ArrayMulti = IDC.RechercheMultiCriteres(MyEditeurFonctions.NettoyeSyntaxe(Syntaxe.Text, False))
                    oldSynt = Syntaxe.Text
                    If ArrayMulti.Count > 0 Then
                        IDC.VerticalScroll.Value = ArrayMulti(0)
                        If Bas.Checked Then
                            ' Hit 0 is already shown, so the cursor moves to the second hit; with
                            ' a single hit, Min keeps iDeb at 1 so the next click shows it again.
                            iDeb = Math.Min(2, ArrayMulti.Count)
                        Else
                            iDeb = ArrayMulti.Count
                        End If
                    End If
                End If
            End If
        Else

            If Valeur.Text <> "" Then
                ' In this case one call handles every match, with no cursor or wrap-around.
                If IDC.IsFondDeCarte Then
                    'Rechercher tout
                    IDC.RechercheTout(Variables.Text, Valeur.Text, CaseSensitive.Checked, Not MotEntier.Checked)
                Else
                    ' Returns the position of the match, or -1 when none is left in the chosen
                    ' direction.
                    iDeb = IDC.RechercheUnElement(Variables.Text, Valeur.Text, iDeb, Bas.Checked, CaseSensitive.Checked, Not MotEntier.Checked)
                    If iDeb = -1 Then
                        If Bas.Checked Then
                            iDeb = 1
                            Resultat = MsgBox("La recherche a atteint la fin des enregistrements, voulez-vous repartir depuis le début ?", MsgBoxStyle.OkCancel, "Recherche")
                            If Resultat = MsgBoxResult.Ok Then
                                Button1_Click(sender, e)
                            End If
                        Else
                            ' Going up wraps to Ta.N as the last position.
                            iDeb = Ta.N
                            Resultat = MsgBox("La recherche a atteint le début des enregistrements, voulez-vous repartir depuis la fin ?", MsgBoxStyle.OkCancel, "Recherche")
                            If Resultat = MsgBoxResult.Ok Then
                                Button1_Click(sender, e)
                            End If
                        End If
                    Else
                        ' Step past the match just found, so the next click does not find the same
                        ' record again.
                        If Bas.Checked Then
                            iDeb = iDeb + 1
                        Else
                            iDeb = iDeb - 1
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Syntaxe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.TextChanged
        ' Editing the expression invalidates the cached hits.
        oldSynt = ""
    End Sub

    Private Sub Multi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Multi.CheckedChanged
        ' Switching mode also forces a fresh multi-criteria query.
        oldSynt = ""
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ConstructSynt As New AssistPHRASE(Vs)
        If ConstructSynt.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Setting the text raises TextChanged, which clears oldSynt, so the built expression
            ' is queried on the next search.
            Syntaxe.Text = ConstructSynt.GetSyntaxe
        End If
        ConstructSynt.Close()
        ConstructSynt.Dispose()
    End Sub

End Class
