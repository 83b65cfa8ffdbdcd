' A user control that collects a list of variables, an individual field and a class field, and
' turns them into a generated procedure script. Its buttons only raise GetVar, GetIndi and
' GetClasse, and the host answers by calling SetVar, SetIndi and SetClasse. The host then calls
' GetSyntaxe, which returns an empty string until all three inputs are filled.
Option Strict Off
Option Explicit On

Public Class StatAFD
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' mLib and mFile are joined as mLib.mFile on the Table line, so they must be set before
    ''' GetSyntaxe is called.
    ''' </summary>
    Public mFile As String
    Public mLib As String

    Public Event GetVar()
    Public Event GetIndi()
    Public Event GetClasse()

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        'Ces deux lignes de code permettent d'avoir un Label transparent en .Net
        SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
        BackColor = System.Drawing.Color.Transparent
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent GetIndi()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RaiseEvent GetClasse()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Short
        ' The loop runs backwards so that removing an item does not shift the items still to be
        ' checked.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items.Item(i).Selected = True Then LVar.Items.RemoveAt(i)
        Next
    End Sub

    Sub SetVar(ByVal V() As String)
        Dim i As Short
        For i = 0 To V.Length - 1
            ' A name is skipped if it is already listed or if it matches the individual or class
            ' field, ignoring case. For example, with Ind "ID", the input "id" is not added.
            If IsNewVar(V(i)) And V(i).ToUpper <> Ind.Text.ToUpper And V(i).ToUpper <> CLA.Text.ToUpper Then
                LVar.Items.Add(V(i))
            End If
        Next
    End Sub
    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim itm As ListViewItem
        For Each itm In LVar.Items
            If itm.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function
    Sub SetIndi(ByVal V As String)
        Ind.Text = V
    End Sub
    Sub SetClasse(ByVal V As String)
        CLA.Text = V
    End Sub

    Function GetSyntaxe() As String
        ' An empty return tells the caller that the inputs are not complete yet.
        If LVar.Items.Count = 0 Or Ind.Text = "" Or CLA.Text = "" Then Return ""
        Dim C As String
        C = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Classification.AddCode(C, "Proc AFD ;")
        Classification.AddCode(C, "  Table " & mLib & "." & mFile & " ;")

        ' The Var line is built directly rather than through AddCode. Each name is followed by a
        ' space, giving lines such as "  Var X Y ;".
        C = C & "  Var "
        Dim i As Short
        For i = 0 To LVar.Items.Count - 1
            C = C & LVar.Items.Item(i).Text & " "
        Next
        C = C & ";" & vbCrLf
        Classification.AddCode(C, "  Ind " & Ind.Text & ";")
        Classification.AddCode(C, "  Groupe " & CLA.Text & ";")
        Classification.AddCode(C, "FinProc ;")

        Return C
    End Function
End Class
