''' <summary>
''' Collects a list of variable names and one indicator name, then turns them into a "Proc AFC" text
''' block. Two buttons raise GetVar and GetIndi so the host can supply names through SetVar and
''' SetIndi, and a third removes the selected variables. GetSyntaxe reads mLib and mFile, so the
''' host must set them before calling it.
''' </summary>
Public Class StatAFC
  Inherits System.Windows.Forms.UserControl
  Public mFile As String
  Public mLib As String

  Public Event GetVar()
  Public Event GetIndi()
  
  Sub New()

    ' Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()
    Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    Me.BackColor = Color.Transparent
    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

  End Sub


  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    RaiseEvent GetIndi()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    RaiseEvent GetVar()
  End Sub
  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    ' Walks from the last item down so RemoveAt never shifts items still to be checked. With items
    ' 1 and 2 selected, item 2 is removed first and item 1 keeps its index.
    Dim i As Short = CShort(Me.LVar.Items.Count - 1)
    While i >= 0
      If Me.LVar.Items.Item(i).Selected Then Me.LVar.Items.RemoveAt(i)
      i = CShort(i - 1)
    End While
  End Sub

  Public Sub SetVar(ByVal V() As String)
    Dim i As Short
    For i = 0 To CShort(V.Length - 1)

      ' The match ignores case, so "age" is skipped when "AGE" is already listed or is the
      ' indicator.
      If Me.IsNewVar(V(i)) And Not (V(i).ToUpper = Ind.Text.ToUpper) Then
        Me.LVar.Items.Add(V(i))
      End If
    Next
  End Sub
  Private Function IsNewVar(ByVal V As String) As Boolean
    For Each l As ListViewItem In Me.LVar.Items
      If l.Text.ToUpper = V.ToUpper Then Return False
    Next
    Return True
  End Function
  Public Sub SetIndi(ByVal V As String)
    Ind.Text = V
  End Sub

  Public Function GetSyntaxe() As String
    ' Returns empty text unless there is at least one variable and an indicator.
    If Me.LVar.Items.Count = 0 Or Me.Ind.Text = "" Then Return ""

    Dim Res As String
    Res = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & ControlChars.NewLine & ControlChars.NewLine
    Classification.AddCode(Res, "Proc AFC ;")
    Classification.AddCode(Res, "  Table " & mLib & "." & mFile & " ;")

    Res = Res & "  Var "
    Dim i As Short
    For i = 0 To CShort(LVar.Items.Count - 1)
      Res = Res & Me.LVar.Items(i).Text & " "
    Next
    Res = Res & ";" & ControlChars.NewLine
    Classification.AddCode(Res, "  Ind " & Me.Ind.Text & ";")
    Classification.AddCode(Res, "FinProc ;")
    Return Res
  End Function
End Class
