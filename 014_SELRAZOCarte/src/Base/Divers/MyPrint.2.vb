' Prints and previews a map (ICarte) through one shared PrintDocument, either scaled onto a single
' page inside the margins (IsPage) or at its own size split across several pages. The public entry
' points store the map in mCarte and show a dialog. After that dialog, the chosen settings are
' copied back with GetProprietesFrom and Imprimer starts the job. PDoc_PrintPage calls
' SetCarteToPrint to build a temporary copy in _CarteTemp, and PDoc_EndPrint disposes it and
' resets the page counter and _iDone. While building and counting pages, the shared tile size in
' MyBMPCalques is temporarily set to the printable area, then restored.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports SELRAZO.Carte.Formes.Divers
Namespace Base.Divers
	Public Class MyPrint
#Region "Declaration des variables propres au module"
        ''' <summary>
        ''' Single document used by the preview, the page setup dialog and Imprimer, so its settings
        ''' apply to all three.
        ''' </summary>
        Public WithEvents PDoc As New PrintDocument
        Friend WithEvents PPrev As New PrintPreviewDialog 'Fenêtre d'aperçu
        Friend WithEvents PSetup As New PageSetupDialog 'Fenêtre de mise en page
        ''' <summary>
        ''' True scales the whole map into the margins on one page; False prints it at its own size
        ''' in page-sized tiles.
        ''' </summary>
        Public IsPage As Boolean = False
        Public mCarte As ICarte
        ''' <summary>
        ''' One-based index of the tile being printed in tiled mode; reset to 1 before each preview
        ''' or copy and after each job.
        ''' </summary>
        Public _iCurrPage As Integer = 1
        ''' <summary>
        ''' Set to True after each copy is sent by Imprimer, cleared by the callers once their
        ''' dialog closes.
        ''' </summary>
        Public _iMultiple As Boolean = False
        Public _CarteTemp As ICarte ' pour l'impression
        ''' <summary>
        ''' Keeps later pages of a tiled job from rebuilding _CarteTemp; EndPrint clears it.
        ''' </summary>
        Public _iDone As Boolean = False ' pour l'impression

#End Region
#Region "Constructeur"
        ''' <summary>
        ''' The default page is landscape unless GetProprietesFrom or Clone later copies other page
        ''' settings over it.
        ''' </summary>
        Sub New()
            ' Create new printing documents
            PPrev = New PrintPreviewDialog()
            PSetup = New PageSetupDialog()
            ' 
            ' PPrev
            ' 
            PPrev.AutoScrollMargin = New System.Drawing.Size(0, 0)
            PPrev.AutoScrollMinSize = New System.Drawing.Size(0, 0)
            PPrev.ClientSize = New System.Drawing.Size(400, 300)
            ' Binding the preview to PDoc makes it raise the same PrintPage and EndPrint handlers
            ' as a real print.
            PPrev.Document = PDoc
            PPrev.Enabled = True
            PPrev.Name = "PPrev"
            PPrev.Visible = False
            ' 
            'PSetup
            ' 
            PSetup.Document = PDoc
            'Définition du format papier
            PDoc.DefaultPageSettings.Landscape = True ' On choisit le format Paysage
        End Sub
#End Region

#Region "Procédures et Fonctions de publiques"
        ''' <summary>
        ''' Always returns Nothing; the form receives this instance, and only an OK result redraws
        ''' and invalidates the map at its current size.
        ''' </summary>
        Public Function MiseEnPage(ByVal Cs As ICarte) As Object ' Ouvre la page de mise en page de la carte
            If Cs Is Nothing Then Return Nothing
            mCarte = Cs
            ' Leaves without showing the form when the map has a picture and IsExpire(True)
            ' returns true.
            If Cs.Picture IsNot Nothing AndAlso Cs.IsExpire(True) Then Return Nothing
            Dim f As New SELRAZO.Carte.Formes.Divers.MiseEnPage(Me)
            If f.ShowDialog() = DialogResult.OK Then
                mCarte.ReDraw(mCarte.GetWidth, mCarte.GetHeight)
                mCarte.Invalidate()
            End If
            f.Close()
            Return Nothing
        End Function

        ''' <summary>
        ''' The pages themselves are produced by PDoc_PrintPage while the preview is shown.
        ''' </summary>
        Public Sub ApercuImprimerCARTE(ByVal Cs As ICarte) 'Prévisualiser
            If Cs Is Nothing Then Exit Sub
            mCarte = Cs
            _iCurrPage = 1
            PPrev.ShowDialog()
        End Sub

        Public Sub ImprimerCARTE(ByVal Cs As ICarte)
            If Cs Is Nothing Then Exit Sub
            mCarte = Cs
            If mCarte Is Nothing Then Exit Sub
            If mCarte.IsExpire(True) Then Exit Sub
            ' The NbPrint form exposes its own settings as mPrint; Button3 is relabelled and
            ' Button2 hidden, and only OK copies those settings here and prints.
            Dim f As New NbPrint(Me)
            f.Button3.ImageString = "Imprimer"
            f.Button3.Text = "Imprimer"
            f.Button2.Visible = False
            If f.ShowDialog() = DialogResult.OK Then
                GetProprietesFrom(f.mPrint)
                Imprimer()
            End If
            _iMultiple = False
            f.Close()
            f.Dispose()
        End Sub

        ''' <summary>
        ''' Unlike ImprimerCARTE there is no IsExpire check; after OK settings are always copied
        ''' back, but printing happens only when IsImprime is set.
        ''' </summary>
        Public Sub ConfigImprimerCARTE(ByVal Cs As ICarte)
            If Cs Is Nothing Then Exit Sub
            mCarte = Cs
            Dim f As New NbPrint(Me)
            If f.ShowDialog() = DialogResult.OK Then
                GetProprietesFrom(f.mPrint)
                If f.IsImprime Then Imprimer()
            End If
            _iMultiple = False
            f.Close()
        End Sub
#End Region
#Region "Procédures et Fonctions privées"
        Private Sub Imprimer()
            If mCarte Is Nothing Then Exit Sub
            If mCarte.IsExpire(False) Then Exit Sub
            ' The nested single-line If makes Exit Sub run only when tiled mode, a size over
            ' 800x600 and IsExpire(True) all hold.
            If Not IsPage AndAlso (mCarte.GetWidth > 800 Or mCarte.GetHeight > 600) Then If mCarte.IsExpire(True) Then MsgBox("Vous ne pouvez pas imprimer de carte de taille supérieure au format A4 avec votre version.", MsgBoxStyle.Exclamation, "Version limitée") : Exit Sub

            ' Three requested copies become three Print calls with Copies at 1, each starting at
            ' page 1 with a rebuilt _CarteTemp since EndPrint clears _iDone; a failed copy only
            ' shows a message.
            Dim iNbCopies As Short = PDoc.PrinterSettings.Copies
            PDoc.PrinterSettings.Copies = 1
            For j As Integer = 1 To iNbCopies
                _iCurrPage = 1
                Try
                    PDoc.Print()
                Catch ex As Exception
                    MsgBox("Problème d'impression", MsgBoxStyle.Information, "Impression")
                End Try
                ' This marks that a copy has already been sent.
                _iMultiple = True
            Next
            PDoc.PrinterSettings.Copies = iNbCopies
        End Sub

        ''' <summary>
        ''' Builds _CarteTemp, a print copy of mCarte, and refills its layer draw order from the
        ''' source map.
        ''' </summary>
        Private Sub SetCarteToPrint(e As PrintPageEventArgs)
            If IsPage Then
                Dim MargesPageR As New Rectangle
                MargesPageR.X = PDoc.DefaultPageSettings.Margins.Left
                MargesPageR.Y = PDoc.DefaultPageSettings.Margins.Top
                ' Printable area between the margins; e.g. a 1100x850 page with 100 on every side
                ' gives 900x650.
                MargesPageR.Width = e.PageBounds.Width - PDoc.DefaultPageSettings.Margins.Right - PDoc.DefaultPageSettings.Margins.Left
                MargesPageR.Height = e.PageBounds.Height - PDoc.DefaultPageSettings.Margins.Bottom - PDoc.DefaultPageSettings.Margins.Top
                Dim iNewTailleDalleX As Integer = Carte.Base.MyBMPCalques.TailleDalleX
                Dim iNewTailleDalleY As Integer = Carte.Base.MyBMPCalques.TailleDalleY
                ' The shared tile size is changed only while the copy is built and restored
                ' afterwards, leaving the on-screen map's tiling as it was.
                Carte.Base.MyBMPCalques.TailleDalleX = MargesPageR.Width
                Carte.Base.MyBMPCalques.TailleDalleY = MargesPageR.Height

                If _CarteTemp IsNot Nothing Then _CarteTemp.Dispose()
                ' In page mode the copy is transformed to the printable size so the whole map fits
                ' one page.
                _CarteTemp = mCarte.GetTransformedParent2(MargesPageR.Width, MargesPageR.Height)
                _CarteTemp.IsUndoRedoPossible = False
                _CarteTemp.Picture = mCarte.Picture
                _CarteTemp.RecalculBoundsCouches()
                _CarteTemp.BmpListe.Dispose()
                _CarteTemp.BmpListe.SetParent(_CarteTemp)
                _CarteTemp.ReDrawSansBMPFinal(MargesPageR.Width, MargesPageR.Height)
                ' Only layers present in both maps are re-added, in the source order and with the
                ' source visibility, before the final bitmap is redrawn.
                _CarteTemp.BmpListe.OrderDraw.Clear()

                For i As Integer = 0 To mCarte.BmpListe.OrderDraw.Count - 1
                    Dim s As String = CStr(mCarte.BmpListe.OrderDraw(i))
                    If _CarteTemp.BmpListe.Contains(s) Then
                        _CarteTemp.BmpListe.OrderDraw.Add(s)
                        _CarteTemp.BmpListe(s).IsVisible = mCarte.BmpListe(s).IsVisible
                    End If
                Next

                _CarteTemp.RedrawBMPFinal()

                Carte.Base.MyBMPCalques.TailleDalleX = iNewTailleDalleX
                Carte.Base.MyBMPCalques.TailleDalleY = iNewTailleDalleY
            Else
                Dim r As New Rectangle
                r.X = 0
                r.Y = 0
                ' Tiles are the page minus 50 wide and 30 high; a 1100x850 page gives 1050x820.
                r.Width = e.PageBounds.Width - 50
                r.Height = e.PageBounds.Height - 30
                ' Here the copy keeps the map's own width and height, so it is cut into tiles
                ' rather than scaled.
                If Not _iDone Then
                    Dim iNewTailleDalleX As Integer = Carte.Base.MyBMPCalques.TailleDalleX
                    Dim iNewTailleDalleY As Integer = Carte.Base.MyBMPCalques.TailleDalleY
                    Carte.Base.MyBMPCalques.TailleDalleX = r.Width
                    Carte.Base.MyBMPCalques.TailleDalleY = r.Height

                    If _CarteTemp IsNot Nothing Then _CarteTemp.Dispose()
                    _CarteTemp = mCarte.GetTransformedParent2(mCarte.GetWidth, mCarte.GetHeight)
                    _CarteTemp.IsUndoRedoPossible = False
                    _CarteTemp.Picture = mCarte.Picture
                    _CarteTemp.RecalculBoundsCouches()
                    _CarteTemp.BmpListe.Dispose()
                    _CarteTemp.BmpListe.SetParent(_CarteTemp)
                    _CarteTemp.ReDrawSansBMPFinal(mCarte.GetWidth, mCarte.GetHeight)
                    _CarteTemp.BmpListe.OrderDraw.Clear()

                    For i As Integer = 0 To mCarte.BmpListe.OrderDraw.Count - 1
                        Dim s As String = CStr(mCarte.BmpListe.OrderDraw(i))
                        If _CarteTemp.BmpListe.Contains(s) Then
                            _CarteTemp.BmpListe.OrderDraw.Add(s)
                            _CarteTemp.BmpListe(s).IsVisible = mCarte.BmpListe(s).IsVisible
                        End If
                    Next

                    _CarteTemp.RedrawBMPFinal()

                    Carte.Base.MyBMPCalques.TailleDalleX = iNewTailleDalleX
                    Carte.Base.MyBMPCalques.TailleDalleY = iNewTailleDalleY
                End If
                _iDone = True
            End If
        End Sub

        ''' <summary>
        ''' Runs after every job, printed or previewed, so the next one rebuilds the copy and starts
        ''' at page 1.
        ''' </summary>
        Private Sub PDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PDoc.EndPrint
            If _CarteTemp IsNot Nothing Then _CarteTemp.Dispose()
            _iDone = False
            _iCurrPage = 1
        End Sub

        ''' <summary>
        ''' Page mode rebuilds the copy on each call and draws it once at the top-left margin; tiled
        ''' mode draws tile _iCurrPage at the origin.
        ''' </summary>
        Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
            If IsPage Then
                Dim MargesPageR As New Rectangle
                MargesPageR.X = PDoc.DefaultPageSettings.Margins.Left
                MargesPageR.Y = PDoc.DefaultPageSettings.Margins.Top
                MargesPageR.Width = e.PageBounds.Width - PDoc.DefaultPageSettings.Margins.Right - PDoc.DefaultPageSettings.Margins.Left
                MargesPageR.Height = e.PageBounds.Height - PDoc.DefaultPageSettings.Margins.Bottom - PDoc.DefaultPageSettings.Margins.Top
                SetCarteToPrint(e)
                Dim b As Bitmap = _CarteTemp.GetBitmap()
                Dim g As Graphics = e.Graphics
                g.DrawImage(b, MargesPageR.X, MargesPageR.Y)
                b.Dispose()

                e.HasMorePages = False
            Else
                Dim r As New Rectangle
                r.X = 0
                r.Y = 0
                r.Width = e.PageBounds.Width - 50
                r.Height = e.PageBounds.Height - 30

                ' The copy is built only on the first page of a job that has not built it yet.
                If _iCurrPage = 1 And Not _iDone Then SetCarteToPrint(e)
                Dim b As Bitmap = _CarteTemp.GetBitmap(_iCurrPage, r.Width, r.Height)
                Dim g As Graphics = e.Graphics
                g.DrawImage(b, 0, 0)
                b.Dispose()

                ' GetNbImages depends on the shared tile size, so it is set to the tile rectangle
                ' just for this count and then restored.
                Dim iNewTailleDalleX As Integer = Carte.Base.MyBMPCalques.TailleDalleX
                Dim iNewTailleDalleY As Integer = Carte.Base.MyBMPCalques.TailleDalleY
                Carte.Base.MyBMPCalques.TailleDalleX = r.Width
                Carte.Base.MyBMPCalques.TailleDalleY = r.Height
                Dim iNbImages As Integer = Carte.Base.MyBMPCalques.GetNbImages(mCarte.GetWidth, mCarte.GetHeight)
                Carte.Base.MyBMPCalques.TailleDalleX = iNewTailleDalleX
                Carte.Base.MyBMPCalques.TailleDalleY = iNewTailleDalleY

                ' With GetNbImages returning 4, pages 1 to 3 set HasMorePages and advance the
                ' counter; page 4 ends the job.
                If _iCurrPage < iNbImages Then
                    e.HasMorePages = True
                    _iCurrPage += 1
                Else
                    e.HasMorePages = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Takes P's mode and clones of its printer and page settings rather than the same objects.
        ''' </summary>
        Public Sub GetProprietesFrom(P As MyPrint)
            IsPage = P.IsPage
            PDoc.PrinterSettings = CType(P.PDoc.PrinterSettings.Clone(), PrinterSettings)
            PDoc.DefaultPageSettings = CType(P.PDoc.DefaultPageSettings.Clone(), PageSettings)
        End Sub

        ''' <summary>
        ''' The new instance shares the same map reference but gets cloned settings, which replace
        ''' its landscape default.
        ''' </summary>
        Public Function Clone() As MyPrint
            Dim p As New MyPrint()
            p.IsPage = IsPage
            p.mCarte = mCarte
            p.PDoc.PrinterSettings = CType(PDoc.PrinterSettings.Clone(), PrinterSettings)
            p.PDoc.DefaultPageSettings = CType(PDoc.DefaultPageSettings.Clone(), PageSettings)
            Return p
        End Function
#End Region

	End Class
End Namespace
