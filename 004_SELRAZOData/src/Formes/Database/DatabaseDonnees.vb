' Shows one table's rows in the DC control under the given title, and closes both the control and
' the table when the form closes.
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Database

Namespace Formes.Database
Public Class DatabaseDonnees
    Inherits Windows.Forms.MyToolBoxStyle

    Private mDTTable As MyDatabaseTable

    Public Sub New(ByVal DT As MyDatabaseTable, ByVal Nom As String)
        InitializeComponent()
        mDTTable = DT
        Me.Text = Nom
    End Sub


    Private Sub DonneesSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' An empty table first gets one blank row sized to its variable count, so the editor has a
        ' row to focus.
        If mDTTable.Table.N = 0 Then

            Dim R(mDTTable.Table.mVariables.Count - 1) As String
            mDTTable.AddRow(R)

        End If

        DC.OuvreDonnees(mDTTable)

        DC.Pold.Focus()

    End Sub

    Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        DC.Close()

        If mDTTable.Table IsNot Nothing Then

            mDTTable.Table.CloseTable()

        End If


    End Sub

End Class
End Namespace
