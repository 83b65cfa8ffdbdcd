''' <summary>
''' A user control that collects the variables for a bar chart, shows a sample preview of it, and
''' writes the matching "Proc GRAPH" script. Each button raises an argument-free GetVar event, and
''' values come back through the public SetVar methods, which fill the list and text boxes. Before
''' any rebuild, the chart items are cloned back out of mGraph, so edits made on the preview
''' survive; GraphExemple then rebuilds the preview from those fields. Init must run first, because
''' it replaces mGraph with the graph owned by GR. GetSyntaxe reads the same controls and items to
''' assemble the script.
''' </summary>
Public Class DiagBatons

    Private mGraph As New MyGraph
    Private mCadre As MyCadre

    ''' <summary>
    ''' Holds one bar per entry of LVOrdo, kept in the same order, so GraphExemple can index it by
    ''' list position.
    ''' </summary>
    Private mBarre As New MyGraphItems
    Private mLabel As New MyLabel
    Private mTitre As New MyLabelTitre
    Private mLabelX As New MyLabelAbscisse
    Private mLabelY As New MyLabelOrdonnee

    ''' <summary>
    ''' mLib and mFile are joined as "mLib.mFile" in the script's Table line.
    ''' </summary>
    Public mFile As String
    Public mLib As String
    Public Event GetVarOrdo()
    Public Event GetVarAbscisse()
    Public Event GetVarGroupe()
    Public Event GetVarLab()
    Public Event GetVarLabX()
    Public Event GetVarLabY()

    Public Sub New()
        MyBase.New()
        'Cet appel est requis par le Concepteur de Composants.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        mCadre = New MyCadre(mGraph)
    End Sub

    Public Sub Init()
        MinMax1.Clear()
        ' Swaps the graph built in New for the one owned by GR, so every later item lookup and
        ' AddItem goes to the displayed chart.
        mGraph = GR.NouveauGraph.Graph
        mGraph.setGraphControl(GR)
        mTitre.Texte = Utilities.Dessin.MyTextes.Instance("titre")
        mTitre.Texte.MacroTexte = "Titre"
        mLabel.mPoliceValeurs.MacroTexte = "Label"
        mLabel.X = 5 : mLabel.Y = 5
        mLabelX.mPoliceValeurs.MacroTexte = "LabelX"
        mLabelX.X = 5 : mLabelX.Y = 0
        mLabelY.mPoliceValeurs.MacroTexte = "LabelY"
        mLabelY.X = 0 : mLabelY.Y = 5


        GR.IsLock = False
        GraphExemple()
    End Sub

    Private Sub GraphExemple()
        Dim j As Short
        Dim mB1, mB As MyBarre
        ' Bar j covers x from j+1+m to j+2-m, where m = (100-PCT)/200. With PCT=80, m=0.1, so bar
        ' 0 spans 1.1 to 1.9. Its height is 10-(j-√5)², giving about 5 for j=0, 9.94 for j=2 and
        ' 2.36 for j=5. mBarre must hold at least as many bars as the list has entries.
        If LVOrdo.Items.Count > 0 Then
            For j = 0 To LVOrdo.Items.Count - 1
                mB1 = mBarre(j)
                mB1.Groupe = j
                mB1.Coord1 = New PointF(j + 1 + (100D - PCT.Value) / 200D, 0)
                mB1.Coord2 = New PointF(j + 2 - (100D - PCT.Value) / 200D, 10 - (j - Math.Sqrt(5)) ^ 2)
            Next
        End If
        mGraph.Clear()
        ' The preview always uses a fixed 0–10 frame on both axes, whatever MinMax1 holds.
        mGraph.InitMinMax(0, 0, 10, 10)
        For Each mB In mBarre
            mGraph.AddItem(mB)
        Next
        mGraph.AddItem(mLabel)
        mGraph.AddItem(mLabelX)
        mGraph.AddItem(mLabelY)

        mGraph.AddItem(mTitre)
        mGraph.ReDraw()

        GR.Graph = mGraph
        GR.Invalidate()
    End Sub


    Private Sub ReDraw()
        ' Clones the current items out of the graph so that GraphExemple, which clears the graph,
        ' re-adds them with any changes kept.
        mBarre = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Barre).Clone
        mTitre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone
        mLabel = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone
        mLabelX = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone
        mLabelY = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone
        GraphExemple()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetVarOrdo()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent GetVarAbscisse()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RaiseEvent GetVarGroupe()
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

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Takes back the current items first, because GraphExemple clears the graph before
        ' re-adding these fields.
        mBarre = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Barre).Clone
        mTitre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone
        mLabel = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone
        mLabelX = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone
        mLabelY = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone
        Dim j As Short
        ' Walks backwards so that RemoveAt does not shift the entries that have not been checked
        ' yet.
        For j = LVOrdo.Items.Count - 1 To 0 Step -1
            If LVOrdo.Items(j).Selected Then
                LVOrdo.Items.RemoveAt(j)
                ' A failure to remove the bar is ignored, so the list entry is removed either way.
                Try : mBarre.Remove(j)
                Catch ex As Exception
                End Try
            End If
        Next
        GraphExemple()
    End Sub

    Public Sub SetVarOrdo(ByVal V() As String)
        mBarre = mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Barre).Clone
        Dim j As Short
        For j = 0 To V.Length - 1
            ' Skips names already in the list and the current abscissa, comparing without case.
            ' With "AGE" listed and the abscissa "poids", the input {"age","Poids"} adds nothing.
            If IsNewOrdo(V(j)) And V(j).ToUpper <> Absc.Text.ToUpper Then
                LVOrdo.Items.Add(V(j))
                ' Adds a default bar for each new entry so that mBarre stays the same length as
                ' the list.
                mBarre.Add(New MyBarre)
            End If
        Next
        GraphExemple()
    End Sub

    Private Function IsNewOrdo(ByVal V As String) As Boolean
        For Each item As ListViewItem In LVOrdo.Items
            If item.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

    Public Sub SetVarAbscisse(ByVal V As String)
        Absc.Text = V
    End Sub

    Public Sub SetVarGroupe(ByVal V As String)
        Group.Text = V
    End Sub

    Public Sub SetVarLab(ByVal V As String)
        ' Values build up as a comma-separated list: adding "A" and then "B" gives "A,B".
        If Lab.Text <> "" Then
            Lab.Text = Lab.Text & "," & V
        Else
            Lab.Text = V
        End If
    End Sub

    Public Sub SetVarLabX(ByVal V As String)
        LABX.Text = V
    End Sub

    Public Sub SetVarLabY(ByVal V As String)
        LABY.Text = V
    End Sub

    Public Function GetSyntaxe() As String

        ' Without any ordinate variable, no script is produced at all.
        If LVOrdo.Items.Count = 0 Then Return ""

        Dim Code As String
        Code = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        AddCode(Code, "Proc GRAPH ;")
        AddCode(Code, "  Table " & mLib & "." & mFile & " ;")
        AddCode(Code, "  Type Batons ;")

        ' Sections are added in a fixed order: MinMax, frame, title, labels, variables, then one
        ' Batons line per bar.
        Code = Code & GetMinMaxSyntaxe()
        Code = Code & GetCadreSyntaxe()
        Code = Code & GetTitreSyntaxe()
        Code = Code & GetLabSyntaxe()
        Code = Code & GetLabXSyntaxe()
        Code = Code & GetLabYSyntaxe()
        Code = Code & GetVarsSyntaxe()
        Code = Code & GetBatonSyntaxe()


        AddCode(Code, "FinProc ;")

        Return Code
    End Function

    Private Function GetVarsSyntaxe() As String
        Dim Code As String

        Code = ""
        ' The X line appears only when an abscissa is chosen. Each name is followed by a space, so
        ' the result looks like "  Vars A B  ;".
        If Absc.Text <> "" Then AddCode(Code, "  X " & Absc.Text & " ;")

        Code = Code & "  Vars "
        For Each item As ListViewItem In LVOrdo.Items
            Code = Code & item.Text & " "
        Next

        AddCode(Code, " ;")

        Return Code
    End Function

    Private Function GetBatonSyntaxe() As String
        Dim Code As String

        Code = ""
        Dim j As Integer
        Dim mB As MyBarre
        ' Only the border and the bar type vary from bar to bar. PCT, GROUP, FONC, TYPE and
        ' IsLabelCentre are the same on every line, and FONC is written only together with a
        ' group.
        For j = 0 To mBarre.Count - 1
            mB = CType(mBarre(j), MyBarre)
            Code = Code & "  Batons " & mB.mBack.GetSyntaxeCOUCHEMSH("BORD")
            Code = Code & " STYLE=" & mB.mTypeBarre.ToString
            Code = Code & " PCT=" & PCT.Value.ToString '%age 
            If Group.Text <> "" Then
                Code = Code & " GROUP=" & Group.Text
                Code = Code & " FONC=" & FONC.Text
            End If
            ' TYPE=0 only for the exact text "Côtes à côtes"; any other text, including an empty
            ' one, gives TYPE=1.
            If Typ.Text = "Côtes à côtes" Then Code = Code & " TYPE=0" Else Code = Code & " TYPE=1"
            If IsCentre.Checked Then Code = Code & " IsLabelCentre"
            AddCode(Code, " ;")
        Next

        Return Code
    End Function

    Private Function GetCadreSyntaxe() As String
        ' The frame item writes its own script section.
        Dim C As MyCadre = mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre)
        Return C.GetSyntaxe
    End Function

    Private Function GetMinMaxSyntaxe() As String
        Dim Code As String
        Code = ""
        If MinMax1.IsValid Then
            ' Commas become dots so that a value shown as "2,5" under a comma-decimal culture is
            ' written as "2.5".
            Code = Code & "  MinMax xmin=" & MinMax1.XMin.ToString.Replace(",", ".")
            Code = Code & " xmax=" & MinMax1.XMax.ToString.Replace(",", ".")
            Code = Code & " ymin=" & MinMax1.YMin.ToString.Replace(",", ".")
            Code = Code & " ymax=" & MinMax1.YMax.ToString.Replace(",", ".") & " ;" & vbCrLf
        End If
        Return Code
    End Function

    Private Function GetLabSyntaxe() As String
        Dim Code As String
        Code = ""
        Return Code
    End Function

    Private Function GetLabXSyntaxe() As String
        Dim Code As String
        Code = ""
        Return Code
    End Function

    Private Function GetLabYSyntaxe() As String
        Dim Code As String
        Code = ""
        Return Code
    End Function

    Private Function GetTitreSyntaxe() As String
        Dim Code As String
        Code = ""
        Return Code
    End Function

    ''' <summary>
    ''' Appends the text plus a line break to the caller's string through ByRef.
    ''' </summary>
    Private Sub AddCode(ByRef Code As String, ByVal suite As String)
        Code = Code & suite & vbCrLf
    End Sub

End Class
