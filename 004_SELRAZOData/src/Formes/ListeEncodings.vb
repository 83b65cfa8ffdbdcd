' Lists the encodings held in Déclarations.Encodings in three columns and lets the user pick one
' into the public Enc field. Load calls Initialisation to build the list. Clicking a row sets Enc
' from the code page in its first column. Button3 and Button4 close the form with OK or Cancel,
' and the caller reads Enc afterwards.
Imports System.Text

Namespace Formes
Public Class ListeEncodings
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Starts as the encoding for code page 0, so it has a value even if no row is clicked.
    ''' </summary>
    Public Enc As Encoding = Encoding.GetEncoding(0)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ListeEncodings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialisation()
    End Sub

    Public Sub Initialisation()
        ' Columns and items are both cleared first, so calling Initialisation again rebuilds the
        ' list instead of adding duplicates.
        Liste.Columns.Clear()
        Liste.BeginUpdate()
        Liste.Items.Clear()
        Liste.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.CodePage"), 50, HorizontalAlignment.Left)
        Liste.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 200, HorizontalAlignment.Left)
        Liste.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Header"), 100, HorizontalAlignment.Left)
        ' Each entry's key is read as the code page and its value as the Encoding; Liste_Click
        ' parses the key text in column one back into a number.
        For Each D As DictionaryEntry In Selrazo.Config.Déclarations.Encodings
            Dim num As Integer = CInt(D.Key)
            Dim E As Encoding = CType(D.Value, Encoding)
            Dim Ls As New ListViewItem(num.ToString)
            Ls.SubItems.Add(E.EncodingName)
            Ls.SubItems.Add(E.HeaderName)
            Liste.Items.Add(Ls)
        Next
        Liste.EndUpdate()
    End Sub

    Private Sub Liste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.Click
        ' Every item is checked, so if several are selected the last one wins; if none is
        ' selected, Enc is left unchanged.
        For X As Integer = 0 To Liste.Items.Count - 1
            If Liste.Items(X).Selected Then
                Dim num As Integer = CInt(Liste.Items(X).Text)
                Me.Enc = Encoding.GetEncoding(num)
            End If
        Next
    End Sub
End Class
End Namespace
