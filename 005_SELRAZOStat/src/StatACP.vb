''' <summary>
''' This user control builds the text of a "Proc ACP" script block. The host fills its list of
''' variable names through SetVar and sets an individual-label field through SetIndi, and the two
''' buttons raise GetVar and GetIndi to request that input. Entries are deduplicated
''' case-insensitively, and the current Ind name is kept out of the list. GetSyntaxe combines mLib,
''' mFile, the listed variables and the two checkboxes into the script, so mLib and mFile should be
''' set before it is called.
''' </summary>
Public Class StatACP
    Public mFile As String
    Public mLib As String
    Public Event GetVar()
    Public Event GetIndi()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' This style must be enabled first, otherwise setting BackColor to Color.Transparent
        ' throws ArgumentException.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent


        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent GetIndi()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Short
        ' The loop walks backwards so that removing an item does not shift the indices of items
        ' not yet checked.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(i).Selected = True Then
                LVar.Items.RemoveAt(i)
            End If
        Next i
    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim I As Short
        For I = 0 To V.Length - 1
            ' Names already listed or equal to Ind are skipped, ignoring case, so ["age","AGE"]
            ' adds only "age".
            If IsNewVar(V(I)) And V(I).ToUpper <> Ind.Text.ToUpper Then
                LVar.Items.Add(V(I))
            End If
        Next I
    End Sub
    ''' <summary>
    ''' The scan is linear and ignores case, and it returns True when the list is empty.
    ''' </summary>
    Private Function IsNewVar(ByVal V As String) As Boolean
        For Each Lvi As ListViewItem In LVar.Items
            If Lvi.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next Lvi
        Return True
    End Function
    Public Sub SetIndi(ByVal V As String)
        Ind.Text = V
    End Sub
    Public Function GetSyntaxe() As String
        ' Without any variables no procedure text is produced at all.
        If LVar.Items.Count = 0 Then Return ""
        Dim I As Short
        Dim Temp As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Classification.AddCode(Temp, "Proc ACP ;")
        Classification.AddCode(Temp, "  Table " & mLib & "." & mFile & " ;")

        ' Items X and Y produce "  Var X Y ;", with a trailing space before the semicolon.
        Temp &= "  Var "
        For I = 0 To LVar.Items.Count - 1
            Temp &= LVar.Items(I).Text & " "
        Next I
        Temp &= ";" & vbCrLf

        If Ind.Text <> "" Then
            Classification.AddCode(Temp, "  Ind " & Ind.Text & ";")
        End If
        If Norm.Checked Then Classification.AddCode(Temp, "  Normee ;")
        If Classif.Checked Then Classification.AddCode(Temp, "  Classif ;")

        ' The six graphs cover the axis pairs (1,2), (1,3) and (2,3), once for individuals and
        ' once for correlations.
        Classification.AddCode(Temp, "  Sorties CoordIndiv='WORK.CoordIndiv' CoordVar='WORK.CoordVar' Corr='WORK.Corr' ;")
        Classification.AddCode(Temp, "  Graph IsIndiv IsAffiche Axe1=1 Axe2=2 SaveAs='WORK.Indiv12' ;")
        Classification.AddCode(Temp, "  Graph IsIndiv IsAffiche Axe1=1 Axe2=3 SaveAs='WORK.Indiv13' ;")
        Classification.AddCode(Temp, "  Graph IsIndiv IsAffiche Axe1=2 Axe2=3 SaveAs='WORK.Indiv23' ;")
        Classification.AddCode(Temp, "  Graph IsCorr IsAffiche Axe1=1 Axe2=2 SaveAs='WORK.Corr12' ;")
        Classification.AddCode(Temp, "  Graph IsCorr IsAffiche Axe1=1 Axe2=3 SaveAs='WORK.Corr13' ;")
        Classification.AddCode(Temp, "  Graph IsCorr IsAffiche Axe1=2 Axe2=3 SaveAs='WORK.Corr23' ;")
        Classification.AddCode(Temp, "FinProc ;")
        Return Temp
    End Function
End Class
