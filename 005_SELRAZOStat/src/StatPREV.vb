''' <summary>
''' A user control that collects one date variable and a list of other variable names, then fills an
''' embedded script template with them. Its buttons raise GetDate and GetVar so the host can supply
''' values, which come back through SetDate and SetVar. GetSyntaxe reads the template resource and
''' replaces each ##...## placeholder with the control's fields. It also derives 0/1 flags from four
''' text boxes. mLib and mFile must be set before GetSyntaxe, since they are joined as mLib.mFile to
''' build the ##TABLE## value.
''' </summary>
Public Class StatPREV
    Inherits UserControl
    Public mFile As String
    Public mLib As String

    Public Sub New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Public Event GetVar()
    Public Event GetDate()

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        RaiseEvent GetDate()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Int16
        ' The loop walks backwards so that removing an item does not shift the indexes of items
        ' still to be checked.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(i).Selected Then LVar.Items.RemoveAt(i)
        Next
    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim i As Int16
        For i = 0 To V.Length - 1
            ' Names already listed and the current date variable are skipped, ignoring case; with
            ' DAT "date", passing {"X", "x", "DATE"} adds only "X".
            If IsNewVar(V(i)) And V(i).ToUpper <> DAT.Text.ToUpper Then LVar.Items.Add(V(i))
        Next
    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim val As ListViewItem
        For Each val In LVar.Items
            If val.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

    Public Sub SetDate(ByVal V As String)
        DAT.Text = V
    End Sub

    Public Function GetSyntaxe() As String
        ' Without variables or a date no code is produced, and the caller gets an empty string.
        If LVar.Items.Count = 0 Or DAT.Text = "" Then Return ""
        Dim res As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbNewLine & vbNewLine
        Dim Ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Stm As System.IO.Stream = Ass.GetManifestResourceStream("Selrazo.Stat.PGM.StatsPREV.mat")
        ' If the resource name is not found, Stm is Nothing and the StreamReader constructor
        ' throws.
        Dim Stmr As New System.IO.StreamReader(Stm)
        res += Stmr.ReadToEnd
        Stmr.Close()
        res = res.Replace("##TABLE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Selrazo.Config.Fonctions.RenvoiFichier(Me.mLib & "." & Me.mFile, ".selrazo", False)))
        res = res.Replace("##VARDATE##", DAT.Text)
        Dim i As Int16
        Dim v As String = ""
        For i = 0 To LVar.Items.Count - 1
            ' Names are joined with spaces, and Trim drops the trailing one, so A and B give "A
            ' B".
            v += LVar.Items(i).Text & " "
        Next
        res = res.Replace("##VARIABLES##", v.Trim)
        res = res.Replace("##PERIODE##", Periode.Value.ToString)
        res = res.Replace("##HORIZON##", Horizon.Value.ToString)
        res = res.Replace("##INTERVAL##", Interval.Text)
        res = res.Replace("##TYPE##", TypePrev.Text)

        Dim ISCS As String = "0"
        Dim ISCVS As String = "0"
        Dim ISPREVI As String = "0"
        Dim ISLISS As String = "0"
        ' Each flag becomes "1" only when its box is non-empty, so the template gets both a flag
        ' and the text for each box.
        If TCS.Text <> "" Then ISCS = "1"
        If TCVS.Text <> "" Then ISCVS = "1"
        If TPREVI.Text <> "" Then ISPREVI = "1"
        If TLISS.Text <> "" Then ISLISS = "1"

        res = res.Replace("##ISCS##", ISCS)
        res = res.Replace("##ISCVS##", ISCVS)
        res = res.Replace("##ISPREVI##", ISPREVI)
        res = res.Replace("##ISLISS##", ISLISS)

        res = res.Replace("##TCS##", TCS.Text)
        res = res.Replace("##TCVS##", TCVS.Text)
        res = res.Replace("##TPREVI##", TPREVI.Text)
        res = res.Replace("##TLISS##", TLISS.Text)

        Return res
    End Function
  
End Class
