' Lets the user build a regression from variables picked in a table explorer, hands the generated
' code to listeners through the Compile event, then plots observed against fitted values. Each
' StatREG1 request event is answered with the names currently selected in TableDrop1, and GetVar
' and GetModal also pass on the library and table names. Button1_Click is the central step:
' Button3_Click and GrReg1_VirerIndividu both re-run it after changing the excluded individuals.
' ShowGraph and Button4_Click read TEMP tables that are expected to exist once the Compile
' handlers have run.
Imports System.IO
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Data.TableDrop
Imports SELRAZO.Data
Public Class AssistReg
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String)

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Dispose()
    End Sub

    Private Sub AssistReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TableDrop1.Init_Explorateur()
    End Sub

    ''' <summary>
    ''' The check counts only individuals already excluded, before this one is added. For example,
    ''' with N = 10 and 7 excluded, 10 - 7 = 3 refuses the request, while 6 excluded lets it
    ''' through.
    ''' </summary>
    Private Sub GrReg1_VirerIndividu(ByVal Indiv As String) Handles GrReg1.VirerIndividu
        Dim T As New MyTable
        T.Fichier = RenvoiFichier(StatREG1.mLib + "." + StatREG1.mFile)
        If StatREG1.mIndivExclus IsNot Nothing Then
            If T.N - StatREG1.mIndivExclus.Length <= 3 Then
                MsgBox("Il ne reste plus assez d'individus pour effectuer la régression")
                Exit Sub
            End If
        End If
        StatREG1.VireIndividu(Indiv)
        ' Recompiles and redraws right away, so the plot never shows a fit that still includes the
        ' removed individual.
        Button1_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        StatREG1.mIndivExclus = Nothing
        Button1_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub StatREG1_GetVar() Handles StatREG1.GetVar
        Dim I As Short = 0
        Dim n() As String
        ' Gathers every selected item in list order, growing the array one slot at a time. If
        ' nothing is selected, n stays Nothing and SetVar is skipped.
        For Each e As ListViewItem In TableDrop1.ListVar.Items
            If e.Selected Then
                ReDim Preserve n(I)
                n(I) = e.Text
                I += 1
            End If
        Next
        If Not IsNothing(n) Then
            StatREG1.SetVar(n)
        End If
        ' Runs even when nothing was selected, so the library and table names are always
        ' refreshed.
        SetLibAndTableREG()
    End Sub

    Private Sub StatREG1_GetModal() Handles StatREG1.GetModal
        Dim I As Short = 0
        Dim n() As String
        For Each e As ListViewItem In TableDrop1.ListVar.Items
            If e.Selected Then
                ReDim Preserve n(I)
                n(I) = e.Text
                I += 1
            End If
        Next
        If Not IsNothing(n) Then
            StatREG1.SetModal(n)
        End If
        SetLibAndTableREG()
    End Sub

    Private Sub StatREG1_GetInd() Handles StatREG1.GetIndi
        ' Takes only the first selected item, because a single identifier variable is expected.
        For Each e As ListViewItem In TableDrop1.ListVar.Items
            If e.Selected Then
                StatREG1.SetIndi(e.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub StatREG1_GetREG() Handles StatREG1.GetReg
        For Each e As ListViewItem In TableDrop1.ListVar.Items
            If e.Selected Then
                StatREG1.SetReg(e.Text)
                Exit For
            End If
        Next
    End Sub

    Private Sub SetLibAndTableREG()
        StatREG1.mLib = TableDrop1.NomLib.Text
        StatREG1.mFile = TableDrop1.NomTab.Text
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Syntaxe As String = StatREG1.GetSyntaxe()
        If Syntaxe <> "" Then
            ' Handlers run synchronously, so ShowGraph reads the TEMP tables only after every
            ' handler has returned.
            RaiseEvent Compile(Syntaxe)
            ShowGraph()
        Else
            MsgBox("Aucun code n'a été généré !")
        End If
    End Sub

    ''' <summary>
    ''' Reads column 1 of the X, fitted and observed tables into parallel arrays. Each array is
    ''' sized by its own table's row count.
    ''' </summary>
    Private Sub ShowGraph()
        Dim Coord(), ValeurTheo() As Single, ValeurReelle() As Single, Ind() As String
        Dim T As New MyTable

        T.Fichier = RenvoiFichier("TEMP.REG_X")
        ReDim Coord(T.N - 1)
        For I As Integer = 1 To T.N
            Coord(I - 1) = CType(T.Cell(I, 1), Single)
        Next

        T.Fichier = RenvoiFichier("TEMP.REG_YHAT")
        ReDim ValeurTheo(T.N - 1)
        For I As Integer = 1 To T.N
            ValeurTheo(I - 1) = CType(T.Cell(I, 1), Single)
        Next

        T.Fichier = RenvoiFichier("TEMP.REG_Y")
        ReDim ValeurReelle(T.N - 1)
        ReDim Ind(T.N - 1)
        For I As Integer = 1 To T.N
            ValeurReelle(I - 1) = CType(T.Cell(I, 1), Single)
            ' Labels default to 1-based row numbers, for example "1", "2" and "3" for three rows,
            ' unless REG_IND exists.
            Ind(I - 1) = I.ToString()
        Next
        If File.Exists(RenvoiFichier("TEMP.REG_IND")) Then
            T.Fichier = RenvoiFichier("TEMP.REG_IND")
            For I As Integer = 1 To T.N
                Ind(I - 1) = CType(T.Cell(I, 1), String)
            Next
        End If
        T.CloseTable()

        GrReg1.Init(Ind, Coord, ValeurTheo, ValeurReelle)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not File.Exists(RenvoiFichier("TEMP.REG_IND")) Then
            MsgBox("Aucune variable d'identifiants n'est selectionée," & Chr(13) & Chr(10) & "recommencez la régression.", MsgBoxStyle.Information, "Problème")
            Exit Sub
        End If
        Dim T As New MyTable
        T.Fichier = RenvoiFichier("TEMP.REG_IND")
        Dim NVarID As String = T.NomVar(1)
        T.CloseTable()

        Dim C As String

        C = "Tab CARTES.Residus ;" + Chr(13) + Chr(10)
        C &= "  LeftJoin TEMP.REG_IND TEMP.REG_UI ;" + Chr(13) + Chr(10)
        C &= "  Valeur = COL1 ;" + Chr(13) + Chr(10)
        ' Renames the identifier column to ID unless it already has that name. The identifier is
        ' then dropped along with the join helper columns.
        If NVarID <> "ID" Then
            C &= "  ID = " + NVarID + " ;" + Chr(13) + Chr(10)
            C &= "  Drop " + NVarID + " COL1 IN1 IN2 ;" + Chr(13) + Chr(10)
        Else
            C &= "  Drop COL1 IN1 IN2 ;" & Chr(13) + Chr(10)
        End If
        C &= "FinTab ;"
        RaiseEvent Compile(C)
        Me.Close()
    End Sub
End Class
