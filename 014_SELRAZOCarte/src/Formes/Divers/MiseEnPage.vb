' Page-layout dialog for printing a map: it keeps the printed page size (X, Y) and the map's
' rectangle inside that page (XC, YC, WC, HC) in text boxes, draws a scaled preview of both in
' panel P, and lets the user drag the map's handles, the page corner, titles and the chosen
' layer's legend frames. Every preview coordinate goes through GetRapport, which fits the page
' into P with a 10-pixel border, and mouse positions are turned back into page pixels by
' multiplying by that same ratio. Printer, paper, resolution, orientation and margin choices are
' written to the PrintDocument and to the shared printer configuration, which is saved after each
' change. Unless a custom page is chosen, GetFormat then recomputes the page size from those
' choices. LockTextChanged must be raised around any code that fills several boxes at once, so
' that their change handlers do not repaint or recompute midway. Button1 applies the result to the
' map and its legends and ends the dialog with OK.
Namespace Formes.Divers
Partial Public Class MiseEnPage
    Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' True when the map has at least one title; it gates title drawing, title handles and title
    ''' hit tests.
    ''' </summary>
    Public IsTitre As Boolean = False
    ''' <summary>
    ''' Titles shown on the preview; the print constructor replaces this empty list with the map's
    ''' own Titres.
    ''' </summary>
    Public Titre As Carte.Couches.Titres.MyTitre2s = New Carte.Couches.Titres.MyTitre2s
    ''' <summary>
    ''' Title being dragged: GetTitre takes it from Titre on mouse down, and DeplacementTitreFin
    ''' puts it back and clears it.
    ''' </summary>
    Private onTitre As Carte.Couches.Titres.MyTitre2

    Private TTop As Integer, TLeft As Integer
    ''' <summary>
    ''' Legend frame of the chosen layer, in page pixels like X and Y; these defaults only hold
    ''' until SetIARectangles loads the real bounds.
    ''' </summary>
    Public IsLegend As Boolean = False
    Public LX As Integer = 100, LY As Integer = 50, LWidth As Integer = 150, LHeight As Integer = 300
    ''' <summary>
    ''' Read by both label drawers to decide whether the label is written flat or turned 90 degrees.
    ''' </summary>
    Public LOrientation As Legendes.MyLegends.TypeOrientationLegende = Legendes.MyLegends.TypeOrientationLegende.Verticale

    ''' <summary>
    ''' Diagram legend frame, with the same units and lifecycle as the legend frame above.
    ''' </summary>
    Public IsLegendDiagramme As Boolean = False
    Public LDX As Integer = 100, LDY As Integer = 50, LDWidth As Integer = 100, LDHeight As Integer = 50

    ''' <summary>
    ''' Set by Button1 once the layout has been applied to the map.
    ''' </summary>
    Public IsApplique As Boolean = False
    ''' <summary>
    ''' Preview rectangle of the map from the last paint. Hit tests and handles use it, so they
    ''' follow what was last drawn, not the text boxes.
    ''' </summary>
    Dim RectCarte As Rectangle
    ''' <summary>
    ''' Diagram chart legend frame in page pixels. RectGRAPH2 holds the same frame in preview pixels
    ''' and is refreshed only by DrawGRAPH.
    ''' </summary>
    Public RectGRAPH As Rectangle
    Dim RectGRAPH2 As Rectangle
    Public IsGRAPH As Boolean = False

    ''' <summary>
    ''' Starts True, so change events raised while the designer and the constructor fill the boxes
    ''' are ignored until Load has run Init.
    ''' </summary>
    Dim LockTextChanged As Boolean = True
    Dim RapportFixe As Single = 1
    ''' <summary>
    ''' Cached preview thumbnail of the whole page; SetCarteContours builds it on demand and
    ''' DrawCarteBMP draws it at (10, 10).
    ''' </summary>
    Dim BCarte As Bitmap
    Public Enum FormatPage
        Personalisé = 0
        A5 = 1
        A4 = 2
        A3 = 3
    End Enum
    Dim mMode As ModeDeplacement = ModeDeplacement.Normal
    Dim mPoint As System.Drawing.Point
    Dim mPage As FormatPage = FormatPage.Personalisé
    ''' <summary>
    ''' The names double as the Oriente combo texts and are parsed back by name, so renaming a
    ''' member changes what the user sees and selects.
    ''' </summary>
    Public Enum OrientePage
        Portrait = 0
        Paysage = 1
    End Enum
    Dim mOriente As OrientePage = OrientePage.Paysage
    Dim mCC As Carte.Base.Divers.ICarteControl
    ''' <summary>
    ''' Print document this dialog edits; it comes from the cloned MyPrint and is replaced when the
    ''' print dialog returns OK.
    ''' </summary>
    Public mPDoc As System.Drawing.Printing.PrintDocument
    Dim mCarte As Carte.Base.Divers.ICarte
    Public mPrint As Carte.Base.Divers.MyPrint

    ''' <summary>
    ''' Which of the nine handle points of a rectangle the pointer is on, as returned by IsOnBorder.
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
    ''' Current drag target. The first nine names repeat TypeDeBord so that P_MouseDown can parse
    ''' them, and each GRAPH name is one of those names plus that suffix. P_MouseMove also relies on
    ''' the order: values up to Milieu are map handles, and values from CoinHautGaucheGRAPH upward
    ''' are chart legend handles.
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

    ''' <summary>
    ''' Bare constructor: it sets up only the designer controls and the two hand-wired handlers.
    ''' mCarte, mPrint and mPDoc stay unset, yet Init reads mPDoc and mPrint when the form loads.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' P.MouseDown and Button1.Click have no Handles clause, so each constructor wires them
        ' here.
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub


    ''' <summary>
    ''' Print constructor: it takes the map, its control and a clone of the print settings. It fills
    ''' the boxes with the control's current size and the map's bounds at full scale.
    ''' </summary>
    Public Sub New(ByVal Print As Carte.Base.Divers.MyPrint)
        MyBase.New()
        Me.InitializeComponent()
        mCarte = Print.mCarte
        mCC = Print.mCarte.Picture
        mPrint = Print.Clone
        mPDoc = mPrint.PDoc
        Ajuster.Checked = True
        ' mPrint must already be set at this point, because this box's CheckedChanged handler
        ' writes mPrint.IsPage and has no lock guard.
        IsPagePerso.Checked = True
        ' The page size starts as the control's current size; these writes do not repaint because
        ' LockTextChanged is still True.
        X.Text = mCC.SizeControl.Width
        Y.Text = mCC.SizeControl.Height
        Dim R As System.Drawing.Rectangle
        ' The map's bounds at full scale become the initial map rectangle inside the page.
        R = mCarte.GetBoundsAt100Pct
        XC.Text = R.X
        YC.Text = R.Y
        WC.Text = R.Width
        HC.Text = R.Height
        ' The ratio box starts at 1 and stays disabled until IsRapport is checked.
        Rapport.Text = "1"
        ' Titles are shown only when the map has a non-empty list; otherwise IsTitre stays False
        ' and the empty list created with the field is kept.
        If Not mCarte.Titres Is Nothing Then
            If mCarte.Titres.Count > 0 Then
                Titre = mCarte.Titres
                IsTitre = True
            End If
        End If
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub

    ''' <summary>
    ''' ChangePrinter and SetDefaut already clear LockTextChanged during Init; clearing it again
    ''' here leaves the form unlocked whatever path Init took.
    ''' </summary>
    Private Sub TailleCadre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        LockTextChanged = False
    End Sub

    ''' <summary>
    ''' Loads the printer list into the shared configuration, saves it, selects the default printer
    ''' and fills the printer combo. SetDefaut then fills the paper, resolution, orientation and
    ''' layer choices, and finally SetIARectangles reads the chosen layer's legend frames.
    ''' </summary>
    Friend Sub Init()
        Rapport.Enabled = False
        Config.Déclarations.CONFIG.GENERAL.mPrinters.LoadPrinters(mPDoc)
        Config.Configuration.MyCONFIG.SavePrinters()
        ' The document's printer becomes the configured default before ChangePrinter reads it
        ' back.
        mPDoc.PrinterSettings.PrinterName = Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter
        Imprimante.Items.Clear()
        Dim MyKVP As KeyValuePair(Of String, Config.Configuration.MyPrinter)
        For Each MyKVP In Config.Déclarations.CONFIG.GENERAL.mPrinters
            Imprimante.Items.Add(MyKVP.Value.PrinterName)
        Next
        Imprimante.Text = Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter
        SetDefaut()
        SetIARectangles()
    End Sub

    ''' <summary>
    ''' Raises the lock while the combos are filled, but ChangePrinter clears it on return, so the
    ''' ParentORI fill below runs unlocked.
    ''' </summary>
    Friend Sub SetDefaut()
        LockTextChanged = True
        ChangePrinter()
        ParentORI.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(Fonctions.TypeDeParent))
            ParentORI.Items.Add(S)
        Next
        ' ParentORI starts on the whole map, so the first legends shown are the map's own.
        ParentORI.Text = Fonctions.TypeDeParent.Carte.ToString

        IsPagePerso.Checked = mPrint.IsPage

        LockTextChanged = False
        ' Called directly because assigning Checked its current value raises no CheckedChanged.
        ' The enabled state of X and Y and the printer-derived page size must still be applied.
        IsPagePerso_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Refreshes the paper, resolution, orientation and margin boxes from the printer now named in
    ''' mPDoc. It always ends with LockTextChanged False, whatever the caller had set. When the
    ''' configuration has no entry for that printer, it only empties the paper and resolution lists.
    ''' </summary>
    Public Sub ChangePrinter()
        Dim I7 As Integer = 0
        LockTextChanged = True
        Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter = mPDoc.PrinterSettings.PrinterName
        Dim MyPrinter__ As Config.Configuration.MyPrinter = Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
        If MyPrinter__ Is Nothing Then
            Page.Items.Clear()
            DPI.Items.Clear()
            Exit Sub
        End If
        Page.SuspendLayout()
        Page.Items.Clear()
        Dim I1 As Integer
        ' I7 ends on the last paper whose name equals the printer's default, or on 0 when none
        ' does. Selecting it does not apply it, because the lock is up.
        For I1 = 0 To MyPrinter__.PaperNames.Count - 1
            Page.Items.Add(MyPrinter__.PaperNames(I1))
            If MyPrinter__.PaperNames(I1) = MyPrinter__.DefaultPaperName Then
                I7 = I1
            End If
        Next
        Page.SelectedIndex = I7
        Page.ResumeLayout(False)
        DPI.SuspendLayout()
        DPI.Items.Clear()
        Dim I2 As Integer
        For I2 = 0 To MyPrinter__.Resolutions.Count - 1
            DPI.Items.Add(MyPrinter__.Resolutions(I2))
        Next
        DPI.Text = MyPrinter__.DefaultResolution
        DPI.ResumeLayout(False)
        ' Orientation comes from the document rather than from the stored configuration, and the
        ' configuration is brought in line with it.
        Config.Déclarations.CONFIG.GENERAL.mPrinters.IsLandscape = mPDoc.DefaultPageSettings.Landscape
        If mPDoc.DefaultPageSettings.Landscape Then
            mOriente = OrientePage.Paysage
        Else
            mOriente = OrientePage.Portrait
        End If

        ' Margins are shown from the configuration; they are pushed into the document only when
        ' MargeChanged runs.
        XMarge.Text = Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginLeft
        YMarge.Text = Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginTop
        WMarge.Text = Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginRight
        HMarge.Text = Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginBottom
        Oriente.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(OrientePage))
            Oriente.Items.Add(S)
        Next
        Oriente.Text = mOriente.ToString
        LockTextChanged = False
    End Sub

    ''' <summary>
    ''' Cancel leaves the map untouched; only Button1 writes to it.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Checks the boxes before applying and tells the user why a check fails. In ratio mode only
    ''' Rapport is checked, and it must be a number above 0; otherwise all six page and map boxes
    ''' must be numeric. Dots are turned into commas before every test, so "1.5" is tested as "1,5".
    ''' The CInt conversions raise OverflowException for values outside the Integer range instead of
    ''' returning False.
    ''' </summary>
    Public Function IsValid() As Boolean
        If IsRapport.Checked Then
            If IsNumeric(Rapport.Text.Replace(".", ",")) Then
                If CDbl(Rapport.Text.Replace(".", ",")) > 0 Then
                    Return True
                Else
                    MsgBox("Le rapport doit être positif", MsgBoxStyle.Information, "Mise en page")
                End If
            Else
                MsgBox("Le rapport doit être numérique", MsgBoxStyle.Information, "Mise en page")
            End If
            Return False
        End If
        If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) And IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
            Dim X_ As Integer = CInt(X.Text.Replace(".", ","))
            Dim Y_ As Integer = CInt(Y.Text.Replace(".", ","))
            Dim XC_ As Integer = CInt(XC.Text.Replace(".", ","))
            Dim YC_ As Integer = CInt(YC.Text.Replace(".", ","))
            Dim WC_ As Integer = CInt(WC.Text.Replace(".", ","))
            Dim HC_ As Integer = CInt(HC.Text.Replace(".", ","))
            Return True
        Else
            MsgBox("Les dimensions du cadre et de la carte doivent être numériques", MsgBoxStyle.Information, "Mise en page")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same rules as IsValid but without message boxes. P_Paint and RapportChanged use it, and they
    ''' run on every repaint or keystroke.
    ''' </summary>
    Public Function IsValidSansMessage() As Boolean
        If IsRapport.Checked Then
            If IsNumeric(Rapport.Text.Replace(".", ",")) Then
                If CDbl(Rapport.Text.Replace(".", ",")) > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) And IsNumeric(XC.Text.Replace(".", ",")) And IsNumeric(YC.Text.Replace(".", ",")) And IsNumeric(WC.Text.Replace(".", ",")) And IsNumeric(HC.Text.Replace(".", ",")) Then
                Dim X_ As Integer = CInt(X.Text.Replace(".", ","))
                Dim Y_ As Integer = CInt(Y.Text.Replace(".", ","))
                Dim XC_ As Integer = CInt(XC.Text.Replace(".", ","))
                Dim YC_ As Integer = CInt(YC.Text.Replace(".", ","))
                Dim WC_ As Integer = CInt(WC.Text.Replace(".", ","))
                Dim HC_ As Integer = CInt(HC.Text.Replace(".", ","))
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Editing a page or map box only repaints; P_Paint reads the boxes again.
    ''' </summary>
    Private Sub DimChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.TextChanged, Y.TextChanged, XC.TextChanged, YC.TextChanged, WC.TextChanged, HC.TextChanged
        If LockTextChanged Then Exit Sub
        P.Invalidate()
    End Sub


    ''' <summary>
    ''' Ratio mode greys out the direct size boxes and the page options and enables Rapport; leaving
    ''' it does the reverse. Either way the thumbnail is then rebuilt at the current page size.
    ''' </summary>
    Private Sub IsRapport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsRapport.CheckedChanged
        If LockTextChanged Then Exit Sub
        If IsRapport.Checked Then
            X.Enabled = False
            Y.Enabled = False
            XC.Enabled = False
            YC.Enabled = False
            WC.Enabled = False
            HC.Enabled = False
            Ajuster.Enabled = False

            Button3.Enabled = False
            IsPagePerso.Enabled = False
            IsRedim.Enabled = False
            Rapport.Enabled = True
        Else
            X.Enabled = True
            Y.Enabled = True
            XC.Enabled = True
            YC.Enabled = True
            WC.Enabled = True
            HC.Enabled = True
            Ajuster.Enabled = True

            Button3.Enabled = True
            IsPagePerso.Enabled = True
            IsRedim.Enabled = True
            Rapport.Enabled = False
        End If
        SetCarteContours(True)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Scales the control size and the map's current drawing frame by the ratio. Example: ratio 2
    ''' with an 800x600 control and a frame at (10, 20, 700, 500) gives X=1600, Y=1200, XC=20,
    ''' YC=40, WC=1400 and HC=1000.
    ''' </summary>
    Private Sub RapportChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rapport.TextChanged
        If LockTextChanged Then Exit Sub
        ' Raised so that the six box writes below do not each repaint; one Invalidate follows.
        LockTextChanged = True
        If IsValidSansMessage() Then
            Dim R As Double = CDbl(Rapport.Text.Replace(".", ","))
            X.Text = R * mCC.SizeControl.Width
            Y.Text = R * mCC.SizeControl.Height
            Dim R2 As Rectangle = mCarte.CadreDessin
            XC.Text = R * R2.X
            YC.Text = R * R2.Y
            WC.Text = R * R2.Width
            HC.Text = R * R2.Height
        End If
        LockTextChanged = False
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Toggling the fit option rebuilds the thumbnail before repainting.
    ''' </summary>
    Private Sub Ajuster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ajuster.CheckedChanged
        If LockTextChanged Then Exit Sub
        SetCarteContours(True)
        P.Invalidate()
    End Sub


    ''' <summary>
    ''' Builds the preview thumbnail at the size the page frame has in P, that is X and Y divided by
    ''' the preview ratio. It does so only when Forced is True or no thumbnail exists yet, and each
    ''' of the three modes takes the same path. Example: X=1000 and Y=500 at ratio 2 ask GetVignette
    ''' for 500x250.
    ''' </summary>
    Private Sub SetCarteContours(ByVal Forced As Boolean)
        Dim HC_ As Single
        If IsRapport.Checked Then
            If BCarte Is Nothing Or Forced Then
                HC_ = GetRapport()
                Dim R2 As Rectangle = New Rectangle(10, 10, CDbl(X.Text) / HC_, CDbl(Y.Text) / HC_)
                BCarte = mCarte.GetVignette(R2.Width, R2.Height)
            End If
        ElseIf Ajuster.Checked Then
            If BCarte Is Nothing Or Forced Then
                HC_ = GetRapport()
                Dim R2 As Rectangle = New Rectangle(10, 10, CDbl(X.Text) / HC_, CDbl(Y.Text) / HC_)
                BCarte = mCarte.GetVignette(R2.Width, R2.Height)
            End If
        Else
            If BCarte Is Nothing Or Forced Then
                HC_ = GetRapport()
                Dim R2 As Rectangle = New Rectangle(10, 10, CDbl(X.Text) / HC_, CDbl(Y.Text) / HC_)
                BCarte = mCarte.GetVignette(R2.Width, R2.Height)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Preview ratio, in page pixels per preview pixel. It is the larger of the width and height
    ''' ratios, so the whole page fits in P with a 10-pixel border on each side. Example: X=1200 and
    ''' Y=400 in a 620x420 panel give 1200/600=2 and 400/400=1, so the ratio is 2 and the page is
    ''' drawn 600x200 at (10, 10). Both branches return that same value. X or Y text that is not a
    ''' number makes CDbl throw.
    ''' </summary>
    Private Function GetRapport() As Single
        Dim RPort1 As Single
        Dim RPort2 As Single
        Dim RPort3 As Single
        RPort1 = CDbl(X.Text) / (P.Width - 20)
        RPort2 = CDbl(Y.Text) / (P.Height - 20)
        If Not LockTextChanged Then
            RPort3 = Math.Max(RPort1, RPort2)
            Return RPort3
        Else
            RPort3 = Math.Max(RPort1, RPort2)
            Return RPort3
        End If
    End Function

    ''' <summary>
    ''' Paints in layers: thumbnail, page frame, map rectangle (which also stores RectCarte for hit
    ''' testing), titles, legends, then handles on top. Invalid boxes give a grey panel instead. Any
    ''' exception stops painting at that point and is swallowed, leaving whatever was drawn so far.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Try
            If IsValidSansMessage() Then
                DrawCarteBMP(e.Graphics)
                DrawCadre(e.Graphics)
                DrawCarte(e.Graphics)
                DrawTitre(e.Graphics)
                DrawLegende(e.Graphics)
                DrawLegendeDiagramme(e.Graphics)
                DrawPoignees(e.Graphics)
            Else
                e.Graphics.Clear(Color.Gray)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only R2's location is used: the thumbnail is drawn at its own pixel size from (10, 10), and
    ''' SetCarteContours already sized it to the page frame.
    ''' </summary>
    Private Sub DrawCarteBMP(ByVal g As Graphics)
        Dim HC_ As Single
        HC_ = GetRapport()
        Dim R2 As Rectangle = New Rectangle(10, 10, CDbl(X.Text) / HC_, CDbl(Y.Text) / HC_)
        Dim R3 As Rectangle = New Rectangle(10 + CDbl(XC.Text) / HC_, 10 + CDbl(YC.Text) / HC_, CDbl(WC.Text) / HC_, CDbl(HC.Text) / HC_)
        If BCarte Is Nothing Then SetCarteContours(True)
        g.DrawImage(BCarte, R2.X, R2.Y)
    End Sub

    ''' <summary>
    ''' Draws the page frame with a faint centred label; its bottom-right corner is the handle that
    ''' IsOnCadre tests.
    ''' </summary>
    Private Sub DrawCadre(ByVal g As Graphics)
        Dim HC_ As Single
        HC_ = GetRapport()
        Dim R2 As Rectangle = New Rectangle(10, 10, CDbl(X.Text) / HC_, CDbl(Y.Text) / HC_)
        g.DrawRectangle(New Pen(Color.Black, 2), R2)
        Dim rColor As Color = Carte.Base.MyColor.OpacityColor(Color.Black, 20)
        Dim rS As StringFormat = New StringFormat
        rS.LineAlignment = StringAlignment.Center
        rS.Alignment = StringAlignment.Center
        Dim rF As RectangleF = New RectangleF(R2.X, R2.Y, R2.Width, R2.Height)
        g.DrawString("Cadre de la page", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(rColor), rF, rS)
        rS.Dispose()
    End Sub

    ''' <summary>
    ''' Maps the map rectangle into the preview as 10 + value / ratio. Example: XC=200 and WC=600 at
    ''' ratio 2 give x=110 and width 300.
    ''' </summary>
    Private Sub DrawCarte(ByVal g As Graphics)
        Dim HC_ As Single
        HC_ = GetRapport()

        Dim R2 As Rectangle = New Rectangle(10 + CDbl(XC.Text) / HC_, 10 + CDbl(YC.Text) / HC_, CDbl(WC.Text) / HC_, CDbl(HC.Text) / HC_)
        ' Stored for the three mouse handlers and DrawPoignees.
        RectCarte = R2
        g.DrawRectangle(New Pen(Color.Blue, 1), R2)
        Dim rS As StringFormat = New StringFormat
        rS.Alignment = StringAlignment.Center
        rS.LineAlignment = StringAlignment.Near
        Dim rF As RectangleF = New RectangleF(R2.X, R2.Y, R2.Width, R2.Height)
        Dim rColor As Color = Carte.Base.MyColor.OpacityColor(Color.Blue, 20)
        g.DrawString("Carte", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(rColor), rF, rS)
        rS.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the chart legend frame and stores its preview position in RectGRAPH2, which the hit
    ''' tests read. It is called only from DrawLegende, so RectGRAPH2 follows RectGRAPH only while
    ''' both IsLegend and IsGRAPH are set.
    ''' </summary>
    Private Sub DrawGRAPH(ByVal g As Graphics)
        If Not (IsLegend Or IsGRAPH) Then Exit Sub
        Dim HC_ As Single
        HC_ = GetRapport()

        Dim R2 As Rectangle = New Rectangle(10 + CInt(RectGRAPH.X / HC_), 10 + CInt(RectGRAPH.Y / HC_), CInt(RectGRAPH.Width / HC_), CInt(RectGRAPH.Height / HC_))
        RectGRAPH2 = R2
        g.DrawRectangle(New Pen(Color.Green, 1), R2)
        Dim rS As StringFormat = New StringFormat
        rS.Alignment = StringAlignment.Center
        rS.LineAlignment = StringAlignment.Near
        Dim rF As RectangleF = New RectangleF(R2.X, R2.Y, R2.Width, R2.Height)
        Dim rColor As Color = Carte.Base.MyColor.OpacityColor(Color.Green, 20)
        g.DrawString("Graph", New Font("Arial", 14, FontStyle.Bold), New SolidBrush(rColor), rF, rS)
        rS.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the handles: nine 4x4 squares on the map rectangle (corners, edge middles, centre), a
    ''' square at each title centre, the legend centre with the chart legend's nine, the diagram
    ''' legend centre, and the page frame's bottom-right corner. The hit tests use a radius of 4
    ''' around these same points, so the clickable area is larger than the square drawn.
    ''' </summary>
    Private Sub DrawPoignees(ByVal g As Graphics)
        Dim HC_ As Single
        Dim P1c1 As Point 'coin1
        Dim P1c2 As Point 'coin2
        Dim P1c3 As Point 'coin3
        Dim P1c4 As Point 'coin4

        P1c1 = New Point(RectCarte.X, RectCarte.Y)
        P1c2 = New Point(RectCarte.X + RectCarte.Width, RectCarte.Y)
        P1c3 = New Point(RectCarte.X, RectCarte.Y + RectCarte.Height)
        P1c4 = New Point(RectCarte.X + RectCarte.Width, RectCarte.Y + RectCarte.Height)

        Dim P1m1 As Point
        Dim P1m2 As Point
        Dim P1m3 As Point
        Dim P1m4 As Point

        ' Width / 2 is floating division; storing it in a Point coordinate rounds .5 to the even
        ' integer, which matches IsOnBorder, since it computes the same points the same way.
        P1m1 = New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y)
        P1m2 = New Point(RectCarte.X, RectCarte.Y + RectCarte.Height / 2)
        P1m3 = New Point(RectCarte.X + RectCarte.Width, RectCarte.Y + RectCarte.Height / 2)
        P1m4 = New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y + RectCarte.Height)

        Dim P1m5 As Point
        P1m5 = New Point(RectCarte.X + RectCarte.Width / 2, RectCarte.Y + RectCarte.Height / 2)
        DrawCoin(g, RectFromCoin(P1c1, 2))
        DrawCoin(g, RectFromCoin(P1c2, 2))
        DrawCoin(g, RectFromCoin(P1c3, 2))
        DrawCoin(g, RectFromCoin(P1c4, 2))
        DrawCoin(g, RectFromCoin(P1m1, 2))
        DrawCoin(g, RectFromCoin(P1m2, 2))
        DrawCoin(g, RectFromCoin(P1m3, 2))
        DrawCoin(g, RectFromCoin(P1m4, 2))
        DrawCoin(g, RectFromCoin(P1m5, 2))
        HC_ = GetRapport()

        If IsTitre Then
            For I As Integer = 0 To Titre.Count - 1
                DrawCoin(g, RectFromCoin(New Point(10 + CInt(Titre(I).Centre.X / HC_), 10 + CInt(Titre(I).Centre.Y / HC_)), 2))
            Next
        End If

        If IsLegend Then
            ' The legend handle sits at the frame's centre, the same point IsOnLegend tests.
            DrawCoin(g, RectFromCoin(New Point(CInt(10 + LX / HC_ + CInt(LWidth / 2 / HC_)), CInt(10 + LY / HC_ + CInt(LHeight / 2 / HC_))), 2))
            ' Chart legend handles appear only while the legend is shown, because its frame is
            ' drawn from DrawLegende.
            DrawPoigneesGRAPH(g)
        End If

        If IsLegendDiagramme Then
            DrawCoin(g, RectFromCoin(New Point(10 + CInt(LDX / HC_) + CInt(LDWidth / 2 / HC_), 10 + CInt(LDY / HC_) + CInt(LDHeight / 2 / HC_)), 2))
        End If

        ' Page frame corner handle, at the point that IsOnCadre and DeplacementCadreEnCours use.
        DrawCoin(g, RectFromCoin(New Point(10 + CInt(CDbl(X.Text) / HC_), 10 + CInt(CDbl(Y.Text) / HC_)), 2))
    End Sub

    ''' <summary>
    ''' Same nine handles as the map's, placed on RectGRAPH2 from the last DrawGRAPH.
    ''' </summary>
    Private Sub DrawPoigneesGRAPH(ByVal g As Graphics)
        If Not IsGRAPH Then Exit Sub

        Dim P1c1 As Point 'coin1
        Dim P1c2 As Point 'coin2
        Dim P1c3 As Point 'coin3
        Dim P1c4 As Point 'coin4

        P1c1 = New Point(RectGRAPH2.X, RectGRAPH2.Y)
        P1c2 = New Point(RectGRAPH2.X + RectGRAPH2.Width, RectGRAPH2.Y)
        P1c3 = New Point(RectGRAPH2.X, RectGRAPH2.Y + RectGRAPH2.Height)
        P1c4 = New Point(RectGRAPH2.X + RectGRAPH2.Width, RectGRAPH2.Y + RectGRAPH2.Height)

        Dim P1m1 As Point
        Dim P1m2 As Point
        Dim P1m3 As Point
        Dim P1m4 As Point

        P1m1 = New Point(RectGRAPH2.X + RectGRAPH2.Width / 2, RectGRAPH2.Y)
        P1m2 = New Point(RectGRAPH2.X, RectGRAPH2.Y + RectGRAPH2.Height / 2)
        P1m3 = New Point(RectGRAPH2.X + RectGRAPH2.Width, RectGRAPH2.Y + RectGRAPH2.Height / 2)
        P1m4 = New Point(RectGRAPH2.X + RectGRAPH2.Width / 2, RectGRAPH2.Y + RectGRAPH2.Height)

        Dim P1m5 As Point
        P1m5 = New Point(RectGRAPH2.X + RectGRAPH2.Width / 2, RectGRAPH2.Y + RectGRAPH2.Height / 2)
        DrawCoin(g, RectFromCoin(P1c1, 2))
        DrawCoin(g, RectFromCoin(P1c2, 2))
        DrawCoin(g, RectFromCoin(P1c3, 2))
        DrawCoin(g, RectFromCoin(P1c4, 2))
        DrawCoin(g, RectFromCoin(P1m1, 2))
        DrawCoin(g, RectFromCoin(P1m2, 2))
        DrawCoin(g, RectFromCoin(P1m3, 2))
        DrawCoin(g, RectFromCoin(P1m4, 2))
        DrawCoin(g, RectFromCoin(P1m5, 2))
    End Sub

    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle)
        g.DrawRectangle(New Pen(Color.LightCoral, 2), R)
    End Sub

    ''' <summary>
    ''' Draws an overlay for each title; the indexed overload itself returns when IsTitre is False.
    ''' </summary>
    Private Sub DrawTitre(ByVal g As Graphics)
        For I As Integer = 0 To Titre.Count - 1
            DrawTitre(g, I)
        Next
    End Sub

    ''' <summary>
    ''' Draws one title with its font scaled down by the preview ratio, centred on its Centre mapped
    ''' into the preview, over its background fill and under its border. Example: a 24-point font at
    ''' ratio 2 is measured and drawn at 12 points, and a Centre of (400, 100) puts the box's centre
    ''' at (210, 60).
    ''' </summary>
    Private Sub DrawTitre(ByVal g As Graphics, ByVal Index As Integer)
        If Not IsTitre Then Exit Sub
        Dim Rapport1 As Single
        Rapport1 = GetRapport()
        Dim S2 As SizeF
        S2 = g.MeasureString(Titre(Index).mT.Texte, New Font(Titre(Index).mT.F.FontFamily, Titre(Index).mT.F.Size / Rapport1))
        Dim F As StringFormat = New StringFormat
        F.Alignment = StringAlignment.Center
        F.LineAlignment = StringAlignment.Center
        Dim T As Color = Carte.Base.MyColor.OpacityColor(Titre(Index).mT.BackTexte.Interieur.Col1, 50)
        Dim CR3 As RectangleF
        CR3 = New RectangleF(10 + CInt(Titre(Index).Centre.X / Rapport1) - S2.Width / 2, 10 + CInt(Titre(Index).Centre.Y / Rapport1) - S2.Height / 2, S2.Width, S2.Height)
        Titre(Index).mT.Back.Interieur.DrawRectangle(g, Rectangle.Round(CR3))
        g.DrawString(Titre(Index).mT.Texte, New Font(Titre(Index).mT.F.FontFamily, Titre(Index).mT.F.Size / Rapport1, Titre(Index).mT.F.Style), New SolidBrush(T), CR3, F)
        Titre(Index).mT.Back.Bord.DrawRectangle(g, Rectangle.Round(CR3))
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Maps the legend frame like the map rectangle, as 10 + value / ratio; the chart legend frame
    ''' is drawn only from here.
    ''' </summary>
    Private Sub DrawLegende(ByVal g As Graphics)
        If Not IsLegend Then Exit Sub
        Dim Rapport__ As Single = GetRapport()
        Dim CR As Rectangle
        CR = New Rectangle(CInt(10 + LX / Rapport__), CInt(10 + LY / Rapport__), CInt(LWidth / Rapport__), CInt(LHeight / Rapport__))
        g.DrawRectangle(New Pen(Color.Orange, 2), CR)
        DrawLegende(g, CR)
        If IsGRAPH Then DrawGRAPH(g)
    End Sub

    ''' <summary>
    ''' Writes the label "Légende" in the frame. Horizontal places it at the frame's top-left.
    ''' Vertical moves the origin to the frame's horizontal middle and down by half the spare
    ''' height, then turns 90 degrees so the text runs downward, centred along the frame's height.
    ''' Example: a 100-pixel-high frame with 60-pixel-wide text starts the text 20 pixels below the
    ''' top. Any other orientation keeps the identity transform, which puts the label at P's origin.
    ''' </summary>
    Friend Sub DrawLegende(ByVal g As Graphics, ByVal R As Rectangle)
        Dim S2 As SizeF
        S2 = g.MeasureString("Légende", New Font("Arial", 12, FontStyle.Bold))
        Dim R3 As RectangleF
        R3 = New RectangleF(0, 0, S2.Width, S2.Height)
        ' The state is saved so that the transform and smoothing set below do not leak into later
        ' drawing; it is restored at the end.
        Dim gState = g.Save()
        Dim Matrix___ As New Drawing2D.Matrix
        If LOrientation = Legendes.MyLegends.TypeOrientationLegende.Horizontale Then
            Matrix___.Translate(R.Left, R.Top)
        ElseIf LOrientation = Legendes.MyLegends.TypeOrientationLegende.Verticale Then
            Matrix___.Translate(R.Left + R.Width / 2, R.Top + (R.Height - S2.Width) / 2)
            Matrix___.Rotate(90)
        End If
        g.MultiplyTransform(Matrix___)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim F As StringFormat = New StringFormat
        F.Alignment = StringAlignment.Near
        F.LineAlignment = StringAlignment.Center

        Dim T As Color = Carte.Base.MyColor.OpacityColor(Color.Orange, 50)
        g.DrawString("Légende", New Font("Arial", 12, FontStyle.Bold), New SolidBrush(T), R3, F)
        F.Dispose()
        g.Restore(gState)
    End Sub

    Private Sub DrawLegendeDiagramme(ByVal g As Graphics)
        If Not IsLegendDiagramme Then Exit Sub
        Dim Rapport__ As Single = GetRapport()
        Dim CR As Rectangle
        CR = New Rectangle(10 + CInt(LDX / Rapport__), 10 + CInt(LDY / Rapport__), CInt(LDWidth / Rapport__), CInt(LDHeight / Rapport__))
        g.DrawRectangle(New Pen(Color.Violet, 2), CR)
        DrawLegendeDiagramme(g, CR)
    End Sub

    ''' <summary>
    ''' Same layout as the legend label, with the text "Diagrammes"; it follows LOrientation, the
    ''' main legend's orientation.
    ''' </summary>
    Friend Sub DrawLegendeDiagramme(ByVal g As Graphics, ByVal R As Rectangle)
        Dim S2 As SizeF
        S2 = g.MeasureString("Diagrammes", New Font("Arial", 12, FontStyle.Bold))
        Dim R3 As RectangleF
        R3 = New RectangleF(0, 0, S2.Width, S2.Height)
        Dim gState = g.Save()
        Dim Matrix___ As New Drawing2D.Matrix
        If LOrientation = Legendes.MyLegends.TypeOrientationLegende.Horizontale Then
            Matrix___.Translate(R.Left, R.Top)
        ElseIf LOrientation = Legendes.MyLegends.TypeOrientationLegende.Verticale Then
            Matrix___.Translate(R.Left + R.Width / 2, R.Top + (R.Height - S2.Width) / 2)
            Matrix___.Rotate(90)
        End If
        g.MultiplyTransform(Matrix___)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim F As StringFormat = New StringFormat
        F.Alignment = StringAlignment.Near
        F.LineAlignment = StringAlignment.Center

        Dim T As Color = Carte.Base.MyColor.OpacityColor(Color.Violet, 50)
        g.DrawString("Diagrammes", New Font("Arial", 12, FontStyle.Bold), New SolidBrush(T), R3, F)
        F.Dispose()
        g.Restore(gState)
    End Sub

    ''' <summary>
    ''' With no button pressed, this only chooses the cursor: a chart legend handle wins over a map
    ''' handle, and after those a title, the legend, the diagram legend and the page corner are
    ''' tried in turn. With the left button held, it passes the pointer to the mover for mMode.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.None Then
            Dim BI As TypeDeBord = IsOnBorder(RectCarte, e.X, e.Y)
            Dim BI2 As TypeDeBord = IsOnBorder(RectGRAPH2, e.X, e.Y)
            If BI = TypeDeBord.NullePart And BI2 = TypeDeBord.NullePart Then
                If IsOnTitre(e.X, e.Y) Then
                    P.Cursor = Cursors.SizeAll
                ElseIf IsOnLegend(e.X, e.Y) Then
                    P.Cursor = Cursors.SizeAll
                ElseIf IsOnLegendDiagramme(e.X, e.Y) Then
                    P.Cursor = Cursors.SizeAll
                ElseIf IsOnCadre(e.X, e.Y) Then
                    P.Cursor = Cursors.SizeNWSE
                Else
                    P.Cursor = Cursors.Default
                End If
            ElseIf BI2 = TypeDeBord.NullePart Then
                If BI = TypeDeBord.CoinBasDroit Or BI = TypeDeBord.CoinHautGauche Then
                    P.Cursor = Cursors.SizeNWSE
                ElseIf BI = TypeDeBord.CoinBasGauche Or BI = TypeDeBord.CoinHautDroit Then
                    P.Cursor = Cursors.SizeNESW
                ElseIf BI = TypeDeBord.MilieuBas Or BI = TypeDeBord.MilieuHaut Then
                    P.Cursor = Cursors.SizeNS
                ElseIf BI = TypeDeBord.MilieuDroit Or BI = TypeDeBord.MilieuGauche Then
                    P.Cursor = Cursors.SizeWE
                ElseIf BI = TypeDeBord.Milieu Then
                    P.Cursor = Cursors.SizeAll
                End If
            Else
                If BI2 = TypeDeBord.CoinBasDroit Or BI2 = TypeDeBord.CoinHautGauche Then
                    P.Cursor = Cursors.SizeNWSE
                ElseIf BI2 = TypeDeBord.CoinBasGauche Or BI2 = TypeDeBord.CoinHautDroit Then
                    P.Cursor = Cursors.SizeNESW
                ElseIf BI2 = TypeDeBord.MilieuBas Or BI2 = TypeDeBord.MilieuHaut Then
                    P.Cursor = Cursors.SizeNS
                ElseIf BI2 = TypeDeBord.MilieuDroit Or BI2 = TypeDeBord.MilieuGauche Then
                    P.Cursor = Cursors.SizeWE
                ElseIf BI2 = TypeDeBord.Milieu Then
                    P.Cursor = Cursors.SizeAll
                End If
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            If mMode = ModeDeplacement.Titre Then
                ' Narrowed to Short; coordinates outside its range raise OverflowException.
                DeplacementTitreEnCours(CType(e.X, Short), CType(e.Y, Short))
            ElseIf mMode = ModeDeplacement.Legende Then
                ' While IsLegendeAjuster is checked, dragging does not move the legend.
                If Not IsLegendeAjuster.Checked Then
                    DeplacementLegendeEnCours(e.X, e.Y)
                    P.Invalidate()
                End If
            ElseIf mMode = ModeDeplacement.LegendeDiagramme Then
                DeplacementLegendeDiagrammeEnCours(e.X, e.Y)
                P.Invalidate()
            ElseIf mMode = ModeDeplacement.Cadre Then
                DeplacementCadreEnCours(e.X, e.Y)
            ElseIf mMode <> ModeDeplacement.Normal And mMode <= ModeDeplacement.Milieu Then
                DeplacementCoinEnCours(e.X, e.Y)
            ElseIf mMode <> ModeDeplacement.Normal And mMode >= ModeDeplacement.CoinHautGaucheGRAPH Then
                DeplacementCoinGRAPHEnCours(e.X, e.Y)
                P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends a drag. A release on a map handle finishes a title move if one is active, returns to
    ''' Normal and writes the legend frames back through GetIARectangles. A release on a chart
    ''' legend handle only returns to Normal, and any other release leaves mMode as it was. The
    ''' thumbnail is then built only if none exists.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        Dim BI As TypeDeBord = IsOnBorder(RectCarte, e.X, e.Y)
        Dim BI2 As TypeDeBord = IsOnBorder(RectGRAPH2, e.X, e.Y)
        If e.Button = System.Windows.Forms.MouseButtons.Left And (BI <> TypeDeBord.NullePart) Then
            If mMode = ModeDeplacement.Titre Then
                DeplacementTitreFin()
            ElseIf mMode <> ModeDeplacement.Normal And mMode <= ModeDeplacement.Milieu Then
            End If
            mMode = ModeDeplacement.Normal
            RapportFixe = 1
            GetIARectangles()
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left And Not (BI2 = TypeDeBord.NullePart) Then
            mMode = ModeDeplacement.Normal
            RapportFixe = 1
        End If
        SetCarteContours(False)
        P.Invalidate()
    End Sub


    ''' <summary>
    ''' A left press picks what the drag moves: a handle of the diagram chart legend, then of the
    ''' map, a title, the legend, the diagram legend or the page frame's corner.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        mPoint = e.Location
        Dim BI As TypeDeBord = IsOnBorder(RectCarte, e.X, e.Y)
        Dim BI2 As TypeDeBord = IsOnBorder(RectGRAPH2, e.X, e.Y)
        ' IsGRAPH guards this test because RectGRAPH2 keeps its last value, or stays empty, while
        ' the chart legend is not shown.
        If IsGRAPH AndAlso BI2 <> TypeDeBord.NullePart Then
            ' A TypeDeBord name plus "GRAPH" names the matching chart handle; for example
            ' CoinBasDroit gives CoinBasDroitGRAPH.
            mMode = CType([Enum].Parse(GetType(ModeDeplacement), BI2.ToString & "GRAPH"), ModeDeplacement)
        ElseIf BI <> TypeDeBord.NullePart Then
            ' Map handles parse by the same shared names; NullePart never reaches the parse.
            mMode = CType([Enum].Parse(GetType(ModeDeplacement), BI.ToString), ModeDeplacement)
        ElseIf IsOnTitre(e.X, e.Y) Then
            onTitre = GetTitre(e.X, e.Y)
            mMode = ModeDeplacement.Titre
        ElseIf IsOnLegend(e.X, e.Y) Then
            mMode = ModeDeplacement.Legende
        ElseIf IsOnLegendDiagramme(e.X, e.Y) Then
            mMode = ModeDeplacement.LegendeDiagramme
        ElseIf IsOnCadre(e.X, e.Y) Then
            mMode = ModeDeplacement.Cadre
        End If
    End Sub

    ''' <summary>
    ''' Appliquer: the map takes the page frame's size, is drawn in the map rectangle, and the
    ''' chosen layer's legends take the places given here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsValid() Then Exit Sub
        GetIARectangles()
        ' Legend frames are written first, then the control size, the map size and the drawing
        ' frame. AjusteCarteTailleCadre runs after CadreDessin is set, so it works from the new
        ' frame.
        mCC.SizeControl = New Size(CInt(X.Text), CInt(Y.Text))
        mCarte.GetWidth = CInt(X.Text)
        mCarte.GetHeight = CInt(Y.Text)
        mCarte.CadreDessin = New Rectangle(CInt(XC.Text), CInt(YC.Text), CInt(WC.Text), CInt(HC.Text))
        mCarte.AjusteCarteTailleCadre()
        IsApplique = True
        ' Setting DialogResult ends the dialog when it is shown modally.
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The layer whose legends the page shows: the map itself or the group chosen in GRORI.
    ''' </summary>
    Private Function GetIA() As Carte.Base.Divers.IAttributable
        If Not TypeOf mCarte Is Base.MyCartes Then Return Nothing
        Dim Cs As Base.MyCartes = DirectCast(mCarte, Base.MyCartes)
        Dim Groupes As Hashtable = Nothing
        ' Enum.Parse ignores case but raises ArgumentException when ParentORI holds no member
        ' name.
        Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), ParentORI.Text, True), Fonctions.TypeDeParent)
            Case Fonctions.TypeDeParent.Carte : Return Cs
            Case Fonctions.TypeDeParent.Point : Groupes = Cs.Points
            Case Fonctions.TypeDeParent.Flux : Groupes = Cs.Flux
            Case Fonctions.TypeDeParent.Polygone : Groupes = Cs.Polygones
            Case Fonctions.TypeDeParent.Reseau : Groupes = Cs.Reseaux
        End Select
        ' A group name missing from the hashtable, or an empty GRORI, gives Nothing, and so no
        ' legend frames.
        If Groupes IsNot Nothing AndAlso Groupes.ContainsKey(GRORI.Text) Then Return CType(Groupes(GRORI.Text), Carte.Base.Divers.IAttributable)
        Return Nothing
    End Function

    ''' <summary>
    ''' The chosen layer's legend, diagram legend and diagram chart legend, when shown, become the
    ''' frames the page shows and moves, in map pixels like the page frame.
    ''' </summary>
    Private Sub SetIARectangles()
        ' All three flags are cleared first, so a layer without shown legends hides every frame
        ' left from the previous choice.
        IsLegend = False
        IsLegendDiagramme = False
        IsGRAPH = False
        Dim IA As Carte.Base.Divers.IAttributable = GetIA()
        If IA IsNot Nothing Then
            ' Raises InvalidCastException if the layer does not implement ILegendable.
            Dim L As Legendes.MyLegends = CType(IA, Carte.Base.Divers.ILegendable).Legende
            If L IsNot Nothing AndAlso L.IsAffiche Then
                Dim R As Rectangle = L.Bounds
                LX = R.X : LY = R.Y : LWidth = R.Width : LHeight = R.Height
                LOrientation = L.Orientation
                IsLegend = True
            End If
            If IA.Graphs IsNot Nothing Then
                If IA.Graphs.Legend IsNot Nothing AndAlso IA.Graphs.Legend.IsAffiche Then
                    Dim R As Rectangle = IA.Graphs.Legend.Bounds
                    LDX = R.X : LDY = R.Y : LDWidth = R.Width : LDHeight = R.Height
                    IsLegendDiagramme = True
                End If
                If IA.Graphs.GraphLegend IsNot Nothing AndAlso IA.Graphs.GraphLegend.IsAffiche Then
                    RectGRAPH = IA.Graphs.GraphLegend.Bounds
                    IsGRAPH = True
                End If
            End If
        End If
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Gives the chosen layer's legends the places they were moved to on the page.
    ''' </summary>
    Private Sub GetIARectangles()
        ' Only frames flagged as shown are written, so a hidden legend keeps its bounds.
        Dim IA As Carte.Base.Divers.IAttributable = GetIA()
        If IA Is Nothing Then Exit Sub
        If IsLegend Then CType(IA, Carte.Base.Divers.ILegendable).Legende.Bounds = New Rectangle(LX, LY, LWidth, LHeight)
        If IsLegendDiagramme Then IA.Graphs.Legend.Bounds = New Rectangle(LDX, LDY, LDWidth, LDHeight)
        If IsGRAPH Then IA.Graphs.GraphLegend.Bounds = RectGRAPH
    End Sub

    ''' <summary>
    ''' Moves the handle of the diagram chart legend being dragged, as DeplacementCoinEnCours does
    ''' for the map: the opposite edge stays where it is.
    ''' </summary>
    Private Sub DeplacementCoinGRAPHEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Converts the pointer to page pixels as x * ratio - 20, which undoes 10 + value / ratio
        ' when the ratio is 2. Example: ratio 2 and pointer x=160 give Px=300.
        Dim HC_ As Single = GetRapport()
        Dim Px As Integer = CInt(x * HC_) - 20
        Dim Py As Integer = CInt(y * HC_) - 20
        Dim L As Integer = RectGRAPH.Left, T As Integer = RectGRAPH.Top, R As Integer = RectGRAPH.Right, B As Integer = RectGRAPH.Bottom
        Select Case mMode
            Case ModeDeplacement.CoinHautGaucheGRAPH : L = Px : T = Py
            Case ModeDeplacement.CoinHautDroitGRAPH : R = Px : T = Py
            Case ModeDeplacement.CoinBasGaucheGRAPH : L = Px : B = Py
            Case ModeDeplacement.CoinBasDroitGRAPH : R = Px : B = Py
            Case ModeDeplacement.MilieuHautGRAPH : T = Py
            Case ModeDeplacement.MilieuBasGRAPH : B = Py
            Case ModeDeplacement.MilieuGaucheGRAPH : L = Px
            Case ModeDeplacement.MilieuDroitGRAPH : R = Px
            Case ModeDeplacement.MilieuGRAPH
                ' A centre drag keeps the size and centres the frame on the pointer; integer
                ' division halves the size.
                RectGRAPH.Location = New Point(Px - RectGRAPH.Width \ 2, Py - RectGRAPH.Height \ 2)
                Exit Sub
        End Select
        ' Math.Max keeps at least one pixel: dragging the right edge to Px=80, past L=100, gives
        ' R=101 and width 1.
        RectGRAPH = Rectangle.FromLTRB(L, T, Math.Max(L + 1, R), Math.Max(T + 1, B))
    End Sub

    '###############################################################################
    '#                                    TITRe
    '###############################################################################


    Public Sub DeplacementTitreEnCours(ByVal x As Short, ByVal y As Short)
        ' Places the dragged title's bounds with their top-left at the pointer's page position (x
        ' * ratio - 20) and keeps their size.
        P.Cursor = Cursors.SizeAll
        Dim HC_ As Single = GetRapport()
        onTitre.mBounds = New Rectangle(CInt(x * HC_) - 20, CInt(y * HC_) - 20, CInt(Me.onTitre.mBounds.Width), CInt(Me.onTitre.mBounds.Height))
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Writes a clone of the dragged title back into its slot in Titre and clears onTitre.
    ''' P_MouseUp replaces the mode set here with Normal right after.
    ''' </summary>
    Public Sub DeplacementTitreFin()
        P.Cursor = Cursors.Default
        mMode = ModeDeplacement.CoinHautGauche
        ' IndexOf finds the slot holding the title that GetTitre returned.
        Titre(Titre.IndexOf(onTitre)) = DirectCast(Me.onTitre.Clone(), Carte.Couches.Titres.MyTitre2)
        onTitre = Nothing
        P.Invalidate()
    End Sub


    '###############################################################################
    '#                                   CADRE
    '###############################################################################
    Private Function DeplacementCadreEnCours(ByVal xSouris As Integer, ByVal ySouris As Integer)
        ' Resizes the page by dragging its bottom-right corner to x * ratio - 10. Example: ratio 2
        ' and pointer (300, 200) give X=590 and Y=390. The lock keeps the two writes from
        ' repainting separately.
        LockTextChanged = True
        Dim HC_ As Single = GetRapport()
        Y.Text = CInt(ySouris * HC_) - 10
        X.Text = CInt(xSouris * HC_) - 10
        LockTextChanged = False
        P.Invalidate()
    End Function

    '###############################################################################
    '#                                    LEGENDE
    '###############################################################################
    Private Function DeplacementLegendeEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Centres the legend on the pointer: its page x minus half its width. Example: ratio 2,
        ' pointer x=110 and LWidth 150 give 220 - 20 - 75 = 125. An odd size leaves .5, and CInt
        ' rounds that to the even integer.
        Dim HC_ As Single = GetRapport()
        LY = CInt(CStr(CInt(y * HC_) - 20 - LHeight / 2))
        LX = CInt(CStr(CInt(x * HC_) - 20 - LWidth / 2))
    End Function

    Private Function DeplacementLegendeDiagrammeEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Same centring for the diagram legend frame.
        Dim HC_ As Single = GetRapport()
        LDY = CInt(CInt(y * HC_) - 20 - LDHeight / 2)
        LDX = CInt(CInt(x * HC_) - 20 - LDWidth / 2)
    End Function


    '###############################################################################
    '#                                    BORDS
    '###############################################################################
    Private Function DeplacementCoinEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Moves one map handle to the pointer, converted as x * ratio - 20, and keeps the opposite
        ' edges fixed. For a left or top edge the size shrinks by how far the edge moved, so WC
        ' and HC are computed before XC and YC are overwritten. Example: XC=100 and WC=300 (right
        ' edge 400) at ratio 2 with pointer x=70 give a new left of 120 and WC=280, so the right
        ' edge stays at 400. The writes are not locked: each one raises DimChanged and a repaint,
        ' and HC also raises MargeChanged.
        Dim HC_ As Single = GetRapport()
        Select Case mMode
            Case ModeDeplacement.CoinBasDroit
                HC.Text = CInt(y * HC_) - CInt(YC.Text) - 20
                WC.Text = CInt(x * HC_) - CInt(XC.Text) - 20
            Case ModeDeplacement.CoinBasGauche
                HC.Text = CInt(y * HC_) - CInt(YC.Text) - 20
                WC.Text = CInt(WC.Text) - (CInt(x * HC_) - 20 - CInt(XC.Text))
                XC.Text = CInt(x * HC_) - 20
            Case ModeDeplacement.CoinHautDroit
                WC.Text = CInt(x * HC_) - CInt(XC.Text) - 20
                HC.Text = CInt(HC.Text) - (CInt(y * HC_) - 20 - CInt(YC.Text))
                YC.Text = CInt(y * HC_) - 20
            Case ModeDeplacement.CoinHautGauche
                HC.Text = CInt(HC.Text) - (CInt(y * HC_) - 20 - CInt(YC.Text))
                YC.Text = CInt(y * HC_) - 20
                WC.Text = CInt(WC.Text) - (CInt(x * HC_) - 20 - CInt(XC.Text))
                XC.Text = CInt(x * HC_) - 20
            Case ModeDeplacement.MilieuBas
                HC.Text = CInt(y * HC_) - CInt(YC.Text) - 20
            Case ModeDeplacement.MilieuDroit
                WC.Text = CInt(x * HC_) - CInt(XC.Text) - 20
            Case ModeDeplacement.MilieuGauche
                WC.Text = CInt(WC.Text) - (CInt(x * HC_) - 20 - CInt(XC.Text))
                XC.Text = CInt(x * HC_) - 20
            Case ModeDeplacement.MilieuHaut
                HC.Text = CInt(HC.Text) - (CInt(y * HC_) - 20 - CInt(YC.Text))
                YC.Text = CInt(y * HC_) - 20
            Case ModeDeplacement.Milieu
                ' A centre drag centres the map on the pointer; half of an odd size leaves .5 in
                ' the box.
                YC.Text = (CInt(y * HC_) - 20) - CDbl(HC.Text) / 2
                XC.Text = (CInt(x * HC_) - 20) - CDbl(WC.Text) / 2
        End Select
    End Function

    ''' <summary>
    ''' Tests the nine handle points of R in order (corners, edge middles, centre), each with a
    ''' radius of 4, and the first hit wins. On a rectangle narrower than 8 pixels, a corner
    ''' therefore takes precedence over a middle. Returns NullePart when no point is hit.
    ''' </summary>
    Private Function IsOnBorder(ByVal R As Rectangle, ByVal x As Integer, ByVal y As Integer) As TypeDeBord
        Dim P0 As Point = New Point(x, y)
        Dim P1c1 As Point = New Point(R.X, R.Y) 'coin1
        Dim P1c2 As Point = New Point(R.X + R.Width, R.Y) 'coin2
        Dim P1c3 As Point = New Point(R.X, R.Y + R.Height) 'coin3
        Dim P1c4 As Point = New Point(R.X + R.Width, R.Y + R.Height) 'coin4

        Dim P1m1 As Point = New Point(R.X + R.Width / 2, R.Y)
        Dim P1m2 As Point = New Point(R.X, R.Y + R.Height / 2)
        Dim P1m3 As Point = New Point(R.X + R.Width, R.Y + R.Height / 2)
        Dim P1m4 As Point = New Point(R.X + R.Width / 2, R.Y + R.Height)
        Dim P1m5 As Point = New Point(R.X + R.Width / 2, R.Y + R.Height / 2)
        If IsOnCoin(P1c1, P0, 4) Then Return TypeDeBord.CoinHautGauche
        If IsOnCoin(P1c2, P0, 4) Then Return TypeDeBord.CoinHautDroit
        If IsOnCoin(P1c3, P0, 4) Then Return TypeDeBord.CoinBasGauche
        If IsOnCoin(P1c4, P0, 4) Then Return TypeDeBord.CoinBasDroit
        If IsOnCoin(P1m1, P0, 4) Then Return TypeDeBord.MilieuHaut
        If IsOnCoin(P1m2, P0, 4) Then Return TypeDeBord.MilieuGauche
        If IsOnCoin(P1m3, P0, 4) Then Return TypeDeBord.MilieuDroit
        If IsOnCoin(P1m4, P0, 4) Then Return TypeDeBord.MilieuBas
        If IsOnCoin(P1m5, P0, 4) Then Return TypeDeBord.Milieu
        Return TypeDeBord.NullePart
    End Function


    '###############################################################################
    '#                                OPERATIONS GENERALES
    '###############################################################################
    Private Function IsOnTitre(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Exit Function returns the default False. A title is hit when the pointer falls inside
        ' the handle zone around its mapped centre; a ratio of 0 or less never hits.
        If Not IsTitre Then Exit Function
        Dim P0 As Point = New Point(x, y)
        Dim Rapport__ As Single
        Rapport__ = GetRapport()
        If Rapport__ > 0 Then
            Dim P1 As Point
            For I As Integer = 0 To Titre.Count - 1
                P1 = New Point(10 + CInt(Titre(I).Centre.X / Rapport__), 10 + CInt(Titre(I).Centre.Y / Rapport__))
                If IsOnCoin(P1, P0, 4) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same test as IsOnTitre, but returns the first title hit, or Nothing.
    ''' </summary>
    Private Function GetTitre(ByVal x As Integer, ByVal y As Integer) As Carte.Couches.Titres.MyTitre2
        Dim P0 As Point = New Point(x, y)
        Dim Rapport__ As Single
        Rapport__ = GetRapport()
        If Rapport__ > 0 Then
            Dim P1 As Point
            For I As Integer = 0 To Titre.Count - 1
                P1 = New Point(10 + CInt(Titre(I).Centre.X / Rapport__), 10 + CInt(Titre(I).Centre.Y / Rapport__))
                If IsOnCoin(P1, P0, 4) Then
                    Return Titre(I)
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hit test on the legend's centre handle; it returns False when the legend is hidden or the
    ''' ratio is not positive.
    ''' </summary>
    Private Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Not IsLegend Then Exit Function
        Dim P0 As Point = New Point(x, y)
        Dim Rapport__ As Single = GetRapport()
        If Rapport__ > 0 Then
            Dim P1 As Point = New Point(10 + CInt(LX / Rapport__) + CInt(LWidth / 2 / Rapport__), 10 + CInt(LY / Rapport__) + CInt(LHeight / 2 / Rapport__))
            Return IsOnCoin(P1, P0, 4)
        Else
            Return False
        End If
    End Function

    Private Function IsOnLegendDiagramme(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Not IsLegendDiagramme Then Exit Function
        Dim P0 As Point = New Point(x, y)
        Dim Rapport__ As Single = GetRapport()
        If Rapport__ > 0 Then
            Dim P1 As Point = New Point(10 + CInt(LDX / Rapport__) + CInt(LDWidth / 2 / Rapport__), 10 + CInt(LDY / Rapport__) + CInt(LDHeight / 2 / Rapport__))
            Return IsOnCoin(P1, P0, 4)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Hit test on the page frame's bottom-right corner, the point that DeplacementCadreEnCours
    ''' drags.
    ''' </summary>
    Private Function IsOnCadre(ByVal xSouris As Integer, ByVal ySouris As Integer) As Boolean
        Dim P0 As Point = New Point(xSouris, ySouris)
        Dim Rapport__ As Single
        Rapport__ = GetRapport()
        If Rapport__ > 0 Then
            Dim P1 As Point = New Point(10 + CInt(CDbl(X.Text) / Rapport__), 10 + CInt(CDbl(Y.Text) / Rapport__))
            Return IsOnCoin(P1, P0, 4)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when the pointer lies strictly inside the square of side 2 * Rayon centred on PtCoin;
    ''' with Rayon 4 that allows up to 3 pixels off in each axis. Falling out of the If blocks
    ''' returns the default False.
    ''' </summary>
    Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim R As Rectangle
        R = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If PtSouris.X > R.X And PtSouris.Y > R.Y Then
            If PtSouris.X < R.X + R.Width Then
                If PtSouris.Y < R.Y + R.Height Then
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Square of side 2 * Rayon around a point; a Rayon of 2 gives the 4x4 handles drawn on the
    ''' preview.
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Dim R As Rectangle
        R = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return R
    End Function

    ''' <summary>
    ''' Lets the user pick a printer through the standard dialog on the same document, then
    ''' refreshes the combos that depend on it.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim PrintD As PrintDialog = New PrintDialog
        PrintD.Document = mPDoc
        If PrintD.ShowDialog = DialogResult.OK Then
            mPDoc = PrintD.Document
            ChangePrinter()
        End If
    End Sub

    ''' <summary>
    ''' Has no lock check: it stores the choice in mPrint and the shared configuration and saves
    ''' each time. Checked means a custom page, so X and Y become editable; unchecked derives them
    ''' from the printer through GetFormat.
    ''' </summary>
    Private Sub IsPagePerso_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsPagePerso.CheckedChanged
        mPrint.IsPage = IsPagePerso.Checked
        Config.Déclarations.CONFIG.GENERAL.mPrinters.IsPage = mPrint.IsPage
        Config.Configuration.MyCONFIG.SavePrinters()

        If IsPagePerso.Checked Then
            X.Enabled = True
            Y.Enabled = True
        Else
            X.Enabled = False
            Y.Enabled = False
            GetFormat()
        End If
    End Sub

    ''' <summary>
    ''' Applies the first printer resolution whose horizontal value, as text, equals the chosen
    ''' entry, stores it as the printer's default and recomputes the page. When nothing matches, the
    ''' resolution stays as it was.
    ''' </summary>
    Private Sub DPI_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DPI.SelectedIndexChanged
        If LockTextChanged Then Exit Sub
        Dim I2 As Integer
        For I2 = 0 To mPDoc.PrinterSettings.PrinterResolutions.Count - 1
            If mPDoc.PrinterSettings.PrinterResolutions.Item(I2).X.ToString = DPI.Text Then
                mPDoc.DefaultPageSettings.PrinterResolution = mPDoc.PrinterSettings.PrinterResolutions.Item(I2)
                Dim MyPrinter__ As Config.Configuration.MyPrinter = Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
                If MyPrinter__ Is Nothing Then Exit For
                MyPrinter__.DefaultResolution = CStr(mPDoc.DefaultPageSettings.PrinterResolution.X)
                Config.Configuration.MyCONFIG.SavePrinters()
                Exit For
            End If
        Next
        GetFormat()
    End Sub

    ''' <summary>
    ''' Margin counterpart of IsValidSansMessage; dots become commas before the test.
    ''' </summary>
    Public Function IsValidMargeSansMessage() As Boolean
        If IsNumeric(XMarge.Text.Replace(".", ",")) And IsNumeric(YMarge.Text.Replace(".", ",")) And IsNumeric(WMarge.Text.Replace(".", ",")) And IsNumeric(HMarge.Text.Replace(".", ",")) Then
            Dim X_ As Integer = CInt(XMarge.Text.Replace(".", ","))
            Dim Y_ As Integer = CInt(YMarge.Text.Replace(".", ","))
            Dim W_ As Integer = CInt(WMarge.Text.Replace(".", ","))
            Dim H_ As Integer = CInt(HMarge.Text.Replace(".", ","))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Pushes the four margins into the document and the configuration, then recomputes the page. A
    ''' negative entry is replaced by "0", which raises TextChanged again and applies 0 before this
    ''' run continues. The handler is also bound to HC.TextChanged, so edits to the map height pass
    ''' through here as well.
    ''' </summary>
    Private Sub MargeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMarge.TextChanged, YMarge.TextChanged, WMarge.TextChanged, HMarge.TextChanged, HC.TextChanged
        If LockTextChanged Then Exit Sub
        If IsValidMargeSansMessage() Then
            If CDbl(XMarge.Text) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Left = CInt(XMarge.Text)
            Else
                XMarge.Text = "0"
            End If
            If CDbl(YMarge.Text) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Top = CInt(YMarge.Text)
            Else
                YMarge.Text = "0"
            End If
            If CDbl(WMarge.Text) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Right = CInt(WMarge.Text)
            Else
                WMarge.Text = "0"
            End If
            If CDbl(HMarge.Text) >= 0 Then
                mPDoc.DefaultPageSettings.Margins.Bottom = CInt(HMarge.Text)
            Else
                HMarge.Text = "0"
            End If
            Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginLeft = XMarge.Text
            Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginTop = YMarge.Text
            Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginRight = WMarge.Text
            Config.Déclarations.CONFIG.GENERAL.mPrinters.MarginBottom = HMarge.Text
            Config.Configuration.MyCONFIG.SavePrinters()
            GetFormat()
        End If
    End Sub

    Private Sub Oriente_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Oriente.SelectedIndexChanged
        If LockTextChanged Then Exit Sub
        ' Stays at its default, Portrait, when the text does not parse.
        Dim [Of] As OrientePage
        System.Enum.TryParse(Oriente.Text, True, [Of])
        If [Of] = OrientePage.Paysage Then
            mPDoc.DefaultPageSettings.Landscape = True
        Else
            mPDoc.DefaultPageSettings.Landscape = False
        End If
        Config.Déclarations.CONFIG.GENERAL.mPrinters.IsLandscape = mPDoc.DefaultPageSettings.Landscape
        Config.Configuration.MyCONFIG.SavePrinters()
        GetFormat()
    End Sub

    ''' <summary>
    ''' Sets the first paper size whose name matches the selected entry and stores it as the
    ''' printer's default paper. Without a configuration entry for the printer, the paper is applied
    ''' but not stored.
    ''' </summary>
    Private Sub Page_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Page.SelectedIndexChanged
        If LockTextChanged Then Exit Sub
        Dim I2 As Integer
        For I2 = 0 To mPDoc.PrinterSettings.PaperSizes.Count - 1
            Dim PS As Printing.PaperSize = mPDoc.PrinterSettings.PaperSizes.Item(I2)
            If Page.Text = PS.PaperName Then
                mPDoc.DefaultPageSettings.PaperSize = PS
                Dim MyPrinter__ As Config.Configuration.MyPrinter = Config.Déclarations.CONFIG.GENERAL.mPrinters.GetDefaultPrinter
                If MyPrinter__ Is Nothing Then Exit For
                MyPrinter__.DefaultPaperName = PS.PaperName
                Config.Configuration.MyCONFIG.SavePrinters()
                Exit For
            End If
        Next
        GetFormat()
    End Sub

    ''' <summary>
    ''' A new printer refills the paper, resolution and margin boxes through ChangePrinter before
    ''' the page is recomputed.
    ''' </summary>
    Private Sub Imprimante_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimante.SelectedIndexChanged
        If LockTextChanged Then Exit Sub
        mPDoc.PrinterSettings.PrinterName = Imprimante.Text
        Config.Déclarations.CONFIG.GENERAL.mPrinters.DefaultPrinter = mPDoc.PrinterSettings.PrinterName
        Config.Configuration.MyCONFIG.SavePrinters()
        ChangePrinter()
        GetFormat()
    End Sub

    ''' <summary>
    ''' Derives the page size from the printer when neither a custom page nor ratio mode is active.
    ''' Paper size and margins are in hundredths of an inch and are scaled by DPI / 96; in landscape
    ''' the paper's height gives the width. Example: 850x1100 paper with 100 on each margin at 192
    ''' DPI in portrait gives 650 x 2 = 1300 by 900 x 2 = 1800. The map rectangle is then reset to
    ''' cover the whole page.
    ''' </summary>
    Private Sub GetFormat()
        If IsPagePerso.Checked Then Exit Sub
        If IsRapport.Checked Then Exit Sub
        If mPDoc Is Nothing Then Exit Sub
        Dim PageF As RectangleF = New RectangleF(0, 0, mPDoc.DefaultPageSettings.PaperSize.Width - mPDoc.DefaultPageSettings.Margins.Left - mPDoc.DefaultPageSettings.Margins.Right, _
                                                 mPDoc.DefaultPageSettings.PaperSize.Height - mPDoc.DefaultPageSettings.Margins.Bottom - mPDoc.DefaultPageSettings.Margins.Top)
        Dim DPI As Printing.PrinterResolution = mPDoc.DefaultPageSettings.PrinterResolution
        LockTextChanged = True
        If mPDoc.DefaultPageSettings.Landscape Then
            PageF = New RectangleF(0, 0, mPDoc.DefaultPageSettings.PaperSize.Height - mPDoc.DefaultPageSettings.Margins.Left - mPDoc.DefaultPageSettings.Margins.Right, _
                                                     mPDoc.DefaultPageSettings.PaperSize.Width - mPDoc.DefaultPageSettings.Margins.Bottom - mPDoc.DefaultPageSettings.Margins.Top)
            X.Text = CStr(Math.Floor(PageF.Width * (DPI.X / 96)))
            Y.Text = CStr(Math.Floor(PageF.Height * (DPI.Y / 96)))
        Else
            X.Text = CStr(Math.Floor(PageF.Width * (DPI.X / 96)))
            Y.Text = CStr(Math.Floor(PageF.Height * (DPI.Y / 96)))
        End If
        XC.Text = "0"
        YC.Text = "0"
        WC.Text = X.Text
        HC.Text = Y.Text
        LockTextChanged = False
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Fits the map rectangle to the whole page; the thumbnail is built only if none exists yet.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        LockTextChanged = True
        XC.Text = "0"
        YC.Text = "0"
        WC.Text = X.Text
        HC.Text = Y.Text
        LockTextChanged = False
        SetCarteContours(False)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Switching between the whole map and a group type refills the group names and the legend
    ''' frames.
    ''' </summary>
    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        If Not TypeOf mCarte Is Base.MyCartes Then Exit Sub
        BindNomGroupesORI()
    End Sub

    ''' <summary>
    ''' Lists the group names of the chosen type in GRORI, or hides GRORI and its label for the
    ''' whole map. It then selects the first name in the hashtable's enumeration order and reloads
    ''' the legend frames for that choice.
    ''' </summary>
    Public Sub BindNomGroupesORI()
        If Not TypeOf mCarte Is Base.MyCartes Then Exit Sub
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim PARENT_ORI As Fonctions.TypeDeParent
        PARENT_ORI = System.Enum.Parse(GetType(Fonctions.TypeDeParent), ParentORI.Text, True)
        Dim P As DictionaryEntry
        Dim F As DictionaryEntry
        Dim Po As DictionaryEntry
        Dim R As DictionaryEntry
        GRORI.Items.Clear()
        If PARENT_ORI = Fonctions.TypeDeParent.Carte Then
            GRORI.Visible = False
            LORI.Visible = False
        Else
            GRORI.Visible = True
            LORI.Visible = True
        End If
        Select Case PARENT_ORI
            Case Fonctions.TypeDeParent.Carte

            Case Fonctions.TypeDeParent.Point
                For Each P In DirectCast(mCarte, Base.MyCartes).Points
                    GRORI.Items.Add(P.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                For Each F In DirectCast(mCarte, Base.MyCartes).Flux
                    GRORI.Items.Add(F.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone
                For Each Po In DirectCast(mCarte, Base.MyCartes).Polygones
                    GRORI.Items.Add(Po.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                For Each R In DirectCast(mCarte, Base.MyCartes).Reseaux
                    GRORI.Items.Add(R.Key)
                Next
        End Select
        If GRORI.Items.Count > 0 Then GRORI.Text = GRORI.Items(0)
        SetIARectangles()
    End Sub
End Class

End Namespace
