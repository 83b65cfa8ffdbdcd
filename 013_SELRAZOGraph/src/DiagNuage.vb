' A user control that lets the user design a scatter or circle chart and turns that design into
' generated script text. Buttons raise events asking the host for a variable, and the host answers
' through the matching SetVar method. Each ordinate name in LVOrdo is paired by index with a
' MyPoint in mPoint, and GraphExemple rebuilds the preview graph from those points and the label
' items. Before the list changes, the current items are cloned back out of the graph so that edits
' made in the preview carry into the rebuilt one. GetSyntaxe then assembles the script line by
' line, ending with the variable list.
Imports Selrazo.Utilities.Dessin

Public Class DiagNuage
    Inherits System.Windows.Forms.UserControl

    Private mGraph As New MyGraph
    Private mCadre As MyCadre
    Private mPoint As New MyGraphItems
    Private mLabel As New MyLabel
    Private mTitre As New MyLabelTitre
    Private mLabelX As New MyLabelAbscisse
    Private mLabelY As New MyLabelOrdonnee
    ''' <summary>
    ''' Written by the host and read only by GetSyntaxe, which joins them as lib.file in the Table
    ''' line of the script.
    ''' </summary>
    Public mFile As String
    Public mLib As String

    ''' <summary>
    ''' The events carry no value; a chosen name comes back into the control only through the
    ''' matching SetVar method.
    ''' </summary>
    Public Event GetVarOrdo()
    Public Event GetVarAbscisse()
    Public Event GetVarLab()
    Public Event GetVarLabX()
    Public Event GetVarLabY()
    Public Event GetVarRayon()

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        ' The frame is built over the graph created by the field initializer.
        Me.mCadre = New MyCadre(mGraph)

    End Sub

    Public Sub Init()
        Me.MinMax1.Clear()
        ' From here on, mGraph is the graph obtained through GR, and every later read of
        ' mGraph.mItems uses it.
        Me.mGraph = GR.NouveauGraph.Graph
        mGraph.setGraphControl(GR)

        ' The title text comes from the shared MyTextes table under the key "titre".
        Me.mTitre.Texte = CType(MyTextes.Instance("titre"), MyTexte)
        Me.mTitre.Texte.MacroTexte = "Titre"
        Me.mLabel.mPoliceValeurs.MacroTexte = "Label"
        Me.mLabel.X = 5
        Me.mLabel.Y = 5
        Me.mLabelX.mPoliceValeurs.MacroTexte = "LabelX"
        Me.mLabelX.X = 5
        Me.mLabelX.Y = 0
        Me.mLabelY.mPoliceValeurs.MacroTexte = "LabelY"
        Me.mLabelY.X = 0
        Me.mLabelY.Y = 5
        GR.IsLock = False
        GraphExemple()

    End Sub
    Private Sub GraphExemple()
        Dim I As Short
        Dim P As MyPoint
        If LVOrdo.Items.Count > 0 Then
            For I = 0 To LVOrdo.Items.Count - 1
                P = CType(mPoint(I), MyPoint)
                P.Groupe = I
                P.Coord1 = New PointF(I + 1, 8)
            Next
        End If
        mGraph.Clear()
        mGraph.InitMinMax(0, 0, 10, 10)
        For Each P In mPoint
            mGraph.AddItem(P)
        Next
        mGraph.AddItem(mLabel)
        mGraph.AddItem(mLabelX)
        mGraph.AddItem(mLabelY)
        mGraph.AddItem(mTitre)
        mGraph.ReDraw()
        ' The rebuilt graph is handed back to GR and the control is invalidated so that the
        ' preview repaints.
        GR.Graph = mGraph
        GR.Invalidate()
    End Sub


    Private Sub ReDraw()
        ' Snapshots the points and labels as they now stand in the graph, then rebuilds the
        ' preview from those copies.
        mPoint = DirectCast(mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Point).Clone, MyGraphItems)
        mTitre = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone, MyLabelTitre)
        mLabel = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone, MyLabel)
        mLabelX = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone, MyLabelAbscisse)
        mLabelY = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone, MyLabelOrdonnee)
        GraphExemple()
    End Sub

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

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        RaiseEvent GetVarRayon()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The same snapshot as in ReDraw is taken here, so that styling set on the remaining
        ' points is kept after the removal.
        mPoint = DirectCast(mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Point).Clone, MyGraphItems)

        mTitre = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre).Clone, MyLabelTitre)
        mLabel = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Label).Clone, MyLabel)
        mLabelX = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelAbscisse).Clone, MyLabelAbscisse)
        mLabelY = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.LabelOrdonnee).Clone, MyLabelOrdonnee)

        Dim I As Short
        ' Walking downward means RemoveAt never shifts an index not yet visited. With items 1 and
        ' 3 of 5 selected, 3 goes first and 1 is still at index 1. Removing the same index from
        ' mPoint keeps names and points paired.
        For I = LVOrdo.Items.Count - 1 To 0 Step -1
            If LVOrdo.Items(I).Selected Then
                LVOrdo.Items.RemoveAt(I)
                mPoint.Remove(I)
            End If
        Next
        GraphExemple()

    End Sub


    Public Sub SetVarOrdo(ByVal V() As String)
        mPoint = DirectCast(mGraph.mItems.GetGraphItems(IGraphItem.TypeItem.Point).Clone, MyGraphItems)


        Dim I As Short
        For I = 0 To V.Length - 1
            ' A name is skipped if it is already listed, ignoring case, or if it equals the
            ' current abscissa. Each accepted name gets a fresh MyPoint at the matching index.
            If IsNewOrdo(V(I)) And V(I).ToUpper <> Absc.Text.ToUpper Then
                LVOrdo.Items.Add(V(I))
                mPoint.Add(New MyPoint)
            End If
        Next
        GraphExemple()
    End Sub

    ''' <summary>
    ''' Compares upper-cased text, so "Age" and "AGE" count as the same variable.
    ''' </summary>
    Private Function IsNewOrdo(ByVal V As String) As Boolean
        Dim L As ListViewItem
        For Each L In LVOrdo.Items
            If L.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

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

    Public Sub SetVarRayon(ByVal V As String)
        VARR.Text = V
    End Sub

    ''' <summary>
    ''' With no ordinate variables nothing is generated. When neither Pts nor Cer is checked, both
    ''' the Type line and the per-point lines are left out.
    ''' </summary>
    Public Function GetSyntaxe() As String
        If LVOrdo.Items.Count = 0 Then Return ""
        Dim Suite As String
        Suite = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        AddCode(Suite, "Proc GRAPH ;")
        AddCode(Suite, "  Table " & mLib & "." & mFile & " ;")
        If Pts.Checked Then
            AddCode(Suite, "  Type Nuage ;")
            Suite &= GetPointSyntaxe()
        ElseIf Cer.Checked Then
            AddCode(Suite, "  Type Cercles ;")
            Suite &= GetCercleSyntaxe()
        End If
        Suite &= GetMinMaxSyntaxe()
        Suite &= GetCadreSyntaxe()
        Suite &= GetTitreSyntaxe()
        Suite &= GetLabSyntaxe()
        Suite &= GetLabXSyntaxe()
        Suite &= GetLabYSyntaxe()
        Suite &= GetVarsSyntaxe()
        AddCode(Suite, "FinProc ;")
        Return Suite
    End Function

    Private Function GetVarsSyntaxe() As String
        Dim Suite As String = ""
        ' The X line is written only when an abscissa has been chosen.
        If Absc.Text <> "" Then AddCode(Suite, "  X " & Absc.Text & " ;")
        Suite &= "  Vars "
        Dim L As ListViewItem
        For Each L In LVOrdo.Items
            Suite &= L.Text & " "
        Next
        ' With A and B listed, the result is "  Vars A B  ;" followed by a line break, because
        ' each name keeps its trailing space.
        AddCode(Suite, " ;")
        Return Suite
    End Function

    ''' <summary>
    ''' Emits one line per point, in list order, from each point marker's own syntax.
    ''' </summary>
    Private Function GetPointSyntaxe() As String
        Dim Suite As String = ""
        Dim I As Short
        Dim P As MyPoint
        For I = 0 To mPoint.Count - 1
            P = CType(mPoint(I), MyPoint)
            Suite &= P.Puce.GetSyntaxeCOUCHEMSH()
            AddCode(Suite, " ;")
        Next
        Return Suite
    End Function

    Private Function GetCercleSyntaxe() As String
        Dim Suite As String = ""
        Dim I As Short
        Dim P As MyPoint
        For I = 0 To mPoint.Count - 1
            P = CType(mPoint(I), MyPoint)
            ' Each circle line holds the border syntax followed by a radius. VARR names a radius
            ' variable when it is filled in; otherwise the marker width is used, so a width of 7.6
            ' gives R=8.
            Suite &= "  Cercles " & P.Puce.Back.GetSyntaxeCOUCHEMSH("BORD")
            If VARR.Text <> "" Then
                Suite &= " VARR=" & VARR.Text
            Else
                Suite &= " R=" & CInt(P.Puce.Bounds.Width).ToString
            End If
            AddCode(Suite, " ;")
        Next
        Return Suite
    End Function

    Private Function GetCadreSyntaxe() As String
        ' The frame syntax is read from the frame item currently held by the graph, not from
        ' mCadre.
        Dim C As MyCadre = DirectCast(mGraph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre), MyCadre)
        Return C.GetSyntaxe()
    End Function

    Private Function GetMinMaxSyntaxe() As String
        Dim Suite As String = ""
        ' The MinMax line is written only when MinMax1 reports valid bounds.
        If MinMax1.IsValid Then
            ' Decimal commas from the current culture are written as points, as the script reads them.
            Suite &= "  MinMax xmin=" & MinMax1.XMin.ToString.Replace(",", ".") & " xmax=" & MinMax1.XMax.ToString.Replace(",", ".") & " ymin=" & MinMax1.YMin.ToString.Replace(",", ".") & " ymax=" & MinMax1.YMax.ToString.Replace(",", ".") & " ;" & vbCrLf
        End If
        Return Suite
    End Function

    Private Function GetLabSyntaxe() As String
        Dim Suite As String = ""
        Return Suite
    End Function

    Private Function GetLabXSyntaxe() As String
        Dim Suite As String = ""
        Return Suite
    End Function

    Private Function GetLabYSyntaxe() As String
        Dim Suite As String = ""
        Return Suite
    End Function

    Private Function GetTitreSyntaxe() As String
        Dim Suite As String = ""
        Return Suite
    End Function
    ''' <summary>
    ''' Appends the text plus CRLF to the caller's string in place, which is why Code is passed
    ''' ByRef.
    ''' </summary>
    Private Sub AddCode(ByRef Code As String, ByVal suite As String)
        Code &= suite & vbCrLf
    End Sub
End Class
