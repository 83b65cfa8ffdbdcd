' A dialog that lists the encodings held in Déclarations.Encodings and hands the one the user
' clicks back through the public Enc field. Load fills the list with code page, name and header
' name columns. A click on a row turns the code page text of that row back into an Encoding. The
' two buttons only set DialogResult, so a caller reads Enc after ShowDialog returns OK.
Imports Selrazo.Config

Namespace Formes
Public Class ListeEncodings

    ''' <summary>
    ''' Code page 0 asks the platform for its default encoding, and Enc keeps that value if no row
    ''' is ever clicked.
    ''' </summary>
    Public Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(0)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ListeEncodings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialisation()
    End Sub

    Sub Initialisation()
        ' Both the columns and the items are cleared first, so calling Initialisation again
        ' rebuilds the list without duplicating anything.
        Me.Liste.Columns.Clear()
        Me.Liste.BeginUpdate()
        Me.Liste.Items.Clear()
        Me.Liste.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.CodePage"), 50, HorizontalAlignment.Left)
        Me.Liste.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 200, HorizontalAlignment.Left)
        Me.Liste.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Header"), 100, HorizontalAlignment.Left)
        ' Each key is cast to an Integer code page and each value to an Encoding, so an entry of
        ' any other type throws.
        For Each d As DictionaryEntry In Déclarations.Encodings
            Dim cp As Integer = CType(d.Key, Integer)
            Dim v As System.Text.Encoding = CType(d.Value, System.Text.Encoding)
            Dim i As New ListViewItem(cp.ToString)
            i.SubItems.Add(v.EncodingName)
            i.SubItems.Add(v.HeaderName)
            Me.Liste.Items.Add(i)
        Next
        Me.Liste.EndUpdate()
    End Sub

    Private Sub Liste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.Click
        ' Every item is checked, so if several rows are selected the last selected one sets Enc.
        For i As Integer = 0 To Liste.Items.Count - 1
            If Liste.Items.Item(i).Selected = True Then
                ' The first column holds the code page text written by Initialisation, and CInt
                ' parses it back.
                Dim cp As Integer = CInt(Liste.Items.Item(i).Text)
                Enc = System.Text.Encoding.GetEncoding(cp)
            End If
        Next
    End Sub

End Class
End Namespace
