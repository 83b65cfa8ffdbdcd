' A user control that collects a date variable, a list of variable names and options, then fills a
' code template embedded as a resource. The buttons raise GetVar and GetDate, and values come back
' through the public SetVar and SetDate. GetSyntaxe fills the template's ##...## placeholders,
' using mLib and mFile to name the table.
Imports Selrazo.Config.Fonctions
Imports Selrazo.Windows.Forms
Imports System.Reflection
Imports System.IO

Public Class StatCVS
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Joined as mLib + "." + mFile in GetSyntaxe to locate the table file.
    ''' </summary>
    Public mFile, mLib As String
    Event GetVar()
    Event GetDate()

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RaiseEvent GetDate()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Int16

        ' Walks backwards so RemoveAt does not shift items still to be checked.
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items(i).Selected Then
                LVar.Items.RemoveAt(i)
            End If
        Next

    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim i As Int16

        For i = 0 To V.Length - 1
            ' Skips names already listed or equal to the date variable, ignoring case: "age" is
            ' not added when "AGE" is present.
            If IsNewVar(V(i)) And V(i).ToUpper <> DAT.Text.ToUpper Then
                LVar.Items.Add(V(i))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Case-insensitive linear scan of the current list.
    ''' </summary>
    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim L As System.Windows.Forms.ListViewItem

        For Each L In LVar.Items
            If L.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Sub SetDate(ByVal V As String)
        DAT.Text = V
    End Sub

    Public Function GetSyntaxe() As String
        Dim Str, ISCS, ISCVS As String
        Dim Assem As [Assembly]
        Dim reader As StreamReader
        Dim stream As Stream
        Dim Texte As String
        Dim I As Int16


        ' Without variables or a date, no code is generated and the caller gets an empty string.
        If LVar.Items.Count = 0 Or DAT.Text = "" Then
            Return ""
        End If

        Str = "$ Code généré le " + Now.ToLongDateString + " à " + Now.ToShortTimeString + " ;" + vbCrLf + vbCrLf

        Assem = [Assembly].GetExecutingAssembly()
        stream = Assem.GetManifestResourceStream("Selrazo.Stat.PGM.StatsCVS.mat")
        reader = New StreamReader(stream)
        Str += reader.ReadToEnd

        reader.Close()

        Str = Str.Replace("##TABLE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(RenvoiFichier(mLib + "." + mFile, ".selrazo", False)))
        Str = Str.Replace("##VARDATE##", DAT.Text)

        Texte = ""
        ' Names are joined with spaces, so A and B give "A B".
        For I = 0 To LVar.Items.Count - 1
            Texte += LVar.Items(I).Text + " "
        Next

        Str = Str.Replace("##VARIABLES##", Texte.Trim)
        Str = Str.Replace("##PERIODE##", Periode.Value.ToString)

        ' Each flag becomes "1" when its text box is non-empty, else stays "0".
        ISCS = "0"
        ISCVS = "0"

        If TCS.Text <> "" Then
            ISCS = "1"
        End If

        If TCVS.Text <> "" Then
            ISCVS = "1"
        End If

        Str = Str.Replace("##ISCS##", ISCS)
        Str = Str.Replace("##ISCVS##", ISCVS)

        Str = Str.Replace("##CS##", TCS.Text)
        Str = Str.Replace("##CVS##", TCVS.Text)

        Return Str
    End Function


End Class
