' A dialog for a layer's diagram settings: chart type, label source, colour scheme, and the sizes,
' supplementary flag and free positions of its variables, with a live preview in PApercu. Each
' control change is written straight into IA.Graphs or into the layer variable named by LSup, then
' the preview is invalidated and PApercu_Paint redraws it. LSup is set by the MyListe events, and
' every per-variable action looks the variable up by that name. MouseDown, MouseMove and MouseUp
' share mGrDep to drag a diagram across the preview. OK and Cancel only set DialogResult, since
' edits are already applied.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Formes.Proprietes
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.MyControl

Namespace Formes.Dessin.Diagrammes
Public Class DiagrammeVSUP
    ''' <summary>
    ''' Label ID the layer's graphs held when the dialog was built; captured in the constructor and
    ''' not changed afterwards.
    ''' </summary>
    Public oldEtiquette As String
    Public mCarte As MyCartes
    Public IA As MyCoucheFactory
    ''' <summary>
    ''' Chart type the layer's graphs held when the dialog was built; captured alongside
    ''' oldEtiquette.
    ''' </summary>
    Public oldType As MyGraphs.TypeDiagramme
    ''' <summary>
    ''' Diagram being dragged. It is set in MouseDown only while free positioning is checked and
    ''' cleared in MouseUp; MouseMove does nothing while it is Nothing.
    ''' </summary>
    Private mGrDep As MyGraphItemFactory
    ''' <summary>
    ''' Name of the variable last selected or checked in MyListe. While it names no potential
    ''' supplementary variable, the VariableExiste guards make SaveProprietes and the per-variable
    ''' buttons do nothing.
    ''' </summary>
    Private LSup As String = ""
    ''' <summary>
    ''' Check state of that list item; SaveProprietes copies it into IsVariableSupplementaire.
    ''' </summary>
    Private IsSupChecked As Boolean = False

    ''' <summary>
    ''' The layer, its starting label ID and type are stored only when a map is given. CalculeSTATS
    ''' is called once here, before the form is loaded and painted.
    ''' </summary>
    Public Sub New(ByVal Cs As Base.MyCartes, ByVal IA As MyCoucheFactory)

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        If Not Cs Is Nothing Then
            mCarte = Cs
            Me.IA = IA
            Me.oldEtiquette = Me.IA.Graphs.EtiquetteID
            Me.oldType = Me.IA.Graphs.TypeGraph
            Me.IA.CalculeSTATS()
        End If
        ' Ajoutez le code d'initialisation après l'appel InitializeComponent

        AddHandler Me.Button8.Click, AddressOf Button8_Click
        AddHandler Me.PApercu.MouseMove, AddressOf PApercu_MouseMove
    End Sub

    Private Sub Diagramme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.InitSchemas()
        Me.Liste.Items.Clear()
        Dim eNames() As String = System.Enum.GetNames(GetType(MyGraphs.TypeDiagramme))
        For Each ss As String In eNames
            Me.Liste.Items.Add(ss)
        Next
        Me.Liste.Text = Me.IA.Graphs.TypeGraph.ToString
        ' IsSameHeight is read before the next line because setting IsValueComparable fires
        ' IsNotSameHeight_CheckedChanged. That handler rewrites IsSameHeight from the
        ' IsNotSameHeight box, which is not yet set.
        Dim sameH As Boolean = Me.IA.Graphs.IsSameHeight
        Me.IsValueComparable.Checked = Me.IA.Graphs.IsValueComparable
        Me.IsNotSameHeight.Checked = Not sameH
        Me.InitListeEtiquettes()
        Me.Initialise()
        ' Called directly so the symbol and label panels match the current type even if setting
        ' Liste.Text raised no event.
        Me.Liste_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Dim IsLock As Boolean = False
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub


    ''' <summary>
    ''' Cancel only closes with that result; nothing here restores values changed while the dialog
    ''' was open.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub InitSchemas()
        Me.Schemas.InitListeSchemasCouleurs(Me.IA.Graphs.SchemaCouleur, MySchemaCouleurControl.SchemaCouleurType.BackEtBord)
    End Sub
    Public Sub Initialise()
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        ' With no potential supplementary variables, the check list stays unopened.
        If mVars.Count = 0 Then Exit Sub
        ' The check list shows the parser's variable collection; the layer's variables are its items.
        Dim L As New Parseur.MyVariables
        For i As Integer = 0 To mVars.Count - 1
            L.Add(mVars(i))
        Next
        Me.MyListe.Open(L)
        For i As Integer = 0 To mVars.Count - 1
            ' Ticking the box fires both IsPositionLibre handlers, and
            ' IsPositionLibre_CheckedChanged then turns on free positioning for all the layer's
            ' variables. The box is never unticked here.
            If mVars(i).IsPositionLibre And mVars(i).IsVariableSupplementaire Then Me.IsPositionLibre.Checked = True
        Next
    End Sub
    ''' <summary>
    ''' Writes the three size boxes, the check state and the free-position flag onto the live layer
    ''' variable named LSup. Every size or check change calls this, so any edit also stores the
    ''' current boxes for that variable.
    ''' </summary>
    Private Sub SaveProprietes()
        If Me.mCarte Is Nothing Then Exit Sub
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        If mVars.Count = 0 Then Exit Sub
        If Not mVars.VariableExiste(LSup) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim mVar As MyVariable = Me.IA.Variables.Variable(LSup)
        mVar.HauteurMin = Me.HMin.Value
        mVar.HauteurMax = Me.HMax.Value
        mVar.LargeurMax = Me.Ep.Value
        mVar.IsVariableSupplementaire = Me.IsSupChecked
        mVar.IsPositionLibre = Me.IsPositionLibre.Checked
        Me.PApercu.Invalidate()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Public Sub InitListeEtiquettes()
        If IA Is Nothing Then Exit Sub

        Me.IsLock = True

        Me.ListeEtiquettes.Text = ""
        Me.ListeEtiquettes.Items.Clear()

        ' An empty list leaves the combo blank and the stored EtiquetteID untouched.
        Dim l As List(Of String) = Me.IA.ListeEtiquettes
        For i As Integer = 0 To l.Count - 1
            Me.ListeEtiquettes.Items.Add(l(i))
        Next
        If l.Count > 0 Then
            ' The stored ID is read first because setting Text to l(0) can raise
            ' SelectedIndexChanged, whose handler may overwrite EtiquetteID with the first label's
            ' ID.
            Dim storedID As String = Me.IA.Graphs.EtiquetteID
            Me.ListeEtiquettes.Text = l(0)
            If l.Contains(storedID) Then Me.ListeEtiquettes.Text = storedID
        End If
        Me.IsLock = False
    End Sub

    Private Sub CLEtiquettes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeEtiquettes.SelectedIndexChanged
        If IA Is Nothing Then Exit Sub

        ' When no label matches the selected entry, EtiquetteID stays as it was and the preview is
        ' not redrawn.
        Dim et As MyEtiquette = Me.IA.Etiquettes.FirstOrNothing(IA, Me.ListeEtiquettes.SelectedItem)
        If Not et Is Nothing Then
            Me.IA.Graphs.EtiquetteID = et.ID
            Me.PApercu.Invalidate()
        End If
    End Sub

    Private Sub Liste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Dim ss As String = Me.Liste.Text
        ' The property is passed ByRef, so VB copies the parsed value back into TypeGraph. The
        ' list holds only enum names, so its text normally parses.
        System.Enum.TryParse(ss, Me.IA.Graphs.TypeGraph)
        Me.PApercu.Invalidate()
        If Me.IA.Graphs.TypeGraph = MyGraphs.TypeDiagramme.Symboles Then
            Me.PanelSymboles.Visible = True
        Else
            Me.PanelSymboles.Visible = False
        End If
        ' The label panel serves both label-driven types; every other type hides it.
        If Me.IA.Graphs.TypeGraph = MyGraphs.TypeDiagramme.TailleEtiquettes Or _
            Me.IA.Graphs.TypeGraph = MyGraphs.TypeDiagramme.CouleurEtiquettes Then
            Me.PanelEtiquettes.Visible = True
        Else
            Me.PanelEtiquettes.Visible = False
        End If
    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As MyVariableCheckCtrl) Handles MyListe.CheckChanged
        ' The check state and the current boxes go to the variable whose box was clicked.
        Me.LSup = Sender.mVar.Nom
        Me.IsSupChecked = Sender.Checked
        Me.SaveProprietes()
    End Sub
    Private Sub MyListe_Selected(ByVal Sender As MyVariableCheckCtrl) Handles MyListe.Selected
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        If mVars.Count = 0 Then Exit Sub
        LSup = Sender.mVar.Nom
        IsSupChecked = Sender.Checked
        If Not mVars.VariableExiste(LSup) Then Exit Sub
        ' A copy is read because each assignment below fires ValueChanged, and SaveProprietes then
        ' writes the boxes into the live variable while some still hold the previous variable's
        ' numbers. Taking values from the copy means the last write leaves all three correct.
        Dim mVar As MyVariable = mVars.Variable(LSup).Clone
        Me.Liste.Text = Me.IA.Graphs.TypeGraph.ToString
        Me.Ep.Value = CInt(mVar.LargeurMax)
        Me.HMax.Value = CInt(mVar.HauteurMax)
        Me.HMin.Value = CInt(mVar.HauteurMin)
        Me.PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' One handler serves all three size boxes.
    ''' </summary>
    Private Sub Ep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ep.ValueChanged, HMin.ValueChanged, HMax.ValueChanged
        Me.SaveProprietes()
    End Sub

    ''' <summary>
    ''' IsPositionLibre has two handlers: this one stores the flag on the selected variable only,
    ''' while IsPositionLibre_CheckedChanged sets it on every layer variable.
    ''' </summary>
    Private Sub IsAfficheVal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsPositionLibre.CheckedChanged
        Me.SaveProprietes()
    End Sub

    ''' <summary>
    ''' Both boxes share this handler, and a change to either rewrites both properties; Load depends
    ''' on this when it orders its reads.
    ''' </summary>
    Private Sub IsNotSameHeight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsNotSameHeight.CheckedChanged, IsValueComparable.CheckedChanged
        Me.IA.Graphs.IsValueComparable = Me.IsValueComparable.Checked
        Me.IA.Graphs.IsSameHeight = Not Me.IsNotSameHeight.Checked
    End Sub


    Private Sub IsPositionLibre_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsPositionLibre.CheckedChanged
        If Me.mCarte Is Nothing Then Exit Sub
        If Me.IA.Variables Is Nothing Then Exit Sub
        For i As Integer = 0 To Me.IA.Variables.Count - 1
            Me.IA.Variables(i).IsPositionLibre = Me.IsPositionLibre.Checked
        Next
        Me.PApercu.Invalidate()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.IA.Graphs.GraphLegend.SetProprietes()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.IA.Graphs.SetParentCarte(Me.IA)
        Me.IA.Graphs.Legend.SetProprietes()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' The legend is rebuilt only when SetOrder returns True.
        If Me.IA.Graphs.Vars.SetOrder Then
            Me.IA.Graphs.ReinitialisationLegende()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        If mVars.Count = 0 Then Exit Sub
        If Not mVars.VariableExiste(LSup) Then Exit Sub
        Dim mV As MyVariable = Me.IA.Variables.Variable(Me.LSup)
        mV.mBack.SetBackgroundSimple()
        Me.PApercu.Invalidate()
    End Sub

    Private Sub ButtonSymbole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSymbole.Click
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        If mVars.Count = 0 Then Exit Sub
        If Not mVars.VariableExiste(LSup) Then Exit Sub
        Dim mVar As MyVariable = Me.IA.Variables.Variable(Me.LSup)
        mVar.OpenSymbole()
        Me.PApercu.Invalidate()
    End Sub

    Private Sub ButtonDessinSymbole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDessinSymbole.Click
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSupPotentielles
        If mVars.Count = 0 Then Exit Sub
        If Not mVars.VariableExiste(LSup) Then Exit Sub
        Dim mVar As MyVariable = Me.IA.Variables.Variable(Me.LSup)
        Dim dlg As New Selrazo.Utilities.Formes.Proprietes.SymboleProprietes
        ' The symbol is replaced only on OK with a non-empty selection. A clone is stored, not the
        ' dialog's own object.
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso Not dlg.mS Is Nothing AndAlso dlg.mS.Count > 0 Then
            mVar.mSymbol = CType(dlg.mS.Clone, MySymbole)
            Me.PApercu.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The Back argument is not used; the scheme name is taken from the control's SchCoul text.
    ''' </summary>
    Private Sub Schemas_BackClick(ByVal Back As Selrazo.Utilities.Dessin.MyBackground) Handles Schemas.BackClick
        If Me.IA.Variables Is Nothing Then Exit Sub
        Me.IA.Graphs.SchemaCouleur = Me.Schemas.SchCoul.Text
        Me.PApercu.Invalidate()
    End Sub
    Private Sub SchCoul_SelectedIndexChanged(ByVal Text As String) Handles Schemas.SelectedTextChanged
        Me.IA.Graphs.SchemaCouleur = Text
        Me.PApercu.Invalidate()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSup
        ' Nothing is drawn until at least one variable is marked supplementary.
        If mVars.Count = 0 Then Exit Sub
        Me.IA.Graphs.SetParentCarte(Me.IA)
        ' The scheme is looked up by name and may be Nothing, in which case variable backgrounds
        ' are left as they are.
        Dim mSchma As MySchemaCouleur = CType(MySchemaCouleurs.Instance(Me.IA.Graphs.SchemaCouleur), MySchemaCouleur)
        ' Each graph variable gets its statistic maximum as its value, so the preview shows every
        ' diagram at full size. Variable k takes scheme colour k only when the scheme has more
        ' than k entries. With 3 colours and 4 variables, variables 0–2 get colours 0–2 and
        ' variable 3 keeps its own.
        For i As Integer = 0 To Me.IA.Graphs.Vars.Count - 1
            For j As Integer = 0 To Me.IA.Graphs.Vars.Count - 1
                Dim maxi As Double = Me.IA.Variables.Variable(Me.IA.Graphs.Vars(j).Nom).Stat.Max
                Me.IA.Graphs.Vars(j).Valeur = maxi.ToString
                If i = j Then
                    If Not mSchma Is Nothing Then
                        If i < mSchma.Count Then
                            Me.IA.Graphs.Vars(i).mBack = mSchma(i)
                        End If
                    End If
                    Me.IA.Graphs.Item(Me.IA.Graphs.Vars(i).Nom).Var.Valeur = maxi.ToString
                End If
            Next
        Next
        ' The selected diagram's border is drawn red at width 2 for this paint only. Its
        ' properties are saved in mB and restored after drawing, so the highlight never stays on
        ' the layer.
        Dim mB As New MyBord
        Dim gr As MyGraphItemFactory = Nothing
        If mVars.VariableExiste(Me.LSup) Then
            gr = Me.IA.Graphs.Item(Me.LSup)
            If Not gr Is Nothing Then
                mB.GetProprietesFromBord(gr.Var.mBack.Bord)
                gr.Var.mBack.Bord.Color1 = Color.Red
                gr.Var.mBack.Bord.DWidth1 = 2
            End If
        End If
        ' The design is drawn around the preview's centre, which is the origin that the mouse
        ' handlers use too.
        Me.IA.Graphs.DrawDesign(e.Graphics, CInt(Me.PApercu.Width / 2), CInt(Me.PApercu.Height / 2))
        If Not gr Is Nothing Then gr.Var.mBack.Bord.GetProprietesFromBord(mB)
    End Sub

    Private Sub PApercu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseDown
        If Me.IA.Variables Is Nothing Then Exit Sub
        Dim mVars As MyVariables = Me.IA.Variables.GetVarsSup
        If mVars.Count = 0 Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Left _
            AndAlso Me.IA.Graphs.IsOnDiagramme(CInt(e.X - Me.PApercu.Width / 2), CInt(e.Y - Me.PApercu.Height / 2)) Then
            ' Click coordinates are taken relative to the centre. On a 200×100 panel, a click at
            ' (130, 40) becomes (30, -10).
            Me.mGrDep = Me.IA.Graphs.GetDiagramme(CInt(e.X - Me.PApercu.Width / 2), CInt(e.Y - Me.PApercu.Height / 2))
            Me.MyListe.SelectedItem = Me.mGrDep.Var.Nom
            ' Without free positioning, the click only selects the variable in the list and no
            ' drag starts.
            If Not Me.IsPositionLibre.Checked Then
                Me.mGrDep = Nothing
                Me.PApercu.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With free positioning, the diagram caught in MouseDown follows the cursor. Its position is
    ''' kept relative to the preview centre, as IsOnDiagramme reads it, on the layer's variable and
    ''' on the previewed one.
    ''' </summary>
    Private Sub PApercu_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.mGrDep Is Nothing OrElse e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim P As New Point(CInt(e.X - Me.PApercu.Width / 2), CInt(e.Y - Me.PApercu.Height / 2))
        Me.mGrDep.Var.PositionLibre = P
        Me.IA.Variables.Variable(Me.mGrDep.Var.Nom).PositionLibre = P
        Me.PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' Puts every moved diagram back at its first position.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IA.Variables Is Nothing Then Exit Sub
        ' Positions are cleared in both places because MouseMove writes both the layer variable
        ' and the graph's copy.
        For i As Integer = 0 To Me.IA.Variables.Count - 1
            Me.IA.Variables(i).PositionLibre = Point.Empty
        Next
        For i As Integer = 0 To Me.IA.Graphs.Vars.Count - 1
            Me.IA.Graphs.Vars(i).PositionLibre = Point.Empty
        Next
        Me.PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' Ends the drag; the position was already stored by each MouseMove.
    ''' </summary>
    Private Sub PApercu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left _
            AndAlso Not Me.mGrDep Is Nothing Then
            Me.mGrDep = Nothing
            Me.PApercu.Invalidate()
        End If
    End Sub

End Class
End Namespace
