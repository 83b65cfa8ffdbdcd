' Localizes a form's texts at load time and draws a title bar. The form and every nested control
' are gathered into one list, and each control's Text is replaced from an XML item list keyed by
' the runtime type's full name plus the control name. That XML is read first from an embedded
' manifest resource and otherwise from an XML folder beside the executable. When neither exists, a
' template file is written that copies the current texts into both FR and EN. The title bar shows
' a heading plus the version, shrinking the font until the text fits. IsHeader shows or hides that
' bar.
Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports System.Xml.XPath

<System.CLSCompliant(True)> _
Partial Public Class MyToolBoxStyle

    Private Lock As Boolean = False
    Private mImageString As String = ""
    Private IsMis As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Makes the form repaint fully on resize, not only the newly exposed area.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private Sub MyToolBoxStyleLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure while localizing is swallowed, so the form still opens with its designer
        ' texts.
        Try
            Dim liste As New List(Of Control)
            ' The form itself is listed so its caption can be translated through an item named
            ' after the form.
            liste.Add(Me)
            GetAllControl(Me.PanelControls, liste)
            LoadXML(liste)
        Catch ex As Exception
        End Try

        ' When the header is shown, the form grows by 50 pixels, the same height limit DrawLogo
        ' uses for the title text.
        If IsHeader Then Me.Height += 50 Else BarreTitre.Visible = False
    End Sub

    ''' <summary>
    ''' Depth-first, each parent before its children, so list order follows the control tree.
    ''' </summary>
    Private Sub GetAllControl(ByVal c As Control, ByRef list As List(Of Control))
        For Each con As Control In c.Controls
            list.Add(con)
            If con.Controls.Count > 0 Then
                GetAllControl(con, list)
            End If
        Next
    End Sub

#Region "XML Export"
    Private Sub ExportXMLControls(ByVal list As List(Of Control))
        Dim LibraryPath As String = Application.StartupPath
        LibraryPath = System.IO.Path.Combine(LibraryPath, "XML")

        Main.MakeLibrary(LibraryPath)

        If Directory.Exists(LibraryPath) Then
            ' There is one file per runtime type, for example SELRAZO.Install2.Formulaire.xml for
            ' the licence dialog.
            LibraryPath = Path.Combine(LibraryPath, Me.GetType().FullName() + ".xml")
            ' An existing file is never overwritten; it is read instead.
            If File.Exists(LibraryPath) = False Then
                Dim _stream As New FileStream(LibraryPath, FileMode.Create)
                Dim _strwrite As StreamWriter = New StreamWriter(_stream)
                _strwrite.Write(GetXML(list))
                _strwrite.Close()
                _stream.Close()
            Else
                LoadXML(list)
            End If
        End If

    End Sub

#End Region

    Private Sub LoadXML(ByVal list As List(Of Control))
        Dim stream As IO.Stream = Nothing
        ' An embedded resource wins over a file on disk; its name must be exactly the type's full
        ' name plus ".xml".
        If Assembly.GetExecutingAssembly.GetManifestResourceNames.Contains(Me.GetType().FullName() + ".xml") Then
            Dim _assembly As Assembly = Assembly.GetExecutingAssembly
            stream = _assembly.GetManifestResourceStream(Me.GetType().FullName() + ".xml")
        Else
            Dim LibraryPath As String = Application.StartupPath
            LibraryPath = System.IO.Path.Combine(LibraryPath, "XML")

            Main.MakeLibrary(LibraryPath)

            LibraryPath = Path.Combine(LibraryPath, Me.GetType().FullName() + ".xml")
            If File.Exists(LibraryPath) Then
                stream = New FileStream(LibraryPath, FileMode.Open, FileAccess.Read)
            Else
                ' Only writes the template; stream stays Nothing, so this first run keeps the
                ' designer texts.
                ExportXMLControls(list)
            End If
        End If

        If Not stream Is Nothing Then

            Dim XPathDoc As XPathDocument
            ' On malformed XML the stream is closed before rethrowing, and the error then reaches
            ' the catch in the load handler.
            Try
                XPathDoc = New XPathDocument(stream)
            Catch
                stream.Close()
                Throw
            End Try
            Dim LangueMng As New MyLangueManager(MyLangueManager.TypeLang.Temp)
            LangueMng.SetXML(XPathDoc)
            stream.Close()

            For Each con As Control In list
                ' Keys match the id written by GetXMLControl; a control with no matching item
                ' keeps its text.
                Dim item As MyLangueItem = LangueMng.GetItemByNumber(Me.GetType().FullName() + "." + con.Name)
                If Not item Is Nothing Then
                    con.Text = item.ToString()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Items are grouped by type: labels, buttons, panels, group boxes, then check boxes. Controls
    ''' of other types get no item and are never translated.
    ''' </summary>
    Private Function GetXML(ByVal list As List(Of Control)) As String
        Dim tabulation As String = ""

        For i As Integer = 1 To 2
            tabulation += vbTab
        Next

        Dim xml As String = "<?xml version='1.0' encoding='UTF-8'?>" + vbCrLf + vbCrLf
        xml += "<Items>" + vbCrLf

        For Each con As Control In list
            If TypeOf con Is Label Then
                xml += GetXMLControl(con, 2)
            End If
        Next

        For Each con As Control In list
            If TypeOf con Is Button Then
                xml += GetXMLControl(con, 2)
            End If
        Next

        For Each con As Control In list
            If TypeOf con Is Panel Then
                xml += GetXMLControl(con, 2)
            End If
        Next

        For Each con As Control In list
            If TypeOf con Is GroupBox Then
                xml += GetXMLControl(con, 2)
            End If
        Next

        For Each con As Control In list
            If TypeOf con Is CheckBox Then
                xml += GetXMLControl(con, 2)
            End If
        Next

        xml += "</Items>" + vbCrLf

        Return xml
    End Function

    Private Function GetXMLControl(ByVal c As Control, ByVal Niveau As Integer) As String
        Dim tabulation As String = ""

        For i As Integer = 1 To Niveau
            tabulation += vbTab
        Next

        ' For type A.B and a control named Button1, this yields id="A.B.Button1" with the item
        ' line indented two tabs.
        Dim xml As String = tabulation + "<Item id=" + Chr(34) + Me.GetType().FullName() + "." + c.Name() + Chr(34) + ">" + vbCrLf

        ' Escape keeps characters such as < and & from breaking the XML. Both languages start as
        ' the current text, and child lines get double the indent (four tabs at level 2).
        xml += tabulation + tabulation + "<FR>" + System.Security.SecurityElement.Escape(c.Text()) + "</FR>" + vbCrLf
        xml += tabulation + tabulation + "<EN>" + System.Security.SecurityElement.Escape(c.Text()) + "</EN>" + vbCrLf

        xml += tabulation + "</Item>" + vbCrLf

        Return xml

    End Function

    <DefaultValue(True), _
     Browsable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property IsHeader() As Boolean
        Get
            Return mIsHeader
        End Get
        Set(ByVal value As Boolean)
            ' The setter applies visibility immediately, including in the designer.
            Me.BarreTitre.Visible = value
            Me.BarreTitre.Invalidate()
            mIsHeader = value
        End Set
    End Property

    Private mIsHeader As Boolean = True

    Private Sub DrawLogo(ByVal g As Graphics)

        ' The rectangle starts 5 pixels above the bar and is 5 pixels wider than the form, so the
        ' centred text sits slightly up and right.
        Dim rec As New RectangleF(0, -5, Me.Width + 5, Me.BarreTitre.Height)

        Dim sf As New StringFormat
        Dim size As SizeF
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        Dim FontText As Drawing.Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
        Dim texte As String = Main.LANGMESSAGES.GetStringByNumber("Install.1") + " " + MyTelechargement.GetVersion()
        texte += " (x86)"
        size = g.MeasureString(texte, FontText)

        ' Starting at 20 points, the size drops by 2 (20, 18, 16…) until the text is at most 50
        ' pixels tall and no wider than the form. Each replaced font is disposed.
        Do Until size.Height <= 50 And size.Width <= Me.Width
            If FontText.Size - 2 <= 0 Then Exit Do
            Dim smallerFont As Drawing.Font = New Font(Me.Font.FontFamily, FontText.Size - 2, FontStyle.Bold)
            FontText.Dispose()
            FontText = smallerFont
            size = g.MeasureString(texte, FontText)
        Loop
        ' Nothing is drawn if the font ended at 2 points or less, even if the text fit at that
        ' size.
        If FontText.Size - 2 > 0 Then
            g.DrawString(texte, FontText, SystemBrushes.GradientActiveCaption, rec, sf)
        End If

        FontText.Dispose()
        sf.Dispose()

    End Sub

    Private Sub BarreTitre_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreTitre.Paint
        DrawLogo(e.Graphics)
    End Sub

    Private Sub MyToolBoxStyle_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub
End Class
