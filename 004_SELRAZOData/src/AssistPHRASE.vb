' Implements a dialog for composing a command phrase. It fills combo boxes with the caller's
' variable names and with the function and operator names from the shared tables TabFonctions and
' TabLogiques. When an entry is picked, its name, parameters and definition are shown, and the
' buttons insert text at the caret of TextCmd. Picking an entry sets IsLogique, which decides
' whether the name is inserted as an operator or as a call. OK closes the dialog only when the
' text is non-empty, and the caller then reads GetSyntaxe.
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Config

Public Class AssistPHRASE : Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Variable list given by the caller; InitListes and Vars_SelectedIndexChanged read it, so it
    ''' must be set before the form loads.
    ''' </summary>
    Private Vs As MyVariables
    ''' <summary>
    ''' True while the last entry picked came from FOp or FOpLogi; Button1_Click reads it to choose
    ''' the insertion form.
    ''' </summary>
    Private IsLogique As Boolean = False

    Public Sub New(ByVal Vs As MyVariables)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.Vs = Vs
    End Sub

    Private Sub AssistPHRASE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitListes()
    End Sub

    ''' <summary>
    ''' Items are appended without clearing, so calling this again adds each name a second time.
    ''' Each function list is a separate pass over TabFonctions, filtered by TypeDeLaFonction.
    ''' </summary>
    Public Sub InitListes()
        Dim I As Integer
        For I = 0 To Vs.Count - 1
            Vars.Items.Add(Vs(I).Nom)
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabFonctions
            Dim MF As MyTabFonc = CType(En.Value, MyTabFonc)
            If MF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Numerique Then
                FNum.Items.Add(MF.NomDeLaFonctionUpper)
            End If
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabFonctions
            Dim MF As MyTabFonc = CType(En.Value, MyTabFonc)
            If MF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then
                FDat.Items.Add(MF.NomDeLaFonctionUpper)
            End If
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabFonctions
            Dim MF As MyTabFonc = CType(En.Value, MyTabFonc)
            If MF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then
                FStr.Items.Add(MF.NomDeLaFonctionUpper)
            End If
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabFonctions
            Dim MF As MyTabFonc = CType(En.Value, MyTabFonc)
            If MF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Statistique Then
                FStat.Items.Add(MF.NomDeLaFonctionUpper)
            End If
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabLogiques
            Dim MP As MyTabFonc = CType(En.Value, MyTabFonc)
            If MP.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Operateur Then
                FOp.Items.Add(MP.NomDeLaFonctionUpper)
                ' Only the first operator found fills the box text, and it uses NomDeLaFonction
                ' while the items use the upper-case name.
                If FOp.Text = "" Then FOp.Text = MP.NomDeLaFonction
            End If
        Next
        For Each En As DictionaryEntry In Selrazo.Config.Déclarations.TabLogiques
            Dim MI As MyTabFonc = CType(En.Value, MyTabFonc)
            If MI.TypeDeLaFonction = MyTabFonc.TypeDeFonction.OperateurLogique Then
                FOpLogi.Items.Add(MI.NomDeLaFonctionUpper)
                If FOpLogi.Text = "" Then FOpLogi.Text = MI.NomDeLaFonction
            End If
        Next
        ' Each function list shows its first item by default; an empty list keeps its text
        ' unchanged.
        If FNum.Items.Count > 0 Then
            FNum.Text = FNum.Items(0)
        End If
        If FDat.Items.Count > 0 Then
            FDat.Text = FDat.Items(0)
        End If
        If FStr.Items.Count > 0 Then
            FStr.Text = FStr.Items(0)
        End If
        If FStat.Items.Count > 0 Then
            FStat.Text = FStat.Items(0)
        End If
    End Sub

    Private Sub Vars_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vars.SelectedIndexChanged
        ' A name with no matching variable clears the type label; any non-numeric type is labelled
        ' as character.
        Dim Var As MyVariable = Vs.Variable(Vars.Text)
        If Var IsNot Nothing Then
            If MyVariable.IsTypeNumeric(Var.mType) Then
                TypV.Text = "Numérique"
            Else
                TypV.Text = "Caractère"
            End If
        Else
            TypV.Text = ""
        End If
    End Sub

#Region "Controles"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With FSel "F" and FParm "a;b", an operator inserts " F " and a function inserts
        ' "F(a;b)".
        If IsLogique Then
            Insert(" " & FSel.Text & " ")
        Else
            Insert(FSel.Text & "(" & FParm.Text & ")")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' With no variable chosen, nothing is inserted.
        If Vars.Text = "" Then Exit Sub
        SetVar(Vars.Text)
    End Sub

    Public Sub SetVar(ByVal V As String)
        Insert(V)
    End Sub

    ''' <summary>
    ''' Assigning SelectedText replaces the selected text, or inserts at the caret when nothing is
    ''' selected.
    ''' </summary>
    Private Sub Insert(ByVal Texte As String)
        TextCmd.SelectedText = Texte
    End Sub

    ''' <summary>
    ''' A single handler serves all six lists and routes by control Name, so a renamed combo would
    ''' be looked up in TabFonctions. If the lookup throws, the exception is swallowed before any
    ''' assignment, and the previous FSel, FParm, FDef and IsLogique stay as they were.
    ''' </summary>
    Private Sub FNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FNum.SelectedIndexChanged, FDat.SelectedIndexChanged, FStr.SelectedIndexChanged, FOp.SelectedIndexChanged, FOpLogi.SelectedIndexChanged, FStat.SelectedIndexChanged
        Dim b As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        Try
            Select Case b.Name
                Case "FOpLogi", "FOp"
                    With Selrazo.Config.Déclarations.TabLogiques(CStr(b.SelectedItem))
                        FSel.Text = .NomDeLaFonction
                        FParm.Text = .ParametresDeLaFonction
                        FDef.Text = .DefinitionDeLaFonction
                        IsLogique = True
                    End With
                Case Else
                    With Selrazo.Config.Déclarations.TabFonctions(CStr(b.SelectedItem))
                        FSel.Text = .NomDeLaFonction
                        FParm.Text = .ParametresDeLaFonction
                        FDef.Text = .DefinitionDeLaFonction
                    End With
                    IsLogique = False
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetSyntaxe() As String
        ' An empty text returns an empty string without calling NettoyeSyntaxe.
        If TextCmd.Text = "" Then Return ""
        Dim Cmd As String = MyEditeurFonctions.NettoyeSyntaxe(TextCmd.Text, False)
        Return Cmd
    End Function

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' While TextCmd is empty, DialogResult is not set, so the dialog stays open.
        If TextCmd.Text <> "" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

End Class
