' Edits a named set of bullets ("puces") and saves it into the shared MySchemaPuces store.
' Choosing a name in SchCoul loads that set into mSchemas through GetColors. Nb then pads or trims
' mSchemas to the chosen count, and Dizaine picks which block of ten bullets is shown. The ten
' picture boxes EX0–EX9 draw the bullet at page offset plus their own digit, and the buttons P0–P9
' open the properties of that same bullet. Button1 stores mSchemas under the name in NomFic.
Imports Selrazo.Config
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin

Namespace Formes.Proprietes
Public Class SchemaPuces
    ''' <summary>
    ''' Holds the bullets being edited. It is replaced whenever another scheme is selected, and all
    ''' preview, edit and save actions read it.
    ''' </summary>
    Public mSchemas As New MySchemaPuce
    Dim nbPerso As Short = 1
    Dim EXCollec As New Microsoft.VisualBasic.Collection
    Dim Lock As Boolean = True

    Private Sub SchemaPuces_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
        ' Adds the boxes in digit order, so AddHandlerEX can attach the paint handler to all ten.
        EXCollec.Add(EX0)
        EXCollec.Add(EX1)
        EXCollec.Add(EX2)
        EXCollec.Add(EX3)
        EXCollec.Add(EX4)
        EXCollec.Add(EX5)
        EXCollec.Add(EX6)
        EXCollec.Add(EX7)
        EXCollec.Add(EX8)
        EXCollec.Add(EX9)

        AddHandlerEX()
        InitListeSchemasPuces("Defaut")

    End Sub
    Sub InitListeSchemasPuces(ByVal Defaut As String)
        Dim listS As List(Of String) = MySchemaPuces.Instance.ToStrings
        Dim listI As List(Of Bitmap) = MySchemaPuces.Instance.Images
        SchCoul.Initialize(listS, listI, Defaut)
        ' VB treats Nothing and "" as equal here, so an empty name also takes the folder branch.
        If Defaut <> Nothing Then
            SchCoul.Text = Defaut
        Else
            If déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                Dim D As New System.IO.DirectoryInfo(déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim F = D.GetFiles("*.xml")
                If F.Length <= 0 Then
                    SchCoul.Text = Defaut
                    Exit Sub
                End If
                Dim Date1 As Date = F(0).LastWriteTime
                ' Uses the file name without its extension as the scheme name, so "Bleu.xml"
                ' becomes "Bleu".
                Dim Sch1 As String = F(0).Name.Substring(0, F(0).Name.LastIndexOf("."))
                For Each FI As System.IO.FileInfo In F
                    If FI.LastWriteTime.CompareTo(Date1) > 0 Then
                        Sch1 = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
                    End If
                Next
                SchCoul.Text = Sch1
            Else
                SchCoul.Text = Defaut
            End If
        End If

    End Sub
    Public Sub AddHandlerEX()
        Dim P As PictureBox
        For Each P In EXCollec
            AddHandler P.Paint, AddressOf PPaint

        Next
    End Sub
    Private Sub PPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim P As PictureBox = CType(sender, PictureBox)
        ' Takes the digit from the control name, so "EX3" gives 3.
        Dim I As Integer = P.Name.Replace("EX", "")
        ' With Dizaine at 2, EX3 shows scheme index 23, but only if Count is above 23.
        Dim j As Integer = Dizaine.Value * 10
        ' Leaves a 10-pixel margin on every side of the box.
        Dim rec As New Rectangle(10, 10, P.Width - 20, P.Height - 20)
        If j + I < mSchemas.Count Then
            e.Graphics.FillRectangle(Brushes.Transparent, rec)
            Try
                ' Any exception from drawing is swallowed, so one bad bullet leaves its box blank
                ' instead of breaking the paint.
                mSchemas(j + I).DrawPuce(e.Graphics, rec)
            Catch ex As Exception
            End Try
        Else
            e.Graphics.FillRectangle(Brushes.Transparent, rec)
        End If

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Old As String = NomFic.Text
        ' Reloads the list with the saved name selected only if the save went through.
        If StockDansTable() Then InitListeSchemasPuces(Old)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ClearColors()
        For I As Integer = 0 To 9
            GetEX(I).BackColor = Color.Transparent
        Next
    End Sub
    Private Sub InitColors()
        ClearColors()
        Dim j As Integer
        For I As Integer = 0 To 9
            j = Dizaine.Value * 10
            If j + I < mSchemas.Count Then
                ' Invalidating raises Paint, so PPaint redraws only the boxes that map to an
                ' existing bullet.
                GetEX(I).Invalidate()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Searches both group boxes for "EX" plus the digit and returns Nothing when no such control
    ''' exists.
    ''' </summary>
    Private Function GetEX(ByVal I As Short) As PictureBox
        For Each C As Control In GroupBox1.Controls
            If C.Name = "EX" & I.ToString Then : Return C : End If
        Next
        For Each C As Control In GroupBox2.Controls
            If C.Name = "EX" & I.ToString Then : Return C : End If
        Next
        Return Nothing
    End Function
    Public Sub GetColors()
        mSchemas = MySchemaPuces.Instance(SchCoul.Text)
        If mSchemas IsNot Nothing Then
            ' Setting Nb may already raise ValueChanged. The explicit call still resizes and
            ' redraws when the value is unchanged, because no event fires then.
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, System.EventArgs.Empty)
            Dizaine.Value = 0
            Dizaine_ValueChanged(Dizaine, System.EventArgs.Empty)

            InitColors()
        Else
            ' An unknown name leaves an empty scheme, so the later Count checks stay valid.
            mSchemas = New MySchemaPuce
        End If
    End Sub
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        GetColors()
        NomFic.Text = SchCoul.Text
    End Sub
    Private Sub P0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P0.Click, P1.Click, P2.Click, P3.Click, P4.Click, P5.Click, P6.Click, P7.Click, P8.Click, P9.Click
        Dim B As Button = CType(sender, Button)
        ' "P7" gives 7, which edits bullet j + 7 on the current page.
        Dim I As Short = B.Name.Substring(1)
        Dim j As Integer = Dizaine.Value * 10
        If I + j < mSchemas.Count Then
            mSchemas(I + j).SetProprietes()
        End If

    End Sub
    Private Function StockDansTable() As Boolean
        ' A blank name shows the warning "Utilities.1" and saves nothing.
        If NomFic.Text = "" Then
            déclarations.LANGMESSAGES.GetAvertissement("Utilities.1")
            Return False
        End If
        MySchemaPuces.Instance.Add(NomFic.Text, mSchemas)
        Return True
    End Function

    Private Sub Dizaine_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dizaine.ValueChanged
        Try
            InitColors()

            Dim I As Integer = Dizaine.Value * 10
            ' Titles are 1-based: with Dizaine at 1, they read 11 to 15 and 16 to 20.
            GroupBox1.Text = "Puces de " & (I + 1).ToString & " à " & (I + 5).ToString
            GroupBox2.Text = "Puces de " & (I + 6).ToString & " à " & (I + 10).ToString
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        ' Adds new bullets or removes bullets from the end, one per pass, until Count equals Nb.
        ' For example, going from 12 to 10 removes the bullets at 11 and then 10.
        While mSchemas.Count < Nb.Value
            mSchemas.Add(New MyPuce)
        End While
        While mSchemas.Count > Nb.Value
            mSchemas.Remove(mSchemas.Count - 1)
        End While
        Try
            InitColors()
        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
