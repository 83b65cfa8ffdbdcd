' Lets the user set up a print job before it runs: printer, paper, orientation, copies, margins,
' and whether the map is fitted to one page or split over several pages. It previews the result on
' panel P. Every control handler writes straight into the PrintDocument mPDoc, then calls
' GetFormat or SetCarteContours and invalidates P, so the preview is rebuilt from the document's
' current settings. The LockTextChanged flag is raised while code, rather than the user, fills the
' controls, so the handlers ignore those changes; it also makes the ratio functions return
' RapportFixe instead of recomputing. In fit-to-page mode the margin rectangle can be dragged by
' nine handles, which rewrites the margin boxes and feeds them back through DimChanged.
Imports System.Drawing.Printing
Imports SELRAZO.Utilities.Dessin.MyDessin
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.MyColor

Namespace Formes.Divers
Public Class NbPrint
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' The document whose PrinterSettings and DefaultPageSettings every handler edits in place;
    ''' Button1 may replace it with the print dialog's document.
    ''' </summary>
    Public mPDoc As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Holds the fit-to-page flag IsPage; with a map it is the clone made from the object passed to
    ''' the constructor.
    ''' </summary>
    Public mPrint As SELRAZO.Carte.Base.Divers.MyPrint
    ''' <summary>
    ''' Map bounds at 100 %, in map units; set by Init only when a map exists, and used to scale the
    ''' margin rectangle in tiled mode.
    ''' </summary>
    Private RectCarte As Rectangle

    ''' <summary>
    ''' Starts True so that change events fired while the designer and Init fill the controls are
    ''' ignored until Load finishes.
    ''' </summary>
    Private LockTextChanged As Boolean = True
    ''' <summary>
    ''' Ratio returned by the Get...Rapport functions while LockTextChanged is True; MouseUp resets
    ''' it to 1.
    ''' </summary>
    Private RapportFixe As Single = 1.0F
    ''' <summary>
    ''' Cached outline of the map drawn at preview size; this form disposes the previous bitmap
    ''' whenever SetCarteContours replaces it.
    ''' </summary>
    Private BCarte As Bitmap
    ''' <summary>
    ''' Set only by Button2, which tells it apart from Button3 although both close the form with
    ''' DialogResult.OK.
    ''' </summary>
    Public IsImprime As Boolean = False

    Public Sub New(ByVal PDoc As System.Drawing.Printing.PrintDocument)
        ' Appel requis par le concepteur.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mPDoc = PDoc
        ' A document printed without a map gets the saved print settings, as a map's print does.
        mPrint = New SELRAZO.Carte.Base.Divers.MyPrint()
        AddHandler P.MouseDown, AddressOf P_MouseDown
    End Sub
    ''' <summary>
    ''' Opens the form for a map's print job: the map and its control come from Print, and the edits
    ''' are made on Print.Clone and its PDoc.
    ''' </summary>
    Public Sub New(ByVal Print As SELRAZO.Carte.Base.Divers.MyPrint)
        ' Appel requis par le concepteur.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        mCarte = Print.mCarte
        mCC = Print.mCarte.Picture
        mPrint = Print.Clone
        mPDoc = mPrint.PDoc

        AddHandler P.MouseDown, AddressOf P_MouseDown
    End Sub

    ''' <summary>
    ''' While True, SetCarteContours keeps the current outline bitmap instead of rebuilding it;
    ''' MouseUp clears it and rebuilds.
    ''' </summary>
    Private IsDeplacement As Boolean = False
    ''' <summary>
    ''' Which handle is being dragged; Normal means no drag, and only the first nine modes (up to
    ''' Milieu) move margins.
    ''' </summary>
    Private mMode As ModeDeplacement = ModeDeplacement.Normal
    Private mPoint As Point

    Private mOriente As OrientePage = OrientePage.Paysage
    Private mCarte As SELRAZO.Carte.Base.Divers.ICarte
    Private mCC As SELRAZO.Carte.Base.Divers.ICarteControl


#Region "Fonctions Forms"

#Region "Déclarations"

    ''' <summary>
    ''' Init must run before the lock is lifted, or filling the combo boxes would fire their
    ''' handlers and write back into mPDoc.
    ''' </summary>
    Private Sub TailleCadre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Init()
        LockTextChanged = False
    End Sub
    ''' <summary>
    ''' Fills the printer and orientation lists from the document and reads the map bounds, then
    ''' lets SetDefaut load the paper-dependent controls.
    ''' </summary>
    Friend Sub Init()

        Dim Index As Integer = 0

        Dim i As Integer = 0

        Dim S As String
        Dim strName As String = mPDoc.PrinterSettings.PrinterName

        Imprimante.Items.Clear()
        ' Lists every printer installed on the machine; the selected name is set later from mPDoc
        ' in SetDefaut.
        For Each S In System.Drawing.Printing.PrinterSettings.InstalledPrinters

            Imprimante.Items.Add(S)
            If S = strName Then Index = i
            i += 1
        Next
        ' The orientation combo shows the enum names, which Oriente_SelectedIndexChanged parses
        ' back, so renaming an OrientePage member changes the visible text.
        If mPDoc.DefaultPageSettings.Landscape = True Then
            mOriente = OrientePage.Paysage
        Else
            mOriente = OrientePage.Portrait
        End If
        Oriente.Items.Clear()
        For Each S In System.Enum.GetNames(GetType(OrientePage))
            Oriente.Items.Add(S)
        Next
        Oriente.Text = mOriente.ToString

        If mCarte IsNot Nothing Then RectCarte = mCarte.GetBoundsAt100Pct

        SetDefaut()
    End Sub


#End Region

    ''' <summary>
    ''' Reloads the paper list, copies, margins and paper size from mPDoc under LockTextChanged, so
    ''' these assignments do not trigger the handlers that write back into the document.
    ''' </summary>
    Private Sub SetDefaut()
        LockTextChanged = True
        Dim Index As Integer
        Ajuster.Checked = mPrint.IsPage
        Imprimante.Text = mPDoc.PrinterSettings.PrinterName
        Dim DefautPaper As String = mPDoc.DefaultPageSettings.PaperSize.PaperName


        Dim i As Integer = 0

        ' If no paper name matches the document's default, the first paper is selected; if several
        ' match, the last one wins.
        Index = 0
        Papier.Items.Clear()
        For i = 0 To mPDoc.PrinterSettings.PaperSizes.Count - 1
            Dim PS As PaperSize = mPDoc.PrinterSettings.PaperSizes.Item(i)
            Papier.Items.Add(PS.PaperName)
            If PS.PaperName = DefautPaper Then Index = i
        Next

        Papier.SelectedIndex = Index
        Nb.Value = mPDoc.PrinterSettings.Copies


        ' Margins and paper sizes from System.Drawing.Printing are in hundredths of an inch, so X,
        ' Y and the four margin boxes share one unit.
        XC.Text = mPDoc.DefaultPageSettings.Margins.Left
        YC.Text = mPDoc.DefaultPageSettings.Margins.Top
        WC.Text = mPDoc.DefaultPageSettings.Margins.Right
        HC.Text = mPDoc.DefaultPageSettings.Margins.Bottom
        ' In landscape the paper's height becomes the page width: a portrait sheet of 827 x 1169
        ' shows as X = 1169, Y = 827.
        If mPDoc.DefaultPageSettings.Landscape Then
            Oriente.Text = OrientePage.Paysage.ToString
            X.Text = mPDoc.DefaultPageSettings.PaperSize.Height
            Y.Text = mPDoc.DefaultPageSettings.PaperSize.Width
        Else
            Oriente.Text = OrientePage.Portrait.ToString
            X.Text = mPDoc.DefaultPageSettings.PaperSize.Width
            Y.Text = mPDoc.DefaultPageSettings.PaperSize.Height
        End If

        LockTextChanged = False
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' The print dialog edits the same document, so on OK the controls are reloaded from it and the
    ''' preview is rescaled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Diag As New PrintDialog
        Diag.Document = mPDoc
        If Diag.ShowDialog = DialogResult.OK Then
            mPDoc = Diag.Document
            SetDefaut()
            GetFormat()
        End If
    End Sub
    ''' <summary>
    ''' Picks the paper size by name among the current printer's sizes; with duplicate names the
    ''' last one is applied.
    ''' </summary>
    Private Sub Papier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Papier.SelectedIndexChanged
        If LockTextChanged Then Exit Sub

        Dim i As Integer = 0

        For i = 0 To mPDoc.PrinterSettings.PaperSizes.Count - 1
            Dim PS As PaperSize = mPDoc.PrinterSettings.PaperSizes.Item(i)
            If Papier.Text = PS.PaperName Then
                mPDoc.DefaultPageSettings.PaperSize = PS
            End If
        Next

        GetFormat()
    End Sub
    ''' <summary>
    ''' Changing printer changes the available paper sizes, so SetDefaut rebuilds the paper list
    ''' before GetFormat.
    ''' </summary>
    Private Sub Imprimante_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimante.SelectedIndexChanged
        If LockTextChanged Then Exit Sub

        mPDoc.PrinterSettings.PrinterName = Imprimante.Text
        SetDefaut()
        GetFormat()

    End Sub
    Private Sub Oriente_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Oriente.SelectedIndexChanged
        If LockTextChanged Then Exit Sub

        ' Enum.Parse succeeds because the combo holds exactly the OrientePage names added in Init.
        Dim Index As OrientePage = [Enum].Parse(GetType(OrientePage), Oriente.Text)

        If Index = OrientePage.Paysage Then
            mPDoc.DefaultPageSettings.Landscape = True
        Else
            mPDoc.DefaultPageSettings.Landscape = False
        End If

        GetFormat()
    End Sub
    ''' <summary>
    ''' Shared handler for the four margin boxes (left, top, right, bottom); it is also called
    ''' directly after a handle drag to apply the new margins.
    ''' </summary>
    Private Sub DimChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XC.TextChanged, YC.TextChanged, WC.TextChanged, HC.TextChanged
        If LockTextChanged Then Exit Sub

        ' Dots are replaced by commas so that a value typed with a dot converts where the current
        ' culture uses the comma as decimal separator.
        If IsValidSansMessage() Then
            LockTextChanged = True

            ' A negative margin is not applied: the box is reset to "0" while locked, so the reset
            ' does not re-enter this handler, and the previous margin stays in the document until
            ' the next edit.
            If CDbl(XC.Text.Replace(".", ",")) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Left = XC.Text.Replace(".", ",")
            Else : XC.Text = "0"
            End If
            If CDbl(YC.Text.Replace(".", ",")) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Top = YC.Text.Replace(".", ",")
            Else : YC.Text = "0"
            End If
            If CDbl(WC.Text.Replace(".", ",")) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Right = WC.Text.Replace(".", ",")
            Else : WC.Text = "0"
            End If
            If CDbl(HC.Text.Replace(".", ",")) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Bottom = HC.Text.Replace(".", ",")
            Else : HC.Text = "0"
            End If

            LockTextChanged = False

            ' The outline bitmap is rebuilt only after the lock is lifted, since the ratio
            ' functions return RapportFixe while it is set.
            SetCarteContours()
            P.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Switches between fitting the map to one page and splitting it over several pages, then
    ''' rebuilds the outline at the new scale.
    ''' </summary>
    Private Sub Ajuster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ajuster.CheckedChanged
        If LockTextChanged Then Exit Sub

        mPrint.IsPage = Ajuster.Checked
        SetCarteContours()
        P.Invalidate()
    End Sub
    Private Sub Nb_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        If LockTextChanged Then Exit Sub
        ' PrinterSettings.Copies is a Short, hence the conversion from the Decimal value.
        mPDoc.PrinterSettings.Copies = Convert.ToInt16(Nb.Value)

    End Sub

    ''' <summary>
    ''' Writes the page width and height for the current orientation into X and Y, which the ratio
    ''' functions read, then rebuilds the outline and the preview.
    ''' </summary>
    Private Sub GetFormat()
        Dim PS As PaperSize = mPDoc.DefaultPageSettings.PaperSize

        Dim Paysage As Boolean = mPDoc.DefaultPageSettings.Landscape
        If Paysage = True Then
            X.Text = PS.Height
            Y.Text = PS.Width
        Else
            X.Text = PS.Width
            Y.Text = PS.Height
        End If

        SetCarteContours()

        P.Invalidate()


    End Sub

#Region "Validation"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Both validate buttons require four numeric margins; otherwise IsValid shows a message
        ' and the form stays open.
        If Not IsValid Then Exit Sub

        IsImprime = True
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not IsValid Then Exit Sub

        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

#End Region

    Private Sub SetCarteContours()
        ' A document printed without a map has no map outline.
        If mCarte Is Nothing Then Exit Sub
        ' The outline is drawn at margin-rectangle size in fit-to-page mode, and also in tiled
        ' mode while no bitmap exists yet; during a drag no bitmap is built, so the previous one
        ' stays on screen until MouseUp.
        If (Ajuster.Checked Or BCarte Is Nothing) And Not IsDeplacement Then   'nécessaire pour mesures
            Dim Rect As Rectangle = GetRectangleMarge()
            ' A zero or negative size, for example margins wider than the page, leaves the
            ' previous bitmap in place.
            If Rect.Width > 0 And Rect.Height > 0 Then
                Dim OldB As Bitmap = BCarte
                BCarte = mCarte.GetBitmapContour(Rect.Width, Rect.Height, False)   'Redraw
                ' The map may hand back the same bitmap, so the old one is disposed only when a
                ' different one replaces it.
                If OldB IsNot Nothing AndAlso OldB IsNot BCarte Then OldB.Dispose()
            End If
        ElseIf Not IsDeplacement Then
            ' In tiled mode the whole map is drawn at the frame scale: a 2000 x 1500 map with
            ' ratio 5 gives a 400 x 300 bitmap.
            Dim ratio As Double = GetRapportCadre()
            Dim OldB As Bitmap = BCarte
            BCarte = mCarte.GetBitmapContour(mCarte.GetWidth / ratio, mCarte.GetHeight / ratio, False)   'Redraw
            If OldB IsNot Nothing AndAlso OldB IsNot BCarte Then OldB.Dispose()
        End If

    End Sub

#Region "Dimension carte"

    ''' <summary>
    ''' Gives map or paper units per preview pixel for the page frame; taking the larger of the two
    ''' axis ratios makes the whole frame fit P. Example: paper 827 x 1169 on a 400 x 500 panel
    ''' gives 2.07 and 2.34, so the ratio is 2.34 and the frame is 353 x 500.
    ''' </summary>
    Private Function GetRapportCadre() As Single
        Dim ratioX As Single
        Dim ratioY As Single
        If Not mPrint.IsPage Then
            ratioX = mCarte.GetWidth / P.Width
            ratioY = mCarte.GetHeight / P.Height
        Else
            ratioX = X.Text / P.Width
            ratioY = Y.Text / P.Height

        End If
        If Not LockTextChanged Then    ' Calcul
            Return Math.Max(ratioX, ratioY)
        Else
            Return RapportFixe
        End If

    End Function
    ''' <summary>
    ''' Gives units per pixel used to convert margins to preview pixels. In page mode it matches
    ''' GetRapportCadre's computation; in tiled mode it compares the map's 100 % bounds with the
    ''' on-screen frame.
    ''' </summary>
    Private Function GetRapport() As Single
        Dim Rect As Rectangle = GetRectangleCadre()

        Dim ratioX As Single
        Dim ratioY As Single
        If Not mPrint.IsPage Then
            ratioX = RectCarte.Width / Rect.Width
            ratioY = RectCarte.Height / Rect.Height
        Else
            ratioX = X.Text / P.Width
            ratioY = Y.Text / P.Height
        End If
        If Not LockTextChanged Then    ' Calcul
            Return Math.Max(ratioX, ratioY)
        Else
            Return RapportFixe
        End If

    End Function
    ''' <summary>
    ''' Like GetRapport, but for the map bounds reduced by the left/right and top/bottom margins.
    ''' </summary>
    Private Function GetRapportMarge() As Single
        Dim ratioX As Single
        Dim ratioY As Single

        ratioX = (RectCarte.Width - XC.Text - WC.Text) / P.Width
        ratioY = (RectCarte.Height - YC.Text - HC.Text) / P.Height

        If Not LockTextChanged Then    ' Calcul
            Return Math.Max(ratioX, ratioY)
        Else
            Return RapportFixe
        End If
    End Function

    ''' <summary>
    ''' Page frame at the panel's top-left corner: the map size in tiled mode or the paper size in
    ''' fit-to-page mode, divided by the frame ratio.
    ''' </summary>
    Private Function GetRectangleCadre() As Rectangle   'Recalcul le rectangle du cadre à l'écran dans 100 millimèter
        Dim ratio As Single = GetRapportCadre()
        If Not mPrint.IsPage Then
            Return New Rectangle(0, 0, mCarte.GetWidth / ratio, mCarte.GetHeight / ratio)
        Else
            Return New Rectangle(0, 0, X.Text / ratio, Y.Text / ratio)
        End If
    End Function
    ''' <summary>
    ''' Frame shrunk by the margins converted to pixels; with ratio 2.34 and four margins of 100,
    ''' each side loses CInt(42.7) = 43, so a 353 x 500 frame gives (43, 43, 267, 414).
    ''' </summary>
    Private Function GetRectangleMarge() As Rectangle

        Dim Rect As Rectangle = GetRectangleCadre()
        Dim ratio As Single = GetRapport()

        Return New Rectangle(Rect.X + CInt(XC.Text / ratio), Rect.Y + CInt(YC.Text / ratio), Rect.Width - CInt(WC.Text / ratio) - CInt(XC.Text / ratio), Rect.Height - CInt(HC.Text / ratio) - CInt(YC.Text / ratio))

    End Function
    ''' <summary>
    ''' Map bounds scaled to pixels and offset by the left and top margins, keeping the map's own
    ''' scaled width and height.
    ''' </summary>
    Private Function GetRectangleCarte() As Rectangle
        Dim Rect As Rectangle
        Dim ratioM As Single = GetRapportMarge()
        Dim ratio As Single = GetRapport()
        Rect = New Rectangle(0, 0, RectCarte.Width / ratio, RectCarte.Height / ratio)

        Return New Rectangle(Rect.X + CInt(XC.Text / ratio), Rect.Y + CInt(YC.Text / ratio), Rect.Width, Rect.Height)

    End Function

#End Region

#Region "Dessin carte"
    ''' <summary>
    ''' Non-numeric margin text would make the conversions in the ratio and rectangle functions
    ''' throw, so the panel is only cleared to gray until all four boxes are numeric; otherwise the
    ''' bitmap is drawn first, with frame, map rectangle and handles on top.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Try
            If IsValidSansMessage() Then
                DrawCarteBMP(e.Graphics)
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
    ''' The outline is placed at the margin rectangle's corner in fit-to-page mode and at the frame
    ''' origin in tiled mode, matching the sizes SetCarteContours used.
    ''' </summary>
    Private Sub DrawCarteBMP(ByVal g As Graphics)
        If BCarte Is Nothing Then SetCarteContours()

        If mPrint.IsPage Then
            Dim Rect As Rectangle = GetRectangleMarge()
            g.DrawImage(BCarte, Rect.X, Rect.Y) 'Dessin du cadre de la page

        Else
            'Dessin des différentes pages :
            g.DrawImage(BCarte, 0, 0) 'Dessin du cadre de la page

        End If

    End Sub


    ''' <summary>
    ''' Fit-to-page mode draws the page frame, its label and the margin rectangle; tiled mode draws
    ''' one rectangle per page that MyBMPCalques cuts from the map at the paper size.
    ''' </summary>
    Private Sub DrawCadre(ByVal g As Graphics)
        Dim Rect As Rectangle = GetRectangleCadre()
        Dim B As New SELRAZO.Utilities.Dessin.MyBordReseau("Gris")
        If mPrint.IsPage Then
            Dim RectImg As Rectangle = GetRectangleMarge()

            Dim SF As New StringFormat
            SF.LineAlignment = StringAlignment.Center
            SF.Alignment = StringAlignment.Center

            Using Pn As New Pen(Color.Black, 2)
                g.DrawRectangle(Pn, Rect)
            End Using
            Dim Col As Color = OpacityColor(Color.Black, 20)
            Dim Rf As New System.Drawing.RectangleF(Rect.X, Rect.Y, Rect.Width, Rect.Height)
            Using Fnt As New Font("Arial", 14, FontStyle.Bold), Br As New SolidBrush(Col)
                g.DrawString("Cadre de la page", Fnt, Br, Rf, SF)
            End Using
            SF.Dispose()

            Dim RectP As RectangleF = mPDoc.DefaultPageSettings.PrintableArea

            B.DrawRectangle(g, RectImg)
        Else
            Dim RapportCadre As Double = GetRapportCadre()
            For i As Integer = 1 To MyBMPCalques.GetNbImages(mCarte.GetWidth, mCarte.GetHeight, X.Text, Y.Text)

                Dim RectImage As Rectangle = MyBMPCalques.GetBoundsImage(i, mCarte.GetWidth, mCarte.GetHeight, X.Text, Y.Text)
                ' Page bounds come in map units and are divided by the frame ratio to land on the
                ' preview.
                Dim RectImage2 As New Rectangle(RectImage.X / RapportCadre, RectImage.Y / RapportCadre, RectImage.Width / RapportCadre, RectImage.Height / RapportCadre)

                B.DrawRectangle(g, RectImage2)

                Dim FontSize As Single = 20
                Dim SD As SizeF
                Using Fnt As New Font("Arial", FontSize, FontStyle.Bold)
                    SD = g.MeasureString("Page " & i.ToString, Fnt)
                End Using
                ' The label font shrinks one point at a time until "Page n" fits its tile, but
                ' never below 4 points; a 40-pixel-wide tile whose label measures 80 pixels at 20
                ' points keeps shrinking until the label fits.
                While FontSize > 4 And (SD.Width > RectImage2.Width Or SD.Height > RectImage2.Height)
                    FontSize -= 1

                    Using Fnt As New Font("Arial", FontSize, FontStyle.Bold)
                        SD = g.MeasureString("Page " & i.ToString, Fnt)
                    End Using
                End While


                Using Fnt As New Font("Arial", FontSize, FontStyle.Bold), Br As New SolidBrush(SELRAZO.Utilities.Dessin.MyColor.OpacityColor(Color.Gray, 50))
                    ' Centres the measured label in the tile.
                    g.DrawString("Page " & i.ToString, Fnt, Br, RectImage2.X + (RectImage2.Width / 2) - SD.Width / 2, RectImage2.Y + (RectImage2.Height / 2) - SD.Height / 2)
                End Using
            Next
        End If
    End Sub

    ''' <summary>
    ''' Outlines the printed map area in blue with a "Carte" caption at the top, only in fit-to-page
    ''' mode.
    ''' </summary>
    Private Sub DrawCarte(ByVal g As Graphics)
        If mPrint.IsPage Then
            Dim RectImg As Rectangle = GetRectangleMarge()
            g.DrawRectangle(New Pen(Color.Blue, 1), RectImg)
            Dim RF As RectangleF
            Dim SF As New StringFormat
            SF.Alignment = StringAlignment.Center
            SF.LineAlignment = StringAlignment.Near
            RF = New RectangleF(RectImg.X, RectImg.Y, RectImg.Width, RectImg.Height)
            Dim Col As Color = OpacityColor(Color.Blue, 20)
            g.DrawString("Carte", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(Col), RF, SF)
            SF.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Draws nine drag handles at the corners, the edge midpoints and the centre of the margin
    ''' rectangle, in the same positions IsOnBorder tests.
    ''' </summary>
    Private Sub DrawPoignees(ByVal g As Graphics)
        If mPrint.IsPage Then
            Dim RectImg As Rectangle = GetRectangleMarge()

            Dim Pt1 As New Point(RectImg.X, RectImg.Y)
            Dim Pt2 As New Point(RectImg.X + RectImg.Width, RectImg.Y)
            Dim Pt3 As New Point(RectImg.X, RectImg.Y + RectImg.Height)
            Dim Pt4 As New Point(RectImg.X + RectImg.Width, RectImg.Y + RectImg.Height)


            Dim Pt21 As New Point(RectImg.X + RectImg.Width / 2, RectImg.Y)
            Dim Pt22 As New Point(RectImg.X, RectImg.Y + RectImg.Height / 2)
            Dim Pt23 As New Point(RectImg.X + RectImg.Width, RectImg.Y + RectImg.Height / 2)
            Dim Pt24 As New Point(RectImg.X + RectImg.Width / 2, RectImg.Y + RectImg.Height)
            Dim Pt25 As New Point(RectImg.X + RectImg.Width / 2, RectImg.Y + RectImg.Height / 2)

            ' Handles are drawn as 4 x 4 squares, while IsOnBorder accepts points within 4 pixels,
            ' so the hit area is larger than the drawn mark.
            DrawCoin(g, RectFromCoin(Pt1, 2))
            DrawCoin(g, RectFromCoin(Pt2, 2))
            DrawCoin(g, RectFromCoin(Pt3, 2))
            DrawCoin(g, RectFromCoin(Pt4, 2))

            DrawCoin(g, RectFromCoin(Pt21, 2))
            DrawCoin(g, RectFromCoin(Pt22, 2))
            DrawCoin(g, RectFromCoin(Pt23, 2))
            DrawCoin(g, RectFromCoin(Pt24, 2))
            DrawCoin(g, RectFromCoin(Pt25, 2))

        End If

    End Sub


    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle)
        g.DrawRectangle(New Pen(Color.LightCoral, 2), R)

    End Sub

#End Region

#Region "Déplacement de bord"

    ''' <summary>
    ''' The test mMode &lt;= Milieu in P_MouseMove depends on the nine handle modes being declared
    ''' first, in this order; adding a member before Milieu changes which modes move the margins.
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
    Public Enum OrientePage
        Portrait
        Paysage
    End Enum
    ''' <summary>
    ''' Handle under the pointer, with NullePart when there is none; the first nine names match
    ''' ModeDeplacement.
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

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        ' Handles exist only in fit-to-page mode, and tiled mode ignores the pointer. As the preview
        ' is drawn, they are measured only on numeric margins.
        If Not mPrint.IsPage OrElse Not IsValidSansMessage() Then Exit Sub
        ' With no button pressed, the cursor shows the resize direction of the handle under the
        ' pointer.
        If e.Button = Windows.Forms.MouseButtons.None And mPrint.IsPage Then

            'Coin uniquement pour les tailles.
            Dim Rect As Rectangle = GetRectangleMarge()
            Dim Bord As TypeDeBord = IsOnBorder(Rect, e.X, e.Y)
            If Bord = TypeDeBord.NullePart Then
                P.Cursor = Cursors.Default
            ElseIf Bord = TypeDeBord.CoinBasDroit Or Bord = TypeDeBord.CoinHautGauche Then
                P.Cursor = Cursors.SizeNWSE
            ElseIf Bord = TypeDeBord.CoinBasGauche Or Bord = TypeDeBord.CoinHautDroit Then
                P.Cursor = Cursors.SizeNESW
            ElseIf Bord = TypeDeBord.MilieuBas Or Bord = TypeDeBord.MilieuHaut Then
                P.Cursor = Cursors.SizeNS
            ElseIf Bord = TypeDeBord.MilieuDroit Or Bord = TypeDeBord.MilieuGauche Then
                P.Cursor = Cursors.SizeWE
            ElseIf Bord = TypeDeBord.Milieu Then
                P.Cursor = Cursors.SizeAll
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left And mPrint.IsPage Then
            If Not mMode = ModeDeplacement.Normal And mMode <= ModeDeplacement.Milieu Then
                DeplacementCoinEnCours(e.X, e.Y)
                DimChanged(Nothing, Nothing)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Ends a drag: the mode and RapportFixe are reset only when the release is over a handle,
    ''' while the drag flag is always cleared and the outline bitmap rebuilt.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If Not mPrint.IsPage OrElse Not IsValidSansMessage() Then Exit Sub
        'Coin uniquement pour les tailles.
        Dim Rect As Rectangle = GetRectangleMarge()

        Dim Bord As TypeDeBord = IsOnBorder(Rect, e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Left And Not Bord = TypeDeBord.NullePart Then
            mMode = ModeDeplacement.Normal
            RapportFixe = 1
        End If
        IsDeplacement = False
        SetCarteContours()
        P.Invalidate()
    End Sub

#End Region

    ''' <summary>
    ''' Shows a message when any margin box is not numeric; used by the validate buttons.
    ''' </summary>
    Public Function IsValid() As Boolean

        If (IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ","))) Then
            Dim DX As Integer = XC.Text.Replace(".", ",")
            Dim DY As Integer = YC.Text.Replace(".", ",")
            Dim DW As Integer = WC.Text.Replace(".", ",")
            Dim DH As Integer = HC.Text.Replace(".", ",")
            Return True
        Else
            MsgBox("Les dimensions doivent être numériques", MsgBoxStyle.Information, "Mise en page de l'impression")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same test as IsValid without the message box, since it runs on every paint, mouse move and
    ''' margin edit.
    ''' </summary>
    Public Function IsValidSansMessage() As Boolean
        If (IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ","))) Then
            Dim DX As Integer = XC.Text.Replace(".", ",")
            Dim DY As Integer = YC.Text.Replace(".", ",")
            Dim DW As Integer = WC.Text.Replace(".", ",")
            Dim DH As Integer = HC.Text.Replace(".", ",")
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Turns the pointer position in preview pixels into margin values in paper units while a
    ''' handle is dragged.
    ''' </summary>
    Private Function DeplacementCoinEnCours(ByVal x As Integer, ByVal y As Integer)

        'Startrapport : le ratio correspondant à 100% 
        'Current ratio : le ratio par rapport au cadre (30),  ou à la carte ( 100%)
        Dim currentRatioCadre As Double = GetRapportCadre()
        Dim currentrapport As Double = GetRapport()

        Dim Rect As Rectangle = GetRectangleMarge()
        Dim RectCadre As Rectangle = GetRectangleCadre()

        ' The lock is raised only after the ratios are read, since they return RapportFixe while
        ' it is set; it also keeps each box change from reaching DimChanged before all are
        ' written.
        LockTextChanged = True
        Select Case mMode
            ' Left and top margins are the pointer's distance from the frame's left or top edge;
            ' right and bottom are its distance from the far edge. Example: ratio 2.34, frame
            ' width 353, x = 300 gives a right margin of Int(826.02 - 702) = 124.
            Case ModeDeplacement.CoinBasDroit
                WC.Text = Int((RectCadre.Width * currentrapport) - (x * currentrapport))
                HC.Text = Int((RectCadre.Height * currentrapport) - (y * currentrapport))
            Case ModeDeplacement.CoinBasGauche
                XC.Text = Int(x * currentrapport)
                HC.Text = Int((RectCadre.Height * currentrapport) - (y * currentrapport))
            Case ModeDeplacement.CoinHautDroit
                WC.Text = Int((RectCadre.Width * currentrapport) - (x * currentrapport))
                YC.Text = Int(y * currentrapport)
            Case ModeDeplacement.CoinHautGauche
                XC.Text = Int(x * currentrapport)
                YC.Text = Int(y * currentrapport)
            Case ModeDeplacement.MilieuBas : HC.Text = Int((RectCadre.Height * currentrapport) - (y * currentrapport))
            Case ModeDeplacement.MilieuDroit : WC.Text = Int((RectCadre.Width * currentrapport) - (x * currentrapport))
            Case ModeDeplacement.MilieuGauche : XC.Text = Int(x * currentrapport)
            Case ModeDeplacement.MilieuHaut : YC.Text = Int(y * currentrapport)
            ' Dragging the centre moves the whole margin rectangle: the pointer's offset from the
            ' rectangle's centre, in paper units, is added to the left and top margins and taken
            ' from the right and bottom, so the printed area keeps its size.
            Case ModeDeplacement.Milieu
                Dim DY As Double = y - (Rect.Y + Rect.Height / 2)
                Dim Dx As Double = x - (Rect.X + Rect.Width / 2)
                DY = DY * currentrapport
                Dx = Dx * currentrapport

                Dim Yi As Double = (Rect.X * currentrapport)

                Dim XI As Double = (Rect.Y * currentrapport)

                Dim WI As Double = ((RectCadre.Width - Rect.Right) * currentrapport)
                Dim HI As Double = ((RectCadre.Height - Rect.Bottom) * currentrapport)
                YC.Text = Int((Rect.Y * currentrapport) + DY)
                XC.Text = Int((Rect.X * currentrapport) + Dx)
                WC.Text = Int(((RectCadre.Width - Rect.Right) * currentrapport) - Dx)
                HC.Text = Int(((RectCadre.Height - Rect.Bottom) * currentrapport) - DY)


        End Select

        LockTextChanged = False


    End Function

#Region "Outils"
    ''' <summary>
    ''' Returns the first handle whose hit square contains the point, testing corners, then edge
    ''' midpoints, then the centre; on a very small rectangle the corners therefore win.
    ''' </summary>
    Private Function IsOnBorder(ByVal R As Rectangle, ByVal x As Integer, ByVal y As Integer) As TypeDeBord
        Dim Pt As New Point(x, y)
        Dim Pt1 As New Point(R.X, R.Y)
        Dim Pt2 As New Point(R.X + R.Width, R.Y)
        Dim Pt3 As New Point(R.X, R.Y + R.Height)
        Dim Pt4 As New Point(R.X + R.Width, R.Y + R.Height)


        Dim Pt21 As New Point(R.X + R.Width / 2, R.Y)
        Dim Pt22 As New Point(R.X, R.Y + R.Height / 2)
        Dim Pt23 As New Point(R.X + R.Width, R.Y + R.Height / 2)
        Dim Pt24 As New Point(R.X + R.Width / 2, R.Y + R.Height)
        Dim Pt25 As New Point(R.X + R.Width / 2, R.Y + R.Height / 2)
        If IsOnCoin(Pt1, Pt, 4) Then
            Return TypeDeBord.CoinHautGauche
        ElseIf IsOnCoin(Pt2, Pt, 4) Then
            Return TypeDeBord.CoinHautDroit
        ElseIf IsOnCoin(Pt3, Pt, 4) Then
            Return TypeDeBord.CoinBasGauche
        ElseIf IsOnCoin(Pt4, Pt, 4) Then
            Return TypeDeBord.CoinBasDroit
        ElseIf IsOnCoin(Pt21, Pt, 4) Then
            Return TypeDeBord.MilieuHaut
        ElseIf IsOnCoin(Pt22, Pt, 4) Then
            Return TypeDeBord.MilieuGauche
        ElseIf IsOnCoin(Pt23, Pt, 4) Then
            Return TypeDeBord.MilieuDroit
        ElseIf IsOnCoin(Pt24, Pt, 4) Then
            Return TypeDeBord.MilieuBas
        ElseIf IsOnCoin(Pt25, Pt, 4) Then
            Return TypeDeBord.Milieu
        End If
        Return TypeDeBord.NullePart
    End Function
    ''' <summary>
    ''' True when the point lies strictly inside the square of half-side Rayon around PtCoin; points
    ''' on its edge do not count, and Nothing converts to False.
    ''' </summary>
    Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim Recte As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If PtSouris.X > Recte.X And PtSouris.Y > Recte.Y And PtSouris.X < Recte.X + Recte.Width And PtSouris.Y < Recte.Y + Recte.Height Then
            Return True
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Square of half-side Rayon centred on PtCoin, used to draw a handle.
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Dim Recte As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return Recte

    End Function
#End Region

End Class
End Namespace
