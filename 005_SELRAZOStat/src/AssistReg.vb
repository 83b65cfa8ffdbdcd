' Lets the user build a regression from variables chosen in the TableDrop1 list, run it, and view
' the result in the GrReg1 graph. StatREG1 raises a request event whenever it needs a variable,
' modality, identifier or regressor, and the matching handler below answers with the items
' currently selected in the list. Applying raises Compile with StatREG1's syntax and then reads
' the TEMP.REG_* tables present at that point to draw X, fitted and observed values. Excluding an
' individual or resetting the exclusions runs this apply step again. A last command joins the
' TEMP.REG_Ui table to the identifiers in CARTES.Residus before the window closes.
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Windows.Forms

Public Class AssistReg
    Inherits MyToolBoxStyle

#Region "Generique"
    ''' <summary>
    ''' Carries command text to whatever handles it; raised both when a regression is applied and
    ''' when residuals are exported.
    ''' </summary>
    Public Event Compile(ByVal Code As String)

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Dispose()
    End Sub

    Private Sub AssistReg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TableDrop1.Init_Explorateur()
    End Sub
#End Region 'Generique

#Region "Liste affichage"
    ''' <summary>
    ''' The guard runs only once some individuals are already excluded, so the first exclusion is
    ''' never refused; with N = 10 and 7 excluded, 10 - 7 = 3 ≤ 3 and the exclusion is refused. An
    ''' accepted exclusion reruns the regression and the graph.
    ''' </summary>
    Private Sub GrReg1_VirerIndividu(ByVal Indiv As String) Handles GrReg1.VirerIndividu
        Dim MyFile As New MyTable

        MyFile.Fichier = RenvoiFichier((StatREG1.mLib & "." & StatREG1.mFile), ".selrazo", False)

        If Not (StatREG1.mIndivExclus Is Nothing) Then
            If ((MyFile.N - StatREG1.mIndivExclus.Length) <= 3) Then
                MsgBox("Il ne reste plus assez d'individus pour effectuer la régression")
                Exit Sub
            End If
        End If
        StatREG1.VireIndividu(Indiv)

        Button1_Click(Nothing, System.EventArgs.Empty)
    End Sub

    'Bouton pour réinitialiser la vue
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Clearing the exclusion list and then reapplying redraws the regression on every
        ' individual.
        StatREG1.mIndivExclus = Nothing

        Button1_Click(Nothing, System.EventArgs.Empty)
    End Sub
#End Region 'Liste affichage

#Region "StatGrid"
#Region "getvar"

    ''' <summary>
    ''' Selected item texts are kept in list order, and the array grows by one slot per selection.
    ''' With no selection MonString stays Nothing and SetVar is skipped, but the library and table
    ''' names are still copied.
    ''' </summary>
    Private Sub StatREG1_GetVar() Handles StatREG1.GetVar
        Dim I As Short
        Dim MonString() As String
        Dim MyItem As ListViewItem

        For Each MyItem In Me.TableDrop1.ListVar.Items
            If MyItem.Selected Then
                ReDim Preserve MonString(I)
                MonString(I) = MyItem.Text
                I += 1S
            End If
        Next

        If Not IsNothing(MonString) Then
            StatREG1.SetVar(MonString)
        End If
        Me.SetLibAndTableREG()
    End Sub
#End Region 'getvar

#Region "getmodal"
    ''' <summary>
    ''' Same collection as for variables, but handed to SetModal.
    ''' </summary>
    Private Sub StatREG1_GetModal() Handles StatREG1.GetModal
        Dim I As Short
        Dim MonString() As String
        Dim MyItem As ListViewItem

        For Each MyItem In Me.TableDrop1.ListVar.Items
            If MyItem.Selected Then
                ReDim Preserve MonString(I)
                MonString(I) = MyItem.Text
                I += 1S
            End If
        Next

        If Not IsNothing(MonString) Then
            StatREG1.SetModal(MonString)
        End If
        Me.SetLibAndTableREG()
    End Sub
#End Region 'getmodal

#Region "getInd"
    ''' <summary>
    ''' Only the first selected item is passed; with no selection StatREG1 receives nothing.
    ''' </summary>
    Private Sub StatREG1_GetInd() Handles StatREG1.GetIndi
        Dim MyItem As ListViewItem
        For Each MyItem In Me.TableDrop1.ListVar.Items
            If MyItem.Selected Then
                StatREG1.SetIndi(MyItem.Text)
                Exit Sub
            End If
        Next
    End Sub
#End Region 'getInd

#Region "getReg"
    ''' <summary>
    ''' Same as the identifier handler, but for the regressor.
    ''' </summary>
    Private Sub StatREG1_GetREG() Handles StatREG1.GetReg
        Dim MyItem As ListViewItem
        For Each MyItem In Me.TableDrop1.ListVar.Items
            If MyItem.Selected Then
                StatREG1.SetReg(MyItem.Text)
                Exit Sub
            End If
        Next
    End Sub
#End Region 'getReg

    ''' <summary>
    ''' VirerIndividu later locates the source table through these names as mLib.mFile.
    ''' </summary>
    Private Sub SetLibAndTableREG()
        StatREG1.mLib = TableDrop1.NomLib.Text
        StatREG1.mFile = TableDrop1.NomTab.Text
    End Sub

#End Region 'StatGrid

#Region "Applicaite"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MyString As String = StatREG1.GetSyntaxe
        ' An empty syntax shows a warning instead of raising Compile or drawing the graph.
        If Not MyString = "" Then
            RaiseEvent Compile(MyString)
            ShowGraph()
        Else
            LANGMESSAGES.GetAvertissement("Data.23")
        End If
    End Sub

    ''' <summary>
    ''' Each array is sized from its own table's N and filled from column 1. Point labels default to
    ''' "1".."N" from the Y table and are replaced by the first column of TEMP.REG_Ind when that
    ''' table exists.
    ''' </summary>
    Private Sub ShowGraph()
        Dim X() As Single
        Dim YHat() As Single
        Dim Y() As Single
        Dim I As Integer
        Dim MyCourb As String()
        Dim MyFile As New MyTable

        MyFile.Fichier = RenvoiFichier("TEMP.REG_X", ".selrazo", False)

        ReDim X(MyFile.N - 1)

        For I = 1 To MyFile.N
            X(I - 1) = MyFile.Cell(I, 1)
        Next

        MyFile.Fichier = RenvoiFichier("TEMP.REG_YHat", ".selrazo", False)
        ReDim YHat(MyFile.N - 1)

        For I = 1 To MyFile.N
            YHat(I - 1) = MyFile.Cell(I, 1)
        Next

        MyFile.Fichier = RenvoiFichier("TEMP.REG_Y", ".selrazo", False)
        ReDim Y(MyFile.N - 1)
        ReDim MyCourb(MyFile.N - 1)

        For I = 1 To MyFile.N
            Y(I - 1) = MyFile.Cell(I, 1)
            MyCourb(I - 1) = I.ToString
        Next
        If System.IO.File.Exists(RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)) Then
            MyFile.Fichier = RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)
            For I = 1 To MyFile.N
                MyCourb(I - 1) = MyFile.Cell(I, 1)
            Next
        End If

        MyFile.CloseTable()
        GrReg1.Init(MyCourb, X, YHat, Y)
    End Sub
#End Region 'Applicaite

#Region "Envoi des résidus sur la map"
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim MyFile As MyTable
        Dim NomVar As String
        Dim MyCommande As String

        ' Residuals can only be matched to the map through identifiers, so the export stops when
        ' TEMP.REG_Ind was not produced.
        If Not System.IO.File.Exists(RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)) Then
            MsgBox("Aucune variable d'identifiants n'est selectionée," & vbCrLf & "recommencez la régression.", MsgBoxStyle.Information, "Problème")
            Exit Sub
        End If

        MyFile = New MyTable
        MyFile.Fichier = RenvoiFichier("TEMP.REG_Ind", ".selrazo", False)
        NomVar = MyFile.NomVar(1)
        MyFile.CloseTable()

        MyCommande = "Tab CARTES.Residus ;" & vbCrLf
        MyCommande &= "  LeftJoin TEMP.REG_Ind TEMP.REG_Ui ;" & vbCrLf
        MyCommande &= "  Valeur = COL1 ;" & vbCrLf
        ' For example, if the identifier column is CODE, it is copied into ID and then dropped
        ' with the helper columns; if it is already named ID, only COL1, IN1 and IN2 are dropped.
        If Not NomVar = "ID" Then
            MyCommande &= "  ID = " & NomVar & " ;" & vbCrLf
            MyCommande &= "  Drop " & NomVar & " COL1 IN1 IN2 ;" & vbCrLf
        Else
            MyCommande &= "  Drop COL1 IN1 IN2 ;" & vbCrLf
        End If
        MyCommande &= "FinTab ;"
        RaiseEvent Compile(MyCommande)
        Me.Close()
    End Sub
#End Region 'Envoi des résidus sur la map
End Class
