' A folder-picking dialog that creates the chosen folder and closes with OK, and that loads its
' control texts from an XML file. On load it gathers every control and looks for a file in the XML
' folder under the startup path. On first run it writes the controls' current texts there, and on
' later runs it reads that file back and replaces each matching control's Text. Items are keyed by
' full type name plus control name, so the keys written by GetXMLControl are the ones LoadXML
' looks up. Browsing runs on its own STA thread and hands results back through Invoke.
Imports System.Xml
Imports System.Xml.XPath

Public Class ChoixRepertoire

    Private Sub ChoixRepertoire_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form itself goes first in the list, so LoadXML can also set its caption if the file
        ' holds an item under the form's name.
        Dim listC As New List(Of Control)
        listC.Add(Me)
        GetAllControl(Me, listC)
        ExportXMLControls(listC)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' With an empty box or a folder that cannot be created, DialogResult is left unset and the
        ' dialog stays open.
        If Dossier.Text <> "" Then
            If MakeLibrary(Dossier.Text) = True Then
                Me.DialogResult = DialogResult.OK
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns True both when the folder already exists and when it has just been created. Any
    ''' exception, such as a malformed path or denied access, gives False instead of propagating.
    ''' </summary>
    Public Function MakeLibrary(Path As String) As Boolean
        Try
            If IO.Directory.Exists(Path) = False Then
                IO.Directory.CreateDirectory(Path)
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs on the worker thread started by Button2_Click, so every change to the form goes through
    ''' Invoke onto the UI thread that owns the controls.
    ''' </summary>
    Public Sub Toto()
        Dim foldert As New FolderBrowserDialog
        foldert.ShowNewFolderButton = True
        If foldert.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Invoke(New MethodInvoker(Sub() Dossier.Text = foldert.SelectedPath))
        End If
        ' The form is brought to the front whether the user picked a folder or cancelled.
        Me.Invoke(New MethodInvoker(AddressOf Me.BringToFront))

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim th As New Threading.Thread(AddressOf Toto)
        ' FolderBrowserDialog needs a single-threaded apartment, and that state can only be set
        ' before Start.
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, adding each parent before its children, so nested controls are
    ''' reached at any depth.
    ''' </summary>
    Private Sub GetAllControl(c As Control, ByRef list As List(Of Control))
        For Each ctl As Control In c.Controls
            list.Add(ctl)
            If ctl.Controls.Count > 0 Then
                GetAllControl(ctl, list)
            End If
        Next
    End Sub

    Private Sub ExportXMLControls(list As List(Of Control))

        Dim Path As String = Application.StartupPath
        Path = IO.Path.Combine(Path, "XML")

        Main.MakeLibrary(Path)

        ' Existence is checked again, so nothing is exported or loaded if the folder is still
        ' missing.
        If IO.Directory.Exists(Path) Then

            ' The file is named after the full type name, for example
            ' "SELRAZO.Install2.ChoixRepertoire.xml".
            Path = IO.Path.Combine(Path, Me.GetType.FullName & ".xml")

            ' The file is only written when absent, so an existing file is never refreshed with
            ' controls added later.
            If IO.File.Exists(Path) = False Then
                Dim fs As New IO.FileStream(Path, IO.FileMode.Create)
                Dim sw As New IO.StreamWriter(fs)
                sw.Write(GetXML(list))
                sw.Close()
                fs.Close()
            Else
                LoadXML(list)
            End If
        End If

    End Sub

    Private Sub LoadXML(list As List(Of Control))

        Dim Path As String = Application.StartupPath
        Path = IO.Path.Combine(Path, "XML")

        Main.MakeLibrary(Path)

        Path = IO.Path.Combine(Path, Me.GetType.FullName & ".xml")

        If IO.File.Exists(Path) Then
            Dim fs As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            Dim lang As New MyLangueManager(MyLangueManager.TypeLang.Temp)
            Try
                lang.SetXML(New XPathDocument(fs))
            Finally
                ' XPathDocument has read the whole file already, so the stream can close before the
                ' lookups, and it is closed too when the file does not parse.
                fs.Close()
            End Try

            For Each c As Control In list
                ' The key must match the id written by GetXMLControl, for example
                ' "SELRAZO.Install2.ChoixRepertoire.Button3".
                Dim m As MyLangueItem = lang.GetItemByNumber(Me.GetType.FullName & "." & c.Name)
                If Not m Is Nothing Then
                    c.Text = m.ToString
                End If
            Next
        End If
    End Sub

    Private Function GetXML(list As List(Of Control)) As String

        Dim tabulation As String = ""

        For i As Integer = 1 To 2
            tabulation &= vbTab
        Next

        Dim s As String = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
        s &= "<Items>" & vbCrLf

        ' Items are grouped by type in a fixed order: labels, buttons, panels, group boxes, check
        ' boxes. Controls of any other type are not exported.
        For Each c As Control In list
            If TypeOf c Is Label Then
                s &= GetXMLControl(c, 2)
            End If
        Next

        For Each c As Control In list
            If TypeOf c Is Button Then
                s &= GetXMLControl(c, 2)
            End If
        Next

        For Each c As Control In list
            If TypeOf c Is Panel Then
                s &= GetXMLControl(c, 2)
            End If
        Next

        For Each c As Control In list
            If TypeOf c Is GroupBox Then
                s &= GetXMLControl(c, 2)
            End If
        Next

        For Each c As Control In list
            If TypeOf c Is CheckBox Then
                s &= GetXMLControl(c, 2)
            End If
        Next
        
        s &= "</Items>" & vbCrLf
        Return s
    End Function

    Private Function GetXMLControl(c As Control, Niveau As Integer) As String
        Dim tabulation As String = ""

        For i As Integer = 1 To Niveau
            tabulation &= vbTab
        Next
        ' With Niveau 2, the Item tags get two tabs and the FR and EN lines get four, because
        ' tabulation is written twice. Both languages start with the same current text, and Escape
        ' turns characters such as & and < into entities.
        Dim s As String = tabulation & "<Item id=" & Chr(34) & Me.GetType.FullName & "." & c.Name & Chr(34) & ">" & vbCrLf
        s &= tabulation & tabulation & "<FR>" & System.Security.SecurityElement.Escape(c.Text) & "</FR>" & vbCrLf
        s &= tabulation & tabulation & "<EN>" & System.Security.SecurityElement.Escape(c.Text) & "</EN>" & vbCrLf
        s &= tabulation & "</Item>" & vbCrLf

        Return s
    End Function


End Class
