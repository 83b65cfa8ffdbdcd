' A print setup dialog for either a map or a bare PrintDocument. It chooses printer, paper,
' resolution, orientation, copies and the four margins, and writes most choices straight into the
' document's page settings and into the saved printer configuration. Init fills the lists and
' SetDefaut applies the saved defaults. Each list handler then updates the document, saves, and
' calls GetFormat, which recomputes the page size shown in X and Y and repaints the preview box P.
' The GetRapport functions turn map or page sizes into preview pixels, and their rectangles drive
' painting, handle hit-testing and margin dragging alike. LockTextChanged is the shared flag that
' stops handlers reacting to values the code writes itself.
Namespace Formes.Divers

    Public Class NbPrint
        '******************************************************************
        ' Imports                      19.11.2006                 2.0.1.1
        '******************************************************************
        '
        '******************************************************************
        ' Impression                   11.09.2013                 4.0.2.2
        '******************************************************************
#Region "Imports"

#End Region

        ''' <summary>
        ''' Result of IsOnBorder: which of the nine handles of the margin rectangle lies under the
        ''' pointer, or NullePart when none does. P_MouseDown parses these member names into
        ''' ModeDeplacement, so each handle member needs a same-named member there.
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
        ''' <summary>
        ''' Current drag mode held in mMode. P_MouseMove counts a value as a handle drag only when
        ''' it is not Normal and not above Milieu, so the nine handle members must stay declared
        ''' ahead of Normal and keep TypeDeBord's names for the parse in P_MouseDown.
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

            ''' <summary>
            ''' Resting value: mMode starts here and is set back to it when the left button is
            ''' released over a handle.
            ''' </summary>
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
        ''' <summary>
        ''' Its member names fill the Oriente list and are parsed back from its text; only Paysage
        ''' turns on landscape, and any other text gives portrait.
        ''' </summary>
        Public Enum OrientePage
            Portrait
            Paysage
        End Enum

#Region "Attributes"
        ''' <summary>
        ''' Document whose PrinterSettings and DefaultPageSettings every handler edits; after OK in
        ''' the print dialog it is reassigned from the dialog's Document.
        ''' </summary>
        Public mPDoc As Drawing.Printing.PrintDocument
        ''' <summary>
        ''' Its IsPage flag chooses between the one-page layout with margins and drag handles and
        ''' the tiled multi-page preview, throughout the ratio and drawing code.
        ''' </summary>
        Public mPrint As Carte.Base.Divers.MyPrint


        Public Enum ModePrint
            Config
            Impression
        End Enum
        ''' <summary>
        ''' Read only in the Load handler, so it has to be set before the form is shown; Impression
        ''' relabels Button3 and hides Button2.
        ''' </summary>
        Public mModePrint As ModePrint = ModePrint.Config
        '*********************
        '*********************
        Private RectCarte As Rectangle
        '*********************
        ' Evènements
        '*********************

        Private LockTextChanged As Boolean = True
        ''' <summary>
        ''' Ratio frozen by P_MouseDown and set back to 1 by P_MouseUp; GetRapportCadre, GetRapport
        ''' and GetRapportMarge return it instead of a computed ratio whenever LockTextChanged is
        ''' True.
        ''' </summary>
        Private RapportFixe As Single = 1


#End Region
        '*********************

        Private BCarte As Bitmap


        '*********************
        ' Proprietes
        '*********************
        Public IsImprime As Boolean = False
        ''' <summary>
        ''' Handle being dragged, set by P_MouseDown from the hit-tested TypeDeBord.
        ''' </summary>
        Private mMode As ModeDeplacement = ModeDeplacement.Normal
        ''' <summary>
        ''' Pointer position recorded at the press that started a drag.
        ''' </summary>
        Private mPoint As Point
        ''' <summary>
        ''' Orientation read from the configuration in Init and shown in Oriente; the handlers work
        ''' from the document's Landscape flag instead of this field.
        ''' </summary>
        Private mOriente As OrientePage = OrientePage.Paysage
        Private mCC As Carte.Base.Divers.ICarteControl
        ''' <summary>
        ''' Nothing when the form was built from a bare PrintDocument; Init and SetCarteContours
        ''' test for that.
        ''' </summary>
        Private mCarte As Carte.Base.Divers.ICarte
        ''' <summary>
        ''' For a document with no map: mCarte and BCarte stay Nothing, and Init is left to the Load
        ''' handler.
        ''' </summary>
        Public Sub New(ByVal PDoc As Drawing.Printing.PrintDocument)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.mPDoc = PDoc
            ' A document printed without a map gets the saved print settings, as a map's print does.
            Me.mPrint = New Carte.Base.Divers.MyPrint()

            ' P_MouseDown is attached here rather than through Handles, so each constructor adds
            ' it itself.
            AddHandler P.MouseDown, AddressOf P_MouseDown
        End Sub
        ''' <summary>
        ''' Takes the map and its print object from Print, loads the settings with Init and builds
        ''' the preview thumbnail; Init runs again in the Load handler, which re-reads the
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal Print As Carte.Base.Divers.MyPrint)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.mCarte = Print.mCarte
            Me.mCC = mCarte.Picture
            Me.mPrint = Print.Clone
            Me.mPDoc = mPrint.PDoc
            Init()

            Dim Ratio As Single = Math.Min(mCarte.GetWidth / CSng(X.Text), mCarte.GetHeight / CSng(Y.Text))
            Dim mSize As Size = New Size(P.Width, P.Height)
            ' The thumbnail keeps the map's proportions and fills P along one side. Example: P at
            ' 400 by 300 (1.33) against a 2000 by 1000 map (2.0) takes the width branch, giving
            ' 400 by 200.
            If mSize.Width / mSize.Height > mCarte.GetWidth / mCarte.GetHeight Then
                ' La hauteur est favorisée
                mSize = New Size(mSize.Height * mCarte.GetWidth / mCarte.GetHeight, mSize.Height)
            Else
                ' La largeur est favorisée
                mSize = New Size(mSize.Width, mSize.Width * mCarte.GetHeight / mCarte.GetWidth)
            End If
            ' BCarte is built only here, at the size of P when the form is constructed;
            ' DrawCarteBMP stretches this bitmap into whatever rectangle it computes later.
            Me.BCarte = mCarte.GetVignette(mSize.Width, mSize.Height)

            AddHandler P.MouseDown, AddressOf P_MouseDown
        End Sub

        ''' <summary>
        ''' True from a press on a handle until P_MouseUp passes its guards; while it is set,
        ''' SetCarteContours skips both of its branches.
        ''' </summary>
        Private IsDeplacement As Boolean = False

#Region "Routines standard"


#End Region

        ''' <summary>
        ''' LockTextChanged is cleared at the end even though SetDefaut normally clears it, because
        ''' SetDefaut returns early and leaves it set when no default printer is saved.
        ''' </summary>
        Private Sub TailleCadre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Init()
            If mModePrint = ModePrint.Impression Then
                Button3.ImageString = "Imprimer"
                Button3.Text = "Imprimer"
                Button3.Invalidate()
                Button2.Visible = False
            End If
            LockTextChanged = False
        End Sub
        ''' <summary>
        ''' Points the document at the saved default printer, fills the printer and orientation
        ''' lists, records the map bounds at 100% in RectCarte, and ends with SetDefaut.
        ''' </summary>
        Friend Sub Init()
            Dim A As Integer = 0
            Dim B As Integer = 0

            Dim S As String

            ' Set before SetDefaut runs, because SetDefaut pairs saved papers and resolutions with
            ' the PaperSizes and PrinterResolutions this printer reports.
            mPDoc.PrinterSettings.PrinterName = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter

            ' ######################
            ' Récupération des imprimantes
            ' ######################
            Imprimante.Items.Clear()
            ' Lists every configured printer by its name; the key of each pair is not used.
            For Each P As KeyValuePair(Of String, Selrazo.Config.Configuration.MyPrinter) In Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters
                Imprimante.Items.Add(P.Value.PrinterName)
            Next
            Imprimante.Text = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter

            ' ######################
            ' Orientation par défaut
            ' ######################
            If Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.IsLandscape Then
                mOriente = OrientePage.Paysage
            Else
                mOriente = OrientePage.Portrait
            End If
            ' ######################
            ' Orientation des imprimantes
            ' ######################
            Oriente.Items.Clear()
            ' The list holds the enum member names, so the text Oriente_SelectedIndexChanged
            ' parses is normally one of them.
            For Each S In [Enum].GetNames(GetType(OrientePage))
                Oriente.Items.Add(S)
            Next
            Oriente.Text = mOriente.ToString
            ' ######################
            ' Le rectangle de la carte
            ' ######################
            If mCarte IsNot Nothing Then RectCarte = mCarte.GetBoundsAt100Pct
            ' ######################
            ' Paramettrage par défaut
            ' ######################
            SetDefaut()

        End Sub
        ''' <summary>
        ''' Applies the saved printer settings to the controls and to mPDoc under LockTextChanged,
        ''' so filling lists and boxes fires no handler, then repaints. With no saved default
        ''' printer it empties the paper and resolution lists and returns with LockTextChanged still
        ''' True.
        ''' </summary>
        Private Sub SetDefaut()
            LockTextChanged = True

            Dim I As Integer = -1
            ' ######################

            Ajuster.Checked = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.IsPage

            ' ######################
            Imprimante.Text = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter

            Dim MP As Selrazo.Config.Configuration.MyPrinter = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
            If MP Is Nothing Then
                Papier.Items.Clear()
                DPI.Items.Clear()
                Return
            End If
            ' PAPIER

            Papier.Items.Clear()
            ' Papers are paired by position: the I-th saved name is matched with the I-th size the
            ' printer reports. A saved default whose index is beyond the printer's count leaves
            ' the document's paper unchanged.
            For I = 0 To MP.PaperNames.Count - 1
                Papier.Items.Add(MP.PaperNames(I))
                If MP.PaperNames(I) = MP.DefaultPaperName AndAlso I < mPDoc.PrinterSettings.PaperSizes.Count Then
                    mPDoc.DefaultPageSettings.PaperSize = mPDoc.PrinterSettings.PaperSizes(I)
                End If
            Next
            Papier.Text = MP.DefaultPaperName


            ' DPI
            DPI.Items.Clear()
            ' Resolutions use the same positional pairing as papers, with the same bound on the
            ' printer's count.
            For I = 0 To MP.Resolutions.Count - 1
                DPI.Items.Add(MP.Resolutions(I))
                If MP.Resolutions(I) = MP.DefaultResolution AndAlso I < mPDoc.PrinterSettings.PrinterResolutions.Count Then
                    mPDoc.DefaultPageSettings.PrinterResolution = mPDoc.PrinterSettings.PrinterResolutions(I)
                End If
            Next
            DPI.Text = MP.DefaultResolution

            ' COPIES

            Nb.Value = mPDoc.PrinterSettings.Copies
            ' MARGES
            mPDoc.DefaultPageSettings.Margins.Left = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginLeft
            mPDoc.DefaultPageSettings.Margins.Top = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginTop
            mPDoc.DefaultPageSettings.Margins.Right = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginRight
            mPDoc.DefaultPageSettings.Margins.Bottom = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginBottom

            ' The margin boxes are filled from the document after it took the saved margins, so
            ' boxes and document agree when the lock is released.
            XC.Text = mPDoc.DefaultPageSettings.Margins.Left
            YC.Text = mPDoc.DefaultPageSettings.Margins.Top
            WC.Text = mPDoc.DefaultPageSettings.Margins.Right
            HC.Text = mPDoc.DefaultPageSettings.Margins.Bottom

            ' ORIENTATION
            mPDoc.DefaultPageSettings.Landscape = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.IsLandscape
            If mPDoc.DefaultPageSettings.Landscape Then
                Oriente.Text = OrientePage.Paysage.ToString
                ' X and Y get the page size as paper size times printer resolution divided by 96,
                ' floored, with the sides swapped in landscape. Example: paper 827 wide and 1169
                ' high at 300 by 300 in portrait gives X = floor(827 × 300 / 96) = 2584 and Y =
                ' 3653.
                X.Text = Math.Floor(mPDoc.DefaultPageSettings.PaperSize.Height * mPDoc.DefaultPageSettings.PrinterResolution.X / 96.0)
                Y.Text = Math.Floor(mPDoc.DefaultPageSettings.PaperSize.Width * mPDoc.DefaultPageSettings.PrinterResolution.Y / 96.0)
            Else
                Oriente.Text = OrientePage.Portrait.ToString
                X.Text = Math.Floor(mPDoc.DefaultPageSettings.PaperSize.Width * mPDoc.DefaultPageSettings.PrinterResolution.X / 96.0)
                Y.Text = Math.Floor(mPDoc.DefaultPageSettings.PaperSize.Height * mPDoc.DefaultPageSettings.PrinterResolution.Y / 96.0)
            End If

            LockTextChanged = False

            P.Invalidate()
        End Sub

        ''' <summary>
        ''' Opens the system print dialog on the document. After OK, SetDefaut re-applies the saved
        ''' configuration, so margins and orientation return to their saved values, while the copy
        ''' count is read back from the document.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

            Dim mPrintDlg As System.Windows.Forms.PrintDialog
            mPrintDlg = New System.Windows.Forms.PrintDialog
            mPrintDlg.Document = mPDoc
            If mPrintDlg.ShowDialog() = DialogResult.OK Then
                mPDoc = mPrintDlg.Document
                SetDefaut()
            End If

        End Sub


        ''' <summary>
        ''' Finds the printer paper whose name equals the selected text, makes it the document's
        ''' paper and saves it as the default printer's paper. If no printer paper matches, nothing
        ''' changes, but GetFormat still recomputes X and Y.
        ''' </summary>
        Private Sub Papier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Papier.SelectedIndexChanged
            If LockTextChanged Then Exit Sub
            ' ####################################
            Dim I As Integer
            For I = 0 To mPDoc.PrinterSettings.PaperSizes.Count - 1
                Dim PR As Drawing.Printing.PaperSize = mPDoc.PrinterSettings.PaperSizes(I)
                If Papier.Text = PR.PaperName Then
                    ' ##############################
                    mPDoc.DefaultPageSettings.PaperSize = PR
                    ' ##############################
                    Dim MP As Selrazo.Config.Configuration.MyPrinter = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
                    If MP Is Nothing Then
                        Exit For
                    End If

                    MP.DefaultPaperName = PR.PaperName
                    Selrazo.Config.Configuration.MyCONFIG.SavePrinters()
                    Exit For
                End If
            Next
            GetFormat()
        End Sub
        ''' <summary>
        ''' The printer is saved as the default before SetDefaut runs, because SetDefaut reads the
        ''' default printer's saved papers and resolutions; GetFormat then recomputes the page size
        ''' from the printable area.
        ''' </summary>
        Private Sub Imprimante_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimante.SelectedIndexChanged
            If LockTextChanged Then Exit Sub
            mPDoc.PrinterSettings.PrinterName = Imprimante.Text
            Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter = mPDoc.PrinterSettings.PrinterName
            Selrazo.Config.Configuration.MyCONFIG.SavePrinters()
            SetDefaut()
            GetFormat()

        End Sub

        Private Sub Oriente_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Oriente.SelectedIndexChanged
            If LockTextChanged Then Exit Sub
            ' #####################################################
            Dim O As OrientePage
            ' Case is ignored. When the text does not parse, O keeps its default Portrait, the
            ' first member, so the page turns portrait.
            [Enum].TryParse(Of OrientePage)(Oriente.Text, True, O)
            ' #####################################################
            If O = OrientePage.Paysage Then
                mPDoc.DefaultPageSettings.Landscape = True
            Else
                mPDoc.DefaultPageSettings.Landscape = False
            End If
            Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.IsLandscape = mPDoc.DefaultPageSettings.Landscape
            Selrazo.Config.Configuration.MyCONFIG.SavePrinters()
            ' #####################################################
            GetFormat()
        End Sub

        ''' <summary>
        ''' Applies the four margin boxes to the document and to the saved configuration, only when
        ''' all four convert to Integer. LockTextChanged is held while a box may be rewritten, so
        ''' that rewrite does not re-enter. P_MouseMove also calls this directly with Nothing
        ''' arguments after each drag step.
        ''' </summary>
        Private Sub DimChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XC.TextChanged, YC.TextChanged, _
                                                                                            HC.TextChanged, WC.TextChanged

            If LockTextChanged Then Exit Sub
            If IsValidSansMessage() Then
                LockTextChanged = True

                ' Dots become commas before the text is compared and converted, so under a culture
                ' with a comma decimal separator "12.5" reads as 12.5 and is stored in the Integer
                ' margin as 12. A negative box is reset to "0", and that document margin keeps its
                ' previous value for this pass.
                If XC.Text.Replace(".", ",") >= 0 Then
                    mPDoc.DefaultPageSettings.Margins.Left = XC.Text.Replace(".", ",")
                Else
                    XC.Text = "0"
                End If

                If YC.Text.Replace(".", ",") >= 0 Then
                    mPDoc.DefaultPageSettings.Margins.Top = YC.Text.Replace(".", ",")
                Else
                    YC.Text = "0"
                End If
                If WC.Text.Replace(".", ",") >= 0 Then
                    mPDoc.DefaultPageSettings.Margins.Right = WC.Text.Replace(".", ",")
                Else
                    WC.Text = "0"
                End If
                If HC.Text.Replace(".", ",") >= 0 Then
                    mPDoc.DefaultPageSettings.Margins.Bottom = HC.Text.Replace(".", ",")
                Else
                    HC.Text = "0"
                End If

                ' The saved margins are read from the boxes after any reset, so a negative entry
                ' is saved as 0.
                Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginLeft = XC.Text.Replace(".", ",")
                Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginTop = YC.Text.Replace(".", ",")
                Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginRight = WC.Text.Replace(".", ",")
                Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginBottom = HC.Text.Replace(".", ",")
                Selrazo.Config.Configuration.MyCONFIG.SavePrinters()

                LockTextChanged = False
                ' #####################################################
                SetCarteContours()
                ' #####################################################
                P.Invalidate()

            End If
        End Sub
        ''' <summary>
        ''' Switches between the one-page layout with margins and handles and the tiled multi-page
        ''' preview by setting mPrint.IsPage, then saves the choice and repaints.
        ''' </summary>
        Private Sub Ajuster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ajuster.CheckedChanged
            If LockTextChanged Then Exit Sub
            mPrint.IsPage = Ajuster.Checked
            Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.IsPage = Ajuster.Checked
            Selrazo.Config.Configuration.MyCONFIG.SavePrinters()
            ' #####################################################
            SetCarteContours()
            ' #####################################################
            P.Invalidate()
        End Sub
        ''' <summary>
        ''' Copies go only to the document and are not saved in the configuration. A count above
        ''' 32767 would make Convert.ToInt16 throw.
        ''' </summary>
        Private Sub Nb_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
            If Me.LockTextChanged Then Exit Sub
            mPDoc.PrinterSettings.Copies = Convert.ToInt16(Nb.Value)

        End Sub

        ''' <summary>
        ''' Compares the selected text with each printer resolution's horizontal value as text, so
        ''' of two resolutions sharing an X value the first listed is taken. Only that X value is
        ''' saved as the default resolution.
        ''' </summary>
        Private Sub DPI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DPI.SelectedIndexChanged
            If LockTextChanged Then Exit Sub
            ' #####################################################
            Dim I As Integer
            For I = 0 To mPDoc.PrinterSettings.PrinterResolutions.Count - 1
                If mPDoc.PrinterSettings.PrinterResolutions(I).X.ToString = DPI.Text Then
                    ' ##############################
                    mPDoc.DefaultPageSettings.PrinterResolution = mPDoc.PrinterSettings.PrinterResolutions(I)
                    ' ##############################
                    Dim MP As Selrazo.Config.Configuration.MyPrinter = Selrazo.Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
                    If MP Is Nothing Then
                        Exit For
                    End If
                    MP.DefaultResolution = mPDoc.DefaultPageSettings.PrinterResolution.X
                    Selrazo.Config.Configuration.MyCONFIG.SavePrinters()
                    ' ###############################
                    Exit For
                End If
            Next
            GetFormat()
        End Sub

        '**************************************************
        '**************************************************
        '**************************************************
        Private Sub GetFormat()

            ' Unlike SetDefaut, which uses the paper size, this uses the printable area. Example:
            ' a printable width of 811 at 600 in portrait gives X = floor(811 × 6.25) = 5068.
            Dim Area As RectangleF = mPDoc.DefaultPageSettings.PrintableArea
            ' While the lock is held, any ratio function called returns RapportFixe instead of a
            ' computed ratio.
            LockTextChanged = True
            If mPDoc.DefaultPageSettings.Landscape Then
                X.Text = Math.Floor(Area.Height * (mPDoc.DefaultPageSettings.PrinterResolution.X / 96))
                Y.Text = Math.Floor(Area.Width * (mPDoc.DefaultPageSettings.PrinterResolution.Y / 96))
            Else
                X.Text = Math.Floor(Area.Width * (mPDoc.DefaultPageSettings.PrinterResolution.X / 96))
                Y.Text = Math.Floor(Area.Height * (mPDoc.DefaultPageSettings.PrinterResolution.Y / 96))
            End If
            LockTextChanged = False
            SetCarteContours()
            ' #####################################################
            P.Invalidate()
        End Sub
        ''' <summary>
        ''' Closes with OK and IsImprime set, but only when all four margins are numeric and fit an
        ''' Integer; otherwise IsValid shows its message and the form stays open.
        ''' </summary>
        Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
            If IsValid() Then
                IsImprime = True
                DialogResult = DialogResult.OK
            End If
        End Sub

        ''' <summary>
        ''' Same check as Button2 but leaves IsImprime False; in Impression mode it is the only
        ''' accept button and is labelled for printing.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            If IsValid() Then
                DialogResult = DialogResult.OK
            End If
        End Sub

        ''' <summary>
        ''' Closes without any check; settings the handlers already saved to the configuration stay
        ''' saved.
        ''' </summary>
        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            DialogResult = DialogResult.Cancel
        End Sub
        '**************************************************
        '**************************************************
        '**************************************************
        Private Sub SetCarteContours()
            ' A document printed without a map has no map outline.
            If mCarte Is Nothing Then Exit Sub
            If (Ajuster.Checked Or BCarte Is Nothing) And Not IsDeplacement Then
                Dim RC As Rectangle = GetRectangleMarge()
                If RC.Width > 0 And RC.Height > 0 Then
                End If
            ElseIf Not IsDeplacement Then
                Dim R As Double = GetRapportCadre()
            End If
        End Sub
        ''' <summary>
        ''' Map units, or page pixels when IsPage, per pixel of P. The larger of the two axis ratios
        ''' is used so the whole frame fits inside P. Example: a 2000 by 1000 map in a 400 by 400 P
        ''' gives 5 and 2.5, so 5 is returned and the frame is 400 by 200.
        ''' </summary>
        Private Function GetRapportCadre() As Single
            '***********************************
            ' retourne le rapport entre ainage de la carte originale
            ' et ainsi retourner à la situation originale en PLEIN ECRAN
            '***********************************


            Dim R1 As Single
            Dim R2 As Single

            If Not mPrint.IsPage Then


                ' Dimensions du ratio = Carte / PictureBox
                ' ( = Réduction totale de la carte pour l'afficher sur le tableau )
                R1 = mCarte.GetWidth / P.Width
                R2 = mCarte.GetHeight / P.Height
            Else
                R1 = X.Text / P.Width
                R2 = Y.Text / P.Height
            End If


            ' LockTextChanged chooses between the computed ratio and RapportFixe, so any call made
            ' while it is set gets the frozen value.
            If Not LockTextChanged Then
                ' C'est un lancement automatique
                ' on set au ratio le plus petit pour ainer le cadre
                Return Math.Max(R1, R2)
            Else
                Return RapportFixe
            End If

        End Function
        ''' <summary>
        ''' Without IsPage, map bounds per pixel of the frame; with IsPage, X over P's width divided
        ''' by resolution/96, and likewise for Y, keeping the larger. Example: X = 2584, P 400 wide,
        ''' 300 dpi gives 6.46 / 3.125 ≈ 2.07 when that axis is larger, so a margin of 100 spans
        ''' about 48 preview pixels.
        ''' </summary>
        Private Function GetRapport() As Single
            '***********************************
            ' retourne le rapport entre ainage de la carte originale par rapport au cadre le plus petit possible
            ' Carte/Cadre c'est à dire en dessous de la réduction totale
            '***********************************
            Dim RCadre As Rectangle = GetRectangleCadre()

            Dim R1 As Single
            Dim R2 As Single

            If Not mPrint.IsPage Then

                ' Dimensions du ratio = Rectangle de la carte / Rectangle du cadre
                ' ( = Zoom de la carte par rapport au cadre )
                R1 = RectCarte.Width / RCadre.Width
                R2 = RectCarte.Height / RCadre.Height
            Else
                R1 = X.Text / P.Width / (mPDoc.DefaultPageSettings.PrinterResolution.X / 96)
                R2 = Y.Text / P.Height / (mPDoc.DefaultPageSettings.PrinterResolution.Y / 96)
            End If
            If Not LockTextChanged Then
                ' C'est un lancement automatique
                ' on set au ratio le plus petit pour ainer le cadre
                Return Math.Max(R1, R2)
            Else
                Return RapportFixe
            End If
        End Function
        ''' <summary>
        ''' Ratio of the map bounds, less the margins on each axis, to the size of P, keeping the
        ''' larger axis; the subtraction converts the margin texts, so they must hold numbers.
        ''' </summary>
        Private Function GetRapportMarge() As Single
            '***********************************
            ' Retourne le ratio avec la Marge par rapport à la réduction Maximum de la carte
            '***********************************

            ' Dimensions du ratio = Rectangle de la carte / Rectangle du cadre
            ' ( = Zoom de la carte par rapport au cadre )
            Dim R1 As Single = (RectCarte.Width - XC.Text - WC.Text) / P.Width
            Dim R2 As Single = (RectCarte.Height - YC.Text - HC.Text) / P.Height
            If Not LockTextChanged Then
                ' C'est un lancement automatique
                ' on set au ratio le plus petit pour ainer le cadre
                Return Math.Max(R1, R2)
            Else
                Return RapportFixe
            End If
        End Function
        ''' <summary>
        ''' Frame of the page or map in preview pixels, anchored at P's origin: its size divided by
        ''' GetRapportCadre. With the 2000 by 1000 map and ratio 5 it is 400 by 200.
        ''' </summary>
        Private Function GetRectangleCadre() As Rectangle
            '***********************************
            ' retourne les dimensions de la forme réelle
            '***********************************
            Dim R As Single = GetRapportCadre()
            If Not mPrint.IsPage Then
                Return New Rectangle(0, 0, mCarte.GetWidth / R, mCarte.GetHeight / R)
            Else
                Return New Rectangle(0, 0, X.Text / R, Y.Text / R)
            End If
        End Function
        ''' <summary>
        ''' Insets the frame by each margin divided by GetRapport, each rounded with CInt. Example:
        ''' a 400 by 283 frame, ratio 2.07 and all margins 100 give insets of 48 and a rectangle at
        ''' (48, 48) sized 304 by 187. Painting, hit-testing and dragging all use this rectangle, so
        ''' they stay aligned.
        ''' </summary>
        Private Function GetRectangleMarge() As Rectangle
            '***********************************
            ' retourne les dimensions de la forme réelle
            ' avec la marge par rapport au cadre original
            '***********************************
            Dim RCadre As Rectangle = GetRectangleCadre()
            Dim R As Single = GetRapport()
            Return New Rectangle(RCadre.X + CInt(XC.Text / R), RCadre.Y + CInt(YC.Text / R), RCadre.Width - CInt(WC.Text / R) - CInt(XC.Text / R), RCadre.Height - CInt(HC.Text / R) - CInt(YC.Text / R))
        End Function
        ''' <summary>
        ''' Map bounds scaled by GetRapport and shifted by the left and top margins; its size
        ''' ignores the right and bottom margins.
        ''' </summary>
        Private Function GetRectangleCarte() As Rectangle
            '***********************************
            ' retourne les dimensions de la forme réelle
            '***********************************
            Dim Rapporte As Single = GetRapportMarge()
            ' **********************************
            Dim R As Single = GetRapport()
            Dim RC As New Rectangle(0, 0, RectCarte.Width / R, RectCarte.Height / R)
            Return New Rectangle(RC.X + CInt(XC.Text / R), RC.Y + CInt(YC.Text / R), RC.Width, RC.Height)
        End Function
        '**************************************************
        '**************************************************
        '**************************************************
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint


            ' An exception in any drawing step ends painting silently, leaving whatever was
            ' already drawn.
            Try

                ' Every rectangle below converts the margin texts, so invalid input gives a plain
                ' gray box instead. Layers go from the bottom up: thumbnail, frame, map outline,
                ' handles.
                If IsValidSansMessage() Then
                    ' #####################################################
                    ' dessin de la vignette
                    DrawCarteBMP(e.Graphics)
                    ' #####################################################
                    'dessin du cadre
                    DrawCadre(e.Graphics)
                    ' #####################################################
                    ' dessin de la carte
                    DrawCarte(e.Graphics)
                    ' #####################################################
                    ' dessin des poignees
                    DrawPoignees(e.Graphics)
                    ' #####################################################
                Else
                    e.Graphics.Clear(Drawing.Color.Gray)
                End If

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' With IsPage, draws the thumbnail at the top-left of the margin rectangle, shrunk on one
        ''' side to keep the bitmap's proportions. Otherwise it draws the thumbnail at P's origin,
        ''' sized as in the constructor to fit P with the map's proportions.
        ''' </summary>
        Private Sub DrawCarteBMP(ByVal g As Drawing.Graphics)

            If BCarte Is Nothing Then
                ' #####################################################
                SetCarteContours()
                ' #####################################################
            End If

            ' ################################################"
            If mPrint.IsPage Then
                Dim RCarte As Rectangle = GetRectangleMarge()

                ' #################################################
                ' Dimension Après traitement
                Dim Rc As New Rectangle(0, 0, BCarte.Width, BCarte.Height)

                ' Example: a 304 by 187 margin area (1.63) and a 400 by 200 bitmap (2.0) take the
                ' width branch, so the image is drawn 304 by 152 and the whole bitmap is the
                ' source.
                If RCarte.Width / RCarte.Height > Rc.Width / Rc.Height Then
                    ' La hauteur est favorisée
                    RCarte = New Rectangle(RCarte.X, RCarte.Y, RCarte.Height * Rc.Width / Rc.Height, RCarte.Height)

                Else
                    ' La largeur est favorisée
                    RCarte = New Rectangle(RCarte.X, RCarte.Y, RCarte.Width, RCarte.Width * Rc.Height / Rc.Width)
                End If
                g.DrawImage(BCarte, RCarte, Rc, GraphicsUnit.Pixel)
            Else
                Dim S As Size = New Size(P.Width, P.Height)

                If S.Width / S.Height > mCarte.GetWidth / mCarte.GetHeight Then
                    ' La hauteur est favorisée
                    S = New Size(S.Height * mCarte.GetWidth / mCarte.GetHeight, S.Height)
                Else
                    ' La largeur est favorisée
                    S = New Size(S.Width, S.Width * mCarte.GetHeight / mCarte.GetWidth)
                End If
                Dim Rc As New Rectangle(0, 0, BCarte.Width, BCarte.Height)

                Dim RCarte As New Rectangle(0, 0, S.Width, S.Height)
                g.DrawImage(BCarte, RCarte, Rc, GraphicsUnit.Pixel)

            End If

        End Sub
        ''' <summary>
        ''' With IsPage, draws the page frame in black with a faint centred caption and the margin
        ''' rectangle with the gray border. Otherwise it overlays the map with one gray rectangle
        ''' per printed page, each numbered.
        ''' </summary>
        Private Sub DrawCadre(ByVal g As Drawing.Graphics)
            '##########################################################################
            ' GET RectanglePrint 
            Dim RCadre As Rectangle = GetRectangleCadre()
            Dim B As Utilities.Dessin.MyBord = New Utilities.Dessin.MyBord("Gris")

            If mPrint.IsPage Then
                ' ##############################
                ' Texte du cadre
                ' ##############################
                Dim rm As Rectangle = GetRectangleMarge()
                Dim MSF As New StringFormat
                MSF.LineAlignment = System.Drawing.StringAlignment.Center
                MSF.Alignment = System.Drawing.StringAlignment.Center

                g.DrawRectangle(New Pen(Color.Black, 2), RCadre)
                ' ##############################
                ' Marges
                ' ##############################
                Dim C As Color = Carte.Base.MyColor.OpacityColor(Color.Black, 20)
                Dim RF As New RectangleF(RCadre.X, RCadre.Y, RCadre.Width, RCadre.Height)
                g.DrawString("Cadre de la page", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(C), RF, MSF)
                MSF.Dispose()
                ' ############################"
                Dim RImprim As System.Drawing.RectangleF = mPDoc.DefaultPageSettings.PrintableArea
                B.DrawRectangle(g, rm)
            Else
                Dim i As Integer
                ' *************************************
                Dim Rapport As Double = GetRapportCadre()
                ' *************************************
                Dim FX As Single = (mPDoc.DefaultPageSettings.PrinterResolution.X / 96)
                Dim FY As Single = (mPDoc.DefaultPageSettings.PrinterResolution.Y / 96)
                ' *************************************
                Dim W As Integer = (mPDoc.DefaultPageSettings.PaperSize.Width - mPDoc.DefaultPageSettings.Margins.Left - mPDoc.DefaultPageSettings.Margins.Right) * FX
                Dim H As Integer = (mPDoc.DefaultPageSettings.PaperSize.Height - mPDoc.DefaultPageSettings.Margins.Top - mPDoc.DefaultPageSettings.Margins.Bottom) * FY
                ' *************************************
                If mPDoc.DefaultPageSettings.Landscape Then
                    ' ********************************
                    ' le use surface = h,w  au lieu de w,h
                    ' ********************************
                    H = (mPDoc.DefaultPageSettings.PaperSize.Width - mPDoc.DefaultPageSettings.Margins.Top - mPDoc.DefaultPageSettings.Margins.Bottom) * FX
                    ' In landscape, H comes from the paper width less the top and bottom margins,
                    ' and W from the paper height less the left and right margins.
                    W = (mPDoc.DefaultPageSettings.PaperSize.Height - mPDoc.DefaultPageSettings.Margins.Left - mPDoc.DefaultPageSettings.Margins.Right) * FY
                End If
                ' *************************************
                Dim R As Rectangle
                Dim r2 As Rectangle
                Dim mTexte As SizeF
                Dim mSize As Single

                ' Page i runs from 1 to the count GetNbImages returns for the map size and W by H.
                ' Each page's bounds from GetBoundsImage are divided by the GetRapportCadre ratio
                ' to land in preview pixels.
                For i = 1 To Carte.Base.Divers.MyBMPCalques.GetNbImages(mCarte.GetWidth, mCarte.GetHeight, W, H)
                    R = Carte.Base.Divers.MyBMPCalques.GetBoundsImage(i, mCarte.GetWidth, mCarte.GetHeight, W, H)
                    ' ********************************

                    r2 = New Rectangle(R.X / Rapport, R.Y / Rapport, R.Width / Rapport, R.Height / Rapport)
                    B.DrawRectangle(g, r2)
                    ' The label starts at 20 points and shrinks one point at a time until "Page i"
                    ' fits both sides of the page rectangle or the size reaches 4. It is then
                    ' drawn centred on the rectangle with that last measured size.
                    mSize = 20
                    Using mFont As New Font("Arial", mSize, FontStyle.Bold)
                        mTexte = g.MeasureString("Page " & i.ToString, mFont)
                    End Using
                    ' ###########################################
                    While mSize > 4 And (mTexte.Width > r2.Width Or mTexte.Height > r2.Height)
                        mSize -= 1
                        Using mFont As New Font("Arial", mSize, FontStyle.Bold)
                            mTexte = g.MeasureString("Page " & i.ToString, mFont)
                        End Using
                    End While
                    Using mFont As New Font("Arial", mSize, FontStyle.Bold), _
                          mBrush As New SolidBrush(Utilities.Dessin.MyColor.OpacityColor(Color.Gray, 50))
                        g.DrawString("Page " & i.ToString, mFont, mBrush, _
                                     r2.X + r2.Width / 2 - mTexte.Width / 2, r2.Y + r2.Height / 2 - mTexte.Height / 2)
                    End Using
                Next i

            End If

        End Sub
        ''' <summary>
        ''' Only with IsPage: outlines the margin rectangle in blue with a faint "Carte" caption at
        ''' its top centre; the tiled preview draws nothing here.
        ''' </summary>
        Private Sub DrawCarte(ByVal g As Drawing.Graphics)

            If mPrint.IsPage Then
                Dim RM As Rectangle = GetRectangleMarge()
                g.DrawRectangle(New Pen(Color.Blue, 1), RM)
                ' ##############################
                ' Texte de la carte
                ' ##############################
                Dim MSF As New StringFormat
                MSF.Alignment = System.Drawing.StringAlignment.Center
                MSF.LineAlignment = System.Drawing.StringAlignment.Near

                Dim RF As RectangleF = New RectangleF(RM.X, RM.Y, RM.Width, RM.Height)
                Dim mCouleur As Color = Carte.Base.MyColor.OpacityColor(Color.Blue, 20)
                g.DrawString("Carte", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(mCouleur), RF, MSF)
                MSF.Dispose()
            End If

        End Sub
        ''' <summary>
        ''' Draws nine handles: four corners, four edge midpoints and the centre of the margin
        ''' rectangle. They use the same point formulas as IsOnBorder, so a drawn handle sits where
        ''' a press is detected. Each is a 4 by 4 square from RectFromCoin's default radius 2, while
        ''' presses are tested within radius 4.
        ''' </summary>
        Private Sub DrawPoignees(ByVal g As Drawing.Graphics)
            ' ############################################################
            Dim pHG As Point
            Dim pHD As Point
            Dim pBG As Point
            Dim p_HG As Point
            Dim pMMM As Point
            ' ############################################################
            Dim RF As Rectangle
            ' ############################################################
            ' POG
            If mPrint.IsPage Then
                RF = GetRectangleMarge()

                ' #########################################
                pHG = New Point(RF.X, RF.Y)
                pHD = New Point(RF.X + RF.Width, RF.Y)
                pBG = New Point(RF.X, RF.Y + RF.Height)
                p_HG = New Point(RF.X + RF.Width, RF.Y + RF.Height)
                ' ############################
                pMMM = New Point(RF.X + RF.Width / 2, RF.Y)
                ' ############################
                Dim pMM As New Point(RF.X, RF.Y + RF.Height / 2)
                Dim p__MM As New Point(RF.X + RF.Width, RF.Y + RF.Height / 2)
                Dim pM_M As New Point(RF.X + RF.Width / 2, RF.Y + RF.Height)

                ' Midpoints are Doubles converted to Integer with banker's rounding: X 48 and
                ' width 305 give 200.5, stored as 200.
                Dim p As New Point(RF.X + RF.Width / 2, RF.Y + RF.Height / 2)
                ' ############################
                DrawCoin(g, RectFromCoin(pHG))
                DrawCoin(g, RectFromCoin(pHD))
                DrawCoin(g, RectFromCoin(pBG))
                DrawCoin(g, RectFromCoin(p_HG))
                ' ############################
                DrawCoin(g, RectFromCoin(pMMM))
                DrawCoin(g, RectFromCoin(pMM))
                DrawCoin(g, RectFromCoin(p__MM))
                DrawCoin(g, RectFromCoin(pM_M))
                ' ############################
                DrawCoin(g, RectFromCoin(p))
                ' ############################
            End If
        End Sub
        Private Sub DrawCoin(ByVal g As Drawing.Graphics, ByVal R As Rectangle)
            Using mPen As New Pen(Color.LightCoral, 2)
                g.DrawRectangle(mPen, R)
            End Using
        End Sub
        ''' <summary>
        ''' With no button pressed, shows a resize cursor matching the handle under the pointer.
        ''' With the left button held and a handle mode set by P_MouseDown, it turns the pointer
        ''' position into new margin texts and applies them at once through DimChanged, so the
        ''' margins follow the drag live.
        ''' </summary>
        Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
            ' As the preview is drawn, the handles are measured only on numeric margins.
            If Not mPrint.IsPage OrElse Not IsValidSansMessage() Then Exit Sub
            If e.Button = MouseButtons.None And mPrint.IsPage Then
                '############################
                Dim RF As Rectangle
                Dim t As TypeDeBord
                RF = GetRectangleMarge()
                ' #################################
                t = (IsOnBorder(RF, e.X, e.Y))
                Select Case t
                    Case TypeDeBord.NullePart : P.Cursor = System.Windows.Forms.Cursors.Default
                    Case TypeDeBord.CoinBasDroit, TypeDeBord.CoinHautGauche : P.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                    Case TypeDeBord.CoinBasGauche, TypeDeBord.CoinHautDroit : P.Cursor = System.Windows.Forms.Cursors.SizeNESW
                    Case TypeDeBord.MilieuBas, TypeDeBord.MilieuHaut : P.Cursor = System.Windows.Forms.Cursors.SizeNS
                    Case TypeDeBord.MilieuDroit, TypeDeBord.MilieuGauche : P.Cursor = System.Windows.Forms.Cursors.SizeWE
                    Case TypeDeBord.Milieu : P.Cursor = System.Windows.Forms.Cursors.SizeAll
                End Select
            ElseIf e.Button = MouseButtons.Left And mPrint.IsPage Then
                ' The nine handle members have the values below Normal, so this test accepts
                ' exactly the modes P_MouseDown can set.
                If mMode <> ModeDeplacement.Normal And mMode <= ModeDeplacement.Milieu Then
                    DeplacementCoinEnCours(e.X, e.Y)
                    DimChanged(Nothing, Nothing)
                End If
            End If
        End Sub
        ''' <summary>
        ''' On a one-page print a left press on a handle of the margins starts moving it; the ratio
        ''' is fixed for the drag.
        ''' </summary>
        Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If mPrint Is Nothing OrElse Not mPrint.IsPage OrElse e.Button <> MouseButtons.Left OrElse Not IsValidSansMessage() Then Exit Sub
            ' Hit-tests against the same margin rectangle the handles are drawn on.
            Dim T As TypeDeBord = IsOnBorder(GetRectangleMarge(), e.X, e.Y)
            If T = TypeDeBord.NullePart Then Exit Sub
            ' Freezing the ratio here lets the ratio functions return it whenever LockTextChanged
            ' is set during the drag.
            RapportFixe = GetRapport()
            ' TypeDeBord and ModeDeplacement share member names, so the mode is found by name;
            ' NullePart has no counterpart and was filtered out above.
            mMode = CType([Enum].Parse(GetType(ModeDeplacement), T.ToString), ModeDeplacement)
            mPoint = e.Location
            IsDeplacement = True
        End Sub
        ''' <summary>
        ''' Ends a drag. The mode and frozen ratio are reset only when the left button is released
        ''' over a handle, while IsDeplacement is cleared on any release that passes the guard; the
        ''' preview is then repainted.
        ''' </summary>
        Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
            If Not mPrint.IsPage OrElse Not IsValidSansMessage() Then Exit Sub
            Dim T As TypeDeBord
            Dim RF As Rectangle
            RF = GetRectangleMarge()
            ' #################################
            T = (IsOnBorder(RF, e.X, e.Y))

            If e.Button = MouseButtons.Left And T <> TypeDeBord.NullePart Then
                mMode = ModeDeplacement.Normal
                RapportFixe = 1
            End If
            ' #####################################################
            IsDeplacement = False
            SetCarteContours()
            ' #####################################################
            P.Invalidate()
        End Sub
        '**************************************************
        '**************************************************
        '**************************************************
        Public Function IsValid() As Boolean
            ' As in DimChanged, dots become commas before IsNumeric checks each box; text that is
            ' not numeric gets the message directly.
            If IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
                ' Numeric text beyond the Integer range is refused like text that is not numeric.
                If Not IsValidSansMessage() Then
                    MsgBox("Les dimensions doivent être numériques", MsgBoxStyle.Information, "Mise en page de l'impression")
                    Return False
                End If
                ' These conversions cannot overflow, because IsValidSansMessage has just converted
                ' the same texts.
                Dim X As Integer = XC.Text.Replace(".", ",")
                Dim Y As Integer = YC.Text.Replace(".", ",")
                Dim W As Integer = WC.Text.Replace(".", ",")
                Dim H As Integer = HC.Text.Replace(".", ",")

                Return True
            Else
                MsgBox("Les dimensions doivent être numériques", MsgBoxStyle.Information, "Mise en page de l'impression")
                Return False
            End If
        End Function
        ''' <summary>
        ''' The same test without a message: all four margin boxes must be numeric after the
        ''' dot-to-comma swap and fit an Integer. An OverflowException gives False, so "3000000000"
        ''' is refused. Painting and the mouse handlers call it to skip work while a box holds
        ''' partial input such as empty text.
        ''' </summary>
        Public Function IsValidSansMessage() As Boolean
            If IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
                Try
                    Dim X As Integer = XC.Text.Replace(".", ",")
                    Dim Y As Integer = YC.Text.Replace(".", ",")
                    Dim W As Integer = WC.Text.Replace(".", ",")
                    Dim H As Integer = HC.Text.Replace(".", ",")
                Catch ex As OverflowException
                    Return False
                End Try

                Return True
            Else
                Return False
            End If
        End Function
        '**************************************************
        '**************************************************
        '**************************************************
        Private Function DeplacementCoinEnCours(ByVal x As Integer, ByVal y As Integer)
            '******************************************
            ' 1) modif de la dimension du cadre
            '******************************************



            Dim R As Double = GetRapportCadre()
            ' -------------------------------------
            Dim Rapport As Double = GetRapport()
            ' -------------------------------------
            Dim RectCarte As Rectangle = GetRectangleMarge()
            ' From here on, RectCarte is this local margin rectangle, which hides the field of the
            ' same name.
            Dim RectCadre As Rectangle = GetRectangleCadre()

            ' R and Rapport were computed above before the lock, so they are live ratios, not
            ' RapportFixe. The lock stops DimChanged from firing for each box; the caller runs it
            ' once after the lock is cleared.
            LockTextChanged = True
            Select Case mMode
                ' A left or top margin is the pointer coordinate times Rapport; a right or bottom
                ' margin is the distance from the pointer to the frame's far edge times Rapport,
                ' floored by Int. Example: frame width 400, pointer x 350, Rapport 2.07 gives WC =
                ' Int(103.5) = 103. Pointers past the frame give negatives, which DimChanged turns
                ' into 0.
                Case ModeDeplacement.CoinBasDroit : WC.Text = Int(RectCadre.Width * Rapport - x * Rapport) : HC.Text = Int(RectCadre.Height * Rapport - y * Rapport)
                Case ModeDeplacement.CoinBasGauche : XC.Text = Int(x * Rapport) : HC.Text = Int(RectCadre.Height * Rapport - y * Rapport)
                Case ModeDeplacement.CoinHautDroit : WC.Text = Int(RectCadre.Width * Rapport - x * Rapport) : YC.Text = Int(y * Rapport)
                Case ModeDeplacement.CoinHautGauche : XC.Text = Int(x * Rapport) : YC.Text = Int(y * Rapport)

                Case ModeDeplacement.MilieuBas : HC.Text = Int(RectCadre.Height * Rapport - y * Rapport)
                Case ModeDeplacement.MilieuDroit : WC.Text = Int(RectCadre.Width * Rapport - x * Rapport)
                Case ModeDeplacement.MilieuGauche : XC.Text = Int(x * Rapport)
                Case ModeDeplacement.MilieuHaut : YC.Text = Int(y * Rapport)

                Case ModeDeplacement.Milieu
                    ' ###############################
                    Dim D1 As Double
                    Dim D2 As Double
                    ' The centre handle moves the rectangle without resizing it. D1 and D2 are the
                    ' pointer's offset from the rectangle's centre in page units; they are added
                    ' to the left and top margins and taken from the right and bottom. Example:
                    ' centre x 200, pointer x 210 and Rapport 2 add 20 to the left margin and
                    ' remove 20 from the right.
                    D2 = y - (RectCarte.Y + RectCarte.Height / 2)
                    D1 = x - (RectCarte.X + RectCarte.Width / 2)
                    D2 *= Rapport
                    D1 *= Rapport
                    ' ###############################


                    Dim mX As Double
                    mX = (RectCarte.X * Rapport)
                    mX = (RectCarte.Y * Rapport)
                    mX = (RectCadre.Width - RectCarte.Right) * Rapport
                    mX = (RectCadre.Height - RectCarte.Bottom) * Rapport
                    ' ###############################
                    YC.Text = Int((RectCarte.Y * Rapport) + D2)
                    XC.Text = Int((RectCarte.X * Rapport) + D1)
                    WC.Text = Int((RectCadre.Width - RectCarte.Right) * Rapport - D1)
                    HC.Text = Int((RectCadre.Height - RectCarte.Bottom) * Rapport - D2)


            End Select
            LockTextChanged = False
        End Function
        ''' <summary>
        ''' Tests the nine handle points in a fixed order, corners first, then edge midpoints, then
        ''' the centre, and returns the first hit. On a rectangle only 6 pixels wide the top-left
        ''' corner and top midpoint zones overlap, and the corner wins.
        ''' </summary>
        Private Function IsOnBorder(ByVal R As Rectangle, ByVal x As Integer, ByVal y As Integer) As TypeDeBord
            Dim pHG As Point
            Dim pHD As Point
            Dim pBG As Point
            Dim p_HG As Point
            Dim pMMM As Point

            ' ############################################################
            Dim pMM As Point
            Dim p__MM As Point
            Dim pM_M As Point

            Dim P As Point
            Dim PSouris As Point

            ' ############################################################

            ' ############################################################
            ' POG
            PSouris = New Point(x, y)

            ' #########################################
            pHG = New Point(R.X, R.Y)
            pHD = New Point(R.X + R.Width, R.Y)
            pBG = New Point(R.X, R.Y + R.Height)
            p_HG = New Point(R.X + R.Width, R.Y + R.Height)
            ' ############################
            pMMM = New Point(R.X + R.Width / 2, R.Y)
            ' ############################
            pMM = New Point(R.X, R.Y + R.Height / 2)
            p__MM = New Point(R.X + R.Width, R.Y + R.Height / 2)
            pM_M = New Point(R.X + R.Width / 2, R.Y + R.Height)

            P = New Point(R.X + R.Width / 2, R.Y + R.Height / 2)

            ' ############################
            If IsOnCoin(pHG, PSouris, 4) Then Return TypeDeBord.CoinHautGauche
            If IsOnCoin(pHD, PSouris, 4) Then Return TypeDeBord.CoinHautDroit
            If IsOnCoin(pBG, PSouris, 4) Then Return TypeDeBord.CoinBasGauche
            If IsOnCoin(p_HG, PSouris, 4) Then Return TypeDeBord.CoinBasDroit
            ' ############################
            If IsOnCoin(pMMM, PSouris, 4) Then Return TypeDeBord.MilieuHaut
            If IsOnCoin(pMM, PSouris, 4) Then Return TypeDeBord.MilieuGauche
            If IsOnCoin(p__MM, PSouris, 4) Then Return TypeDeBord.MilieuDroit
            If IsOnCoin(pM_M, PSouris, 4) Then Return TypeDeBord.MilieuBas
            ' ############################
            If IsOnCoin(P, PSouris, 4) Then Return TypeDeBord.Milieu
            ' ############################

            Return TypeDeBord.NullePart
        End Function
        ''' <summary>
        ''' The strict comparisons make the hit zone 2×Rayon−1 pixels wide: with Rayon 4 and a
        ''' corner at x 48, x from 45 to 51 hits, while 44 and 52 miss.
        ''' </summary>
        Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
            Dim R As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
            If PtSouris.X > R.X And PtSouris.Y > R.Y And PtSouris.X < R.X + R.Width And PtSouris.Y < R.Y + R.Height Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Square of side 2×Rayon centred on the point, used only for drawing handles; hit tests
        ''' use IsOnCoin's own square.
        ''' </summary>
        Private Function RectFromCoin(ByVal PtCoin As Point, Optional ByVal Rayon As Integer = 2) As Rectangle
            Return New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        End Function
    End Class

End Namespace
