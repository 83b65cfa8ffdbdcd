' A user control that builds a spline graph definition from a list of ordinate variables, an
' abscissa and labels, shows a preview in GR, and writes the choices out as a GRAPH procedure
' text. The buttons raise events that carry no data, and values come back in through the public
' SetVar methods. The live items sit in the graph shown by GR. Before the ordinate list changes,
' the splines, title and labels are cloned back from that graph, so their settings survive when
' GraphExemple rebuilds the preview. Init binds mGraph to GR and has to run before the other
' members.
Imports Selrazo.Utilities.Dessin

Public Class DiagSerie
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Replaced in Init by the graph that GR creates, so items added before Init never reach the
    ''' display.
    ''' </summary>
    Private mGraph As MyGraph = New MyGraph
    Private mCadre As MyCadre
    ''' <summary>
    ''' Holds one spline per LVOrdo entry, in the same index order; GraphExemple, Button2_Click and
    ''' GetSerieSyntaxe all depend on that pairing.
    ''' </summary>
    Private mSpline As MyGraphItems = New MyGraphItems
    Private mLabel As MyLabel = New MyLabel
    Private mTitre As MyLabelTitre = New MyLabelTitre
    Private mLabelX As MyLabelAbscisse = New MyLabelAbscisse
    Private mLabelY As MyLabelOrdonnee = New MyLabelOrdonnee
    ''' <summary>
    ''' Host-set names that GetSyntaxe joins as library.file on the Table line.
    ''' </summary>
    Public mFile, mLib As String
    'Déclaration des événements
    Public Event GetVarOrdo()
    Public Event GetVarAbscisse()
    Public Event GetVarLab()
    Public Event GetVarLabX()
    Public Event GetVarLabY()

    Public Sub New()

        ' An initialization call is required by the Windows Form Designer.
        InitializeComponent()
        ' The style must be enabled before Color.Transparent is assigned, since WinForms rejects a
        ' transparent BackColor without it.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        ' Add any initialization after the InitializeComponent() call.
        mCadre = New MyCadre(mGraph)
    End Sub

#Region "Init"
    ''' <summary>
    ''' Clears the bounds editor and takes a new graph from GR. It then places the label, axis
    ''' labels and title at their default positions, unlocks GR and draws the first preview.
    ''' </summary>
    Public Sub Init()
        MinMax1.Clear()
        mGraph = GR.NouveauGraph.Graph
        mGraph.setGraphControl(GR)
        mTitre.Texte = MyTextes.Instance.Item("titre")
        With mTitre.Texte
            .MacroTexte = "Titre"
        End With
        With mLabel.mPoliceValeurs
            .MacroTexte = "Label"
        End With
        With mLabel
            .X = 5
            .Y = 5
        End With
        With mLabelX.mPoliceValeurs
            .MacroTexte = "LabelX"
        End With
        With mLabelX
            .X = 5
            .Y = 0
        End With
        With mLabelY.mPoliceValeurs
            .MacroTexte = "LabelY"
        End With
        With mLabelY
            .X = 0
            .Y = 5
        End With
        GR.IsLock = False
        GraphExemple()
    End Sub
#End Region
#Region "Graph"
    Private Sub GraphExemple()

        Dim i As Int16
        Dim Spline, ii As MySpline
        Dim mPoint As PointF
        If LVOrdo.Items.Count > 0 Then
            For i = 0 To LVOrdo.Items.Count - 1
                Spline = mSpline.Item(i)
                Spline.Groupe = i
                With Spline
                    ' A spline taken back from the graph is reset to the points of a new one, so
                    ' each preview draws as the first one.
                    .mSeries.SetDefaultSerie(.Type)
                    ' Both points of series i lie on y = 10 - (x - 1 - √5)²; for i = 0 they are
                    ' (1, 5) and (2, about 8.47), so the series form overlapping pieces of one
                    ' curve.
                    mPoint = New PointF(i + 1, 10 - Math.Pow(i - Math.Sqrt(5), 2))
                    .AddPoint(mPoint)
                    mPoint = New PointF(i + 2, 10 - Math.Pow(i + 1 - Math.Sqrt(5), 2))
                    .AddPoint(mPoint)

                End With

            Next
        End If
        ' The preview always restarts from an empty graph with a fixed 0 to 10 range, whatever
        ' bounds MinMax1 holds.
        mGraph.Clear()
        mGraph.InitMinMax(0, 0, 10, 10)

        For Each ii In mSpline
            mGraph.AddItem(ii)
        Next
        mGraph.AddItem(mLabel)
        mGraph.AddItem(mLabelX)
        mGraph.AddItem(mLabelY)
        mGraph.AddItem(mTitre)
        mGraph.ReDraw()
        ' Handing the graph to GR and invalidating it makes the control repaint with the rebuilt
        ' items.
        GR.Graph = mGraph
        GR.Invalidate()

    End Sub
#End Region
#Region "RecupValeur"

    Private Sub ReDraw()
        ' Copies the graph's current items back into the fields, then rebuilds the preview from
        ' them.
        mSpline = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Spline).Clone
        mTitre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone
        mLabel = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone
        mLabelX = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone
        mLabelY = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone
        GraphExemple()
    End Sub

#End Region

#Region "GetVar"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVarOrdo()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent GetVarAbscisse()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        RaiseEvent GetVarLabX()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        RaiseEvent GetVarLabY()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        RaiseEvent GetVarLab()
    End Sub
#End Region

#Region "ButtonClick"
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The graph's current items are cloned back first, so settings held by the graph carry
        ' over into the rebuilt preview.
        mSpline = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Spline).Clone
        mTitre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone
        mLabel = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone
        mLabelX = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone
        mLabelY = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone
        Dim i As Int16

        ' Walking from the end keeps the indices of rows not yet visited valid while rows are
        ' removed, and the same index removes the matching spline.
        For i = LVOrdo.Items.Count - 1 To 0 Step -1
            If LVOrdo.Items.Item(i).Selected Then
                LVOrdo.Items.RemoveAt(i)
                mSpline.Remove(i)
            End If
        Next
        GraphExemple()

    End Sub
#End Region

    Public Sub SetVarOrdo(ByVal V() As String)
        ' Existing splines are taken back from the graph so their settings persist, and each
        ' accepted name then gets a new spline at the end.
        mSpline = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Spline).Clone
        Dim I As Int16
        For I = 0 To V.Length - 1
            ' A name is skipped if it is already listed or matches the abscissa, both compared
            ' case-insensitively.
            If (IsNewOrdo(V(I)) And Not (V(I).ToUpper = Absc.Text.ToUpper)) Then
                LVOrdo.Items.Add(V(I))
                mSpline.Add(New MySpline)
            End If
        Next
        GraphExemple()
    End Sub

    Private Function IsNewOrdo(ByVal V As String) As Boolean
        Dim test As ListViewItem
        For Each test In LVOrdo.Items
            If test.Text.ToUpper = V.ToUpper Then
                Return (False)
            End If
        Next

        Return (True)
    End Function

    ''' <summary>
    ''' The abscissa is only stored here; an ordinate that already has the same name stays in the
    ''' list.
    ''' </summary>
    Public Sub SetVarAbscisse(ByVal V As String)
        Absc.Text = V
    End Sub

    Public Sub SetVarLab(ByVal V As String)
        Lab.Text = V
    End Sub

    Public Sub SetVarLabX(ByVal V As String)
        LABX.Text = V
    End Sub

    Public Sub SetVarLabY(ByVal V As String)
        LABY.Text = V
    End Sub

    Public Function GetSyntaxe() As String
        ' With no ordinate variables, no procedure text is produced.
        If LVOrdo.Items.Count = 0 Then Return ("")
        ' The text opens with a line stamped with the current date and time.
        Dim Syntaxe As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        AddCode(Syntaxe, "Proc GRAPH ;")
        AddCode(Syntaxe, "  Table " & mLib & "." & mFile & " ;")
        AddCode(Syntaxe, "  Type Splines ;")

        Syntaxe += GetMinMaxSyntaxe()
        Syntaxe += GetCadreSyntaxe()
        Syntaxe += GetTitreSyntaxe()
        Syntaxe += GetLabSyntaxe()
        Syntaxe += GetLabXSyntaxe()
        Syntaxe += GetLabYSyntaxe()

        Syntaxe += GetVarsSyntaxe()
        Syntaxe += GetSerieSyntaxe()

        AddCode(Syntaxe, "FinProc ;")
        Return (Syntaxe)
    End Function

    Private Function GetVarsSyntaxe() As String
        Dim Syntaxe As String = ""
        ' For abscissa T and ordinates A and B this writes "  X T ;" and then "  Vars A B  ;",
        ' with the last variable's trailing space before " ;".
        If Absc.Text <> "" Then
            AddCode(Syntaxe, "  X " & Absc.Text & " ;")
        End If
        Syntaxe += "  Vars "
        Dim ITEM As ListViewItem
        For Each ITEM In LVOrdo.Items
            Syntaxe = Syntaxe & ITEM.Text & " "
        Next
        AddCode(Syntaxe, " ;")

        Return (Syntaxe)
    End Function

    Private Function GetSerieSyntaxe() As String
        Dim Syntaxe As String = ""
        Dim I As Int16
        Dim Ser As MySpline
        ' One Splines line is written per series, in list order, with the tension value after the
        ' BORD layer.
        For I = 0 To mSpline.Count - 1
            Ser = mSpline.Item(I)
            Syntaxe = Syntaxe & "  Splines " & Ser.mBack.GetSyntaxeCOUCHEMSH("BORD")
            ' A culture that formats decimals with a comma would give 0,5; the replace writes 0.5
            ' instead.
            Syntaxe = Syntaxe & " TENSION=" & Ser.Tension.ToString.Replace(",", ".")
            AddCode(Syntaxe, " ;")

        Next
        Return (Syntaxe)

    End Function

    Private Function GetCadreSyntaxe() As String
        ' The frame text comes from the frame item held by the graph, not from the mCadre field.
        Dim Cadre As MyCadre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre)
        Return (Cadre.GetSyntaxe)
    End Function

    Private Function GetMinMaxSyntaxe() As String
        Dim Syntaxe As String = ""
        ' The MinMax line is written only when the bounds editor reports valid values, each with
        ' its decimal comma turned into a dot.
        If MinMax1.IsValid Then
            Syntaxe = Syntaxe & "  MinMax xmin=" & MinMax1.XMin.ToString.Replace(",", ".") & " xmax=" & MinMax1.XMax.ToString.Replace(",", ".") & " ymin=" & MinMax1.YMin.ToString.Replace(",", ".") & " ymax=" & MinMax1.YMax.ToString.Replace(",", ".") & " ;" & vbCrLf
        End If
        Return (Syntaxe)
    End Function

    Private Function GetLabSyntaxe() As String
        Dim Syntaxe As String = ""
        Return (Syntaxe)
    End Function

    Private Function GetLabXSyntaxe() As String
        Dim Syntaxe As String = ""
        Return (Syntaxe)
    End Function

    Private Function GetLabYSyntaxe() As String
        Dim Syntaxe As String = ""
        Return (Syntaxe)
    End Function

    Private Function GetTitreSyntaxe() As String
        Dim Syntaxe As String = ""
        Return (Syntaxe)
    End Function

    ''' <summary>
    ''' Appends the text and a CRLF to the caller's string through the ByRef parameter.
    ''' </summary>
    Private Sub AddCode(ByRef Code As String, ByVal suite As String)
        Code = Code & suite & vbCrLf
    End Sub

End Class
