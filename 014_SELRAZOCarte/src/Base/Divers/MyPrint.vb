' Prints a map object (ICarte) through one PrintDocument, either scaled onto a single sheet or cut
' into tiles spread over several pages. The public entry points show a page-setup, copy-count or
' preview dialog and copy the chosen settings back with GetProprietesFrom. They then call
' Imprimer, which makes the document raise PrintPage once per page. PrintPage builds a resized
' temporary copy of the map through SetCarteToPrint when the map size differs from the printable
' area. EndPrint resets the per-job page counter and the build flag, and settings are read from
' and saved to the shared configuration.
Imports System.Drawing.Printing
Imports Selrazo.Carte.Formes.Divers
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Namespace Base.Divers
Public Class MyPrint

    Public WithEvents PDoc As New Printing.PrintDocument
    Friend WithEvents PPrev As New PrintPreviewDialog
    Friend WithEvents PSetup As New PageSetupDialog
    ''' <summary>
    ''' True only while Imprimer is sending real jobs; PrintPage then renders at printer resolution
    ''' and EndPrint keeps the temporary map alive between copies.
    ''' </summary>
    Public IsModePrint As Boolean = False
    ''' <summary>
    ''' True scales the whole map onto one sheet; False tiles it over as many pages as the tile
    ''' count requires.
    ''' </summary>
    Public IsPage As Boolean = False
    Public mCarte As ICarte
    Public _iCurrPage As Integer = 1
    ''' <summary>
    ''' Set after the first copy has printed, so that later copies skip rebuilding the temporary map
    ''' in tiled mode and reuse the one already built.
    ''' </summary>
    Public _iMultiple As Boolean = False
    ''' <summary>
    ''' Resized copy of mCarte that is actually printed; it is disposed and replaced on each
    ''' rebuild.
    ''' </summary>
    Public _CarteTemp As ICarte
    ''' <summary>
    ''' Tiled mode only: marks that the temporary map was built for the current job, so later pages
    ''' do not rebuild it. EndPrint clears it.
    ''' </summary>
    Public _iDone As Boolean = False
    ''' <summary>
    ''' Recreates both dialogs and binds them to PDoc, so preview and page setup always act on the
    ''' same document the class prints.
    ''' </summary>
    Private Sub Initialize()
        PPrev = New PrintPreviewDialog
        PSetup = New PageSetupDialog
        PPrev.AutoScrollMargin = New Drawing.Size(0, 0)
        PPrev.AutoScrollMinSize = New Drawing.Size(0, 0)
        PPrev.ClientSize = New Drawing.Size(400, 300)
        PPrev.Document = PDoc
        PPrev.Enabled = True
        PPrev.Name = "PPrev"
        PPrev.Visible = False
        PSetup.Document = PDoc
    End Sub
    ''' <summary>
    ''' Used by Clone. The paper and resolution come from the caller, while the printer name,
    ''' orientation and mode come from the configuration.
    ''' </summary>
    Public Sub New(ByVal PaperSize As Printing.PaperSize, ByVal PrinterResolution As Printing.PrinterResolution)
        Initialize()
        PDoc.PrinterSettings.PrinterName = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter
        PDoc.DefaultPageSettings.PaperSize = PaperSize
        PDoc.DefaultPageSettings.PrinterResolution = PrinterResolution
        PDoc.DefaultPageSettings.Landscape = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.IsLandscape
        IsPage = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.IsPage
    End Sub
    ''' <summary>
    ''' If no installed printer matches the configured default name, the document keeps the system's
    ''' default printer, paper and resolution.
    ''' </summary>
    Public Sub New()
        Initialize()
        MyCONFIG.LoadPrinters()
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.LoadPrinters(PDoc)
        MyCONFIG.SavePrinters()
        For Each nom As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            If nom = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.DefaultPrinter Then
                PDoc.PrinterSettings.PrinterName = nom
                Dim Imprimante As MyPrinter = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers(nom)
                Dim Papier As Printing.PaperSize
                For i As Integer = 0 To PDoc.PrinterSettings.PaperSizes.Count - 1
                    Papier = PDoc.PrinterSettings.PaperSizes(i)
                    ' Paper is matched by name and resolution by its horizontal DPI as text; when
                    ' nothing matches, the printer's default stays in place.
                    If Papier.PaperName = Imprimante.DefaultPaperName Then
                        PDoc.DefaultPageSettings.PaperSize = Papier
                        Exit For
                    End If
                Next
                Dim Resolution As System.Drawing.Printing.PrinterResolution
                For i As Integer = 0 To PDoc.PrinterSettings.PrinterResolutions.Count - 1
                    Resolution = PDoc.PrinterSettings.PrinterResolutions.Item(i)
                    If Resolution.X.ToString = Imprimante.DefaultResolution Then
                        PDoc.DefaultPageSettings.PrinterResolution = Resolution
                        Exit For
                    End If
                Next
            End If
        Next
        PDoc.DefaultPageSettings.Landscape = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.IsLandscape
        IsPage = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Printers.IsPage
        MyCONFIG.SavePrinters()
    End Sub

    ''' <summary>
    ''' Always returns Nothing. It stops before showing the dialog when the map has a picture and
    ''' IsExpire(True) reports expiry.
    ''' </summary>
    Public Function MiseEnPage(ByVal Cs As ICarte)
        If Cs Is Nothing Then Return Nothing
        mCarte = Cs
        If Not Cs.Picture Is Nothing Then
            If Cs.IsExpire(True) Then
                Return Nothing
            End If
        End If
        Dim mfrmMiseEnPage As Formes.Divers.MiseEnPage = New Formes.Divers.MiseEnPage(Me)
        If mfrmMiseEnPage.ShowDialog = DialogResult.OK Then
            ' On OK the dialog's settings become the current ones and are saved, then the map is
            ' redrawn at its own size so the screen reflects the new layout.
            Me.GetProprietesFrom(mfrmMiseEnPage.mPrint)
            mCarte.ReDraw(mCarte.GetWidth, mCarte.GetHeight)
            mCarte.Invalidate()
        End If
        mfrmMiseEnPage.Close()
        Return Nothing
    End Function
    Public Sub ApercuImprimerCARTE(ByVal Cs As ICarte)
        If Cs Is Nothing Then Return
        mCarte = Cs
        _iCurrPage = 1
        ' Preview runs with IsModePrint False, so PrintPage draws a thumbnail (one-page mode) or
        ' the map's existing bitmap instead of a printer-resolution render.
        IsModePrint = False
        PPrev.ShowDialog()
        IsModePrint = False
    End Sub
    Public Sub ImprimerCARTE(ByVal Cs As ICarte)
        If Cs Is Nothing Then Return
        mCarte = Cs
        If mCarte Is Nothing Then Return
        If mCarte.IsExpire(True) Then Return
        Dim mfrmNbPrint As NbPrint = New NbPrint(Me)
        mfrmNbPrint.mModePrint = NbPrint.ModePrint.Impression
        If mfrmNbPrint.ShowDialog = DialogResult.OK Then
            Me.GetProprietesFrom(mfrmNbPrint.mPrint)
            Imprimer(True)
        End If
        ' Cleared even when the dialog is cancelled, so the next job starts by building a fresh
        ' temporary map.
        _iMultiple = False
        mfrmNbPrint.Close()
    End Sub
    Public Sub ConfigImprimerCARTE(ByVal Cs As ICarte)
        If Cs Is Nothing Then Return
        mCarte = Cs
        Dim dIpr As New NbPrint(Me)
        If dIpr.ShowDialog = DialogResult.OK Then
            Me.GetProprietesFrom(dIpr.mPrint)
            ' The dialog's mode is left at its default here, and printing happens only when the
            ' dialog reports IsImprime.
            If dIpr.IsImprime Then Imprimer(True)
        End If
        dIpr.Close()
    End Sub
    ''' <summary>
    ''' IsMessage turns on the size limit: maps wider than 800 or taller than 600 are refused with a
    ''' message when IsExpire(True) holds.
    ''' </summary>
    Friend Sub Imprimer(ByVal IsMessage As Boolean)
        If mCarte Is Nothing Then Return
        If mCarte.IsExpire(False) Then Return
        If (mCarte.GetWidth > 800 Or mCarte.GetHeight > 600) And IsMessage Then
            If mCarte.IsExpire(True) Then
                MsgBox("Vous ne pouvez pas imprimer de carte de taille supérieure au format A4 avec votre version.", MsgBoxStyle.Exclamation, "Version limitée")
                Return
            End If
        End If
        IsModePrint = True
        ' The driver's copy count is replaced by a loop of single-copy jobs and restored
        ' afterwards. With Copies = 3, Print runs three times, each job restarting at page 1.
        Dim nbCopies As Short = PDoc.PrinterSettings.Copies
        PDoc.PrinterSettings.Copies = 1
        For i As Integer = 1 To nbCopies
            _iCurrPage = 1
            Try
                PDoc.Print()
            Catch ex As Exception
                MsgBox("Problème d'impression", MsgBoxStyle.Information, "Impression")
            End Try
            _iMultiple = True
        Next
        PDoc.PrinterSettings.Copies = nbCopies
        _iMultiple = False
        If Not _CarteTemp Is Nothing Then _CarteTemp.Dispose()
        IsModePrint = False
    End Sub
    ''' <summary>
    ''' Builds _CarteTemp with the original layers, their draw order and visibility. The shared tile
    ''' size is changed temporarily and restored before returning.
    ''' </summary>
    Private Sub SetCarteToPrint(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Orect As Rectangle)

        If IsPage Then
            Dim x As Integer = MyBMPCalques.TailleDalleX
            Dim y As Integer = MyBMPCalques.TailleDalleY
            ' The tile size is the printable area minus twice the offset. With 96 DPI (ratio 1),
            ' 850 wide and 100 left and right margins, Orect gives X = 100 and Width = 650, so
            ' tiles are 450 wide.
            MyBMPCalques.TailleDalleX = Orect.Width - 2 * Orect.X
            MyBMPCalques.TailleDalleY = Orect.Height - 2 * Orect.Y
            If Not _CarteTemp Is Nothing Then _CarteTemp.Dispose()
            _CarteTemp = mCarte.GetTransformedParent2(Orect.Width - 2 * Orect.X, Orect.Height - 2 * Orect.Y)
            _CarteTemp.IsUndoRedoPossible = False
            ' The copy shares the source's Picture reference rather than getting a new one.
            _CarteTemp.Picture = mCarte.Picture
            _CarteTemp.RecalculBoundsCouches()

            ' The copy's layer list is disposed and reparented before redrawing, so its bitmaps
            ' are rebuilt for the copy instead of being taken from the source.
            _CarteTemp.BmpListe.Dispose()
            _CarteTemp.BmpListe.SetParent(_CarteTemp)
            _CarteTemp.ReDrawSansBMPFinal(Orect.Width - 2 * Orect.X, Orect.Height - 2 * Orect.Y)
            _CarteTemp.BmpListe.OrderDraw.Clear()
            Dim nom As String
            ' Only layer names that exist in both maps are kept, in the source order, and each
            ' keeps its source visibility.
            For i As Integer = 0 To mCarte.BmpListe.OrderDraw.Count - 1
                nom = mCarte.BmpListe.OrderDraw.Item(i)
                If _CarteTemp.BmpListe.Contains(nom) Then
                    _CarteTemp.BmpListe.OrderDraw.Add(nom)
                    _CarteTemp.BmpListe(nom).IsVisible = mCarte.BmpListe(nom).IsVisible
                End If
            Next
            _CarteTemp.RedrawBMPFinal()
            MyBMPCalques.TailleDalleX = x
            MyBMPCalques.TailleDalleY = y
        Else


            ' Tiled mode builds the copy once per job at the map's own size. Only the tile size
            ' follows the printable area, and the tiles become the pages.
            If Not _iDone Then
                Dim x As Integer = MyBMPCalques.TailleDalleX
                Dim y As Integer = MyBMPCalques.TailleDalleY

                Dim _XdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.X / 96
                Dim _YdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.Y / 96

                Dim m_paddingWidth As Object = (PDoc.DefaultPageSettings.Margins.Right + PDoc.DefaultPageSettings.Margins.Left) * _XdpiRatio
                Dim m_paddingHeight As Object = (PDoc.DefaultPageSettings.Margins.Top + PDoc.DefaultPageSettings.Margins.Bottom) * _YdpiRatio

                MyBMPCalques.TailleDalleX = Orect.Width
                MyBMPCalques.TailleDalleY = Orect.Height

                If Not _CarteTemp Is Nothing Then _CarteTemp.Dispose()
                _CarteTemp = mCarte.GetTransformedParent2(mCarte.GetWidth, mCarte.GetHeight)
                _CarteTemp.IsUndoRedoPossible = False
                _CarteTemp.Picture = mCarte.Picture
                _CarteTemp.RecalculBoundsCouches()

                _CarteTemp.BmpListe.Dispose()
                _CarteTemp.BmpListe.SetParent(_CarteTemp)
                _CarteTemp.ReDrawSansBMPFinal(mCarte.GetWidth, mCarte.GetHeight)
                _CarteTemp.BmpListe.OrderDraw.Clear()
                Dim nom As String
                For i As Integer = 0 To mCarte.BmpListe.OrderDraw.Count - 1
                    nom = mCarte.BmpListe.OrderDraw.Item(i)
                    If _CarteTemp.BmpListe.Contains(nom) Then
                        _CarteTemp.BmpListe.OrderDraw.Add(nom)
                        _CarteTemp.BmpListe(nom).IsVisible = mCarte.BmpListe(nom).IsVisible
                    End If
                Next
                _CarteTemp.RedrawBMPFinal()
                MyBMPCalques.TailleDalleX = x
                MyBMPCalques.TailleDalleY = y
            End If
            _iDone = True
        End If
    End Sub

    ''' <summary>
    ''' During preview the temporary map is freed here. During real printing it survives between
    ''' copies and Imprimer frees it after the last one.
    ''' </summary>
    Private Sub PDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PDoc.EndPrint
        If Not IsModePrint AndAlso Not _CarteTemp Is Nothing Then _CarteTemp.Dispose()
        _iDone = False
        _iCurrPage = 1
    End Sub

    ''' <summary>
    ''' Returns the printable area in printer dots. Margins and page bounds are scaled by resolution
    ''' / 96, so at 300 DPI the ratio is 3.125 and a 100 left margin gives X = 312.
    ''' </summary>
    Private Function GetRectangle(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Drawing.Rectangle
        Dim Rec As Rectangle
        Dim _XdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.X / 96
        Dim _YdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.Y / 96
        Dim m_paddingWidth As Object = (PDoc.DefaultPageSettings.Margins.Right + PDoc.DefaultPageSettings.Margins.Left) * _XdpiRatio
        Dim m_paddingHeight As Object = (PDoc.DefaultPageSettings.Margins.Top + PDoc.DefaultPageSettings.Margins.Bottom) * _YdpiRatio

        Rec.X = PDoc.DefaultPageSettings.Margins.Left * _XdpiRatio
        Rec.Y = PDoc.DefaultPageSettings.Margins.Top * _YdpiRatio
        Rec.Width = (e.PageBounds.Width * _XdpiRatio - m_paddingWidth)
        Rec.Height = (e.PageBounds.Height * _YdpiRatio - m_paddingHeight)

        Return Rec
    End Function
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim Rec As Rectangle = GetRectangle(e)
        Dim _XdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.X / 96
        Dim _YdpiRatio As Single = PDoc.DefaultPageSettings.PrinterResolution.Y / 96
        ' Despite its name, height holds the printable paper width in dots in portrait, and width
        ' holds the printable height. The comparisons below rely on this pairing.
        Dim height As Integer = (e.PageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right) * _XdpiRatio
        Dim width As Integer = (e.PageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Top - PDoc.DefaultPageSettings.Margins.Bottom) * _YdpiRatio
        ' Destination rectangle in the page units of the margins. Landscape swaps the paper's
        ' width and height.
        Dim OrecImage As RectangleF = New RectangleF(PDoc.DefaultPageSettings.Margins.Left, PDoc.DefaultPageSettings.Margins.Top, e.PageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right, e.PageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Top - PDoc.DefaultPageSettings.Margins.Bottom)
        If e.PageSettings.Landscape Then
            OrecImage = New RectangleF(PDoc.DefaultPageSettings.Margins.Left, PDoc.DefaultPageSettings.Margins.Top, e.PageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right, e.PageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Top - PDoc.DefaultPageSettings.Margins.Bottom)
            height = (e.PageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Top - PDoc.DefaultPageSettings.Margins.Bottom) * _XdpiRatio
            width = (e.PageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right) * _YdpiRatio
        End If

        If IsPage Then
            If IsModePrint Then
                If PDoc.DefaultPageSettings.Landscape Then
                    ' A difference above 2 dots in either direction counts as a size mismatch and
                    ' triggers a rebuild of the temporary map.
                    If Math.Abs(width - mCarte.GetWidth) > 2 Or Math.Abs(height - mCarte.GetHeight) > 2 Then
                        SetCarteToPrint(e, Rec)
                    End If
                Else
                    If Math.Abs(height - mCarte.GetWidth) > 2 Or Math.Abs(width - mCarte.GetHeight) > 2 Then
                        SetCarteToPrint(e, Rec)
                    End If
                End If
            End If
            Dim Image As Bitmap
            If IsModePrint Then
                ' These tests repeat the rebuild conditions, so _CarteTemp is used exactly when
                ' SetCarteToPrint ran for this size; otherwise the map's own bitmap is printed.
                If (Math.Abs(height - mCarte.GetWidth) > 2 Or Math.Abs(width - mCarte.GetHeight) > 2) And PDoc.DefaultPageSettings.Landscape = False Then
                    Image = _CarteTemp.GetBitmap(PDoc.DefaultPageSettings.PrinterResolution)
                ElseIf (Math.Abs(width - mCarte.GetWidth) > 2 Or Math.Abs(height - mCarte.GetHeight) > 2) And PDoc.DefaultPageSettings.Landscape = True Then
                    Image = _CarteTemp.GetBitmap(PDoc.DefaultPageSettings.PrinterResolution)
                Else
                    Image = mCarte.GetBitmap(False)
                End If
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            Else
                ' Preview draws a thumbnail sized to the printable area, so no temporary map is
                ' needed.
                Image = mCarte.GetVignette(Rec.Width, Rec.Height)
            End If
            e.Graphics.DrawImage(Image, OrecImage)
            Image.Dispose()
            ' One-page mode always ends after the first page.
            e.HasMorePages = False
        Else


            ' Only the first page of the first copy may rebuild. Later pages and copies reuse the
            ' tiles of the same _CarteTemp.
            If _iCurrPage = 1 And Not _iMultiple Then
                If Not _iDone Then
                    If PDoc.DefaultPageSettings.Landscape Then
                        If Math.Abs(width - mCarte.GetWidth) > 2 Or Math.Abs(height - mCarte.GetHeight) > 2 Then
                            SetCarteToPrint(e, Rec)
                        End If
                    Else
                        If Math.Abs(height - mCarte.GetWidth) > 2 Or Math.Abs(width - mCarte.GetHeight) > 2 Then
                            SetCarteToPrint(e, Rec)
                        End If
                    End If
                End If
            End If
            Dim Image As Bitmap
            If IsModePrint Then
                If (Math.Abs(height - mCarte.GetWidth) > 2 Or Math.Abs(width - mCarte.GetHeight) > 2) And PDoc.DefaultPageSettings.Landscape = False Then
                    Image = _CarteTemp.GetBitmap(_iCurrPage, OrecImage.Width, OrecImage.Height, PDoc.DefaultPageSettings.PrinterResolution)
                ElseIf (Math.Abs(width - mCarte.GetWidth) > 2 Or Math.Abs(height - mCarte.GetHeight) > 2) And PDoc.DefaultPageSettings.Landscape = True Then
                    Image = _CarteTemp.GetBitmap(_iCurrPage, OrecImage.Width, OrecImage.Height, PDoc.DefaultPageSettings.PrinterResolution)
                Else
                    Image = mCarte.GetBitmap(False)
                End If
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            Else
                ' _iDone is set only when a rebuild happened, so preview falls back to the whole
                ' map bitmap when the size already matched.
                If _iDone Then
                    Image = _CarteTemp.GetBitmap(_iCurrPage, OrecImage.Width, OrecImage.Height, PDoc.DefaultPageSettings.PrinterResolution)
                Else
                    Image = mCarte.GetBitmap(False)
                End If
            End If
            ' A partial tile is drawn at its true size instead of being stretched. At 300 DPI a
            ' 1000-dot-wide tile fills 1000 / 3.125 = 320 page units.
            If Image.Width < Rec.Width Then
                OrecImage = New Drawing.RectangleF(OrecImage.X, OrecImage.Y, Image.Width / _XdpiRatio, OrecImage.Height)
            End If
            If Image.Height < Rec.Height Then
                OrecImage = New Drawing.RectangleF(OrecImage.X, OrecImage.Y, OrecImage.Width, Image.Height / _YdpiRatio)
            End If
            e.Graphics.DrawImage(Image, OrecImage)
            Image.Dispose()


            ' The page count is computed with tiles the size of the printable area, then the
            ' shared tile size is restored. With 4 tiles, pages 1 to 3 set HasMorePages and page 4
            ' ends the job.
            Dim _iTailleDalleX As Integer = MyBMPCalques.TailleDalleX
            Dim _iTailleDalleY As Integer = MyBMPCalques.TailleDalleY
            MyBMPCalques.TailleDalleX = Rec.Width
            MyBMPCalques.TailleDalleY = Rec.Height

            Dim NbImageH As Integer = MyBMPCalques.GetNbImages(mCarte.GetWidth, mCarte.GetHeight)
            MyBMPCalques.TailleDalleX = _iTailleDalleX
            MyBMPCalques.TailleDalleY = _iTailleDalleY
            If _iCurrPage < NbImageH Then
                e.HasMorePages = True
                _iCurrPage += 1
            Else
                e.HasMorePages = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clones the other object's printer and page settings so later dialog edits do not alter them,
    ''' then stores them as the configured default and saves the configuration.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal P As MyPrint)

        IsPage = P.IsPage
        PDoc.PrinterSettings = P.PDoc.PrinterSettings.Clone
        PDoc.DefaultPageSettings = P.PDoc.DefaultPageSettings.Clone
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mPrinters.SetDefault(PDoc, IsPage)
        MyCONFIG.Save()

    End Sub
    ''' <summary>
    ''' The constructor reads the printer name and orientation from the configuration, but the
    ''' cloned settings copied next replace them. The map reference is shared, and the page and job
    ''' state is not copied.
    ''' </summary>
    Public Function Clone() As MyPrint
        Dim M As New MyPrint(PDoc.DefaultPageSettings.PaperSize, PDoc.DefaultPageSettings.PrinterResolution)
        M.IsPage = IsPage
        M.mCarte = mCarte
        M.PDoc.PrinterSettings = PDoc.PrinterSettings.Clone
        M.PDoc.DefaultPageSettings = PDoc.DefaultPageSettings.Clone
        Return M
    End Function
End Class
End Namespace
