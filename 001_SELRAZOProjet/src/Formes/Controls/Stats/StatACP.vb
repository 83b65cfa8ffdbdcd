' A user control that gathers variable names and an optional individual identifier, then writes
' them as a script block for the "ACP" procedure. The GetVar and GetIndi buttons only raise
' events, so names come back through SetVar and SetIndi. Another button removes the selected
' variables. GetSyntaxe reads the list, Ind, the two check boxes, and mLib and mFile, which form
' the Table reference.
Namespace Formes.Controls.Stats
    Public Class StatACP

        ''' <summary>
        ''' Joined as mLib.mFile in the Table line of GetSyntaxe, so both should be set before it is
        ''' called.
        ''' </summary>
        Public mFile As String
        Public mLib As String

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
        End Sub

        ''' <summary>
        ''' Neither event carries data, so any answer has to come back through SetVar or SetIndi.
        ''' </summary>
        Public Event GetVar()
        Public Event GetIndi()

        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
            RaiseEvent GetIndi()
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            RaiseEvent GetVar()
        End Sub

        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            Dim lIndice As Short
            ' Walks backwards so that RemoveAt does not shift items that are still to be checked.
            ' With a Short index, the list is limited to 32767 items.
            For lIndice = LVar.Items.Count - 1 To 0 Step -1
                If LVar.Items(lIndice).Selected Then
                    LVar.Items.RemoveAt(lIndice)
                End If
            Next
        End Sub

        Public Sub SetVar(ByVal V() As String)
            Dim lIndice As Short
            For lIndice = 0 To V.Length - 1
                ' Skips names already listed and the current identifier, both compared
                ' case-insensitively. For example, with Ind "ID" and V {"age","AGE","id"}, only
                ' "age" is added. And is used rather than AndAlso, so IsNewVar runs even when the
                ' identifier test fails.
                If IsNewVar(V(lIndice)) And Not V(lIndice).ToUpper = Ind.Text.ToUpper Then
                    LVar.Items.Add(V(lIndice))
                End If
            Next
        End Sub

        Private Function IsNewVar(ByVal V As String) As Boolean
            Dim LItem As ListViewItem
            For Each LItem In LVar.Items
                If LItem.Text.ToUpper = V.ToUpper Then Return False
            Next
            Return True
        End Function

        Public Sub SetIndi(ByVal V As String)
            Ind.Text = V
        End Sub

        Public Function GetSyntaxe() As String
            ' An empty list yields "" rather than a procedure with an empty Var line.
            If LVar.Items.Count = 0 Then Return ""
            ' The header is stamped with the current date and time in the current culture's
            ' formats.
            Dim Syntaxe As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            Dim lIndice As Short

            AddCode(Syntaxe, "Proc ACP ;")
            AddCode(Syntaxe, "  Table " & mLib & "." & mFile & " ;")
            Syntaxe &= "  Var "
            For lIndice = 0 To LVar.Items.Count - 1
                Syntaxe &= LVar.Items(lIndice).Text & " "
            Next
            Syntaxe &= ";" & vbCrLf

            ' The Ind line is written only when an identifier is set.
            If Not Ind.Text = "" Then AddCode(Syntaxe, "  Ind " & Ind.Text & ";")
            If Norm.Checked Then AddCode(Syntaxe, "  Normee ;")
            If Classif.Checked Then AddCode(Syntaxe, "  Classif ;")

            AddCode(Syntaxe, "FinProc ;")
            Return Syntaxe
        End Function

    End Class

End Namespace
