' A user control that collects variable names and turns them into script text that computes
' frequency tables. Button1 raises GetVar, and a handler can pass names back through SetVar, which
' adds only names not already listed. Button2 removes the selected names. GetSyntaxe builds the
' script from the list, mLib, mFile, the FreqL and FreqC boxes and the TOut text.
Imports Selrazo.Graph
Public Class StatFREQ
    Inherits System.Windows.Forms.UserControl

    'nom du fichier en cours
    Public mFile As String
    ''' <summary>
    ''' Together with mFile, forms the "mLib.mFile" table name that the script opens, so both should
    ''' be set before GetSyntaxe is called.
    ''' </summary>
    Public mLib As String

    Event GetVar()
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' A transparent BackColor is accepted only after SupportsTransparentBackColor is enabled,
        ' so the SetStyle call must come first.
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim I As Int16
        ' Removing from the end keeps the indices still to be visited valid; a forward loop would
        ' skip the item after each removal.
        For I = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(I).Selected Then LVar.Items.RemoveAt(I)
        Next I
    End Sub
    Public Sub SetVar(ByVal V() As String)
        Dim I As Int16

        For I = 0 To V.Length - 1
            If IsNewVar(V(I)) Then LVar.Items.Add(V(I))
        Next
    End Sub
    ''' <summary>
    ''' Case-insensitive: "age" is rejected when "AGE" is already listed.
    ''' </summary>
    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim It As ListViewItem

        For Each It In LVar.Items
            If It.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function GetSyntaxe() As String
        GetSyntaxe = ""

        ' With no variables, the result is an empty string and no script is produced.
        If LVar.Items.Count = 0 Then
            GetSyntaxe = ""
            Exit Function
        End If

        GetSyntaxe = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

        Classification.AddCode(GetSyntaxe, "Tab temp._FREQ ;")
        Classification.AddCode(GetSyntaxe, "  Ouvre " & mLib & "." & mFile & " ;")
        ' Built inline: items A and B give "  Keep A B ;".
        GetSyntaxe = GetSyntaxe & "  Keep "
        Dim I As Int16

        For I = 0 To LVar.Items.Count - 1
            GetSyntaxe = GetSyntaxe & LVar.Items(I).Text & " "
        Next
        GetSyntaxe = GetSyntaxe & ";" & vbCrLf

        Classification.AddCode(GetSyntaxe, "Fintab;")
        Classification.AddCode(GetSyntaxe, "")

        Classification.AddCode(GetSyntaxe, "Matrix;")
        Classification.AddCode(GetSyntaxe, "  TabInMat temp._FREQ,A;")
        Classification.AddCode(GetSyntaxe, "  F = Freq(A) ;")
        If FreqL.Checked Then Classification.AddCode(GetSyntaxe, "  FL = FreqL(A) ;")
        If FreqC.Checked Then Classification.AddCode(GetSyntaxe, "  FC = FreqC(A) ;")
        ' An empty TOut writes results to temp._FREQ, temp._FREQL and temp._FREQC. A TOut of "out"
        ' writes to out, outL and outC.
        If TOut.Text = "" Then
            Classification.AddCode(GetSyntaxe, "  MatInTab F,temp._FREQ ;")
            If FreqL.Checked Then Classification.AddCode(GetSyntaxe, "  MatInTab FL,temp._FREQL ;")
            If FreqC.Checked Then Classification.AddCode(GetSyntaxe, "  MatInTab FC,temp._FREQC ;")
        Else
            Classification.AddCode(GetSyntaxe, "  MatInTab F," & TOut.Text & " ;")
            If FreqL.Checked Then Classification.AddCode(GetSyntaxe, "  MatInTab FL," & TOut.Text & "L ;")
            If FreqC.Checked Then Classification.AddCode(GetSyntaxe, "  MatInTab FC," & TOut.Text & "C ;")
        End If
        Classification.AddCode(GetSyntaxe, "FinMatrix;")
        Classification.AddCode(GetSyntaxe, "")

        ' The temporary file is deleted only when F went to a named table, because otherwise
        ' temp._FREQ holds the result.
        If TOut.Text <> "" Then
            Classification.AddCode(GetSyntaxe, "Proc MANAGE ;")
            Classification.AddCode(GetSyntaxe, "Fichier Source = 'TEMP._FREQ.selrazo' delete ;")
            Classification.AddCode(GetSyntaxe, "Finproc ;")
        End If
        Classification.AddCode(GetSyntaxe, vbCrLf & "Proc AFFICHE ;")
        ' The displayed table is the one that received F.
        If TOut.Text <> "" Then
            Classification.AddCode(GetSyntaxe, "  Table " & TOut.Text & ";")
        Else
            Classification.AddCode(GetSyntaxe, "  Table temp._FREQ;")
        End If
        Classification.AddCode(GetSyntaxe, "FinProc ;")

    End Function
End Class
