' User control that holds a list of variable names and turns them into a generated script for
' frequency tables. Button1 raises GetVar so the host can answer by calling SetVar, which adds
' names not already listed, and Button2 removes the selected names. GetSyntaxe builds a script
' that opens the table mLib.mFile and keeps the listed variables. It then computes the frequency
' matrices chosen by the FreqL and FreqC boxes and writes them to tables named after TOut. mLib
' and mFile must be set before GetSyntaxe, because they form the source table reference.
Option Strict On
Option Explicit On

Namespace Formes.Controls.Stats
Public Class StatFREQ
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' WinForms accepts a Transparent BackColor only after SupportsTransparentBackColor is
        ' enabled, so the order of these two lines matters.
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub

    Public mFile As String
    Public mLib As String

#End Region

    Public Event GetVar()
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim J As Short
        J = CShort(LVar.Items.Count - 1)
        ' Walks from the last item down, so removing an item never shifts the index of an item not
        ' yet visited.
        While J >= 0
            If LVar.Items(J).Selected Then
                LVar.Items.RemoveAt(J)
            End If
            J = CShort(J - 1)
        End While
    End Sub
    Public Sub SetVar(ByVal V() As String)

        Dim J As Short

        ' An empty array gives the range 0 to -1, so nothing is added.
        For J = 0 To CShort(V.Length - 1)
            If IsNewVar(V(J)) Then
                LVar.Items.Add(V(J))
            End If
        Next
    End Sub
    Private Function IsNewVar(ByVal V As String) As Boolean
        For Each P As System.Windows.Forms.ListViewItem In LVar.Items
            ' The comparison ignores case, so "Age" is skipped when "AGE" is listed; Nothing
            ' converts to False here.
            If P.Text.ToUpper = V.ToUpper Then Return Nothing
        Next
        Return True
    End Function
    'Cette méthode renvoie la syntaxe de construction de la table
    Public Function GetSyntaxe() As String
        Dim T As String
        Dim J As Short


        ' With no variables listed, no script is produced.
        If LVar.Items.Count = 0 Then Return ""
        T = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

        Declarations.AddCode(T, "Tab temp._FREQ ;")
        Declarations.AddCode(T, "  Ouvre " & mLib & "." & mFile & " ;")
        T = T & "  Keep "
        ' Names are joined with spaces, e.g. AGE and SEXE give "  Keep AGE SEXE ;".
        For J = 0 To CShort(LVar.Items.Count - 1)
            T = T & LVar.Items(J).Text & " "
        Next
        T = T & ";" & vbCrLf

        Declarations.AddCode(T, "Fintab;")
        Declarations.AddCode(T, "")
        Declarations.AddCode(T, "Matrix;")
        Declarations.AddCode(T, "  TabInMat temp._FREQ,A;")
        Declarations.AddCode(T, "  F = Freq(A) ;")
        If FreqL.Checked Then
            Declarations.AddCode(T, "  FL = FreqL(A) ;")
        End If
        If FreqC.Checked Then
            Declarations.AddCode(T, "  FC = FreqC(A) ;")
        End If
        If TOut.Text = "" Then
            Declarations.AddCode(T, "  MatInTab F,temp._FREQ ;")
            If FreqL.Checked Then Declarations.AddCode(T, "  MatInTab FL,temp._FREQL ;")
            If FreqC.Checked Then Declarations.AddCode(T, "  MatInTab FC,temp._FREQC ;")
        Else
            ' With output name RES, the tables are RES, then RESL and RESC when asked for.
            Declarations.AddCode(T, "  MatInTab F," & TOut.Text & " ;")
            If FreqL.Checked Then Declarations.AddCode(T, "  MatInTab FL," & TOut.Text & "L ;")
            If FreqC.Checked Then Declarations.AddCode(T, "  MatInTab FC," & TOut.Text & "C ;")
        End If
        Declarations.AddCode(T, "FinMatrix;")
        Declarations.AddCode(T, "")
        ' With a named output, the results are written to permanent tables, and the MANAGE step
        ' deletes the temporary source file.
        If TOut.Text <> "" Then
            Declarations.AddCode(T, "Proc MANAGE ;")
            Declarations.AddCode(T, "Fichier Source = 'TEMP._FREQ.selrazo' delete ;")
            Declarations.AddCode(T, "Finproc ;")
        End If
        Declarations.AddCode(T, vbCrLf & "Proc AFFICHE ;")
        If TOut.Text <> "" Then
            Declarations.AddCode(T, "  Table " & TOut.Text & ";")
        Else
            Declarations.AddCode(T, "  Table temp._FREQ;")
        End If
        Declarations.AddCode(T, "FinProc ;")
        Return T
    End Function

End Class
End Namespace
