' Edits a colour scheme: a list of MyBackground entries that is looked up by name in the
' MySchemaCouleurs singleton and held in mSchemas. Every handler reads and changes mSchemas. The
' ten boxes EX0 to EX9 preview one page of ten entries, and Dizaine selects the page. Handlers
' change mSchemas and then call InitColors, which invalidates the boxes so that PPaint redraws
' them from the current list. Button1 saves the list under the name in NomFic and rebuilds the
' scheme list.
Imports System.Drawing.Drawing2D

Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Dessin.Colors
Imports Selrazo.Windows.Forms

Imports Selrazo.Utilities.Schemas
Namespace Formes.Proprietes
Partial Public Class SchemaCouleurs
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Replaced by GetColors on each selection; if the name is not found it becomes a new empty
    ''' scheme, so it is not left Nothing.
    ''' </summary>
    Public mSchemas As New MySchemaCouleur
    Dim nbPerso As Int16 = 1
    ''' <summary>
    ''' Holds the ten preview boxes so that AddHandlerEX can attach PPaint to them in one loop.
    ''' </summary>
    Dim EXCollec As New Collection
    Dim Lock As Boolean = True
    ''' <summary>
    ''' Together with IsReseaux, chooses which reset P0_Click applies; IsFlux is tested first.
    ''' </summary>
    Dim IsFlux As Boolean = False
    Dim IsReseaux As Boolean = False
    Dim IsPoints As Boolean = False

    Private Sub SchemaCouleurs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
        ' EXCollec must be filled before AddHandlerEX runs, or no box would get the PPaint
        ' handler.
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
        InitListeSchemasCouleurs("Defaut")
    End Sub

    ''' <summary>
    ''' Fills SchCoul with names and thumbnails, then picks the selected text. In VB, an empty
    ''' Defaut compares equal to Nothing, so only a non-empty Defaut is used directly.
    ''' </summary>
    Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim liste As List(Of String) = MySchemaCouleurs.Instance.ToStrings()
        Dim img As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(liste, img, Defaut)
        If Defaut <> Nothing Then
            SchCoul.Text = Defaut
        ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            'Défaut car les valeurs dans la liste changent...
            Dim fi() As IO.FileInfo
            ' With no name given, the most recently written XML file in the COULEURS library
            ' folder is chosen. For example, if a.xml and b.xml exist and b.xml was written later,
            ' the result is "b".
            Dim c As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            fi = c.GetFiles("*.xml")
            ' An empty folder leaves the text as Defaut and stops here.
            If fi.Length <= 0 Then SchCoul.Text = Defaut : Exit Sub
            Dim Dat As Date = fi(0).LastWriteTime
            ' Cuts at the last dot only, so "bleu.v2.xml" gives "bleu.v2".
            Dim Nom As String = fi(0).Name.Substring(0, fi(0).Name.LastIndexOf("."))
            For Each s As IO.FileInfo In fi
                ' A strict comparison, so on equal write times the first file returned by GetFiles
                ' is kept.
                If s.LastWriteTime.CompareTo(Dat) > 0 Then
                    Dat = s.LastWriteTime
                    Nom = s.Name.Substring(0, s.Name.LastIndexOf("."))
                End If
            Next
            SchCoul.Text = Nom
        Else
            SchCoul.Text = Defaut
        End If
    End Sub

    Sub AddHandlerEX()
        Dim p As PictureBox
        For Each p In EXCollec
            AddHandler p.Paint, AddressOf PPaint
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The name is read before storing so that the rebuilt list is opened on the scheme just
        ' saved.
        Dim S As String = NomFic.Text
        If StockDansTable() Then InitListeSchemasCouleurs(S)
    End Sub

    ' FermerFormulaire formulaire
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#Region " INIT COLORS "

    ''' <summary>
    ''' Slots that have no entry keep a transparent background and get no paint.
    ''' </summary>
    Private Sub ClearColors()
        Dim I As Int16
        For I = 0 To 9
            GetEX(I).BackColor = Color.Transparent
        Next
    End Sub
    ''' <summary>
    ''' Invalidates only the slots that map to an existing entry. With 13 entries on page 1, slots 0
    ''' to 2 (entries 10 to 12) repaint and slots 3 to 9 stay cleared.
    ''' </summary>
    Private Sub InitColors()
        ClearColors()
        Dim T As Int16
        Dim nt As Integer
        For T = 0 To 9
            nt = Dizaine.Value * 10
            If nt + T < mSchemas.Count Then
                GetEX(T).Invalidate()
            End If
        Next
    End Sub

#End Region

#Region " PARAMETRES "
    ''' <summary>
    ''' Looks for the box by name in both group boxes. It returns Nothing if neither holds it, and
    ''' ClearColors would then fail on that result.
    ''' </summary>
    Private Function GetEX(ByVal I As Short) As PictureBox

        For Each C As Control In GroupBox1.Controls
            If C.Name = "EX" & I.ToString Then
                Return DirectCast(C, PictureBox)
            End If
        Next
        For Each C As Control In GroupBox2.Controls
            If C.Name = "EX" & I.ToString Then
                Return DirectCast(C, PictureBox)
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region " COLORSCHEMAS "

    Sub GetColors()
        ' Setting Nb or Dizaine to the value it already has raises no ValueChanged, so the
        ' handlers are called directly to resize the list and refresh the captions.
        mSchemas = MySchemaCouleurs.Instance(SchCoul.Text)
        If mSchemas IsNot Nothing Then
            Nb.Value = mSchemas.Count
            Call Nb_ValueChanged(Nb, EventArgs.Empty)
            Dizaine.Value = 0
            Call Dizaine_ValueChanged(Dizaine, EventArgs.Empty)
            InitColors()
        Else : mSchemas = New MySchemaCouleur
        End If
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ' GetColors runs before NomFic is copied, so a later save uses the loaded scheme's name.
        ' The colour grid is then rebuilt from that same name.
        GetColors()
        NomFic.Text = SchCoul.Text
        ColorGrid1.Colors = New MyColorCollection(NomFic.Text)
    End Sub

    Private Sub P0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P0.Click, P9.Click, P8.Click, P7.Click, P6.Click, P5.Click, P4.Click, P3.Click, P2.Click, P1.Click
        Dim b As Selrazo.Windows.Forms.Button = DirectCast(sender, Selrazo.Windows.Forms.Button)
        ' Button "P3" gives slot 3; on page 2 it resets entry 23. Indices past the end of the list
        ' are ignored.
        Dim I As Int16 = CInt(b.Name.Substring(1))
        Dim nt As Integer = Dizaine.Value * 10
        If I + nt < mSchemas.Count Then
            If IsFlux Then
                mSchemas(I + nt).Interieur.SetInterieurSimple()
            ElseIf IsReseaux Then
                mSchemas(I + nt).SetBorduresSimple()
            Else
                mSchemas(I + nt).SetBackgroundSimple()
            End If
        End If
    End Sub
#End Region

#Region " STOCKAGE "

    ''' <summary>
    ''' An empty name shows a warning and returns False, which keeps Button1 from rebuilding the
    ''' list.
    ''' </summary>
    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then
            LANGMESSAGES.GetAvertissement("Utilities.1")
            Return False
        End If
        MySchemaCouleurs.Instance.Add(NomFic.Text, mSchemas)
        Return True
    End Function

    Private Sub Dizaine_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dizaine.ValueChanged
        Try
            InitColors()
            ' Captions are 1-based: page 2 reads "Couleurs de 21 à 25" and "26 à 30". Any
            ' exception raised while repainting or setting the captions is dropped.
            Dim nt As Integer = Dizaine.Value * 10
            Dim S1 As String = (nt + 1).ToString
            Dim S2 As String = (nt + 5).ToString
            GroupBox1.Text = "Couleurs de " & S1 & " à " & S2
            Dim S3 As String = (nt + 6).ToString
            Dim S4 As String = (nt + 10).ToString
            GroupBox2.Text = "Couleurs de " & S3 & " à " & S4
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        ' Pads with new MyBackground entries or trims from the end until the count equals Nb.
        ' Going from 8 to 5 removes entries 7, 6 and 5.
        While mSchemas.Count < Nb.Value
            mSchemas.Add(New MyBackground)
        End While
        While mSchemas.Count > Nb.Value
            mSchemas.Remove(mSchemas.Count - 1)
        End While
        Try
            InitColors()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub IsBordures_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBordures.CheckedChanged
        If mSchemas IsNot Nothing Then
            Dim i As Int32
            ' Applies the checkbox state to the border of every entry, whatever page is shown.
            For i = 0 To mSchemas.Count - 1
                Dim ba As MyBackground = mSchemas(i)
                ba.Bord.IsBord = IsBordures.Checked
            Next
            InitColors()
        End If
    End Sub

    Private Sub Hach_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Hach.CheckedChanged
        Dim i As Int32
        ' Sets the hatching flag on every entry's interior, then repaints the current page.
        For i = 0 To mSchemas.Count - 1
            If Hach.Checked Then
                mSchemas(i).Interieur.IsHachure = True
            Else : mSchemas(i).Interieur.IsHachure = False
            End If
        Next
        InitColors()
    End Sub

#End Region

#Region " DEGRADE "

    ''' <summary>
    ''' ID1 and ID2 are 1-based and must satisfy ID1 &lt; ID2 &lt;= Nb. A run of IdF-IdD+1 colours
    ''' from DC1 to DC2 is written to entries IdD-1 through IdF-1. For example, ID1=3 and ID2=6 give
    ''' 4 colours for entries 2 to 5. O1 chooses Col1, otherwise Col2. A missing entry is appended
    ''' as a new MyBackground.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim IdD, IdF As Integer
        IdD = ID1.Value
        IdF = ID2.Value
        If IdF <= IdD Then MsgBox("L'indice de début de dégradé doit être inférieur à l'indice de fin de dégradé !", MsgBoxStyle.Information, "Attention") : Exit Sub
        If IdF > Nb.Value Then MsgBox("L'indice de fin de dégradé doit être inférieur au nombre de couleurs du schéma !", MsgBoxStyle.Information, "Attention") : Exit Sub
        Dim des1 As Color = DC1.BackColor
        Dim des2 As Color = DC2.BackColor
        Dim arc As ArrayList = MyColor.ArrayDegradeColor(des1, des2, IdF - IdD + 1)
        Dim I As Integer
        For I = 0 To arc.Count - 1
            If IdD + I - 1 < mSchemas.Count Then
                If O1.Checked Then
                    mSchemas(IdD + I - 1).Interieur.Col1 = arc(I)
                Else : mSchemas(IdD + I - 1).Interieur.Col2 = arc(I)
                End If
            Else
                Dim cs As New MyBackground
                If O1.Checked Then
                    cs.Interieur.Col1 = arc(I)
                Else : cs.Interieur.Col2 = arc(I)
                End If
                mSchemas.Add(cs)
            End If
        Next
        InitColors()
    End Sub
    Private Sub DC1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DC1.Click, DC2.Click
        Dim p As PictureBox = DirectCast(sender, PictureBox)
        CDCol.Color = p.BackColor
        CDCol.ShowDialog()
        p.BackColor = CDCol.Color
        ' Writing the hex text also raises DV1_TextChanged, which parses it back into the same
        ' colour.
        If p.Name = "DC1" Then DV1.Text = "#" & GetHexa(p.BackColor.R) & GetHexa(p.BackColor.G) & GetHexa(p.BackColor.B)
        If p.Name = "DC2" Then DV2.Text = "#" & GetHexa(p.BackColor.R) & GetHexa(p.BackColor.G) & GetHexa(p.BackColor.B)
    End Sub
    ''' <summary>
    ''' Partial or malformed text, such as "#C8" while typing, throws inside the parse and is
    ''' ignored, so the box keeps its last colour.
    ''' </summary>
    Private Sub DV1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DV1.TextChanged, DV2.TextChanged
        Dim t As TextBox = DirectCast(sender, TextBox)
        Dim C As Color
        Try
            C = GetColorFromHexa(t.Text)
            If t.Name = "DV1" Then DC1.BackColor = C : Exit Sub
            DC2.BackColor = C
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ID2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ID2.ValueChanged
        ' Shows entry ID2-1 (Col1 or Col2, following O1) as the default end colour, but only when
        ' that entry exists.
        If ID2.Value - 1 < mSchemas.Count Then
            If O1.Checked Then DC2.BackColor = mSchemas(ID2.Value - 1).Interieur.Col1 Else : DC2.BackColor = mSchemas(ID2.Value - 1).Interieur.Col2
            DV2.Text = "#" & GetHexa(DC2.BackColor.R) & GetHexa(DC2.BackColor.G) & GetHexa(DC2.BackColor.B)
        End If
    End Sub
    Private Sub ID1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ID1.ValueChanged
        If ID1.Value - 1 < mSchemas.Count Then
            If O1.Checked Then DC1.BackColor = mSchemas(ID1.Value - 1).Interieur.Col1 Else : DC1.BackColor = mSchemas(ID1.Value - 1).Interieur.Col2
            DV1.Text = "#" & GetHexa(DC1.BackColor.R) & GetHexa(DC1.BackColor.G) & GetHexa(DC1.BackColor.B)
        End If
    End Sub

    ''' <summary>
    ''' Returns two uppercase hex digits. For 200, Ent = 12 gives "C" and Res = 8, so the result is
    ''' "C8".
    ''' </summary>
    Private Function GetHexa(ByVal i As Short) As String
        Dim A As String
        Dim Ent, Res As Integer
        Ent = Int(i / 16)
        Res = i - 16 * Ent
        If Ent > 9 Then A = Chr(65 + Ent - 10) Else : A = Ent.ToString
        If Res > 9 Then A = A & Chr(65 + Res - 10) Else : A = A & Res.ToString
        GetHexa = A
    End Function

    Private Function GetColorFromHexa(ByVal HX As String) As Color
        Dim V1, V2, V3 As String
        ' Expects "#RRGGBB" with the '#' at index 0; text shorter than 7 characters throws.
        V1 = HX.Substring(1, 2)
        V2 = HX.Substring(3, 2)
        V3 = HX.Substring(5, 2)
        Return Color.FromArgb(GetHexaValue(V1), GetHexaValue(V2), GetHexaValue(V3))
    End Function

    Private Function GetHexaValue(ByVal V As String) As Short
        Dim v1, v2 As String
        v1 = V.Substring(0, 1).ToUpperInvariant()
        v2 = V.Substring(1, 1).ToUpperInvariant()
        Dim i1, i2 As Integer
        ' Characters below 'A' are digits and are converted through VB's implicit
        ' string-to-integer conversion; letters count from A = 10. "c8" is uppercased to "C8" and
        ' gives 12*16+8 = 200.
        If Asc(v1) < 65 Then
            i1 = v1
        Else
            i1 = 10 + Asc(v1) - 65
        End If
        If Asc(v2) < 65 Then
            i2 = v2
        Else
            i2 = 10 + Asc(v2) - 65
        End If
        Return 16 * i1 + i2
    End Function

#End Region

    ''' <summary>
    ''' Paints slot EXn with entry Dizaine * 10 + n of the scheme, a fill with its border; slots past
    ''' the last entry stay empty.
    ''' </summary>
    Private Sub PPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim p As PictureBox = DirectCast(sender, PictureBox)
        ' The slot number comes from the box name, so "EX7" on page 1 paints entry 17.
        Dim I As Integer = CInt(Dizaine.Value) * 10 + CInt(p.Name.Substring(2))
        If I >= mSchemas.Count Then Exit Sub
        Using gp As New Drawing2D.GraphicsPath
            ' Inset by 2 pixels, and width and height shortened by 5, so the shape and its border
            ' stay inside the box; the Using block frees the path after drawing.
            gp.AddRectangle(New Rectangle(2, 2, p.Width - 5, p.Height - 5))
            mSchemas(I).Draw(e.Graphics, gp, True)
        End Using
    End Sub
End Class
End Namespace
