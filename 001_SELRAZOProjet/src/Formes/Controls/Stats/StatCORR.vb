' Collects variable names in a list view and writes them out as a script that builds a correlation
' or covariance matrix. Button1 only raises GetVar, so the host is expected to reply by passing
' names to SetVar, and Button2 removes the selected names. GetSyntaxe then reads mFile, mLib, the
' Corr check box and TOut to build the script text.
Imports Selrazo.Parseur
Imports Selrazo.Carte
Imports Selrazo.Utilities

Namespace Formes.Controls.Stats
Public Class StatCORR
    ''' <summary>
    ''' GetSyntaxe joins these as library.file in the Ouvre line, so they need to be set before it
    ''' is called.
    ''' </summary>
    Public mFile, mLib As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Event GetVar()
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Short
        ' Looping backwards keeps the remaining indexes valid as RemoveAt shifts later items down.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(i).Selected Then LVar.Items.RemoveAt(i)
        Next
    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim i As Short
        For i = 0 To V.Length - 1
            ' Names are compared case-insensitively, so adding "age" when "AGE" is listed does
            ' nothing. Repeats within V are also skipped, because each name is added before the
            ' next one is checked.
            If IsNewVar(V(i)) Then LVar.Items.Add(V(i))
        Next
    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim o As ListViewItem
        For Each o In LVar.Items
            If o.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

    Public Function GetSyntaxe() As String
        ' An empty list gives an empty string rather than a script with an empty Keep clause.
        If LVar.Items.Count = 0 Then Return ""
        Dim s As String, i As Short
        s = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        AddCode(s, "Tab temp._CORR ;")
        AddCode(s, "  Ouvre " & mLib & "." & mFile & " ;")
        s += "  Keep "
        For i = 0 To LVar.Items.Count - 1
            s += LVar.Items(i).Text & " "
        Next
        s += ";" & vbCrLf
        AddCode(s, "Fintab;")
        AddCode(s, "")
        AddCode(s, "Matrix;")
        AddCode(s, "  TabInMat temp._CORR,A;")
        If Corr.Checked Then
            AddCode(s, "  X = Corr(A) ;")
        Else
            AddCode(s, "  X = Cov(A) ;")
        End If
        ' With no output name the matrix overwrites temp._CORR itself. Otherwise the MANAGE block
        ' below deletes the temporary table afterwards.
        If TOut.Text = "" Then
            AddCode(s, "  MatInTab X,temp._CORR;")
        Else
            AddCode(s, "  MatInTab X," & TOut.Text & ";")
        End If
        AddCode(s, "FinMatrix;")
        AddCode(s, "")
        If TOut.Text <> "" Then
            AddCode(s, "Proc MANAGE ;")
            AddCode(s, "Fichier Source = 'TEMP._CORR.selrazo' delete ;")
            AddCode(s, "Finproc ;")
        End If
        AddCode(s, vbCrLf & "Proc AFFICHE ;")
        If TOut.Text <> "" Then AddCode(s, "  Table " & TOut.Text & ";") Else AddCode(s, "  Table temp._CORR;")
        AddCode(s, "FinProc ;")
        Return s
    End Function

End Class
End Namespace
