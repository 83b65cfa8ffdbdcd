' Dialog for setting the class bounds of a map layer's values, either as percentiles or as raw
' values, and for picking the colour, symbol, border or arrow scheme drawn for each class. The
' constructor takes the values, intervals, bound-set name and scheme names from the factory it
' receives. The Load handler then fills eleven preview boxes, eleven percentile boxes and eleven
' value boxes and clears the Lock flag; until then the class-count, page, scheme and bound-type
' handlers return at once. The bound set mBornes raises events that write into the text boxes, and
' the text boxes write into mBornes, so the LockQuartiles and LockValues flags stop that loop from
' re-entering. Each view shows one page of eleven bounds, where a bound's absolute index is the
' box number plus ten times Dizaine.
Imports Selrazo.Config
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas

Namespace Formes.Discretisation
Public Class NbClasses
    ''' <summary>
    ''' Bound set being edited. It is declared WithEvents so that the NbClassesChanged,
    ''' QuartileChanged and ValeursChanged handlers follow whichever instance is assigned here,
    ''' including the instances set by ReinitBornes and Button6.
    ''' </summary>
    Public WithEvents mBornes As MyBorne  'Liste des bornes 
    Dim mCC As CartesControl
    ''' <summary>
    ''' Values of the layer field. They are fed to Stat and are used to turn value bounds into
    ''' percentiles.
    ''' </summary>
    Dim mVecteurValeurs() As Double 
    Dim mIntervals As MyIntervals
    Dim mIA As Couches.MyCoucheFactory

    ''' <summary>
    ''' Each of these four names starts as "Defaut", is replaced in the constructor, and is updated
    ''' by SchCoul_SelectedIndexChanged when the scheme family matches mTypeSchema.
    ''' </summary>
    Private mSchemaC As String = "Defaut"  'Schéma de couleurs personnalisé de l'objet parent
    Private mSchemaP As String = "Defaut" 'Schéma de puces personnalisé de l'objet parent
    Private mSchemaB As String = "Defaut" 'Schéma de bordures personnalisé de l'objet parent
    Private mSchemaF As String = "Defaut" 'Schéma de fleches personnalisé de l'objet parent

    ''' <summary>
    ''' Selects which scheme list, painting routine and editor dialog apply. It starts from the
    ''' factory and changes through the radio buttons.
    ''' </summary>
    Public mTypeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Couleurs
    Public mCouleursSchema As New MySchemaCouleur
    Public mPucesSchema As New MySchemaPuce
    Public mBorduresSchema As New MySchemaBord
    Public mFlechesSchema As New MySchemaFleche
    Public BTempPerso() As Double
    Public Stat As New MyStat
    ''' <summary>
    ''' Controls P0..P10, Q0..Q10 and V0..V10 in index order, filled by Init and walked to attach
    ''' handlers.
    ''' </summary>
    Dim PCollec As New Collection
    Dim QCollec As New Collection
    Dim VCollec As New Collection
    ''' <summary>
    ''' Starts True, so handlers fired while the form builds and while Init sets its controls return
    ''' without touching mBornes. The Load handler clears it once Init ends.
    ''' </summary>
    Dim Lock As Boolean = True
    Dim IsFlux As Boolean = False
    Dim IsReseaux As Boolean = False

    ''' <summary>
    ''' Only fields are set here; the controls get their values later, in NbClasses_Load, through
    ''' Init.
    ''' </summary>
    Sub New(ByVal IA As Couches.MyCoucheFactory)

        InitializeComponent()
        mIA = IA 'Liaison avec l'objet contenant les intervalles pour le référencement des champs utilisés
        mVecteurValeurs = IA.GetVecteurValeur
        mCC = IA.CarteControl
        mIntervals = IA.Intervals.Clone
        ' The bound set is looked up by the name stored in the intervals, so that name has to be a
        ' key of MyBornes.Instance when the dialog opens.
        mBornes = MyBornes.Instance.Item(mIntervals.mBornes).Clone
        mSchemaP = IA.SchemaDePuces
        mSchemaC = IA.SchemaDeCouleurs
        mSchemaB = IA.SchemaDeBordures
        mSchemaF = IA.SchemaDeFleches
        mTypeSchema = IA.TypeDeSchema
    End Sub


#Region "Proprietes de l'objet"
#End Region

#Region "Procedures de la classe"

    ''' <summary>
    ''' Init runs while Lock is still True, so the control changes it makes do not reach the guarded
    ''' handlers. Lock is cleared only after Init finishes.
    ''' </summary>
    Private Sub NbClasses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        If mIA.TypeParent = Fonctions.TypeDeParent.Flux Then IsFlux = True
        If mIA.TypeParent = Fonctions.TypeDeParent.Reseau Then IsReseaux = True
        Lock = False
    End Sub

    ''' <summary>
    ''' Builds the control lists and attaches their handlers, shows the value statistics, picks the
    ''' scheme radio button and scheme list, loads the named bound set and finally repaints the
    ''' preview boxes.
    ''' </summary>
    Public Sub Init()
        'Ajout des controles dans les collections
        PCollec.Add((Me.P0), , , )
        PCollec.Add((Me.P1), , , )
        PCollec.Add((Me.P2), , , )
        PCollec.Add((Me.P3), , , )
        PCollec.Add((Me.P4), , , )
        PCollec.Add((Me.P5), , , )
        PCollec.Add((Me.P6), , , )
        PCollec.Add((Me.P7), , , )
        PCollec.Add((Me.P8), , , )
        PCollec.Add((Me.P9), , , )
        PCollec.Add((Me.P10), , , )
        AddHandlerP()
        'Q
        QCollec.Add((Me.Q0), , , )
        QCollec.Add((Me.Q1), , , )
        QCollec.Add((Me.Q2), , , )
        QCollec.Add((Me.Q3), , , )
        QCollec.Add((Me.Q4), , , )
        QCollec.Add((Me.Q5), , , )
        QCollec.Add((Me.Q6), , , )
        QCollec.Add((Me.Q7), , , )
        QCollec.Add((Me.Q8), , , )
        QCollec.Add((Me.Q9), , , )
        QCollec.Add((Me.Q10), , , )
        AddHandlerQ()
        'V
        VCollec.Add((Me.V0), , , )
        VCollec.Add((Me.V1), , , )
        VCollec.Add((Me.V2), , , )
        VCollec.Add((Me.V3), , , )
        VCollec.Add((Me.V4), , , )
        VCollec.Add((Me.V5), , , )
        VCollec.Add((Me.V6), , , )
        VCollec.Add((Me.V7), , , )
        VCollec.Add((Me.V8), , , )
        VCollec.Add((Me.V9), , , )
        VCollec.Add((Me.V10), , , )
        AddHandlerV()
        ' Stat receives all values in one call. Each statistic is shown rounded to six decimals,
        ' so 2.3456789 is shown as 2.345679.
        Me.Stat.AddValue(mVecteurValeurs)
        Me.Min.Text = Math.Round(Me.Stat.Min, 6).ToString
        Me.Max.Text = Math.Round(Me.Stat.Max, 6).ToString
        Me.N.Text = Math.Round(Me.Stat.N, 6).ToString
        Me.Var.Text = Math.Round(Me.Stat.Variance, 6).ToString
        Me.Et.Text = Math.Round(Me.Stat.Std, 6).ToString
        Me.Moy.Text = Math.Round(Me.Stat.Moyenne, 6).ToString

        'On initialise les radios boutons en fonction de l'objet parent
        RadioButton1.Visible = False
        RadioButton6.Visible = False
        RadioButton2.Visible = False
        RadioButton3.Visible = False
        ' At most one of the four family buttons for colours, arrows, symbols and borders is made
        ' visible, chosen by the parent type; a parent type outside these cases leaves all four
        ' hidden. The two label buttons keep their designer visibility.
        Select Case mIA.TypeParent
            Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Cercle
                RadioButton1.Visible = True
            Case Fonctions.TypeDeParent.Flux
                RadioButton6.Visible = True
            Case Fonctions.TypeDeParent.Point
                RadioButton2.Visible = True
            Case Fonctions.TypeDeParent.Reseau
                RadioButton3.Visible = True
        End Select

        'On initialise les radios boutons en fonction de l'objet parent
        Select Case mIA.TypeDeSchema
            ' Checking the button for the current scheme type raises CheckedChanged, which returns
            ' at once because Lock is still True.
            Case TypeDeSchemaEnum.Couleurs
                RadioButton1.Checked = True
            Case TypeDeSchemaEnum.Puces
                RadioButton2.Checked = True
            Case TypeDeSchemaEnum.Bordures
                RadioButton3.Checked = True
            Case TypeDeSchemaEnum.FondEtiquettes
                RadioButton4.Checked = True
            Case TypeDeSchemaEnum.TexteEtiquettes
                RadioButton5.Checked = True
            Case TypeDeSchemaEnum.Fleches
                RadioButton6.Checked = True

        End Select

        'Initialiser la liste deroulante des schémas de couleurs
        InitListeSchemas()

        'Initialiser la liste deroulante des bornes disponibles
        If mIntervals IsNot Nothing Then 
            ' ReinitBornes reloads the named set and fills the boxes of the current page before
            ' the list is filled with that name selected.
            SchBornes.Text = mIntervals.mBornes
            ReinitBornes(mIntervals.mBornes)
            InitListeBornes(mIntervals.mBornes)
        Else
            InitListeBornes("Defaut")
        End If

        'On initialise les Puces dans le PictureBox
        InitColors()
    End Sub

    ''' <summary>
    ''' Picks the name list, thumbnails and current name for the scheme family of mTypeSchema and
    ''' hands them to SchCoul. The three colour-based types share the colour list and mSchemaC. The
    ''' stored scheme object is replaced only when its name is a registry key; an unknown name keeps
    ''' the previous object.
    ''' </summary>
    Public Sub InitListeSchemas()
        Dim TabS As List(Of String)
        Dim TabIm As List(Of Bitmap)
        Dim Defaut As String
        Select Case mTypeSchema
            Case TypeDeSchemaEnum.Couleurs, TypeDeSchemaEnum.TexteEtiquettes, TypeDeSchemaEnum.FondEtiquettes
                TabS = MySchemaCouleurs.Instance.ToStrings
                TabIm = MySchemaCouleurs.Instance.Images
                Defaut = mSchemaC
                If MySchemaCouleurs.Instance.ContainsKey(Defaut) Then
                    mCouleursSchema = CType(MySchemaCouleurs.Instance.Item(Defaut), MySchemaCouleur)
                End If
            Case TypeDeSchemaEnum.Puces
                TabS = MySchemaPuces.Instance.ToStrings
                TabIm = MySchemaPuces.Instance.Images
                Defaut = mSchemaP
                If MySchemaPuces.Instance.ContainsKey(Defaut) Then
                    mPucesSchema = CType(MySchemaPuces.Instance.Item(Defaut), MySchemaPuce)
                End If
            Case TypeDeSchemaEnum.Bordures
                TabS = MySchemaBords.Instance.ToStrings
                TabIm = MySchemaBords.Instance.Images
                Defaut = mSchemaB
                If MySchemaBords.Instance.ContainsKey(Defaut) Then
                    mBorduresSchema = CType(MySchemaBords.Instance.Item(Defaut), MySchemaBord)
                End If
            Case TypeDeSchemaEnum.Fleches
                TabS = MySchemaFleches.Instance.ToStrings
                TabIm = MySchemaFleches.Instance.Images
                Defaut = mSchemaF
                If MySchemaFleches.Instance.ContainsKey(Defaut) Then
                    mFlechesSchema = CType(MySchemaFleches.Instance.Item(Defaut), MySchemaFleche)
                End If

        End Select
        SchCoul.Initialize(TabS, TabIm, Defaut)
    End Sub

    'Redimensionne les bornes à partir du modèle stocké
    Private Sub ReinitBornes(ByVal bornes As String)
        ' A name that is not in the registry leaves mBornes and every box unchanged.
        If MyBornes.Instance.ContainsKey(bornes) Then
            'Déclaration de la liste de bornes
            mBornes = MyBornes.Instance.Item(bornes).Clone
            'Le type de bornes : Valeur ou Percentile
            IsValeur.Checked = mBornes.TypeIntervalle = Selrazo.Utilities.Dessin.MyBorne.TypeIntervalleEnum.Valeur
            'Chargement des bornes par rapport à la dizaine              
            mBornes_NbClassesChanged(mBornes.Count - 1)
            ' Count bounds make Count - 1 classes, which is why Count - 1 goes to the class-count
            ' handler (6 bounds give 5 classes). A percentile set then fills only the Q boxes. A
            ' value set fills the V boxes and, in automatic mode, also fills the Q boxes with the
            ' percentile each value takes in mVecteurValeurs.
            If mBornes.TypeIntervalle = MyBorne.TypeIntervalleEnum.PCT Then
                mBornes_QuartileChanged(mBornes.GetBornes)
            Else
                mBornes_ValeursChanged(mBornes.GetBornes) 
                If RAuto.Checked Then
                    mBornes_QuartileChanged(mBornes.GetBornesVAL(mVecteurValeurs))
                End If
            End If
            ' Shows, hides and relabels the boxes for the new class count and page.
            InitIntervalles()
        End If
    End Sub

#Region "Gestion de l'affichage"

    ''' <summary>
    ''' Each edit of a V box goes to VTextChanged, which writes a value bound.
    ''' </summary>
    Public Sub AddHandlerV()
        For Each V As Windows.Forms.TextBoxNumber In VCollec
            AddHandler V.TextChanged, AddressOf VTextChanged
        Next
    End Sub

    ''' <summary>
    ''' Each edit of a Q box goes to QTextChanged, which writes a percentile bound.
    ''' </summary>
    Public Sub AddHandlerQ()
        For Each Q As Windows.Forms.TextBoxNumber In QCollec
            AddHandler Q.TextChanged, AddressOf QTextChanged
        Next
    End Sub

    ''' <summary>
    ''' Each preview box is drawn by PPaint whenever it repaints.
    ''' </summary>
    Public Sub AddHandlerP()
        For Each pic As System.Windows.Forms.PictureBox In PCollec
            AddHandler pic.Paint, AddressOf PPaint
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on mTypeSchema. For arrows and the two label types no case matches, so the boxes
    ''' get no drawing of their own.
    ''' </summary>
    Private Sub PPaint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Select Case mTypeSchema
            Case TypeDeSchemaEnum.Puces
                PPaintPuces(sender, e)
            Case TypeDeSchemaEnum.Couleurs
                PPaintCouleurs(sender, e)
            Case TypeDeSchemaEnum.Bordures
                PPaintBordures(sender, e)
        End Select

    End Sub

    Private Sub PPaintPuces(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Dim p As System.Windows.Forms.PictureBox
        Dim I As Integer
        Dim J As Integer
        Dim IJ As Integer

        p = CType(sender, System.Windows.Forms.PictureBox)           'Le Puce Box
        ' The box number comes from the control name; for example "P7" gives 7, and the assignment
        ' converts the string to Integer.
        I = p.Name.Replace("P", "") 'On retire le nom de la control de l'aidentifiant du nom

        ' Each Dizaine step moves the page by ten classes, so on page 1 box P3 shows class 13.
        J = CInt(Dizaine.Value * 10) 
        Dim R As New Rectangle(0, 0, p.Width, p.Height)
        Dim P0 As Utilities.Dessin.MyPuce
        IJ = J + I
        ' In inverted order a class takes the symbol counted from the end. With 12 symbols, page 0
        ' and box P2, the symbol is 12 - 1 - 0 - 2 = 9.
        If IsInvCol.Checked Then
            IJ = mPucesSchema.Count - 1 - J - I
        End If
        P0 = mPucesSchema.Item(IJ)
        If P0 Is Nothing Then
            e.Graphics.FillRectangle(Brushes.Transparent, R)
        Else
            ' The range test uses the uninverted index J + I, so classes past the scheme length
            ' get a blank box in either order. The box is cleared in every branch.
            If J + I < mPucesSchema.Count Then
                e.Graphics.FillRectangle(Brushes.Transparent, R)
                ' An exception raised while drawing is discarded, which leaves the box cleared.
                Try
                    P0.Draw(e.Graphics, p.Width / 2, p.Height / 2)
                Catch ex As Exception
                End Try
            Else
                e.Graphics.FillRectangle(Brushes.Transparent, R)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Paints box P0 to P10 with the fill of the colour scheme that its class takes, indexed as
    ''' PPaintPuces indexes the symbols (page offset, inverted order).
    ''' </summary>
    Private Sub PPaintCouleurs(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Dim p As System.Windows.Forms.PictureBox = CType(sender, System.Windows.Forms.PictureBox)
        Dim I As Integer = p.Name.Replace("P", "")
        Dim J As Integer = CInt(Dizaine.Value * 10)
        Dim IJ As Integer = J + I
        If IsInvCol.Checked Then IJ = mCouleursSchema.Count - 1 - J - I
        e.Graphics.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, p.Width, p.Height))
        ' Classes past the scheme length stay blank; for example, with 8 colours, box P9 on page 0
        ' has J + I = 9.
        If J + I >= mCouleursSchema.Count OrElse IJ < 0 Then Exit Sub
        Dim B As MyBackground = mCouleursSchema.Item(IJ)
        If B Is Nothing Then Exit Sub
        Using Path As New Drawing2D.GraphicsPath
            ' The fill rectangle is inset, so a 20 x 20 box is filled from (1,1) with a size of 17
            ' x 17.
            Path.AddRectangle(New Rectangle(1, 1, p.Width - 3, p.Height - 3))
            Try
                B.Draw(e.Graphics, Path, True)
            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Paints box P0 to P10 with a stroke of the border scheme's border for its class.
    ''' </summary>
    Private Sub PPaintBordures(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Dim p As System.Windows.Forms.PictureBox = CType(sender, System.Windows.Forms.PictureBox)
        Dim I As Integer = p.Name.Replace("P", "")
        Dim J As Integer = CInt(Dizaine.Value * 10)
        Dim IJ As Integer = J + I
        If IsInvCol.Checked Then IJ = mBorduresSchema.Count - 1 - J - I
        e.Graphics.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, p.Width, p.Height))
        If J + I >= mBorduresSchema.Count OrElse IJ < 0 Then Exit Sub
        Dim B As MyBord = mBorduresSchema.Item(IJ)
        If B Is Nothing Then Exit Sub
        Try
            ' The border is stroked as a horizontal line across the middle of the box, two pixels
            ' in from each side.
            B.DrawLine(e.Graphics, 2, p.Height / 2, p.Width - 2, p.Height / 2)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Gestion des evenements"

    ''' <summary>
    ''' Shared handler for every V box; it passes the box to the overload that reads it.
    ''' </summary>
    Public Sub VTextChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim V As Windows.Forms.TextBoxNumber
        V = CType(Sender, Windows.Forms.TextBoxNumber)
        Me.VTextChanged(V)
    End Sub

    ''' <summary>
    ''' The box number plus the page offset gives the absolute bound index, so V4 on page 2 sets
    ''' bound 24. Points are turned into commas before parsing, so "12.5" reads as 12.5 where the
    ''' culture's decimal sign is the comma. Non-numeric text, such as a box that is being emptied,
    ''' changes nothing. The state of RAuto and the values are passed to SetBornesValeur with the
    ''' index.
    ''' </summary>
    Public Sub VTextChanged(ByVal V As Windows.Forms.TextBoxNumber)
        Dim IP As Integer = CInt(V.Name.Replace("V", ""))
        Dim I As Integer
        If IsNumeric(V.Text.Replace(".", ",")) Then
            Dim Db As Double
            Db = CDbl(V.Text.Replace(".", ","))
            I = CInt(Dizaine.Value * 10) 
            mBornes.SetBornesValeur(IP + I, Db, mVecteurValeurs, RAuto.Checked)
        End If
    End Sub


    ''' <summary>
    ''' Re-entry guards for the two bound-event handlers, held while those handlers write into the Q
    ''' and V boxes.
    ''' </summary>
    Private LockQuartiles As Boolean = False
    Private LockValues As Boolean = False

    ''' <summary>
    ''' Lock is held during the write to mBornes and is then restored to its earlier state rather
    ''' than cleared, so an edit made while another routine holds Lock leaves it set. For example,
    ''' box Q5 on page 1 sets percentile bound 15.
    ''' </summary>
    Public Sub QTextChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim WasLocked As Boolean = Lock
        Lock = True
        Dim V As Windows.Forms.TextBoxNumber
        Dim Db As Double
        Dim IP As Integer
        Dim I As Integer
        V = CType(Sender, Windows.Forms.TextBoxNumber)    'La valeur texte
        IP = CInt(V.Name.Replace("Q", ""))
        If IsNumeric(V.Text.Replace(".", ",")) Then
            Db = CDbl(V.Text.Replace(".", ","))
            I = CInt(Dizaine.Value * 10) 
            mBornes.SetBornesPCT(IP + I, Db)
        End If

        Lock = WasLocked
    End Sub

    ''' <summary>
    ''' Searches only the direct controls of GroupBox1 and returns Nothing when no control has the
    ''' name. Callers that use the result directly, such as InitColors, therefore depend on P0 to
    ''' P10 being inside GroupBox1.
    ''' </summary>
    Private Function GetP(ByVal I As Short) As PictureBox
        Dim C As Control
        For Each C In GroupBox1.Controls
            If C.Name = "P" & I.ToString Then
                Return CType(C, PictureBox)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search by name, for the percentile boxes.
    ''' </summary>
    Private Function GetQ(ByVal I As Short) As Windows.Forms.TextBoxNumber
        Dim C As Control
        For Each C In GroupBox1.Controls
            If C.Name = "Q" & I.ToString Then
                Return CType(C, Windows.Forms.TextBoxNumber)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search by name, for the value boxes.
    ''' </summary>
    Private Function GetV(ByVal I As Short) As Windows.Forms.TextBoxNumber
        Dim C As Control
        For Each C In GroupBox1.Controls
            If C.Name = "V" & I.ToString Then
                Return CType(C, Windows.Forms.TextBoxNumber)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search, for the labels named LQ followed by the number.
    ''' </summary>
    Private Function GetLQ(ByVal I As Short) As Label
        Dim C As Control
        For Each C In GroupBox1.Controls
            If C.Name = "LQ" & I.ToString Then
                Return CType(C, Label)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search, for the labels named LV followed by the number.
    ''' </summary>
    Private Function GetLV(ByVal I As Short) As Label
        Dim C As Control
        For Each C In GroupBox1.Controls
            If C.Name = "LV" & I.ToString Then
                Return CType(C, Label)
            End If
        Next
        Return Nothing
    End Function
    
    ''' <summary>
    ''' A page change recomputes visibility and labels, sets the title to the absolute bound range
    ''' (Dizaine 2 gives "Intervalles de 21 à 30") and refills the boxes from mBornes. In value mode
    ''' the Q boxes always get percentiles computed from the values, whereas ReinitBornes does that
    ''' only when RAuto is checked. Any exception in these steps is discarded.
    ''' </summary>
    Private Sub Dizaine_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dizaine.ValueChanged
        If Lock = True Then Exit Sub
        Try
            InitIntervalles()
            Dim J As Integer
            J = CInt(Dizaine.Value * 10) + 1
            Dim S1 As String = CStr(J)
            J = CInt(Dizaine.Value * 10) + 10
            Dim S2 As String = CStr(J)
            GroupBox1.Text = "Intervalles de " & S1 & " à " & S2
            If mBornes.TypeIntervalle = Selrazo.Utilities.Dessin.MyBorne.TypeIntervalleEnum.PCT Then
                mBornes_QuartileChanged(mBornes.GetBornes)
            Else
                mBornes_ValeursChanged(mBornes.GetBornes)
                mBornes_QuartileChanged(mBornes.GetBornesVAL(mVecteurValeurs))
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A new class count resets mBornes to that many classes through Init, then shows or hides the
    ''' boxes to match.
    ''' </summary>
    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        If Lock = True Then Exit Sub
        mBornes.Init(CInt(Nb.Value))
        InitIntervalles()
    End Sub

    ''' <summary>
    ''' One handler serves all six scheme buttons, and the scheme type comes from the button caption
    ''' in upper case, so the captions have to match these strings. Both the button turning off and
    ''' the button turning on raise the event, and only the one turning on acts: it reloads the
    ''' scheme list, then reads the scheme named in SchCoul.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged, RadioButton3.CheckedChanged, RadioButton2.CheckedChanged, RadioButton1.CheckedChanged, RadioButton6.CheckedChanged, RadioButton5.CheckedChanged
        If Lock Then Exit Sub

        Dim R As RadioButton = CType(sender, RadioButton)
        If R.Checked Then
            Select Case R.Text.ToUpper
                Case "COULEURS"
                    mTypeSchema = TypeDeSchemaEnum.Couleurs
                Case "PUCES"
                    mTypeSchema = TypeDeSchemaEnum.Puces
                Case "BORDURES"
                    mTypeSchema = TypeDeSchemaEnum.Bordures
                Case "FLECHES"
                    mTypeSchema = TypeDeSchemaEnum.Fleches
                Case "TEXTE ETIQUETTES"
                    mTypeSchema = TypeDeSchemaEnum.TexteEtiquettes
                Case "FOND ETIQUETTES"
                    mTypeSchema = TypeDeSchemaEnum.FondEtiquettes
            End Select
            InitListeSchemas()
            GetColors()

        End If
    End Sub

    ''' <summary>
    ''' The LookFor button, which computes percentiles on demand, is offered only when automatic
    ''' mode is off.
    ''' </summary>
    Private Sub RAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RAuto.CheckedChanged
        LookFor.Visible = Not RAuto.Checked
    End Sub

    Private Sub Lookfor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookFor.Click
        mBornes.CalculPCT(mVecteurValeurs)
    End Sub

    ''' <summary>
    ''' Only the bound type changes here; no box is refilled.
    ''' </summary>
    Private Sub IsValeur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsValeur.CheckedChanged
        If Lock Then Exit Sub
        If IsValeur.Checked Then
            mBornes.TypeIntervalle = Selrazo.Utilities.Dessin.MyBorne.TypeIntervalleEnum.Valeur

        Else
            mBornes.TypeIntervalle = Selrazo.Utilities.Dessin.MyBorne.TypeIntervalleEnum.PCT
        End If
    End Sub

    ''' <summary>
    ''' NomFic takes the chosen name so the set can be saved or deleted under it. Lock is held while
    ''' the set loads, so the class-count change that ReinitBornes makes does not call mBornes.Init
    ''' through Nb_ValueChanged. Visibility is then refreshed once.
    ''' </summary>
    Private Sub SchBornes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchBornes.SelectedIndexChanged
        If Lock Then Exit Sub
        Me.NomFic.Text = SchBornes.Text
        Lock = True
        ReinitBornes(CStr(SchBornes.Text))
        Lock = False
        InitIntervalles()
    End Sub

    ''' <summary>
    ''' Records the chosen name in the field for the current scheme family, then loads that scheme
    ''' and repaints.
    ''' </summary>
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If Lock Then Exit Sub
        Select Case mTypeSchema
            Case TypeDeSchemaEnum.Couleurs, TypeDeSchemaEnum.TexteEtiquettes, TypeDeSchemaEnum.FondEtiquettes
                mSchemaC = CStr(Me.SchCoul.Text)
            Case TypeDeSchemaEnum.Puces
                mSchemaP = CStr(Me.SchCoul.Text)
            Case TypeDeSchemaEnum.Bordures
                mSchemaB = CStr(Me.SchCoul.Text)
            Case TypeDeSchemaEnum.Fleches
                mSchemaF = CStr(Me.SchCoul.Text)
        End Select
        GetColors()
    End Sub

    ''' <summary>
    ''' Repaints the boxes in the new order through GetColors.
    ''' </summary>
    Private Sub IsInvCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsInvCol.CheckedChanged
        If Lock Then Exit Sub
        GetColors()
    End Sub

#End Region
    'Affichage et masquage des intervalles 
    Public Sub InitIntervalles()
        ' Text boxes show bounds up to Nb and preview boxes show classes up to Nb - 1, since n
        ' classes have n + 1 bounds. For example, Nb 15 on page 1 shows V0 to V5 and Q0 to Q5
        ' (bounds 10 to 15) and P0 to P4 (classes 10 to 14).
        Dim I As Integer
        I = CInt(Dizaine.Value * 10) 
        Dim C As Control
        Dim p As Integer
        Dim v As Integer
        Dim q As Integer
        For Each C In GroupBox1.Controls
            If TypeOf C Is Windows.Forms.TextBoxNumber Then
                'Les valeurs 
                p = CInt(C.Name.Substring(1))
                If I + p <= Me.Nb.Value Then
                    C.Visible = True
                Else
                    C.Visible = False
                End If
            ElseIf TypeOf C Is PictureBox Then
                v = CInt(C.Name.Substring(1))
                If I + v < Me.Nb.Value Then
                    C.Visible = True
                Else
                    C.Visible = False
                End If
            ElseIf TypeOf C Is Label Then
                'On vérifie que le premier caractere du texte du label existe en premiere position et qu'il soit Q, V 
                If C.Text.Substring(0, 1) = "Q" Or C.Text.Substring(0, 1) = "V" Then
                    'La suite du nom après les deux premiers caractères doit être numérique
                    If IsNumeric(C.Name.Substring(2)) Then

                        ' A label whose caption starts with Q or V and whose name ends in a number
                        ' after two letters, such as LQ3, gets the caption letter plus the
                        ' absolute index ("Q13" on page 1). It follows the same visibility rule as
                        ' the text boxes.
                        q = CInt(C.Name.Substring(2))
                        If I + q <= Me.Nb.Value Then
                            C.Visible = True
                            C.Text = C.Text.Substring(0, 1) & (I + q).ToString
                        Else
                            C.Visible = False
                        End If

                    End If
                End If
            End If
        Next
    End Sub

    'Valide que l'ordre des bornes soit coherent 
    Public Function GetBornesPersoPCT() As Boolean
        ' Checks that the bounds never decrease, reading the percentiles directly in percentile
        ' mode and otherwise the percentiles of the value bounds; equal neighbours pass. The set
        ' then has to carry a name, and NomFic is cleared when it does not. Each failure shows a
        ' message and returns False.
        Dim BTempPerso0() As Double
        If mBornes.TypeIntervalle = Selrazo.Utilities.Dessin.MyBorne.TypeIntervalleEnum.PCT Then
            BTempPerso0 = mBornes.GetBornes
        Else
            BTempPerso0 = mBornes.GetBornesVAL(mVecteurValeurs)
        End If

        For I As Integer = 0 To UBound(BTempPerso0)
            If I > 0 Then
                If BTempPerso0(I) < BTempPerso0(I - 1) Then
                    MsgBox("Les bornes doivent être comprises entre 0 et 1.01 et en ordre croissant !", MsgBoxStyle.Exclamation, "Réessayez")
                    Return False
                End If
            End If
        Next

        If Not mBornes.IsNamed Then
            NomFic.Text = ""
            MsgBox("Vous devez enregistrer le schéma de bornes avant de l'appliquer", MsgBoxStyle.Exclamation, "Réessayez")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the parsed value of box Q followed by the number, or 0 when no box has that name or
    ''' its text is not numeric.
    ''' </summary>
    Private Function GetValueQ(ByVal numero As Integer) As Double
        Dim Db As Double
        For Each V As Windows.Forms.TextBoxNumber In QCollec
            If V.Name = "Q" & numero.ToString Then
                If IsNumeric(V.Text.Replace(".", ",")) Then
                    Db = CDbl(V.Text.Replace(".", ","))
                    Return Db
                End If
            End If
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Loads the scheme named in SchCoul for the current family from its registry. When the lookup
    ''' gives Nothing, an empty scheme of that family takes its place and no repaint is requested.
    ''' </summary>
    Public Sub GetColors()
        Select Case mTypeSchema
            Case TypeDeSchemaEnum.Couleurs, TypeDeSchemaEnum.TexteEtiquettes, TypeDeSchemaEnum.FondEtiquettes
                mCouleursSchema = CType(MySchemaCouleurs.Instance.Item(SchCoul.Text), MySchemaCouleur)
                If mCouleursSchema IsNot Nothing Then
                    InitColors()
                Else
                    mCouleursSchema = New MySchemaCouleur
                End If
            Case TypeDeSchemaEnum.Puces
                mPucesSchema = CType(MySchemaPuces.Instance.Item(SchCoul.Text), MySchemaPuce)
                If mPucesSchema IsNot Nothing Then
                    InitColors()
                Else
                    mPucesSchema = New MySchemaPuce
                End If
            Case TypeDeSchemaEnum.Bordures
                mBorduresSchema = CType(MySchemaBords.Instance.Item(SchCoul.Text), MySchemaBord)
                If mBorduresSchema IsNot Nothing Then
                    InitColors()
                Else
                    mBorduresSchema = New MySchemaBord
                End If
            Case TypeDeSchemaEnum.Fleches
                mFlechesSchema = CType(MySchemaFleches.Instance.Item(SchCoul.Text), MySchemaFleche)
                If mFlechesSchema IsNot Nothing Then
                    InitColors()
                Else
                    mFlechesSchema = New MySchemaFleche
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Invalidating P0 to P10 makes each box raise Paint, which PPaint handles.
    ''' </summary>
    Private Sub InitColors()
        For I As Short = 0 To 10
            GetP(I).Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' The dialog result is set only when the bounds pass GetBornesPersoPCT, so a failed check
    ''' keeps the dialog open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If GetBornesPersoPCT() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#Region "Bornes automatiques"
    ''' <summary>
    ''' Builds Nb + 1 evenly spaced percentile bounds, 0 and then I / Nb for I = 1 to Nb, and
    ''' finally sets the top bound to 1.01. For example, Nb 4 gives 0, 0.25, 0.5, 0.75, 1.01.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim I As Integer
        mBornes.Clear()
        mBornes.TypeIntervalle = MyBorne.TypeIntervalleEnum.PCT
        ' IsValeur is unchecked under Lock, so its handler does not run again; the type has
        ' already been set.
        Lock = True : IsValeur.Checked = False : Lock = False
        Dim B0 As New MyBorneValue(0, 0)
        mBornes.Add(B0)
        For I = 1 To CInt(Nb.Value)
            Dim Bn As New MyBorneValue(0, I / Nb.Value)
            mBornes.Add(Bn)

        Next
        mBornes(mBornes.Count - 1).Pct = 1.01
        ' Only the Q boxes are refreshed here.
        mBornes_QuartileChanged(mBornes.GetBornes)
    End Sub

#End Region


#Region "Pas des bornes"

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim I As Integer
        If IsNumeric(Pas.Text.Replace(".", ",")) Then
            Dim P As Double
            P = CDbl(Pas.Text.Replace(".", ","))
            If P > 0 Then
                Dim L As Double
                L = Me.Stat.Max - Me.Stat.Min
                Dim N As Integer
                ' The number of classes comes from the range and the step: the whole steps in
                ' the range, plus one, so that the top bound is the first one above the maximum.
                ' Example: min 0, max 100, step 25 gives N = 5 and bounds 0, 25, ..., 125; min 20,
                ' max 400, step 100 gives N = 4 and bounds 20, ..., 420. A zero range gives N = 1.
                ' The count is capped at Nb.Maximum.
                N = CInt(Int(L / P) + 1)
                If N > Nb.Maximum Then
                    Nb.Value = Nb.Maximum
                    N = CInt(Nb.Maximum)
                Else
                    Nb.Value = N
                End If

                mBornes.Clear()
                mBornes.TypeIntervalle = MyBorne.TypeIntervalleEnum.Valeur
                Lock = True : IsValeur.Checked = True : Lock = False
                ' The loop adds N + 1 value bounds, one per step, starting at the minimum.
                For I = 0 To N
                    Dim Bn As MyBorneValue = New MyBorneValue(Me.Stat.Min + I * P, 0)
                    mBornes.Add(Bn)
                Next
                ' The V boxes are refilled first, then the percentiles are computed from the
                ' values.
                mBornes_ValeursChanged(mBornes.GetBornes)
                mBornes.CalculPCT(mVecteurValeurs)

            Else
                MsgBox("Le pas doit être positif !", MsgBoxStyle.Exclamation, "Réessayez")
            End If
        Else
            MsgBox("La valeur du pas n'est pas valide !", MsgBoxStyle.Exclamation, "Réessayez")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Opens the editor dialog for the current scheme family and disposes it once it closes. The
    ''' scheme list is then reloaded so that schemes added in the editor can be chosen.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Select Case mTypeSchema
            Case TypeDeSchemaEnum.Couleurs, TypeDeSchemaEnum.TexteEtiquettes, TypeDeSchemaEnum.FondEtiquettes
                Dim SC As New SchemaCouleurs(mCC)
                SC.ShowDialog()
                SC.Dispose()
            Case TypeDeSchemaEnum.Puces
                Dim SP As New SchemaPuces(mCC)
                SP.ShowDialog()
                SP.Dispose()
            Case TypeDeSchemaEnum.Bordures
                Dim SB As New SchemaBords(mCC)
                SB.ShowDialog()
                SB.Dispose()
            Case TypeDeSchemaEnum.Fleches
                Dim SF As New SchemaFleches(mCC)
                SF.ShowDialog()
                SF.Dispose()
        End Select
        InitListeSchemas()
    End Sub

    ''' <summary>
    ''' In a single-line If, the statement after the colon also belongs to the Then part, so the
    ''' boxes are laid out again only when the count actually changes. Setting Nb.Value raises
    ''' Nb_ValueChanged, which re-initialises mBornes unless Lock is set.
    ''' </summary>
    Private Sub mBornes_NbClassesChanged(ByVal nombre As Integer) Handles mBornes.NbClassesChanged
        'Changement du nombre d'intervalles
        If Me.Nb.Value <> nombre Then Me.Nb.Value = nombre : Me.InitIntervalles()
    End Sub


    ''' <summary>
    ''' Writes bound I + T, rounded to six decimals, into box Q T for the eleven boxes of the
    ''' current page. Boxes past the end of the array keep their previous text. The guard stops
    ''' re-entry if writing a box leads back here through QTextChanged and mBornes.
    ''' </summary>
    Private Sub mBornes_QuartileChanged(ByVal Bornes() As Double) Handles mBornes.QuartileChanged
        If LockQuartiles = True Then Exit Sub
        LockQuartiles = True
        Dim I As Integer
        I = CInt(Dizaine.Value * 10) 
        For T As Short = 0 To 10
            If I + T <= Bornes.Length - 1 Then
                GetQ(T).Text = Math.Round(Bornes(I + T), 6).ToString
            End If
        Next T
        LockQuartiles = False
    End Sub

    ''' <summary>
    ''' Same as for the Q boxes but without rounding, and boxes past the end of the array also keep
    ''' their previous text.
    ''' </summary>
    Private Sub mBornes_ValeursChanged(ByVal Bornes() As Double) Handles mBornes.ValeursChanged
        If LockValues = True Then Exit Sub
        LockValues = True
        Dim I As Integer
        I = CInt(Dizaine.Value * 10) 
        Dim P As Integer
        For T As Short = 0 To 10
            P = I + T
            If P <= Bornes.Length - 1 Then GetV(T).Text = Bornes(I + T).ToString
        Next
        LockValues = False
    End Sub

    ''' <summary>
    ''' Fills the bound-set list with names and thumbnails and selects Defaut. In Visual Basic an
    ''' empty string compares equal to Nothing, so an empty name also falls back to the name stored
    ''' in the intervals.
    ''' </summary>
    Public Sub InitListeBornes(ByVal Defaut As String)
        Dim TabS As List(Of String) = MyBornes.Instance.ToStrings()
        Dim TabIm As List(Of Bitmap) = MyBornes.Instance.Images
        SchBornes.Initialize(TabS, TabIm, Defaut)
        If Defaut <> Nothing Then
            SchBornes.Text = Defaut
        ElseIf mIntervals IsNot Nothing Then
            SchBornes.Text = mIntervals.mBornes
        End If
    End Sub

#Region "Gestion de l'enregistrement du schéma persso"

    ''' <summary>
    ''' Saves the current bounds under NomFic, then rebuilds the list with that name selected and
    ''' switches mBornes to the registry's clone of the saved set. All of this runs under Lock, so
    ''' SchBornes_SelectedIndexChanged does not reload the set.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Temp As String = NomFic.Text
        If StockDansTable() Then 'Appel pour enregistrer les données de la discrétisation
            Lock = True
            InitListeBornes(Temp)
            mBornes = MyBornes.Instance.Item(Temp).Clone
            Lock = False
        End If
    End Sub

    ''' <summary>
    ''' Refuses an empty name with a message. Otherwise it stores a clone of mBornes under that name
    ''' through MyBornes.Instance.Add and returns True.
    ''' </summary>
    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le schema de bornes", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        MyBornes.Instance.Add(NomFic.Text, mBornes.Clone)
        Return True
    End Function

    ''' <summary>
    ''' Deletion needs an existing name and confirmation; when Remove reports success, the list is
    ''' rebuilt with "Defaut" selected.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If MyBornes.Instance.ContainsKey(NomFic.Text) Then
            Dim RM As MsgBoxResult = MsgBox("Voulez-vous supprimer les bornes " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Bornes")
            If RM = MsgBoxResult.Ok Then
                If MyBornes.Instance.Remove(NomFic.Text) Then

                    InitListeBornes("Defaut")
                End If
            End If
        End If
    End Sub


#End Region


#End Region
End Class
End Namespace
