''' <summary>
''' A user control that collects variable names and generates script text computing their
''' correlation or covariance matrix. Button1 raises GetVar so the host can supply names through
''' SetVar, and Button2 deletes the selected rows. GetSyntaxe reads mLib and mFile, which the host
''' must set first, along with the Corr check box and the TOut text, and builds the script through
''' Classification.AddCode.
''' </summary>
Public Class StatCORR
    Inherits System.Windows.Forms.UserControl

    Public mFile As String
    Public mLib As String

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Color.Transparent is accepted as a BackColor only once this style is enabled, so this
        ' call must come before the next line.
        Me.SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = System.Drawing.Color.Transparent ' ou parent.backcolor

        'Ajoutez tout code d'initialisation après l'appel InitializeComponent
    End Sub

    'GET VAR
    Public Event GetVar()
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Int16
        ' Walks backwards so removing an item does not shift the indexes of items still to be
        ' checked.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If Me.LVar.Items(i).Selected Then Me.LVar.Items.RemoveAt(i)
        Next

    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim i As Int16
        For i = 0 To V.Length - 1
            ' Names already present are skipped, so calling SetVar again with overlapping names
            ' adds only the new ones.
            If IsNewVar(V(i)) Then LVar.Items.Add(V(i))

        Next
    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean
        'Renvoie True si l'item n'a pas déja été sélectionné
        Dim Sv As ListViewItem
        For Each Sv In LVar.Items
            ' Both sides are upper-cased, so "age" and "AGE" count as the same variable.
            If Sv.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

    'SYNTAXE
    Public Function GetSyntaxe() As String
        ' With no variables the result is an empty string, not a script with an empty Keep list.
        If LVar.Items.Count = 0 Then Return ""
        Dim Syntaxe As String
        Syntaxe = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & Chr(13) & Chr(10) _
                    & Chr(13) & Chr(10)
        'Debut
        Classification.AddCode(Syntaxe, "Tab temp._CORR ;")
        Classification.AddCode(Syntaxe, "  Ouvre " & mLib & "." & mFile & " ;")
        'Ajoute les variables
        Dim i As Int16
        ' Names are joined with spaces, so items X and Y give "  Keep X Y ;" followed by CR LF.
        Syntaxe = Syntaxe & "  Keep "
        For i = 0 To LVar.Items.Count - 1
            Syntaxe = Syntaxe & Me.LVar.Items(i).Text & " "
        Next
        Syntaxe = Syntaxe & ";" & Chr(13) & Chr(10)
        Classification.AddCode(Syntaxe, "Fintab;")
        Classification.AddCode(Syntaxe, "")
        'CORR
        Classification.AddCode(Syntaxe, "Matrix;")
        Classification.AddCode(Syntaxe, "  TabInMat temp._CORR,A;")
        ' When Corr is checked the script uses Corr(A); otherwise it uses Cov(A).
        If Corr.Checked Then
            Classification.AddCode(Syntaxe, "  X = Corr(A) ;")
        Else
            Classification.AddCode(Syntaxe, "  X = Cov(A) ;")
        End If
        If TOut.Text = "" Then
            Classification.AddCode(Syntaxe, "  MatInTab X,temp._CORR;")
        Else
            Classification.AddCode(Syntaxe, "  MatInTab X," & TOut.Text & ";")
        End If
        Classification.AddCode(Syntaxe, "FinMatrix;")
        Classification.AddCode(Syntaxe, "")
        'PROC SI NECESSAIRE
        If TOut.Text <> "" Then
            Classification.AddCode(Syntaxe, "Proc MANAGE ;")
            Classification.AddCode(Syntaxe, "Fichier Source = 'TEMP._CORR.selrazo' delete ;")
            Classification.AddCode(Syntaxe, "Finproc ;")
        End If
        'PROC AFFICHE
        Classification.AddCode(Syntaxe, Chr(13) & Chr(10) & "Proc AFFICHE ;")
        ' Displays whichever table holds the result.
        If TOut.Text <> "" Then
            Classification.AddCode(Syntaxe, "  Table " & TOut.Text & ";")
        Else
            Classification.AddCode(Syntaxe, "  Table temp._CORR;")

        End If

        Classification.AddCode(Syntaxe, "FinProc ;")
        'FIN

        Return Syntaxe
    End Function
End Class
