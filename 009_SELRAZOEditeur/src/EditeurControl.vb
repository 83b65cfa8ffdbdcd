' Displays a program text one screenful at a time: the full set of lines lives in mMat, and only
' the rows chosen by the scrollbar VS are rendered into the RichTextBox RT beside a line-number
' gutter drawn into a cached bitmap. A scroll, a wheel step or OuvrePGM changes VS.Value,
' ValueChanged calls GestionDuVS, and that calls ReDrawALL, which calls SetVisibleLignes to
' rebuild and colour the visible text. mMat and mClasseEditeur are created only in the Load
' handler, so that event must run before any method that uses them. Printing keeps its page
' position in the _iCurr fields, and drag-and-drop either opens a dropped .MAT file or moves text
' inside RT.
Imports System.Drawing
Imports Selrazo.Config
Partial Public Class EditeurControl
    Inherits System.Windows.Forms.UserControl

    'PRIVEE :
    Private mFont As Font
    Private mPath As String
    Private mFile As String
    Private mPoint As Point
    Private mPointEnCours As Point
    'Variable Privée mise à disposition des classes pour optimiser le chargement
    Dim mBMPNumber As Bitmap
    ''' <summary>
    ''' Editor section of the global configuration, supplying the colours, fonts and the numbering
    ''' flag used for drawing.
    ''' </summary>
    Dim EConf As Config.Configuration.Editeur = Selrazo.Config.Déclarations.CONFIG.EDITEUR
    ''' <summary>
    ''' Holds every line of the loaded program, while RT only shows the visible slice; it is Nothing
    ''' until Load, which Num_Paint checks for.
    ''' </summary>
    Friend mMat As MyMat

    'PUBLIQUE :

    Public Event submit()
    Public Event PathFileChanged(ByVal Path As String, ByVal File As String)
    Public Event MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event GotFocusText(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MyTextChanged()

#Region "Gestion du texte par les touches"
    ''' <summary>
    ''' True while the scrollbar thumb is being dragged, so that ValueChanged skips redrawing on
    ''' every intermediate value.
    ''' </summary>
    Private IsVSLocked As Boolean = False
    ''' <summary>
    ''' When True, GestionDuVS returns without redrawing.
    ''' </summary>
    Private LockGestionVS As Boolean = False
    ''' <summary>
    ''' Counts T1 ticks since the last thumb-track event; Label1 is hidden once it reaches 200.
    ''' </summary>
    Dim mTick As Integer = 0

#End Region
    Public Sub New()
        InitializeComponent()

        ' permet de charger une ImageList dans le IL.
        IL.Images.Clear()
        ' Puts a single 48x16 symbol image at index 0 of IL, which Load then assigns as the small
        ' image list of mToolLV.
        IL.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Add", True, New RectangleF(0, 0, 48, 16)))
    End Sub

    Public WithEvents mClasseEditeur As ClasseEDITEURNew
    Dim WithEvents mTimer As New Timer

    ''' <summary>
    ''' Visible range in editor line numbers, refreshed by SetVisibleLignes from VS.Value.
    ''' </summary>
    Friend mLigneDebVisible As Integer = 1
    Friend mLigneFinVisible As Integer = -1
    ''' <summary>
    ''' Selected range whose gutter numbers are drawn in bold; the value -1 for both matches no line
    ''' from 0 upward.
    ''' </summary>
    Friend mLigneDebSelected As Integer = -1
    Friend mLigneFinSelected As Integer = -1

    ''' <summary>
    ''' Start and length of the dragged text in RT; RT_DragDrop deletes this range before inserting
    ''' at the drop point.
    ''' </summary>
    Private TempStart As Integer
    Private TempLength As Integer
#Region "Variables privées pour l'imression du texte"
    ''' <summary>
    ''' Paging state for PDoc_PrintPage, reset by ApercuImprimerPGM and ImprimerPGM before each job.
    ''' </summary>
    Private _iCurrPage As Integer
    Private _iCurrLine As Integer
    Private _iCurrChar As Integer
    Private _sTextToPrint As String
#End Region
    ''' <summary>
    ''' Links the editing helper to this control and to RT, and gives its tool list the image list
    ''' filled in New.
    ''' </summary>
    Private Sub EditeurControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mMat = New MyMat(Me)
        mClasseEditeur = New ClasseEDITEURNew
        mClasseEditeur.Editeur = Me
        mClasseEditeur.RTF = RT
        mClasseEditeur.mToolLV.SmallImageList = Me.IL
    End Sub
    ''' <summary>
    ''' Rebuilds the gutter bitmap at the control's full height, refreshes the visible text, then
    ''' draws one 15-pixel row per line number. At a height of 300, NBLigneVisible is 20 and the
    ''' loop draws 21 rows, so the last row lies below the bitmap. Num.Invalidate sits outside the
    ''' size check, so the gutter repaints even when nothing was rebuilt.
    ''' </summary>
    Public Sub ReDrawALL()
        If Me.Height > 0 And Me.Width > 0 Then

            ' Frees the previous bitmap before replacing it, because each redraw allocates a new
            ' one.
            If Not mBMPNumber Is Nothing Then mBMPNumber.Dispose()
            mBMPNumber = New Bitmap(Num.Width, Me.Height)
            Dim G As Graphics = Graphics.FromImage(mBMPNumber)
            Dim c1 As Color = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
            Dim c2 As Color = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
            Dim RectFond As New RectangleF(0, 0, Num.Width, Me.Height)
            Dim lgb As New Drawing2D.LinearGradientBrush(RectFond, c1, c2, Drawing2D.LinearGradientMode.Vertical)
            G.FillRectangle(lgb, RectFond)
            lgb.Dispose()

            Dim BackColorN As New SolidBrush(EConf.mNumBack)
            Dim ForeColorN As New SolidBrush(EConf.mNumNormal)
            Dim ForeColorS As New SolidBrush(EConf.mNumSel)
            Dim F As Font

            Dim SF As New StringFormat
            SF.Alignment = StringAlignment.Far
            'Màj de mLigneDebVisible et mLigneFinVisible
            SetVisibleLignes()
            Dim Y As Integer = 0
            ' Math.Ceiling rounds partial rows up, so a height of 310 gives 21 rows.
            Dim NBLigneVisible As Integer = Math.Ceiling(Me.Height / 15)
            For i As Integer = VS.Value To VS.Value + NBLigneVisible
                Dim strCode As String = ""
                If EConf.IsNumber Then
                    Dim Rect As New RectangleF(0, Y, 40, 15)
                    G.FillRectangle(BackColorN, Rect)
                    If i >= mLigneDebSelected And i <= mLigneFinSelected Then
                        'Dessine le N°
                        If F Is Nothing Then F = New Font(EConf.Font.FontFamily, EConf.Font.Size, FontStyle.Bold)
                        G.DrawString(Format(i, "# ##0"), F, ForeColorS, Rect, SF)
                    Else
                        G.DrawString(Format(i, "# ##0"), EConf.mFont, ForeColorN, Rect, SF)
                    End If
                End If
                Y += 15
            Next
            If BackColorN IsNot Nothing Then BackColorN.Dispose()
            If ForeColorN IsNot Nothing Then ForeColorN.Dispose()
            If ForeColorS IsNot Nothing Then ForeColorS.Dispose()
            If F IsNot Nothing Then F.Dispose()
            G.Dispose()
        End If
        Num.Invalidate()
    End Sub
    ''' <summary>
    ''' Works out which editor lines are visible and joins their text with vbLf. It colours that
    ''' text in an off-screen RichTextBox and copies the result into RT with one Rtf assignment. T1
    ''' and T2 map the first and last editor line to mMat.mLignes indexes, and that range drives the
    ''' colouring. The local T1 hides the timer field of the same name within this method.
    ''' </summary>
    Private Sub SetVisibleLignes()
        Dim T1 As Integer
        Dim T2 As Integer
        Dim NBLigneVisible As Integer = Math.Ceiling(Me.Height / 15)
        mLigneDebVisible = VS.Value
        ' The end is clamped to mMat.N so that scrolling near the bottom does not ask for lines
        ' past the last one.
        mLigneFinVisible = Math.Min(VS.Value + NBLigneVisible, mMat.N)
        Dim StrALL As String = ""
        Dim Indexes As New Index.MyRowIDArray
        Dim LastLenght As Integer = 0
        T1 = mMat.mLignes.GetNumLigneFromEditeur(mLigneDebVisible)
        T2 = mMat.mLignes.GetNumLigneFromEditeur(mLigneFinVisible)

        For k As Integer = T1 To T2
            Indexes.Add(k)
        Next
        'Gère l'affichage dans l'objet richtextbox.
        For j As Integer = mLigneDebVisible To mLigneFinVisible
            StrALL = StrALL & mMat.RecupLigne(j)

            If j < mLigneFinVisible Then
                StrALL = StrALL & vbLf
            End If
        Next
        Dim RT2 As New RichTextBox
        RT2.BackColor = EConf.mBackColor
        RT2.Text = StrALL
        RT2.SelectAll()
        Dim FontRT2 As New Font(EConf.Font, EConf.NORMALE.Style)
        RT2.Font = FontRT2
        RT2.ForeColor = EConf.NORMALE.Couleur
        RT2.SelectionStart = 0
        RT2.SelectionLength = 0
        Dim CounterLength As Integer = 0
        For k As Integer = 0 To Indexes.Count - 1
            Dim L As MyMatLigne = mMat.mLignes.Item(Indexes(k))
            If L IsNot Nothing Then
                If k = 0 Then
                    ' For the first row, Buf(0) is the joined text up to its first ';'. LastLenght
                    ' is how much longer the stored line is than that part: a stored "A=1;"
                    ' against "A=1" gives 1. SelStartTemp, SelDeb plus that difference, then
                    ' splits mMat.FullText into the text before and after the visible block.
                    Dim Buf() As String = StrALL.Split(";"c)
                    L.TexteLigneTemp = Buf(0)
                    LastLenght = L.TexteLigne.Length - Buf(0).Length
                    CounterLength = L.SelDeb
                    mClasseEditeur.SelStartTemp = CounterLength + LastLenght
                    mClasseEditeur.TexteBefore = ""
                    If mClasseEditeur.SelStartTemp > 0 Then mClasseEditeur.TexteBefore = mMat.FullText.Substring(0, mClasseEditeur.SelStartTemp)
                    mClasseEditeur.TexteAfter = ""
                    If mMat.FullText <> "" Then
                        ' TexteAfter stays empty when the visible block reaches the end of
                        ' FullText, which avoids a Substring past the end.
                        If mClasseEditeur.SelStartTemp + StrALL.Length < mMat.FullText.Length Then
                            mClasseEditeur.TexteAfter = mMat.FullText.Substring(mClasseEditeur.SelStartTemp + StrALL.Length)
                        End If
                    End If
                    L.SelDebRT2 = 0
                Else
                    L.TexteLigneTemp = L.TexteLigne
                    ' Offset of this line inside RT2, taken relative to the first line:
                    ' CounterLength 100, LastLenght 0, SelDeb 110 and k 2 give 12.
                    L.SelDebRT2 = L.SelDeb - LastLenght - CounterLength + k

                End If
                ' Each line gets its RT2 offset and row index in order, just before Colorier
                ' applies its colours to RT2.
                mMat.mLignes.LookWhereAreWe(L.SelDebRT2, Indexes.Item(k))
                L.Colorier(RT2)
            End If
        Next

        'Utilisation d'un RichTextBox Temporaire pour afficher !
        RT.BackColor = EConf.mBackColor
        ' Copying the finished RTF in one assignment replaces RT's content, so RT is not restyled
        ' piece by piece.
        RT.Rtf = RT2.Rtf
        RT2.Dispose()
        FontRT2.Dispose()
    End Sub
    Public Sub RecolorieTout()

    End Sub
    Public Sub RecolorierSelection()
        ReDrawALL()
    End Sub
    ''' <summary>
    ''' Clears the display and the stored file name and folder. mMat keeps its lines, so the next
    ''' ReDrawALL draws them back into RT.
    ''' </summary>
    Public Sub EffacerTout()
        RT.Text = ""
        mFile = "" : mPath = ""
    End Sub
    Public Sub OuvrePGM(ByVal Path As String)
        PathEtFile(Path)
        mMat.FichierSource = Path
        If mMat.N > 0 Then
            VS.Maximum = mMat.N
            Dim NumLigneMaxi As Integer = Math.Ceiling(Me.Height / 15) - 5
            VS.LargeChange = 10
            VS.Value = 1
            ReDrawALL()
        End If
        Me.Parent.BringToFront()
    End Sub

    ''' <summary>
    ''' Splits a full path into its file name and its directory, which Path() and File() return.
    ''' </summary>
    Private Sub PathEtFile(ByVal Chemin As String)
        mFile = System.IO.Path.GetFileName(Chemin)
        mPath = System.IO.Path.GetDirectoryName(Chemin)
    End Sub
    Public Function Path() As String
        Return mPath
    End Function
    Public Function File() As String
        Return mFile
    End Function
    Public Sub SaveFile(ByVal Path As String)
        PathEtFile(Path)
    End Sub
    Public Sub SaveFile()
    End Sub
    ''' <summary>
    ''' Empty text is ignored; otherwise the same string goes to RT and to mMat, so the two stay in
    ''' step.
    ''' </summary>
    Public Sub AjoutePGMText(ByVal StrCode As String)
        If StrCode = "" Then Exit Sub
        RT.AppendText(StrCode)
        mMat.AddRows(StrCode)
    End Sub
    Public Function SelectedText() As String
        SelectedText = ""
    End Function
    ''' <summary>
    ''' Only copies the cached bitmap; nothing is drawn before Load or before the first ReDrawALL.
    ''' </summary>
    Private Sub Num_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Num.Paint
        If mMat Is Nothing Then Exit Sub
        If Me.Height > 0 And Me.Width > 0 Then
            If mBMPNumber Is Nothing Then Exit Sub
            e.Graphics.DrawImage(mBMPNumber, 0, 0)
        End If

    End Sub
    ''' <summary>
    ''' The gutter repaints only when the caret moves without a selection.
    ''' </summary>
    Private Sub RT_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RT.SelectionChanged
        If RT.SelectionLength > 0 Then
            Exit Sub
        End If
        Num.Invalidate()
    End Sub

    Private Sub EditeurControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

    ''' <summary>
    ''' Shows the current line in Label1, then redraws unless a thumb drag holds the lock.
    ''' </summary>
    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        If IsVSLocked Then Exit Sub
        Label1.Text = Format(CDbl(VS.Value), "#,##0")
        GestionDuVS()
    End Sub

    ''' <summary>
    ''' While the thumb is dragged, redrawing is locked and Label1 shows the line number at the
    ''' mouse, 80 pixels left of the scrollbar. The font is replaced only when it differs, which
    ''' avoids a new Font on every event. At EndScroll the lock is released and ValueChanged is
    ''' called directly, so the view redraws once at the final position.
    ''' </summary>
    Private Sub VS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll
        If e.Type = ScrollEventType.ThumbTrack Then
            IsVSLocked = True
            mTick = 0
            T1.Start()
            Dim P As Point = VS.PointToClient(MousePosition)
            If Label1.Font.Name <> "Arial" OrElse Label1.Font.Size <> 9 OrElse Not Label1.Font.Bold Then Label1.Font = New System.Drawing.Font("Arial", 9, FontStyle.Bold)
            Label1.Left = VS.Left - 80
            Label1.Top = P.Y
            Label1.Width = 60
            Label1.Text = Format(e.NewValue, "#,##0")
            Label1.Visible = True
        ElseIf e.Type = ScrollEventType.EndScroll Then
            IsVSLocked = False
            VS_ValueChanged(sender, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' A wheel delta beyond 500 in size scrolls 5 lines and a smaller one scrolls 1. The guards
    ''' keep Value within range: with Maximum 100, Value 96 is not stepped by 5, but 95 goes to 100.
    ''' </summary>
    Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RT.MouseWheel
        If e.Delta < 0 Then
            If e.Delta < -500 Then
                If VS.Value < VS.Maximum - 4 Then
                    VS.Value += 5
                End If
            Else
                If VS.Value < VS.Maximum Then
                    VS.Value += 1
                End If
            End If
        ElseIf e.Delta > 0 Then
            If e.Delta > 500 Then
                If VS.Value > VS.Minimum + 4 Then
                    VS.Value -= 5
                End If
            Else
                If VS.Value > VS.Minimum Then
                    VS.Value -= 1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Focuses RT when the mouse enters, so wheel events reach it without a click.
    ''' </summary>
    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RT.MouseEnter
        RT.Focus()
    End Sub

    ''' <summary>
    ''' Hides the line-number label 200 ticks after the last thumb movement.
    ''' </summary>
    Private Sub T1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
        mTick += 1
        If mTick >= 200 Then
            Label1.Visible = False
        End If
    End Sub
    Private Sub GestionDuVS()
        If LockGestionVS Then Exit Sub
        ReDrawALL()
    End Sub
    ''' <summary>
    ''' Setting Value raises ValueChanged, which redraws through GestionDuVS unless the view is
    ''' locked.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
        VS.Value = Numligne
    End Sub

#Region "IMPRESSION"
    ''' <summary>
    ''' Resets the paging state and opens the preview dialog, which runs PDoc's page events.
    ''' </summary>
    Public Sub ApercuImprimerPGM()

        Me._iCurrChar = 0
        Me._iCurrLine = 0
        Me._iCurrPage = 0
        Me._sTextToPrint = Me.RT.Text
        Me.PPrev.ShowDialog()

    End Sub
    Public Sub ImprimerPGM()
        Me._iCurrChar = 0
        Me._iCurrLine = 0
        Me._iCurrPage = 0
        Me._sTextToPrint = Me.RT.Text
        Me.PDoc.Print()
    End Sub
    Public Sub ConfigImprimerPGM()
        Me.PSetup.ShowDialog()
    End Sub
    ''' <summary>
    ''' Takes the text after _iCurrChar and trims the margin height to whole lines: 900 units at 18
    ''' per line gives 50 lines. MeasureString then reports how many characters and lines fit. If
    ''' some text is left, another page is requested and the offsets move forward. Otherwise
    ''' everything resets, so the next job starts at the beginning.
    ''' </summary>
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        'Déclaration des variables

        Dim RectPrintingArea As RectangleF
        'Variable utilisée pour le formatage de la page pour l'impression
        Dim FMT As StringFormat = New StringFormat()
        Dim iHeightOfOneLine As Single
        'Variables utilisées pour le formatage dans la zone d'impression
        Dim iNumberOfLineInPrintingArea As Integer
        Dim iNumberOfCharPrinted As Integer = 0
        Dim iNumberOfLinesPrinted As Integer = 0
        'récupère la hauteur d'une lige
        iHeightOfOneLine = Me.RT.Font.GetHeight(e.Graphics)
        'recupère la portion de texte pas encore imprimé
        Me._sTextToPrint = Me.RT.Text.Substring(Me._iCurrChar)


        'Défini le zone rectangulaire d'impression
        RectPrintingArea = New RectangleF
        RectPrintingArea.X = e.MarginBounds.X
        RectPrintingArea.Y = e.MarginBounds.Y
        RectPrintingArea.Width = e.MarginBounds.Width
        RectPrintingArea.Height = e.MarginBounds.Height
        iNumberOfLineInPrintingArea = CType((RectPrintingArea.Height / iHeightOfOneLine), Integer)
        RectPrintingArea.Height = iNumberOfLineInPrintingArea * iHeightOfOneLine

        FMT = New StringFormat()
        FMT.Trimming = StringTrimming.Word
        '--------------------------------------------------------------------------------------------
        '***
        '******* Détermine le nombre de caractères à imprimer
        '***
        '--------------------------------------------------------------------------------------------
        'Permet de déterminer le nombre de caractères que l'on peut afficher dans la zone d'impression (rectangle)
        'Utilisation du nombre de caractère dans la zone d'impression
        'Utilisation du nombre de lignes dans la zone d'impression
        e.Graphics.MeasureString(Me._sTextToPrint, Me.RT.Font, RectPrintingArea.Size, FMT, iNumberOfCharPrinted, iNumberOfLinesPrinted)

        'Teste si le bloc en cours des caractères est remplie par le message
        If (iNumberOfCharPrinted < Me._sTextToPrint.Length) Then

            e.HasMorePages = True
            Me._iCurrPage += 1
            Me._iCurrLine += iNumberOfLinesPrinted
            Me._iCurrChar += iNumberOfCharPrinted
            Me._sTextToPrint = Me.RT.Text.Substring(Me._iCurrChar)

        Else

            Me._iCurrPage = 0
            Me._iCurrLine = 0
            Me._iCurrChar = 0
            Me._sTextToPrint = Me.RT.Text

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Text dragged from RT itself is accepted as a move, text from elsewhere as a copy, and any
    ''' other data is refused.
    ''' </summary>
    Private Sub RT_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragEnter
        'GESTION DU DROP INTRA ET EXTRA CONTROL
        If sender IsNot RT Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.Copy 'Autorise copy
            Else
                e.Effect = DragDropEffects.None  'Interdit drop
            End If
        ElseIf sender Is RT Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.Move 'Autorise déplacement
            Else
                e.Effect = DragDropEffects.None  'Interdit drop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves the effect chosen in DragEnter unchanged.
    ''' </summary>
    Private Sub RT_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragOver
        'GESTION DU DROP INTRA CONTROL
        If sender Is RT Then
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Exit Sub
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' A dropped string naming an existing .MAT file, in any letter case, is opened as a program.
    ''' Any other text is moved to the caret position, using the RTF form when one is present. A
    ''' trailing CRLF is stripped from the plain text.
    ''' </summary>
    Private Sub RT_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles RT.DragDrop
        'GESTION DU DROP INTRA CONTROL
        Dim StrPath As String = e.Data.GetData("System.String", True).ToString
        'GESTION DU DROP INTRA ET EXTRA CONTROL
        If StrPath.ToUpper.EndsWith(".MAT") AndAlso IO.File.Exists(StrPath) Then
            If StrPath.ToUpper.EndsWith(".MAT") Then
                OuvrePGM(StrPath)
            End If
        Else
            If e.Data.GetDataPresent(DataFormats.Text) Then
                Dim posX As Integer = Nothing
                Dim StrText As String = Nothing
                If e.Data.GetDataPresent(DataFormats.Rtf) Then StrText = e.Data.GetData(DataFormats.Rtf).ToString
                Dim Spc As String = e.Data.GetData(DataFormats.Text).ToString
                If Spc.EndsWith(vbNewLine) Then Spc = Spc.Remove(Spc.Length - 2, 2)

                'Utile pour toutes les tentatives de déplacement ou droppage d'une selction !
                posX = RT.SelectionStart

                ' Deleting the source range first shifts later text left, so a drop after it moves
                ' back by TempLength. With TempStart 10, TempLength 5 and a drop at 20, the text
                ' is inserted at 15. A drop inside the range changes nothing.
                If posX > (TempStart + TempLength) Then
                    'PAS DE PROBLEME localisé APRES la SelectionLength
                    RT.SelectionStart = TempStart
                    RT.SelectionLength = TempLength
                    RT.SelectedText = ""
                    posX = posX - TempLength
                    RT.SelectionStart = posX
                    RT.SelectionLength = 0
                    If StrText IsNot Nothing Then RT.SelectedRtf = StrText Else RT.SelectedText = Spc

                ElseIf posX < TempStart Then
                    'PAS DE PROBLEME INFERIEUR à la SelectionStart
                    RT.SelectionStart = TempStart
                    RT.SelectionLength = TempLength
                    RT.SelectedText = ""
                    RT.SelectionStart = posX
                    RT.SelectionLength = 0
                    If StrText IsNot Nothing Then RT.SelectedRtf = StrText Else RT.SelectedText = Spc
                End If

                RT.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts a move drag carrying two spaces; the handlers below forward helper events as this
    ''' control's public events.
    ''' </summary>
    Private Sub mClasseEditeur_DoDragDrop()
        Me.DoDragDrop("  ", DragDropEffects.Move)
    End Sub
    Private Sub mClasseEditeur_Submit()
        RaiseEvent submit()
    End Sub
    Private Sub mClasseEditeur_MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MyMouseUp(sender, e)
    End Sub
    Private Sub RT_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent GotFocusText(sender, e)
    End Sub
    Private Sub mClasseEditeur_TextChanged()
        RaiseEvent MyTextChanged()
    End Sub
    Public Sub ShowObjets()

    End Sub
    Public Sub CacheFenetres()

    End Sub
    Public Sub AfficheFenetres()

    End Sub

    ''' <summary>
    ''' Undo, Redo, Copy, Paste and Cut all pass straight to mClasseEditeur.
    ''' </summary>
    Public Sub Undo()
        mClasseEditeur.Undo()
    End Sub

    Public Sub Redo()
        mClasseEditeur.Redo()
    End Sub

    Public Sub Copy()
        mClasseEditeur.Copy()
    End Sub

    Public Sub Paste()
        mClasseEditeur.Paste()
    End Sub

    Public Sub Cut()
        mClasseEditeur.Cut()
    End Sub

    ''' <summary>
    ''' These list functions return strings from ClasseEDITEUR through the type, not through the
    ''' mClasseEditeur instance.
    ''' </summary>
    Public Function ListeDesOptions(ByVal Procedure As String) As String
        Return ClasseEDITEUR.ListeDesOptions(Procedure)
    End Function

    Public Function ListeFoncTab() As String

        Return ClasseEDITEUR.ListeFoncTab()
    End Function

    Public Function ListeFoncMat() As String

        Return ClasseEDITEUR.ListeFoncMat

    End Function

    Public Function ListeDesProc() As String

        Return ClasseEDITEUR.ListeDesProc

    End Function


End Class
