' A dialog that sets how the diagrams of a map's supplementary variables look. On load it fills
' the diagram-type and seeding-type combos from enum names and fills MyListe with the candidate
' variables. Selecting or checking an entry in MyListe stores that variable's name in LSup. From
' then on, every control change calls SaveProprietes, which writes the control values straight
' back into that variable. PApercu draws all supplementary variables' diagrams, each at its
' statistical maximum, with the selected one outlined in red. Clicking a diagram in PApercu
' selects it in MyListe.
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Legendes

Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Graph
Imports SELRAZO.Graph.Dessin
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports SELRAZO.Data
Imports System.Math
Imports SELRAZO.Config
Imports SELRAZO.Stat
Imports SELRAZO.Carte.Formes.Divers

Namespace Formes.Dessin.Diagrammes
Public Class DiagrammeVSUP
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

#Region "Declarations"

    Public mTypeDiag As String
    Public mTypeDensite As String
    Public Semi As New SemiPts
    Public IA As IAttributable
    ''' <summary>
    ''' Diagram grabbed by a left click in PApercu; it is kept only while IsPositionLibre is checked
    ''' and is cleared on the next left mouse up.
    ''' </summary>
    Private mGrDep As MyGraph
    ''' <summary>
    ''' Name of the variable last selected or checked in MyListe. Every handler that acts on one
    ''' variable first checks it with VariableExiste and does nothing if it does not match.
    ''' </summary>
    Private LSup As String = ""
    ''' <summary>
    ''' Check state of the last MyListe entry; SaveProprietes copies it into
    ''' IsVariableSupplementaire.
    ''' </summary>
    Private IsSupChecked As Boolean = False

#End Region

#Region "Constructeurs"

    Public Sub New(ByVal Cs As MyCartes, ByVal IA As IAttributable)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Initialisations après l'appel à InitializeComponent

        mCarte = Cs
        Me.IA = IA
        ' Called before the form loads, so the Stat.Max values read in PApercu_Paint are available
        ' from the first paint.
        IA.CalculeSTATS()

        AddHandler PApercu.MouseMove, AddressOf PApercu_MouseMove
        AddHandler Button8.Click, AddressOf Button8_Click
    End Sub

#End Region

#Region "Enumerations"

#End Region

#Region "Eventement Déclaration"

#End Region

#Region "Methodes"
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On a form shown with ShowDialog, setting DialogResult closes it and returns this value
        ' to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Diagramme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim s As String
        ' Order matters: setting Liste.Text and TypeDensite.Text below raises their TextChanged
        ' handlers. Initialise runs last, once both combos hold valid enum names.
        InitSchemas()

        VariableSupp.Left = 4
        ' NuageDePoints sits to the right of VariableSupp with the same 4-pixel margin on each
        ' side, so its Left is 4 + width + 4.
        NuageDePoints.Left = VariableSupp.Width + 8

        Liste.Items.Clear()

        Dim TypeLegende As String() = [Enum].GetNames(GetType(MyGraph.TypeDiagramme))
        For Each s In TypeLegende
            Liste.Items.Add(s)
        Next
        ' Selecting the current type here runs Liste_TextChanged, which sizes the form and shows
        ' or hides the scatter and symbol controls.
        Liste.Text = IA.Graphs.mType.ToString


        TypeDensite.Items.Clear()
        Dim TypeDesemis As String() = [Enum].GetNames(GetType(MyGraph.TypeDeSemiDePoint))
        For Each s In TypeDesemis
            TypeDensite.Items.Add(s)
        Next
        ' Also raises LHatch_TextChanged; SaveProprietes returns early because no variable is
        ' selected yet.
        TypeDensite.Text = CStr(TypeDensite.Items(0))

        Initialise()
    End Sub

    Private Sub InitSchemas()
        Schemas.InitListeSchemasCouleurs(IA.Graphs.SchemaCouleur, SELRAZO.Carte.MyControl.MySchemaCouleursControl.SchemaCouleurType.BackEtBord)
    End Sub

    Public Sub Initialise()
        If IA.Variables Is Nothing Then Exit Sub

        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub


        MyListe.Open(LC)

        ' Checks IsPositionLibre if at least one candidate is both freely positioned and
        ' supplementary; it never unchecks it. Checking it raises CheckedChanged, which pushes the
        ' flag to every variable.
        For i As Integer = 0 To LC.Count - 1
            If LC(i).IsPositionLibre And LC(i).IsVariableSupplementaire Then
                IsPositionLibre.Checked = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies every control value into the selected variable, fetched from IA.Variables rather than
    ''' from a clone, so edits take effect at once, and then repaints the preview. Ep feeds
    ''' LargeurMax and HMax feeds HauteurMax.
    ''' </summary>
    Private Sub SaveProprietes()

        If mCarte Is Nothing Then Exit Sub
        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables


        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub
        If Not LC.VariableExiste(LSup) Then Exit Sub

        Cursor = Cursors.WaitCursor

        Dim V As MyVariable = IA.Variables.Variable(LSup)

        V.HauteurMax = Convert.ToSingle(HMax.Value)
        V.LargeurMax = Convert.ToSingle(Ep.Value)
        V.CouleurTexte = PSupT.BackColor
        V.AfficheValeur = IsAfficheVal.Checked
        V.IsVariableSupplementaire = IsSupChecked
        V.IsPositionLibre = IsPositionLibre.Checked

        Try
            V.mDiag.mTypeDeSemi = CInt(System.Enum.Parse(GetType(MyGraph.TypeDeSemiDePoint), TypeDensite.Text))
        Catch ex As Exception
            ' A TypeDensite text that is not a TypeDeSemiDePoint name falls back to DensiteDePoint
            ' instead of failing.
            V.mDiag.mTypeDeSemi = MyGraph.TypeDeSemiDePoint.DensiteDePoint
        End Try
        V.mDiag.mDensite = Convert.ToInt32(Densite.Value)
        V.mDiag.mIsLegend = IsLegend.Checked

        PApercu.Invalidate()


        Cursor = Cursors.Default

    End Sub

    Private Sub Liste_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.TextChanged

        Dim typ As MyGraph.TypeDiagramme
        Try
            typ = CInt(System.Enum.Parse(GetType(MyGraph.TypeDiagramme), Liste.Text))
        Catch ex As Exception
            ' Unparseable text falls back to bar diagrams.
            typ = MyGraph.TypeDiagramme.Batons
        End Try
        IA.Graphs.mType = typ

        PApercu.Invalidate()

        ' The scatter-plot panel is shown only when IA is a MyCartes and the type is
        ' NuageDePoints. With VariableSupp 300 wide and NuageDePoints 200 wide, the form becomes
        ' 520 wide instead of 312.
        If TypeOf IA Is MyCartes Then
            If typ = MyGraph.TypeDiagramme.NuageDePoints Then
                Width = VariableSupp.Width + NuageDePoints.Width + 20
                NuageDePoints.Visible = True
            Else
                Width = VariableSupp.Width + 12
                NuageDePoints.Visible = False
            End If
        Else
            Width = VariableSupp.Width + 12
            NuageDePoints.Visible = False
        End If
        If typ = MyGraph.TypeDiagramme.Symboles Then
            ButtonSymbole.Visible = True
            ButtonDessinSymbole.Visible = True
        Else
            ButtonSymbole.Visible = False
            ButtonDessinSymbole.Visible = False
        End If
    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As MyVariableCheckCtrl) Handles MyListe.CheckChanged
        ' Saves right away, so checking an entry writes the current control values into that
        ' variable.
        LSup = Sender.mVar.Nom
        IsSupChecked = Sender.Checked

        SaveProprietes()
    End Sub

    Private Sub MyListe_Selected(ByVal Sender As MyVariableCheckCtrl) Handles MyListe.Selected

        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub

        LSup = Sender.mVar.Nom
        IsSupChecked = Sender.Checked


        If Not LC.VariableExiste(LSup) Then Exit Sub
        ' Values are read from a clone, so filling the controls cannot change the stored variable
        ' by itself. However, each assignment below raises that control's change event, and
        ' SaveProprietes then runs with LSup already naming this variable.
        Dim V As MyVariable = CType(LC.Variable(LSup).Clone, MyVariable)

        Liste.Text = IA.Graphs.mType.ToString
        PSupT.BackColor = V.CouleurTexte
        IsAfficheVal.Checked = V.AfficheValeur
        Ep.Value = CInt(V.LargeurMax)
        HMax.Value = CInt(V.HauteurMax)
        Densite.Value = V.mDiag.mDensite
        IsLegend.Checked = V.mDiag.mIsLegend
        TypeDensite.Text = V.mDiag.mTypeDeSemi.ToString

        PApercu.Invalidate()
    End Sub

    Private Sub PSup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PSupT.Click
        Dim PSup As PictureBox = sender
        ' The dialog result is not checked. Because Color is preset to the current colour,
        ' cancelling leaves the colour as it was.
        CDCol.Color = PSup.BackColor
        CDCol.ShowDialog()
        Invalidate(True)
        PSup.BackColor = CDCol.Color
        SaveProprietes()
    End Sub

    Private Sub LHatch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeDensite.TextChanged
        SaveProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ep.ValueChanged, Densite.ValueChanged, HMax.ValueChanged
        SaveProprietes()
    End Sub

    ''' <summary>
    ''' IsPositionLibre.CheckedChanged is also handled by IsPositionLibre_CheckedChanged, so both
    ''' handlers run.
    ''' </summary>
    Private Sub IsAfficheVal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAfficheVal.CheckedChanged, IsBack.CheckedChanged, IsLegend.CheckedChanged, IsPositionLibre.CheckedChanged
        SaveProprietes()
    End Sub

    Private Sub IsPositionLibre_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsPositionLibre.CheckedChanged
        If mCarte Is Nothing Then Exit Sub
        If IA.Variables Is Nothing Then Exit Sub
        ' Applies to every variable in IA.Variables, not only to the candidates listed in MyListe.
        For i As Integer = 0 To IA.Variables.Count - 1
            IA.Variables(i).IsPositionLibre = IsPositionLibre.Checked
        Next
        PApercu.Invalidate()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        IA.Graphs.mGraphLegend.SetProprietes()

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Here both parent arguments are mCarte, whereas PApercu_Paint passes IA as the second
        ' one.
        IA.Graphs.SetParentCarte(mCarte, mCarte)
        IA.Graphs.mLegend.SetProprietes()
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' The legend is rebuilt only when SetOrder returns True.
        If IA.Graphs.Vars.SetOrder Then
            IA.Graphs.ReinitialisationLegende()
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub

        If Not LC.VariableExiste(LSup) Then Exit Sub


        Dim V As MyVariable = LC.Variable(LSup)
        V.PuceSemi.SetProprietes()
        Invalidate(True)
    End Sub
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click

        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub

        If Not LC.VariableExiste(LSup) Then Exit Sub
        Dim V As MyVariable = IA.Variables.Variable(LSup)

        V.mBack.SetBackground()
        PApercu.Invalidate()
    End Sub

    Private Sub ButtonSymbole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSymbole.Click
        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSupPotentielles

        If LC.Count = 0 Then Exit Sub

        If Not LC.VariableExiste(LSup) Then Exit Sub
        Dim V As MyVariable = IA.Variables.Variable(LSup)

        V.OpenSymbole()
        PApercu.Invalidate()
    End Sub



    Private Sub ButtonDessinSymbole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDessinSymbole.Click
        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables = IA.Variables.GetVarsSupPotentielles


        If LC.Count = 0 Then Exit Sub

        If Not LC.VariableExiste(LSup) Then Exit Sub
        Dim V As MyVariable = IA.Variables.Variable(LSup)
        Dim SymbProp As New SELRAZO.Utilities.Formes.Proprietes.SymboleProprietes


        ' The symbol is replaced only when the dialog returns OK with a non-empty symbol
        ' collection.
        If SymbProp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If SymbProp.mS IsNot Nothing Then
                If SymbProp.mS.Count > 0 Then
                    V.mSymbol = SymbProp.mS.Clone
                    PApercu.Invalidate()
                End If
            End If
        End If

    End Sub

    Private Sub Schemas_BackClick(ByVal Back As SELRAZO.Utilities.Dessin.MyPathBackground) Handles Schemas.BackClick
        If IA.Variables Is Nothing Then Exit Sub
        IA.Graphs.SchemaCouleur = Schemas.SchCoul.Text
        PApercu.Invalidate()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal Text As String) Handles Schemas.SelectedTextChanged
        IA.Graphs.SchemaCouleur = Text
        PApercu.Invalidate()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If IA.Variables Is Nothing Then Exit Sub
        ' Uses GetVarsSup, the variables actually marked supplementary, not the candidate list
        ' used elsewhere.
        Dim LC As MyVariables = IA.Variables.GetVarsSup

        If LC.Count = 0 Then Exit Sub
        Dim Gr As MyGraph
        IA.Graphs.SetParentCarte(mCarte, IA)
        IA.Graphs.Vars = LC

        Dim mSchCoul As MySchemaCouleurs = MySchemaCouleurs.Open(IA.Graphs.SchemaCouleur)

        ' For each graph i, slot j receives the maximum of variable j. With variables A, B and C,
        ' the graph for B gets maxA, maxB and maxC. On the diagonal, the graph's own Var also gets
        ' its maximum and the i-th colour-scheme background, but only if the scheme has more than
        ' i entries.
        For i As Integer = 0 To IA.Graphs.Vars.Count - 1
            For j As Integer = 0 To IA.Graphs.Vars.Count - 1
                Dim d As Double = IA.Variables.Variable(IA.Graphs.Vars(j).Nom).Stat.Max
                IA.Graphs(IA.Graphs.Vars(i).Nom).Vars(j).Valeur = d.ToString
                If i = j Then
                    If Not mSchCoul Is Nothing AndAlso i < mSchCoul.Count Then IA.Graphs.Vars(i).mBack = mSchCoul(i).mBack
                    IA.Graphs(IA.Graphs.Vars(i).Nom).Var.Valeur = d.ToString
                End If
            Next
        Next


        ' The selected diagram's border is saved into B1, drawn red and 2 wide, and restored after
        ' DrawDesign. The highlight therefore exists only while painting.
        Dim B1 As New MyBordReseau
        If LC.VariableExiste(LSup) Then
            Gr = IA.Graphs(LSup)
            If Gr IsNot Nothing Then
                B1.GetProprietesFromBord(Gr.Var.mBack.Bord)
                Gr.Var.mBack.Bord.Color1 = Color.Red
                Gr.Var.mBack.Bord.DWidth1 = 2
            End If
        End If
        ' The design is drawn around the panel centre. Mouse handlers subtract half the width and
        ' height to use the same coordinates: a click at (250,100) in a 400x300 panel maps to
        ' (50,-50).
        IA.Graphs.DrawDesign(e.Graphics, CInt(PApercu.Width / 2), CInt(PApercu.Height / 2))

        If Gr IsNot Nothing Then
            Gr.Var.mBack.Bord.GetProprietesFromBord(B1)
        End If
    End Sub

    Private Sub PApercu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseDown
        If IA.Variables Is Nothing Then Exit Sub
        Dim LC As MyVariables
        LC = IA.Variables.GetVarsSup

        If LC.Count = 0 Then Exit Sub

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If IA.Graphs.IsOnDiagramme(CInt(e.X - PApercu.Width / 2), CInt(e.Y - PApercu.Height / 2)) Then
                mGrDep = IA.Graphs.GetDiagramme(CInt(e.X - PApercu.Width / 2), CInt(e.Y - PApercu.Height / 2))
                ' Makes the list follow the clicked diagram. Unless free positioning is on, the
                ' grab is dropped at once and only the selection remains.
                MyListe.SelectedItem = mGrDep.Var.Nom
                If Not IsPositionLibre.Checked Then
                    mGrDep = Nothing
                    PApercu.Invalidate()
                End If
            End If
        End If
    End Sub

    Private Sub PApercu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Ends a drag that was started in PApercu_MouseDown while free positioning was on.
            If Not mGrDep Is Nothing Then
                mGrDep = Nothing
                PApercu.Invalidate()
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
