' A dialog for entering a page frame size (X, Y) and a map rectangle inside it (XC, YC, WC, HC) as
' numbers in text boxes, with a scaled preview drawn in panel P. The text boxes hold the geometry:
' typing in them or picking a standard page format changes their text, which repaints the preview,
' and dragging handles on the preview writes new numbers back into them. Painting draws the frame
' and then the map, and keeps the map's panel rectangle in RectCarte. The mouse handlers use
' RectCarte for hit testing: a press sets mMode, a move performs the drag, and a release resets
' it. OK closes the dialog only when the numbers are valid and the map fits inside the frame.
Imports Selrazo.Carte.Base
Imports Selrazo.Windows.Forms
Namespace Formes
Partial Public Class MiseEnPage
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Nine handle positions on the map rectangle, plus NullePart. The first ten members must stay
    ''' in the same order as the first ten of ModeDeplacement, because P_MouseDown casts one enum
    ''' into the other by value.
    ''' </summary>
    Private Enum TypeDeBord
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        NullePart
    End Enum

    Private TTop As Integer
    Private TLeft As Integer

    ''' <summary>
    ''' The map rectangle in panel pixels, as last drawn by DrawCarte. Hit tests compare the mouse
    ''' position against it, so handles can only be found after at least one successful paint.
    ''' </summary>
    Dim RectCarte As Rectangle
    ''' <summary>
    ''' Set while a frame drag writes X and Y. It stops DimChanged from repainting on each write and
    ''' makes GetRapport return RapportFixe.
    ''' </summary>
    Dim LockTextChanged As Boolean = False
    ''' <summary>
    ''' The scale GetRapport returns while LockTextChanged is set. It starts at 1 and P_MouseUp sets
    ''' it back to 1.
    ''' </summary>
    Dim RapportFixe As Single = 1

    ''' <summary>
    ''' The drag in progress. Normal means no drag.
    ''' </summary>
    Private mMode As ModeDeplacement = ModeDeplacement.Normal
    Private mPoint As Point

    Private mPage As FormatPage = FormatPage.Personalisé
    Private mOriente As OrientePage = OrientePage.Paysage

    Public Sub New()
        InitializeComponent()
        ' This handler is attached here rather than with a Handles clause. It decides the drag
        ' mode before any MouseMove with the button held.
        AddHandler P.MouseDown, AddressOf P_MouseDown
    End Sub

#Region " function Load "

    Private Sub TailleCadre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' Fills both combo boxes with the enum member names, so that Enum.Parse on their Text always
    ''' finds a member, then selects the current page format and orientation.
    ''' </summary>
    Friend Sub Init()

        Page.Items.Clear()
        Dim Item As String
        For Each Item In [Enum].GetNames(GetType(FormatPage))
            Page.Items.Add(Item)
        Next
        Page.Text = mPage.ToString

        ' Page is filled and set before Oriente. If the orientation handler runs, Page.Text then
        ' already names a FormatPage.
        Oriente.Items.Clear()
        For Each Item In [Enum].GetNames(GetType(OrientePage))
            Oriente.Items.Add(Item)
        Next
        Oriente.Text = mOriente.ToString

    End Sub

#End Region

#Region " Boutons de validation "

    ''' <summary>
    ''' DialogResult is set only after validation, so an invalid entry leaves the dialog open with
    ''' the message shown by IsValid.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsValid() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public Function IsValid() As Boolean
        ' Dots are replaced with commas so that a decimal typed with a dot still passes IsNumeric
        ' under a comma-decimal culture.
        If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) _
          And IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
            ' CInt rounds fractional input to the nearest integer, with ties going to the even
            ' number. For example, "12,5" becomes 12.
            Dim xCarte As Integer = CInt(X.Text.Replace(".", ","))
            Dim yCarte As Integer = CInt(Y.Text.Replace(".", ","))
            Dim xCadre As Integer = CInt(XC.Text.Replace(".", ","))
            Dim yCadre As Integer = CInt(YC.Text.Replace(".", ","))
            Dim wCadre As Integer = CInt(WC.Text.Replace(".", ","))
            Dim hCadre As Integer = CInt(HC.Text.Replace(".", ","))
            ' The frame size must lie strictly between 0 and 4000 on each axis.
            If ((xCarte > 0) And (xCarte < 4000)) And ((yCarte > 0) And (yCarte < 4000)) Then
                ' The map must end strictly inside the frame. For example, with X = 1000, XC = 100
                ' and WC = 900, the sum 100 + 900 = 1000 is not less than 1000, so the entry is
                ' rejected.
                If ((xCadre + wCadre) < xCarte) And ((yCadre + hCadre) < yCarte) Then
                    Return True
                Else
                    MsgBox("La carte doit être contenue dans le cadre !", MsgBoxStyle.Exclamation, "Mise en page")
                End If
            Else
                MsgBox("Les dimensions du cadre doivent être inférieures à 4000 pixels", MsgBoxStyle.Information, "Mauvaises valeurs")
            End If
        Else
            MsgBox("Les dimensions du cadre et de la carte doivent être numériques", MsgBoxStyle.Information, "Mise en page")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Used by painting. It applies the numeric and frame-size checks of IsValid but not the
    ''' containment check, so a map that sticks out of the frame is still previewed while the user
    ''' edits.
    ''' </summary>
    Public Function IsValidSansMessage() As Boolean
        If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) _
          And IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
            Dim xCarte As Integer = CInt(X.Text.Replace(".", ","))
            Dim yCarte As Integer = CInt(Y.Text.Replace(".", ","))
            Dim xCadre As Integer = CInt(XC.Text.Replace(".", ","))
            Dim yCadre As Integer = CInt(YC.Text.Replace(".", ","))
            Dim wCadre As Integer = CInt(WC.Text.Replace(".", ","))
            Dim hCadre As Integer = CInt(HC.Text.Replace(".", ","))
            If ((xCarte > 0) And (xCarte < 4000)) And ((yCarte > 0) And (yCarte < 4000)) Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Dessin du cadre et de la carte "

    ''' <summary>
    ''' Any change to the six geometry boxes repaints the preview, except during a frame drag, which
    ''' repaints once at its end.
    ''' </summary>
    Private Sub DimChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.TextChanged, Y.TextChanged, XC.TextChanged, YC.TextChanged, WC.TextChanged, HC.TextChanged
        If Not LockTextChanged Then
            P.Invalidate()
        End If
    End Sub

    Private Sub Automatique_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Scale in page units per panel pixel. Ten pixels of margin are kept on each side, and the
    ''' larger axis ratio is used so that the whole frame fits.
    ''' </summary>
    Private Function GetRapport() As Single
        ' Example: with X = 1169, Y = 827 and a 420 by 320 panel, rX = 1169/400 = 2.92 and rY =
        ' 827/300 = 2.76. R is therefore 2.92, and the frame is drawn about 400 by 283 pixels.
        Dim rX As Single = CDbl(X.Text) / (P.Width - 20)
        Dim rY As Single = CDbl(Y.Text) / (P.Height - 20)
        Dim R As Single
        If Not LockTextChanged Then
            R = Math.Max(rX, rY)
            Return R
        Else
            R = RapportFixe
            Return R
        End If
    End Function

    ''' <summary>
    ''' Invalid numbers give a plain gray preview. Otherwise the frame is drawn first, then the map,
    ''' then the handles; the handles read the RectCarte value that DrawCarte has just stored.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        'dessin du cadre et de la carte
        Try
            If IsValidSansMessage() Then
                DrawCadre(e.Graphics)
                DrawCarte(e.Graphics)

                DrawPoignees(e.Graphics)

            Else
                e.Graphics.Clear(Color.Gray)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The frame is always anchored at the panel point (10, 10), matching the margin assumed by
    ''' GetRapport. The Text values are converted to numbers implicitly for the division.
    ''' </summary>
    Private Sub DrawCadre(ByVal g As Graphics)
        Dim R As Single = GetRapport()
        'Le rectangle du cadre
        Dim CadreRect As New Rectangle(10, 10, (X.Text / R), (Y.Text / R))
        Dim StF As New StringFormat
        With StF
            .LineAlignment = StringAlignment.Center
            .Alignment = StringAlignment.Center
        End With
        'Les lignes du cadre
        Using Pn As New Pen(Color.Black, 2)
            g.DrawRectangle(Pn, CadreRect)
        End Using
        'Le texte et le fond coloré
        Dim c As Color = MyColor.OpacityColor(Color.Black, 20)
        ' A translucent label is centred in the frame.
        Dim RectF As New RectangleF(CadreRect.X, CadreRect.Y, CadreRect.Width, CadreRect.Height)
        Using Fnt As New Font("Arial", 14, FontStyle.Bold), Br As New SolidBrush(c)
            g.DrawString("Cadre de la page", Fnt, Br, RectF, StF)
        End Using
        StF.Dispose()
    End Sub

    ''' <summary>
    ''' The map rectangle is offset from the same (10, 10) origin as the frame, so the page
    ''' coordinates XC and YC map directly onto the preview.
    ''' </summary>
    Private Sub DrawCarte(ByVal g As Graphics)
        Dim R As Single = GetRapport()
        'Le rectangle de la carte
        Dim RectCarte As New Rectangle(10 + (XC.Text / R), 10 + (YC.Text / R), (WC.Text / R), (HC.Text / R))
        ' The local variable shadows the field, so Me is needed to keep this rectangle for the
        ' mouse hit tests.
        Me.RectCarte = RectCarte
        'Les lignes de la carte
        Using Pn As New Pen(Color.Blue, 1)
            g.DrawRectangle(Pn, RectCarte)
        End Using
        'Le texte et le fond coloré
        Dim StF As New StringFormat
        With StF
            .Alignment = StringAlignment.Center
            .LineAlignment = StringAlignment.Near
        End With
        Dim RectF As New RectangleF(RectCarte.X, RectCarte.Y, RectCarte.Width, RectCarte.Height)
        Dim c As Color = MyColor.OpacityColor(Color.Blue, 20)
        Using Fnt As New Font("Arial", 14, FontStyle.Bold), Br As New SolidBrush(c)
            g.DrawString("Carte", Fnt, Br, RectF, StF)
        End Using
        StF.Dispose()
    End Sub

    ''' <summary>
    ''' Nine handles are drawn on the map (four corners, four edge midpoints and the centre), plus
    ''' one on the frame's bottom-right corner.
    ''' </summary>
    Private Sub DrawPoignees(ByVal g As Graphics)
        'les autres poignées
        Dim PtCoinHautGauche As New Point(RectCarte.X, RectCarte.Y)
        Dim PtCoinHautDroit As New Point(RectCarte.X + RectCarte.Width, RectCarte.Y)
        Dim PtCoinBasGauche As New Point(RectCarte.X, RectCarte.Y + RectCarte.Height)
        Dim PtCoinBasDroit As New Point(RectCarte.X + RectCarte.Width, RectCarte.Y + RectCarte.Height)

        Dim PtCoinMilieuHaut As New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y)
        Dim PtCoinMilieuGauche As New Point(RectCarte.X, RectCarte.Y + RectCarte.Height / 2)
        Dim PtCoinMilieuDroit As New Point(RectCarte.X + RectCarte.Width, RectCarte.Y + RectCarte.Height / 2)
        Dim PtCoinMilieuBas As New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y + RectCarte.Height)
        Dim PtCoinMilieu As New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y + RectCarte.Height / 2)

        ' The marks are 4 by 4 pixels (Rayon 2). Hit tests use Rayon 4, so the area that grabs a
        ' handle is larger than the mark drawn.
        DrawCoin(g, RectFromCoin(PtCoinHautGauche, 2))
        DrawCoin(g, RectFromCoin(PtCoinHautDroit, 2))
        DrawCoin(g, RectFromCoin(PtCoinBasGauche, 2))
        DrawCoin(g, RectFromCoin(PtCoinBasDroit, 2))

        DrawCoin(g, RectFromCoin(PtCoinMilieuHaut, 2))
        DrawCoin(g, RectFromCoin(PtCoinMilieuGauche, 2))
        DrawCoin(g, RectFromCoin(PtCoinMilieuDroit, 2))
        DrawCoin(g, RectFromCoin(PtCoinMilieuBas, 2))

        DrawCoin(g, RectFromCoin(PtCoinMilieu, 2))

        Dim R As Single = GetRapport()
        ' This is the frame-resize handle that IsOnCadre tests for.
        DrawCoin(g, RectFromCoin(New Point(10 + (X.Text / R), 10 + (Y.Text / R)), 2))

    End Sub

    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle)
        Using Pn As New Pen(Color.LightCoral, 2)
            g.DrawRectangle(Pn, R)
        End Using
    End Sub

    ''' <summary>
    ''' With no button pressed, the cursor shape shows which handle is under the mouse. With the
    ''' left button held, the drag chosen in P_MouseDown is applied.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.None Then
            'Est-ce qu'on est sur le rectangle de la carte ?
            Select Case IsOnBorder(RectCarte, e.X, e.Y)
                Case TypeDeBord.NullePart
                    ' The frame corner is checked only when no map handle is hit, so map handles
                    ' win where the two overlap.
                    If IsOnCadre(e.X, e.Y) Then
                        P.Cursor = Cursors.SizeNWSE
                    Else
                        P.Cursor = Cursors.Default
                    End If
                Case TypeDeBord.CoinBasDroit, TypeDeBord.CoinHautGauche
                    P.Cursor = Cursors.SizeNWSE
                Case TypeDeBord.CoinBasGauche, TypeDeBord.CoinHautDroit
                    P.Cursor = Cursors.SizeNESW
                Case TypeDeBord.MilieuBas, TypeDeBord.MilieuHaut
                    P.Cursor = Cursors.SizeNS
                Case TypeDeBord.MilieuDroit, TypeDeBord.MilieuGauche
                    P.Cursor = Cursors.SizeWE
                Case TypeDeBord.Milieu
                    P.Cursor = Cursors.SizeAll
            End Select

        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            If mMode = ModeDeplacement.Cadre Then
                DeplacementCadreEnCours(e.X, e.Y)
            ElseIf mMode <> ModeDeplacement.Normal And mMode <= ModeDeplacement.Milieu Then
                DeplacementCoinEnCours(e.X, e.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left press on a map handle starts dragging it (TypeDeBord and ModeDeplacement share their
    ''' first members, NullePart falling on Normal); on the frame corner it starts resizing the
    ''' frame.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        mMode = CType(IsOnBorder(RectCarte, e.X, e.Y), ModeDeplacement)
        If mMode = ModeDeplacement.Normal AndAlso IsOnCadre(e.X, e.Y) Then mMode = ModeDeplacement.Cadre
    End Sub

    ''' <summary>
    ''' The drag ends only when the left button is released over a map handle. Otherwise mMode and
    ''' RapportFixe are left as they are.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        'Est-ce qu'on fait un déplacement ?
        Dim b As TypeDeBord = IsOnBorder(RectCarte, e.X, e.Y)
        If (e.Button = System.Windows.Forms.MouseButtons.Left) And (b <> TypeDeBord.NullePart) Then
            mMode = ModeDeplacement.Normal
            RapportFixe = 1
        End If
    End Sub

    ''' <summary>
    ''' Because LockTextChanged is set before GetRapport is called, R is RapportFixe here rather
    ''' than the computed scale.
    ''' </summary>
    Private Sub DeplacementCadreEnCours(ByVal xSouris As Integer, ByVal ySouris As Integer)
        LockTextChanged = True
        'Le rapport du cadre
        Dim R As Single = GetRapport()

        'Les coordonnées du cadre
        Y.Text = CInt((ySouris - 10) * R)
        ' The mouse offset from the 10-pixel margin times R becomes the frame's page size. For
        ' example, with R = 1, a mouse at (410, 310) gives X = 400 and Y = 300.
        X.Text = CInt((xSouris - 10) * R)
        LockTextChanged = False

        ' One repaint once both values have been written, since DimChanged was suppressed during
        ' the writes.
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Converts the mouse position to page units as (position - 10) * R and moves only the edges
    ''' belonging to the dragged handle. The opposite edges stay where they are. Each text write
    ''' repaints through DimChanged.
    ''' </summary>
    Private Sub DeplacementCoinEnCours(ByVal x As Integer, ByVal y As Integer)
        'Le rapport du cadre
        Dim R As Single = GetRapport()

        'Calcul de l'opposé du cadre en fonction du coin déplacé
        Select Case mMode
            ' Example: with R = 2 and mouse y = 110, the page y is 200, so with YC = 50 the new HC
            ' is 150.
            Case ModeDeplacement.CoinBasDroit
                HC.Text = CInt((y - 10) * R) - CInt(YC.Text)
                WC.Text = CInt((x - 10) * R) - CInt(XC.Text)
            ' WC is recomputed from the old XC before XC is overwritten. Reversing the two lines
            ' would make the shift zero and move the right edge instead of keeping it fixed.
            Case ModeDeplacement.CoinBasGauche
                HC.Text = CInt((y - 10) * R) - CInt(YC.Text)
                WC.Text = CInt(WC.Text) - (CInt((x - 10) * R) - CInt(XC.Text))
                XC.Text = CInt((x - 10) * R)
            Case ModeDeplacement.CoinHautDroit
                WC.Text = CInt((x - 10) * R) - CInt(XC.Text)
                HC.Text = CInt(HC.Text) - (CInt((y - 10) * R) - CInt(YC.Text))
                YC.Text = CInt((y - 10) * R)
            Case ModeDeplacement.CoinHautGauche
                HC.Text = CInt(HC.Text) - (CInt((y - 10) * R) - CInt(YC.Text))
                YC.Text = CInt((y - 10) * R)
                WC.Text = CInt(WC.Text) - (CInt((x - 10) * R) - CInt(XC.Text))
                XC.Text = CInt((x - 10) * R)

            Case ModeDeplacement.MilieuBas
                HC.Text = CInt((y - 10) * R) - CInt(YC.Text)
            Case ModeDeplacement.MilieuDroit
                WC.Text = CInt((x - 10) * R) - CInt(XC.Text)
            Case ModeDeplacement.MilieuGauche
                WC.Text = CInt(WC.Text) - (CInt((x - 10) * R) - CInt(XC.Text))
                XC.Text = CInt((x - 10) * R)
            Case ModeDeplacement.MilieuHaut
                HC.Text = CInt(HC.Text) - (CInt((y - 10) * R) - CInt(YC.Text))
                YC.Text = CInt((y - 10) * R)
            ' Centres the map on the mouse while keeping its size. For example, with a page x of
            ' 300 and WC = 100, XC becomes 250.
            Case ModeDeplacement.Milieu
                YC.Text = CInt((y - 10) * R) - HC.Text / 2
                XC.Text = CInt((x - 10) * R) - WC.Text / 2
        End Select
    End Sub

#End Region

#Region " Méthodes "

    ''' <summary>
    ''' A custom format keeps the typed X and Y. Any standard format recomputes them for the new
    ''' orientation.
    ''' </summary>
    Private Sub Oriente_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Oriente.SelectedIndexChanged
        Dim mFormat As FormatPage = [Enum].Parse(GetType(FormatPage), Page.Text)
        If mFormat = FormatPage.Personalisé Then Exit Sub
        GetFormat()
    End Sub

    Private Sub Page_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page.SelectedIndexChanged
        Dim mFormat As FormatPage = [Enum].Parse(GetType(FormatPage), Page.Text)
        If mFormat = FormatPage.Personalisé Then Exit Sub
        GetFormat()
    End Sub

    ''' <summary>
    ''' Writes X and Y for the selected standard format, each side being a fixed factor times
    ''' Config.CONFIG.CARTE.ImageResolution, rounded with CInt. Writing them triggers DimChanged and
    ''' a repaint.
    ''' </summary>
    Private Sub GetFormat()
        Dim mFormat As FormatPage = [Enum].Parse(GetType(FormatPage), Page.Text)
        Dim mOriente As OrientePage = [Enum].Parse(GetType(OrientePage), Oriente.Text)

        Dim B As New Bitmap(P.Width, P.Height, Imaging.PixelFormat.Format24bppRgb)
        Dim g As Graphics = Graphics.FromImage(B)

        'Le rapport du cadre
        Dim R As Single = GetRapport()

        Select Case mOriente
            ' Landscape puts the larger factor in X. For example, with an ImageResolution of 100,
            ' A4 gives X = CInt(1169.29) = 1169 and Y = CInt(826.77) = 827.
            Case OrientePage.Paysage
                Select Case mFormat
                    Case FormatPage.A4
                        'A4 = 29.7cm X 21cm
                        X.Text = CInt(11.69291338582677 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(8.26771653543307 * Config.CONFIG.CARTE.ImageResolution)
                    Case FormatPage.A3
                        'A3 = 42cm X 29.7cm
                        X.Text = CInt(16.53543307086614 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(11.69291338582677 * Config.CONFIG.CARTE.ImageResolution)
                    Case FormatPage.A5
                        'A5 = 21cm X 14.8cm
                        X.Text = CInt(8.26771653543307 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(5.826771653543307 * Config.CONFIG.CARTE.ImageResolution)
                End Select
            ' Portrait uses the same factors as landscape with X and Y swapped.
            Case OrientePage.Portrait
                Select Case mFormat
                    Case FormatPage.A4
                        'A4 = 29.7cm X 21cm
                        X.Text = CInt(8.26771653543307 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(11.69291338582677 * Config.CONFIG.CARTE.ImageResolution)
                    Case FormatPage.A3
                        'A3 = 42cm X 29.7cm
                        X.Text = CInt(11.69291338582677 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(16.53543307086614 * Config.CONFIG.CARTE.ImageResolution)
                    Case FormatPage.A5
                        'A5 = 21cm X 14.8cm
                        X.Text = CInt(5.826771653543307 * Config.CONFIG.CARTE.ImageResolution)
                        Y.Text = CInt(8.26771653543307 * Config.CONFIG.CARTE.ImageResolution)
                End Select

        End Select

        'Libération des ressources
        B.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' A square of side 2 * Rayon centred on PtCoin.
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Dim R As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return R
    End Function

    ''' <summary>
    ''' The bounds are strict, so with Rayon 4 only offsets from -3 to 3 on each axis count. Any
    ''' other position falls through to the Boolean default, False.
    ''' </summary>
    Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim R As Rectangle = RectFromCoin(PtCoin, Rayon)
        If PtSouris.X > R.X And PtSouris.Y > R.Y And PtSouris.X < R.X + R.Width And PtSouris.Y < R.Y + R.Height Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Tests the handles in a fixed order and returns the first hit: corners first, then edge
    ''' midpoints, then the centre. On a very small map, where the hit boxes overlap, a corner
    ''' therefore wins over a midpoint.
    ''' </summary>
    Private Function IsOnBorder(ByVal R As Rectangle, ByVal x As Integer, ByVal y As Integer) As TypeDeBord
        Dim PtSouris As New Point(x, y)
        Dim PtCoinHautGauche As New Point(R.X, R.Y)
        Dim PtCoinHautDroit As New Point(R.X + R.Width, R.Y)
        Dim PtCoinBasGauche As New Point(R.X, R.Y + R.Height)
        Dim PtCoinBasDroit As New Point(R.X + R.Width, R.Y + R.Height)

        Dim PtCoinMilieuHaut As New Point(R.X + R.Width / 2, R.Y)
        Dim PtCoinMilieuGauche As New Point(R.X, R.Y + R.Height / 2)
        Dim PtCoinMilieuDroit As New Point(R.X + R.Width, R.Y + R.Height / 2)
        Dim PtCoinMilieuBas As New Point(R.X + R.Width / 2, R.Y + R.Height)
        Dim PtCoinMilieu As New Point(R.X + R.Width / 2, R.Y + R.Height / 2)

        'Coin haut gauche
        If IsOnCoin(PtCoinHautGauche, PtSouris, 4) Then Return TypeDeBord.CoinHautGauche
        'Coin haut droit
        If IsOnCoin(PtCoinHautDroit, PtSouris, 4) Then Return TypeDeBord.CoinHautDroit
        'Coin bas gauche
        If IsOnCoin(PtCoinBasGauche, PtSouris, 4) Then Return TypeDeBord.CoinBasGauche
        'Coin bas droit
        If IsOnCoin(PtCoinBasDroit, PtSouris, 4) Then Return TypeDeBord.CoinBasDroit

        If IsOnCoin(PtCoinMilieuHaut, PtSouris, 4) Then Return TypeDeBord.MilieuHaut
        If IsOnCoin(PtCoinMilieuGauche, PtSouris, 4) Then Return TypeDeBord.MilieuGauche
        If IsOnCoin(PtCoinMilieuDroit, PtSouris, 4) Then Return TypeDeBord.MilieuDroit
        If IsOnCoin(PtCoinMilieuBas, PtSouris, 4) Then Return TypeDeBord.MilieuBas

        If IsOnCoin(PtCoinMilieu, PtSouris, 4) Then Return TypeDeBord.Milieu

        Return TypeDeBord.NullePart
    End Function

    ''' <summary>
    ''' Tests the frame's bottom-right corner, computed with the same scale and origin as
    ''' DrawPoignees, using a hit box of Rayon 4.
    ''' </summary>
    Private Function IsOnCadre(ByVal xSouris As Integer, ByVal ySouris As Integer) As Boolean
        'Le rapport du cadre
        Dim PtSouris As New Point(xSouris, ySouris)

        Dim R As Single = GetRapport()
        Dim Pt As New Point(10 + (X.Text / R), 10 + (Y.Text / R))
        Return IsOnCoin(Pt, PtSouris, 4)

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' The member names fill the Oriente combo box, and Enum.Parse reads them back from its text.
    ''' </summary>
    Public Enum OrientePage
        Portrait
        Paysage
    End Enum

    ''' <summary>
    ''' The member names fill the Page combo box. Personalisé leaves X and Y to the user.
    ''' </summary>
    Public Enum FormatPage
        Personalisé
        A5
        A4
        A3
    End Enum

    ''' <summary>
    ''' The first ten members match TypeDeBord by value, for the cast in P_MouseDown. Cadre selects
    ''' frame resizing in P_MouseMove.
    ''' </summary>
    Private Enum ModeDeplacement
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
        Titre
        Legende
        Cadre
        CoinHautGaucheGRAPH
        CoinHautDroitGRAPH
        CoinBasGaucheGRAPH
        CoinBasDroitGRAPH
        MilieuHautGRAPH
        MilieuBasGRAPH
        MilieuDroitGRAPH
        MilieuGaucheGRAPH
        MilieuGRAPH
        LegendeDiagramme
    End Enum

#End Region

End Class
End Namespace
