' Dialog that lets the user pick the variables to analyse and one identifier variable from the
' rows selected in the TableDrop1 explorer. Selected names are copied into the LVar list, with an
' icon showing whether each is numeric, or the first selected one is put into the ID field. OK and
' Cancel only hide the form and set IsApplique, so the caller reads LVar, ID and IsApplique
' afterwards.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Editeur
Imports Selrazo.Matrice

Imports ADODB
Imports Selrazo.Windows.Forms
Public Class ChoixVars
    ''' <summary>
    ''' True only after the OK button. Because the form is hidden rather than closed, the caller can
    ''' still read it along with the chosen variables.
    ''' </summary>
    Public IsApplique As Boolean = False
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

    End Sub

#Region " Init "
    Private Sub ChoixVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TableDrop1.Init_Explorateur()
        LVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 250, HorizontalAlignment.Left)

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        IsApplique = True
        Me.Hide()

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        IsApplique = False
        Me.Hide()
    End Sub
#End Region

#Region " Variables à analyser "


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        GetVar()
    End Sub

    ''' <summary>
    ''' V stays Nothing when no row is selected, so SetVar is only reached with at least one name.
    ''' The array grows by one slot per selected row through ReDim Preserve.
    ''' </summary>
    Private Sub GetVar()
        Dim t As Short = 0
        Dim V() As String
        Dim Lv As ListViewItem
        For Each Lv In TableDrop1.ListVar.Items
            If Lv.Selected Then
                ReDim Preserve V(t)
                V(t) = Lv.Text
                t += 1
            End If
        Next
        If Not IsNothing(V) Then SetVar(V)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        GetInd()
    End Sub
    ''' <summary>
    ''' Only the first selected row becomes the identifier. Any further selected rows are ignored.
    ''' </summary>
    Private Sub GetInd()
        Dim Lv As ListViewItem
        For Each Lv In TableDrop1.ListVar.Items
            If Lv.Selected Then
                SetIndi(Lv.Text)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' The variable types come from the table file named library.table, taken from the explorer's
    ''' NomLib and NomTab fields.
    ''' </summary>
    Private Sub SetVar(ByVal V() As String)
        Dim Ta As New MyTable
        Ta.Fichier = RenvoiFichier(TableDrop1.NomLib.Text & "." & TableDrop1.NomTab.Text, ".selrazo", False)

        LVar.BeginUpdate()
        Dim i As Short
        Dim Lv As ListViewItem
        For i = 0 To V.Length - 1
            ' Names already in LVar, and the current identifier, are skipped, ignoring case. For
            ' example, with V = {"AGE", "NOM"}, ID "age" and LVar empty, only NOM is added.
            If IsNewVar(V(i)) And Not V(i).ToUpper = ID.Text.ToUpper Then
                Lv = New ListViewItem(V(i))
                ' Image 0 marks numeric variables and image 1 all others.
                If MyVariable.IsTypeNumeric(Ta.mVariables.Variable(V(i)).mType) Then
                    LVar.Items.Add(Lv).ImageIndex = 0
                Else
                    LVar.Items.Add(Lv).ImageIndex = 1
                End If
            End If
        Next
        LVar.EndUpdate()
    End Sub

    ''' <summary>
    ''' Case-insensitive linear search of LVar. It returns False on the first match.
    ''' </summary>
    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim Lv As ListViewItem
        For Each Lv In LVar.Items
            If Lv.Text.ToUpper = V.ToUpper Then
                IsNewVar = False
                Exit Function
            End If
        Next
        IsNewVar = True
    End Function
    Public Sub SetIndi(ByVal V As String)
        ID.Text = V
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim i As Short
        ' Walking backwards keeps the indexes still to visit valid after each RemoveAt.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(i).Selected Then
                LVar.Items.RemoveAt(i)
            End If
        Next
    End Sub

#End Region


End Class
