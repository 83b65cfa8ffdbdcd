' Edits one border scheme in pages of ten: slots EX0 to EX9 and buttons P0 to P9 stand for borders
' Dizaine * 10 + n of mSchemas. Picking a name in SchCoul loads that scheme from the MySchemaBords
' singleton, and Nb grows or trims the scheme's border count. Button1 stores the edited scheme
' under the name in NomFic, then rebuilds the name list. Load must fill EXCollec before
' AddHandlerEX, since only slots in that collection get the paint handler.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Config.Déclarations
Namespace Formes.Proprietes
Public Partial Class SchemaBordures
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Scheme being edited. GetColors replaces it, and every page index and paint call reads it.
    ''' </summary>
    Public mSchemas As New MySchemaBord
    Private nbPerso As Short = 1

    Private EXCollec As New Collection

    Private Lock As Boolean = True

    Private Sub SchemaBordures_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Lock = False
        ' Adding the slots must come first, because AddHandlerEX walks this collection.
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
        ' Fills the scheme picker with the stored names and preview images, passing "Defaut" as
        ' the default entry.
        InitListeSchemasCouleurs("Defaut")

    End Sub

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)

        Dim first As List(Of String) = MySchemaBords.Instance.ToStrings

        Dim second As List(Of Bitmap) = MySchemaBords.Instance.Images

        SchCoul.Initialize(first, second, Defaut)


    End Sub

    Public Sub AddHandlerEX()
        Dim EX As PictureBox
        For Each EX In EXCollec
            AddHandler EX.Paint, AddressOf PPaint
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The name is read before saving, so the reloaded list gets the saved scheme as its
        ' default.
        Dim SchInit As String = NomFic.Text

        If SaveXML() Then
            InitListeSchemasCouleurs(SchInit)
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub


    Private Sub ClearColors()
        Dim I As Short
        ' Uses GetEX, which returns Nothing when no control has the name, so every EX0 to EX9 must
        ' exist.
        For I = 0 To 9
            GetEX(I).BackColor = Color.Transparent
        Next
    End Sub

    Private Sub InitColors()

        ClearColors()

        Dim I As Integer
        Dim Index As Integer
        ' Only slots that map to an existing border are repainted. For example, with Dizaine = 1
        ' and 13 borders, only slots 0 to 2 (borders 10 to 12) are invalidated.
        For I = 0 To 9
            Index = Dizaine.Value * 10
            If Index + I < mSchemas.Count Then
                GetEX(I).Invalidate()
            End If
        Next

    End Sub

    Private Function GetEX(ByVal I As Short) As PictureBox
        Dim EX As Control
        ' Searches GroupBox1 first, then GroupBox2, matching the exact name "EX" plus the index.
        For Each EX In GroupBox1.Controls
            If EX.Name = "EX" & I.ToString Then
                Return EX
            End If
        Next
        For Each EX In GroupBox2.Controls
            If EX.Name = "EX" & I.ToString Then
                Return EX
            End If
        Next

        Return Nothing
    End Function

    Public Sub GetColors()

        mSchemas = MySchemaBords.Instance(SchCoul.Text)
        If Not mSchemas Is Nothing Then
            ' The handlers are called directly, so resizing and relabelling run even if setting
            ' the value raises no change event.
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, EventArgs.Empty)
            Dizaine.Value = 0
            Dizaine_ValueChanged(Dizaine, EventArgs.Empty)
            InitColors()
        Else
            ' An unknown name gives an empty scheme, so the other handlers never see Nothing.
            mSchemas = New MySchemaBord
        End If

    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        GetColors()
        NomFic.Text = SchCoul.Text
    End Sub

    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P9.Click, P8.Click, P7.Click, P6.Click, P5.Click, P4.Click, P3.Click, P2.Click, P1.Click, P0.Click

        Dim Sender1 As Selrazo.Windows.Forms.Button = CType(sender, Selrazo.Windows.Forms.Button)

        ' Button names are "P" plus a digit, so Substring(1) gives the slot index. A border index
        ' past the end is ignored.
        Dim I As Short = CInt(Sender1.Name.Substring(1))
        Dim Index As Integer = Dizaine.Value * 10
        If I + Index < mSchemas.Count Then
            mSchemas(I + Index).SetBordureSimple()
        End If
    End Sub

    Private Function SaveXML() As Boolean

        ' An empty name shows the warning and stops the save. Otherwise the scheme is added to the
        ' singleton under that name.
        If NomFic.Text = "" Then
            LANGMESSAGES.GetAvertissement("Utilities.1")
            Return False
        End If

        MySchemaBords.Instance.Add(NomFic.Text, mSchemas)
        Return True

    End Function

    Private Sub Dizaine_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Dizaine.ValueChanged

        Try

            InitColors()

            Dim value As Integer = Dizaine.Value * 10

            Dim first As String = value + 1
            Dim second As String = value + 5


            ' For example, Dizaine = 2 gives "Couleurs de 21 à 25" here and "26 à 30" below. Any
            ' exception in this handler is swallowed.
            GroupBox1.Text = "Couleurs de " & first & " à " & second

            first = value + 6
            second = value + 10

            GroupBox2.Text = "Couleurs de " & first & " à " & second

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged

        ' Pads with new MyBord objects or passes the last index to Remove until Count equals Nb.
        ' For example, going from 12 to 8 removes 11, 10, 9 and 8.
        Do While mSchemas.Count < Nb.Value
            mSchemas.Add(New MyBord())
        Loop

        Do While mSchemas.Count > Nb.Value
            mSchemas.Remove(mSchemas.Count - 1)
        Loop

        Try
            InitColors()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub IsBordures_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not mSchemas Is Nothing Then

            Dim I As Integer
            Dim B As MyBord
            For I = 0 To mSchemas.Count - 1
                B = mSchemas(I)
            Next
            InitColors()
        End If

    End Sub

    Private Function GetHexa(ByVal i As Short) As String

        Dim G As String
        ' For example, i = 171 gives Q = 10 and R = 11, so "AB".
        Dim Q As Integer = Int(i / 16)
        Dim R As Integer = i - 16 * Q
        If Q > 9 Then
            G = Chr(65 + Q - 10)
        Else
            G = Q.ToString
        End If
        If R > 9 Then
            G = G + Chr(65 + R - 10)
        Else
            G = G + R.ToString
        End If

        Return G

    End Function

    Private Function GetColorFromHexa(ByVal HX As String) As Color

        Dim R, V, B As String
        ' Expects one leading character, then six hex digits. For example, "#FF8000" gives the
        ' colour (255, 128, 0).
        R = HX.Substring(1, 2)
        V = HX.Substring(3, 2)
        B = HX.Substring(5, 2)

        Return Color.FromArgb(GetHexaValue(R), GetHexaValue(V), GetHexaValue(B))

    End Function

    Private Function GetHexaValue(ByVal V As String) As Short

        Dim VS1 As String = V.Substring(0, 1)
        Dim VS2 As String = V.Substring(1, 1)

        Dim Q, R As Integer

        ' A character below "A" is read as a digit, and an uppercase letter as 10 or more. For
        ' example, "AB" gives 16 * 10 + 11 = 171.
        If Asc(VS1) < 65 Then
            Q = VS1
        Else
            Q = 10 + Asc(VS1) - 65
        End If

        If Asc(VS2) < 65 Then
            R = VS2
        Else
            R = 10 + Asc(VS2) - 65
        End If

        Return 16 * Q + R

    End Function

    ''' <summary>
    ''' Paints slot EXn with border Dizaine * 10 + n of the scheme, as a line across the slot; slots
    ''' past the last border stay empty.
    ''' </summary>
    Private Sub PPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim p As PictureBox = DirectCast(sender, PictureBox)
        Dim I As Integer = CInt(Dizaine.Value) * 10 + CInt(p.Name.Substring(2))
        If I >= mSchemas.Count Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        mSchemas(I).DrawLine(e.Graphics, 2, p.Height / 2, p.Width - 2, p.Height / 2)
    End Sub
End Class
End Namespace
