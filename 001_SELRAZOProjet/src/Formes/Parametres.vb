' Shows a set of named parameters as a three-column list and lets the user add, change or remove
' entries before closing with OK or Cancel. The constructor clones the passed collection, so every
' edit works on mParams, not on the caller's object. Clicking a row copies its key and value into
' TOld and TNew, the buttons apply those boxes to mParams, and each change rebuilds the list.
Option Strict Off
Option Explicit On
Namespace Formes
Public Class Parametres
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public mParams As Dico.MyParametres

    Dim IsLock As Boolean = True

    Public Sub New(ByVal Params As Dico.MyParametres)

        MyBase.New()

        Me.InitializeComponent()

        ' With no collection passed, mParams is left unset.
        If Not Params Is Nothing Then
            Me.mParams = Params.Clone
        End If

    End Sub

    Private Sub Annotations_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        ' Maj des listes 
        Me.Listes()


        Me.IsLock = False
    End Sub

    Private Sub Listes()
        Dim rre As DictionaryEntry
        Dim li As ListViewItem


        Me.LParam.Columns.Clear()
        Me.LParam.BeginUpdate()
        Me.LParam.Items.Clear()
        ' Widths come from the list's width: at 300 pixels the columns are 90, 10 and 190.
        Me.LParam.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Paramètre"), CInt(Me.LParam.Width / 3) - 10, HorizontalAlignment.Left)
        Me.LParam.Columns.Add("", 10, HorizontalAlignment.Center)
        Me.LParam.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Valeur"), CInt(Me.LParam.Width * 2 / 3) - 10, HorizontalAlignment.Left)

        ' Each entry gives one row: key, a fixed "=" column, then its value.
        For Each rre In Me.mParams
            li = New ListViewItem(CType(rre.Key, String))
            li.SubItems.Add("=")
            li.SubItems.Add(rre.Value)
            Me.LParam.Items.Add(li)
        Next

        Me.LParam.EndUpdate()
    End Sub

    Private Sub AddModif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddModif.Click

        ' Ajout ou modif 
        If Not Me.TOld.Text = "" Then
            If Me.mParams.Contains(Me.TOld.Text) Then
                Me.mParams(Me.TOld.Text) = Me.TNew.Text
            Else
                Me.mParams.Add(Me.TOld.Text, Me.TNew.Text)
            End If
        End If

        Me.Listes()
    End Sub

    Private Sub Suppr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Suppr.Click

        Me.mParams.Remove(Me.TOld.Text)

        Me.Listes()
    End Sub

    Private Sub LParam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LParam.Click
        Dim Param As String

        Param = Me.LParam.FocusedItem.Text

        ' The text is checked against mParams before the boxes are filled.
        If Me.mParams.Contains(Param) Then
            Me.TOld.Text = Param
            Me.TNew.Text = Me.mParams(Param)
        End If
    End Sub

   
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        'Valid

        'on sort
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        'Cancel

        'on sort
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
