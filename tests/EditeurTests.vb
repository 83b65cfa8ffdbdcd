Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports SELRAZO.Editeur
Imports Xunit

Public Class EditeurTests
    <Fact>
    Public Sub Explore()
        Dim F As New Form
        Dim E As New EditeurControl_old
        E.Dock = DockStyle.Fill
        F.Controls.Add(E)
        F.Show()
        Application.DoEvents()
        Dim Fichier As String = Path.GetTempFileName()
        File.WriteAllText(Fichier, "Proc TRI;" & vbLf & "$ commentaire;" & vbLf & "Finproc;")
        E.mClasseEditeur.IsActive = True
        E.OuvrePGM(Fichier)
        Application.DoEvents()
        Dim RT As RichTextBox = E.Text1
        Console.WriteLine("TEXT=[" & RT.Text & "]")
        For i = 0 To RT.TextLength - 1
            RT.Select(i, 1)
            Console.WriteLine(i & " " & RT.SelectedText & " " & RT.SelectionColor.ToString)
        Next
    End Sub
End Class
