' Lets the user type function lines in Fonc and turns them, with the X range from MinMax1 and the
' step in Pas, into a table program shown in T and T2 and a preview graph in GR. Fonc_TextChanged
' rebuilds the program text and resizes mSpline to one spline per line, then GraphExemple draws
' one sample curve segment per spline. GetSyntaxe runs that step again and wraps the program in a
' GRAPH procedure built from the graph's current items. Init binds mGraph to the graph of GR, so
' it must run before the preview is used.
Imports Selrazo.Utilities.Math
Imports Selrazo.Windows.Interface
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data.Elements
Imports Selrazo.Utilities.Dessin

Public Class DiagFonc

    Private mGraph As New MyGraph
    ''' <summary>
    ''' Built over the first graph in the constructor; GetCadreSyntaxe reads the frame from the
    ''' current graph through a local of the same name instead.
    ''' </summary>
    Private mCadre As MyCadre

    ''' <summary>
    ''' The splines drawn in the preview and written by GetSerieSyntaxe, in the order of the
    ''' function lines.
    ''' </summary>
    Private mSpline As New MyGraphItems
    Private mLabel As New MyLabel
    Private mTitre As New MyLabelTitre
    Private mLabelX As New MyLabelAbscisse
    Private mLabelY As New MyLabelOrdonnee
    Private mTEnabled As Boolean = False


    Sub New()

        MyBase.New()

        'Cet appel est requis par le Concepteur de formulaires Windows.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        Me.BackColor = Color.Transparent
        mCadre = New MyCadre(mGraph)

    End Sub

    Public Sub Init()

        MinMax1.Clear()


        ' Width 0 keeps T out of view, but its text is still what GetSyntaxe reads, and T2 shows a
        ' copy of it.
        T.Width = 0
        ' From here mGraph is the graph owned by GR, so items edited through GR are the ones
        ' Fonc_TextChanged and the syntax methods read back.
        mGraph = GR.NouveauGraph.Graph
        mGraph.setGraphControl(GR)

        mTitre.Texte = MyTextes.Instance("titre")
        mTitre.Texte.MacroTexte = "Titre"

        mLabel.mPoliceValeurs.MacroTexte = "Label"
        mLabel.X = 5
        mLabel.Y = 5

        mLabelX.mPoliceValeurs.MacroTexte = "LabelX"
        mLabelX.X = 5
        mLabelX.Y = 0
        mLabelY.mPoliceValeurs.MacroTexte = "LabelY"
        mLabelY.X = 0
        mLabelY.Y = 5

        GR.IsLock = False
        GraphExemple()
    End Sub

    Private Sub GraphExemple()

        Dim i As Int16
        Dim sp As MySpline

        If Fonc.Lines.Length > 0 Then
            For i = 0 To Fonc.Lines.Length - 1
                Dim lSpline As MySpline

                lSpline = mSpline(i)
                lSpline.Groupe = i
                ' A spline taken back from the graph is reset to the points of a new one before its
                ' two points are added, so each preview draws as the first one.
                lSpline.mSeries.SetDefaultSerie(lSpline.Type)
                ' Both points lie on y = 10 - (x - 1 - √5)^2 at x = i + 1 and i + 2, so the
                ' splines are consecutive pieces of one parabola peaking near x = 3.24; for i = 0
                ' they are (1, 5) and (2, about 8.47).
                lSpline.AddPoint(New PointF(i + 1, 10 - (i - Math.Sqrt(5)) ^ 2))
                lSpline.AddPoint(New PointF(i + 2, 10 - (i + 1 - Math.Sqrt(5)) ^ 2))
                lSpline.Tension = 0.5
            Next
        End If
        ' The graph is emptied and every item added again, so the labels and title come from the
        ' fields and are not duplicated.
        mGraph.Clear()
        mGraph.InitMinMax(-0, 0, 10, 10)

        For Each sp In mSpline
            mGraph.AddItem(sp)
        Next

        mGraph.AddItem(mLabel)
        mGraph.AddItem(mLabelX)
        mGraph.AddItem(mLabelY)
        mGraph.AddItem(mTitre)

        mGraph.ReDraw()

        ' Assigning the graph back to GR and invalidating makes the control repaint with the new
        ' items.
        GR.Graph = mGraph
        GR.Invalidate()
    End Sub
    ''' <summary>
    ''' Copies the splines, title and labels now in the graph into the fields, then rebuilds the
    ''' preview from those copies.
    ''' </summary>
    Private Sub ReDraw()

        mSpline = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Spline).Clone

        mTitre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone
        mLabel = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone
        mLabelX = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone
        mLabelY = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone

        GraphExemple()

    End Sub
    ''' <summary>
    ''' The range starts cleared on load, as Init also does.
    ''' </summary>
    Private Sub DiagFonc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MinMax1.Clear()
    End Sub

    ''' <summary>
    ''' A click on T2 gives focus to its inner text box.
    ''' </summary>
    Private Sub T2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2.Click
        T2.Text1.Focus()
    End Sub

    Private Sub Fonc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fonc.TextChanged

        Dim i As Int16
        Dim txt As String

        T.Text1.Clear()
        If Me.Fonc.Lines.Length > 0 Then
            ' Without a valid range or a step nothing is generated: T stays empty, T2 keeps its
            ' previous text, and GetSyntaxe treats the empty T as nothing to write.
            If Not MinMax1.IsValid Or Pas.Text = "" Then Exit Sub

            txt = ""
            AddCode(txt, "Tab TEMP.Fonction;")

            ' Replace turns a decimal comma from the current culture into a point, so an XMax of
            ' 1,5 is written 1.5; Pas.Text is inserted as typed.
            AddCode(txt, "  For X = " & MinMax1.XMin.ToString.Replace(",", ".") & " To " & MinMax1.XMax.ToString.Replace(",", ".") & " Step " & Pas.Text & " ;")

            For i = 0 To Fonc.Lines.Length - 1
                ' Each function line is written as typed, indented, with a semicolon added.
                AddCode(txt, "    " & Fonc.Lines(i) & ";")
            Next i
            AddCode(txt, "    Stock;")
            AddCode(txt, "  Next;")

            AddCode(txt, "Fintab;")

            T.AjoutePGMText(txt)

            ' T2 shows the same formatted text as T by copying its RTF.
            T2.Text1.Rtf = T.Text1.Rtf

            T.Focus()

            ' afichage écran

            mSpline = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Spline)

            ' Adds splines until there is at least one per function line, since GraphExemple
            ' reads mSpline(i) for each line. Extra splines are then dropped.
            For i = mSpline.Count To Fonc.Lines.Length - 1
                mSpline.Add(New MySpline)
            Next
            Dim lItems As New MyGraphItems
            For i = 0 To Fonc.Lines.Length - 1
                lItems.Add(mSpline(i))
            Next
            mSpline = lItems

            GraphExemple()
        Else
            T2.Text1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Focus reaching the text inside T is sent back to Fonc, so typing goes to the function lines.
    ''' </summary>
    Private Sub T_GotFocusText(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.GotFocusText
        Fonc.Focus()
    End Sub

    Public Function GetSyntaxe() As String

        ' With no function line there is nothing to generate.
        If Fonc.Lines.Length = 0 Then Return ""

        Dim Code As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

        ' Rebuilds T from the current inputs so the output matches them even if no text change has
        ' fired.
        Fonc_TextChanged(Nothing, EventArgs.Empty)

        ' An empty T means the range or step was missing, so no procedure is written.
        If T.Text1.Text = "" Then Return ""

        Code &= T.Text1.Text & vbCrLf

        ' The table program comes first, then the GRAPH procedure that reads Temp.Fonction, with
        ' the parts below appended in this order.
        AddCode(Code, "Proc GRAPH ;")
        AddCode(Code, "  Table Temp.Fonction ;")
        AddCode(Code, "  Type Splines ;")

        Code &= GetMinMaxSyntaxe()
        Code &= GetCadreSyntaxe()

        Code &= GetTitreSyntaxe()

        Code &= GetLabSyntaxe()
        Code &= GetLabXSyntaxe()
        Code &= GetLabYSyntaxe()

        Code &= GetVarsSyntaxe()

        Code &= GetSerieSyntaxe()

        AddCode(Code, "FinProc ;")

        Return Code

    End Function
    Private Function GetVarsSyntaxe() As String

        Dim i As Int16
        Dim lst() As String

        Dim Code As String = ""
        AddCode(Code, "  X X ;") ' x declaré par défaut

        Code &= "  Vars "
        ' A variable is picked up when a trimmed line of T splits on single spaces into a name
        ' followed by "=": "    y = x^2;" gives Y, while the For line has "X" as second token and
        ' is skipped. "y=x^2" or a double space is not caught, and a name assigned twice is listed
        ' twice.
        For i = 0 To T.Text1.Lines.Length - 1
            lst = T.Text1.Lines(i).Trim.Split(" "c)
            If lst.Length > 1 Then
                If lst(1) = "=" Then Code &= lst(0).Trim.ToUpper & " "
            End If
        Next i
        ' The list ends with a space before the semicolon, as in "  Vars Y ;".
        AddCode(Code, ";")

        Return Code

    End Function
    Private Function GetSerieSyntaxe() As String

        Dim i As Int16
        Dim lSpline As MySpline

        Dim Code As String = ""

        ' Writes one Splines line per item in mSpline, one per current function line.
        For i = 0 To mSpline.Count - 1
            lSpline = mSpline(i)
            Code &= "  Splines " & lSpline.mBack.GetSyntaxeCOUCHEMSH("BORD")

            ' The tension is written with a decimal point, e.g. TENSION=0.5 for the value
            ' GraphExemple sets.
            Code &= " TENSION=" & lSpline.Tension.ToString.Replace(",", ".")
            AddCode(Code, " ;")
        Next

        Return Code

    End Function
    Private Function GetCadreSyntaxe() As String

        Dim Code As String = ""
        ' The local shadows the field, so the frame written is the one the graph holds now.
        Dim mCadre As MyCadre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre)
        Return mCadre.GetSyntaxe()

    End Function
    Private Function GetMinMaxSyntaxe() As String

        Dim Code As String = ""
        ' An invalid range writes no MinMax line; GetSyntaxe only reaches this after T was built,
        ' which needs a valid range.
        If MinMax1.IsValid Then
            Code &= "  MinMax xmin=" & MinMax1.XMin.ToString.Replace(",", ".") & " xmax=" & MinMax1.XMax.ToString.Replace(",", ".") _
            & " ymin=" & MinMax1.YMin.ToString.Replace(",", ".") & " ymax=" & MinMax1.YMax.ToString.Replace(",", ".") & " ;" & vbCrLf
        End If

        Return Code

    End Function
    ''' <summary>
    ''' Returns an empty string, so GetSyntaxe adds nothing for the label; the next three functions
    ''' do the same for their parts.
    ''' </summary>
    Private Function GetLabSyntaxe() As String
        Dim Code As String = ""


        Return Code
    End Function
    Private Function GetLabXSyntaxe() As String
        Dim Code As String = ""


        Return Code
    End Function
    Private Function GetLabYSyntaxe() As String
        Dim Code As String = ""


        Return Code
    End Function
    Private Function GetTitreSyntaxe() As String
        Dim Code As String = ""


        Return Code
    End Function


    ''' <summary>
    ''' Every generated line goes through here, which appends the text and a CRLF to the caller's
    ''' string by reference.
    ''' </summary>
    Private Sub AddCode(ByRef Code As String, ByVal suite As String)
        Code &= suite & vbCrLf
    End Sub


    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If TabControl1.TabPages.Item(0).Visible = True Then

        End If
    End Sub


End Class
