''' <summary>
''' Shows a list of distinct values of a variable. The constructor keeps the list and the variable,
''' and titles the window with the variable's name when one is given. On load, at most the first
''' 10000 values are added between SuspendLayout and ResumeLayout, and if the list is longer the
''' user is told the total. Fermer sets DialogResult to OK, which closes the form when it is shown
''' modally.
''' </summary>
Public Class ValeursDistinct
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Private mT As ArrayList
    Private mVar As SELRAZO.Parseur.MyVariable

    Public Sub New(ByVal Var As SELRAZO.Parseur.MyVariable, ByVal T As ArrayList)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mT = T
        mVar = Var
        If mVar IsNot Nothing Then
            Me.Text = "Valeurs distinctes de la variable " & mVar.Nom
        End If
    End Sub

    Private Sub ValeursDistinct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Liste.SuspendLayout()
        Liste.Items.Clear()
        Dim i As Integer
        For i = 0 To mT.Count - 1
            If i < 10000 Then Liste.Items.Add(mT(i))
        Next
        If mT.Count > 10000 Then MsgBox("La variable comporte " & mT.Count.ToString _
                                                   & " valeurs distinctes. Seules les 10000 premières sont affichées.", MsgBoxStyle.Information, "Valeurs distinctes")
        Liste.ResumeLayout(False)
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
