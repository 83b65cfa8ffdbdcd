' Hosts a table assistant form where the TableDrop1 picker supplies the library, table and
' selected variable to the TabFormat1 and TabCreeVar1 tabs each time they ask through GetVar.
' Generated syntax leaves the form through the Compile and AffichePGM events, prefixed with a
' dated header. After a run, NomTab is reloaded with the file the tab worked on.
Imports Selrazo.Config.Déclarations
Public Class AssistTABLE
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Dispose()
    End Sub

    Private Sub AssistGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TableDrop1.Init_Explorateur()
        TabCreeVar1.InitListes()
    End Sub
    ''' <summary>
    ''' Library and table are copied before the variable. Only the first selected ListVar item is
    ''' passed, and with no selection SetVar is never called.
    ''' </summary>
    Private Sub TabFormat1_GetVar() Handles TabFormat1.GetVar
        Dim itm As ListViewItem
        Call SetLibAndTableFORMAT()
        For Each itm In TableDrop1.ListVar.Items
            If itm.Selected = True Then
                TabFormat1.SetVar(itm.Text)
                Exit Sub
            End If
        Next
    End Sub
    Private Sub SetLibAndTableFORMAT()
        TabFormat1.mLib = TableDrop1.NomLib.Text
        TabFormat1.mFile = TableDrop1.NomTab.Text
    End Sub
    ''' <summary>
    ''' Clearing NomTab before assigning sets the text afresh even when mFile equals the current
    ''' name.
    ''' </summary>
    Private Sub TabFormat1_FormatChanged() Handles TabFormat1.FormatChanged
        TableDrop1.NomTab.Text = ""
        TableDrop1.NomTab.Text = TabFormat1.mFile
    End Sub
    ''' <summary>
    ''' Format code is forwarded for display only while CheckBox2 is checked. Nothing is compiled
    ''' here.
    ''' </summary>
    Private Sub TabFormat1_FormatCode(ByVal StrCode As String) Handles TabFormat1.FormatCode
        If CheckBox2.Checked Then
            RaiseEvent AffichePGM(StrCode)
        End If
    End Sub

    Private Sub TabCreeVar1_GetVar() Handles TabCreeVar1.GetVar
        Dim itm As ListViewItem
        Call SetLibAndTableCreerVar()
        For Each itm In TableDrop1.ListVar.Items
            If itm.Selected Then
                TabCreeVar1.SetVar(itm.Text)
                Exit Sub
            End If
        Next
    End Sub
    Private Sub SetLibAndTableCreerVar()
        TabCreeVar1.mLib = TableDrop1.NomLib.Text
        TabCreeVar1.mFile = TableDrop1.NomTab.Text
    End Sub

    ''' <summary>
    ''' On the Formats tab StrCode stays Nothing, which VB compares equal to "", so only the warning
    ''' shows. On the variable tab the code is compiled, then displayed.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim StrCode As String
        Select Case TabControl1.SelectedTab.Text
            Case "Formats"
            Case "Création de variable"
                StrCode = TabCreeVar1.GetSyntaxe
        End Select

        If StrCode <> "" Then
            StrCode = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf & StrCode
            RaiseEvent Compile(StrCode)
            RaiseEvent AffichePGM(StrCode)
        Else
            LANGMESSAGES.GetAvertissement("Data.23")
        End If
        ' The form stays open on both named tabs, and the variable tab reloads NomTab with its
        ' file. Any other tab title disposes the form.
        Select Case TabControl1.SelectedTab.Text
            Case "Création de variable"
                TableDrop1.NomTab.Text = ""
                TableDrop1.NomTab.Text = TabCreeVar1.mFile
            Case "Formats"
            Case Else
                Me.Dispose()
        End Select
    End Sub

    Public Event Compile(ByVal Code As String)
    Public Event AffichePGM(ByVal Code As String)

End Class
