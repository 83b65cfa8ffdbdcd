' Provides a dialog for editing a map legend's display settings and the associated legend graph,
' working on a copy of the legend passed in. On load, the form fills its controls from the legend
' and interval objects. Each control change writes the values back through ReInitProprietes, which
' pushes them to the legend items and repaints the preview panel P. Two flags keep programmatic
' control updates from feeding back: Lock guards ReInitProprietes, and IsLock guards the
' background and text preset lists. Presets can also be loaded from or saved to *.miglgd files.
#Region "Imports"
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
#End Region

#Region "LegendesProprietes"
Namespace Formes.Proprietes
Public Class LegendesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle


    ''' <summary>
    ''' Edited legend: the constructor stores a clone of the caller's legend, so the caller's object
    ''' stays unchanged until it reads this field back after OK.
    ''' </summary>
    Public mLegend As Legendes.MyLegends
    ''' <summary>
    ''' Interval set holding the legend graph and missing-data settings; it is stored by reference,
    ''' so graph edits apply directly to the caller's object.
    ''' </summary>
    Public mInter As MyIntervals
    ''' <summary>
    ''' While True, ReInitProprietes returns at once; Initialisation sets it so that filling
    ''' controls does not write half-loaded values back into mLegend.
    ''' </summary>
    Private Lock As Boolean = False

#Region "New"
    Public Sub New(ByVal Inter As MyIntervals, ByVal Leg As MyLegends)
        MyBase.New()
        InitializeComponent()

        If Not Leg Is Nothing Then mLegend = Leg.Clone
        If Not Inter Is Nothing Then mInter = Inter

    End Sub

#End Region

#Region "_Load"
    ''' <summary>
    ''' Falls back to empty objects when the constructor got Nothing, so every later handler can
    ''' dereference mLegend and mInter.
    ''' </summary>
    Private Sub DefLegende_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Leg As MyLegend
        Dim Ty, Td, [To] As String

        If mLegend Is Nothing Then mLegend = New MyLegends
        If mInter Is Nothing Then mInter = New MyIntervals

        ' The graph group box stays visible only for the Classes legend type; every other listed
        ' type hides it.
        Select Case mLegend.mType
            Case MyLegends.TypeDeLegende.Classes
            Case MyLegends.TypeDeLegende.Diagrammes
                GraphBox.Visible = False
            Case MyLegends.TypeDeLegende.Flux
                GraphBox.Visible = False
            Case MyLegends.TypeDeLegende.Reseaux
                GraphBox.Visible = False
            Case MyLegends.TypeDeLegende.Villes
                GraphBox.Visible = False
        End Select

        ' Guarantees at least one item exists, because item-level changes and the preview need a
        ' target.
        If mLegend.Count = 0 Then
            'il faut absolument avoir des objets sur lequels appliquer les proprites
            Leg = New MyLegend
            mLegend.Add(Leg)

        End If

        ' The combo boxes list raw enum names, so ReInitProprietes can turn the selected text back
        ' into a value with Enum.Parse.
        Tri.Items.Clear()
        For Each Ty In [Enum].GetNames(GetType(MyLegends.TypeDeTri))
            Tri.Items.Add(Ty)
        Next

        TypeGraph.Items.Clear()
        For Each Td In [Enum].GetNames(GetType(MyGraphLegend.TypeGraphEnum))
            TypeGraph.Items.Add(Td)
        Next

        Oriente.Items.Clear()
        For Each [To] In [Enum].GetNames(GetType(MyLegends.TypeOrientationLegende))
            Oriente.Items.Add([To])
        Next

        Initialisation(mLegend)
        ' IsLock keeps the preset lists from firing their selection handlers while InitListe
        ' selects the current names.
        IsLock = True
        InitListe()
        IsLock = False

    End Sub
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Copies the legend values from Legs into the controls. The graph fields are always read from
    ''' mInter, whatever Legs is passed.
    ''' </summary>
    Friend Sub Initialisation(ByVal Legs As Legendes.MyLegends)
        Lock = True
        Button6.IsTexte = False
        XLeg.Value = Legs.mLeg.mPosition.X
        YLeg.Value = Legs.mLeg.mPosition.Y
        Tri.Text = Legs.Tri.ToString
        If Legs.OrdreTri = MyLegends.TypeOrdreTri.Ascendant Then TriAsc.Checked = True
        If Legs.OrdreTri = MyLegends.TypeOrdreTri.Descendant Then TriDesc.Checked = True
        Oriente.Text = Legs.Orientation.ToString
        MacroTexte.Text = Legs.MacroTexte
        FirstMacroTexte.Text = Legs.FirstMacroTexte
        LastMacroTexte.Text = Legs.LastMacroTexte
        FD.Font = Legs.mLeg.mT.F
        HD.Value = Legs.HauteurDegrade
        IsTextePerso.Checked = Legs.IsTextePerso
        IsManquant.Checked = Legs.IsManquant
        IsMasquer.Checked = Legs.IsMasquer

        IsGR.Checked = mInter.mGraphLegend.IsAffiche
        GL.Value = mInter.mGraphLegend.SizeGraph.Width
        ' The control shows the graph's left edge, not its centre: a centre X of 100 and a width
        ' of 40 give 100 - 40 / 2 = 80. GY is derived from the height in the same way.
        GX.Value = mInter.mGraphLegend.CenterGraph.X - (mInter.mGraphLegend.SizeGraph.Width / 2)
        GH.Value = mInter.mGraphLegend.SizeGraph.Height.ToString
        GY.Value = mInter.mGraphLegend.CenterGraph.Y - (mInter.mGraphLegend.SizeGraph.Height / 2)

        TypeGraph.Text = mInter.mGraphLegend.mTypeGraph.ToString
        Lock = False
    End Sub
#End Region

#Region "Button3 et 4"
    ''' <summary>
    ''' OK commits the current control values into mLegend before closing, so the caller sees the
    ''' final state.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ReInitProprietes()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region "P_Paint"
    ''' <summary>
    ''' Renders a sample legend item to fill panel P. It uses the first item when there is one,
    ''' otherwise a temporary item that has the legend-wide properties applied.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim Leg As MyLegend
        If mLegend Is Nothing Then Exit Sub
        If mLegend.Count > 0 Then
            Leg = mLegend(0)
        Else
            Leg = New MyLegend
            mLegend.SetProprietesTo(Leg)
        End If

        Leg.DrawLegende(e.Graphics, 0, 0, P.Width, P.Height, False, False)

    End Sub
#End Region

#Region "IsTextePerso"
    ''' <summary>
    ''' Opens the custom-text editor only when the custom-text box is checked and items exist; the
    ''' edited texts are copied back only when the editor returns OK.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim F As LegendesTextePersonnalise
        If IsTextePerso.Checked Then
            If mLegend.Count > 0 Then

                F = New LegendesTextePersonnalise(mLegend)
                If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    mLegend.GetTextePersoFrom(F.mLegends)
                End If
                F.Close()
            End If
        Else
            MsgBox("Vous n'avez pas coché la case Texte personnalisé.", MsgBoxStyle.Information, "Légendes")
        End If
    End Sub
#End Region

#Region "ReInitProprietes"
    Private Sub Puce_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged, Oriente.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub IsBord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsMasquer.CheckedChanged, TriAsc.CheckedChanged, TriDesc.CheckedChanged, IsTextePerso.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub TitreLegende_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Central write-back from controls to mLegend, called by most change handlers and by OK.
    ''' ChangeProprietesItems then spreads the legend-wide settings to the items, and the panel is
    ''' repainted.
    ''' </summary>
    Public Sub ReInitProprietes()
        Dim Orientelegende As MyLegends.TypeOrientationLegende
        Dim TypeTri As MyLegends.TypeDeTri

        If Lock Then Exit Sub
        If mLegend Is Nothing Then Exit Sub

        Try
            ' Unparsable combo text (for example empty) falls back to Verticale orientation; the
            ' sort type falls back to Aucun the same way.
            Orientelegende = [Enum].Parse(GetType(MyLegends.TypeOrientationLegende), Oriente.Text)
        Catch ex As Exception
            Orientelegende = MyLegends.TypeOrientationLegende.Verticale
        End Try
        Try
            TypeTri = [Enum].Parse(GetType(MyLegends.TypeDeTri), Tri.Text)
        Catch ex As Exception
            TypeTri = MyLegends.TypeDeTri.Aucun
        End Try

        mLegend.Orientation = Orientelegende
        mLegend.Tri = TypeTri

        mLegend.mLeg.mPosition.X = XLeg.Value
        mLegend.mLeg.mPosition.Y = YLeg.Value

        ' When neither radio button is checked, OrdreTri keeps its previous value.
        If TriAsc.Checked Then mLegend.OrdreTri = MyLegends.TypeOrdreTri.Ascendant
        If TriDesc.Checked Then mLegend.OrdreTri = MyLegends.TypeOrdreTri.Descendant

        mLegend.HauteurDegrade = HD.Value

        mLegend.MacroTexte = MacroTexte.Text
        mLegend.FirstMacroTexte = FirstMacroTexte.Text
        mLegend.LastMacroTexte = LastMacroTexte.Text

        mLegend.IsTextePerso = IsTextePerso.Checked
        mLegend.IsMasquer = IsMasquer.Checked

        mLegend.ChangeProprietesItems()
        P.Invalidate()
    End Sub
#End Region

#Region "Propriétés textes et Bord"
    ''' <summary>
    ''' The edit applies only when SetProprietes reports acceptance, and only then are the items
    ''' updated and the preview redrawn.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mLegend.mLeg.SetProprietes Then
            mLegend.ChangeProprietesItems()

            Button6.IsTexte = False
            P.Invalidate()
        End If
    End Sub
#End Region

#Region "Propriétés du graphique"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mInter Is Nothing Then
            mInter.mGraphLegend.mGraphParams.SetGraphParam()
        End If
    End Sub
#End Region

#Region "DonnéesManquantes"
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not mInter Is Nothing Then
            mInter.SetDonneesManquantes()
        End If
    End Sub
#End Region

#Region "Tri"
    ''' <summary>
    ''' When SetTri reports False, the message depends on whether the legend has items: with items,
    ''' the user must first pick an INDICE or VARIABLE sort; without items, the option cannot be
    ''' used.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mLegend.SetTri Then
            ReInitProprietes()

        ElseIf mLegend.Count > 0 Then
            MsgBox("Vous devez d'abord sélectionner le type de tri INDICE ou VARIABLE " & vbCrLf & "pour définir l'ordre des items", MsgBoxStyle.Information, "Tri des items de la légende")
        Else
            MsgBox("La légende ne comporte aucun item. Vous ne pouvez pas utiliser cette option.", MsgBoxStyle.Information, "Tri des items de la légende")
        End If
    End Sub
#End Region

#Region "Position relatives des items"
    ''' <summary>
    ''' After the relative-position editor returns OK, the orientation is set to Libre before the
    ''' positions are copied. ReInitProprietes then stores that orientation together with the other
    ''' control values.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mLegend.Count > 0 Then
            Dim FPR As New LegendesPositionsRelatives(mLegend)
            If FPR.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Oriente.Text = MyLegends.TypeOrientationLegende.Libre.ToString
                mLegend.GetPositionsFrom(FPR.mLegend)
                ReInitProprietes()
            End If
            FPR.Close()
        End If
    End Sub
#End Region

#Region "Texte"
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        mLegend.Titre.SetProprietes()
    End Sub
#End Region

#Region "Propriétés de la legende (MIGLDG)"
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreMIGLGD()
    End Sub
    ''' <summary>
    ''' Loads a saved legend. Initialisation shows the file's values in the controls, then
    ''' GetProprietesFromObjets copies its properties into the edited legend. If the load returns
    ''' Nothing, nothing changes.
    ''' </summary>
    Friend Sub OuvreMIGLGD()
        Dim FO As New Selrazo.Windows.Forms.Librairies.OpenFile()
        FO.Filter = "Légende de carte Cynorel (*.miglgd)|*.miglgd"
        Dim re As System.Windows.Forms.DialogResult = FO.ShowDialog
        If re = System.Windows.Forms.DialogResult.OK Then
            Dim Legs As MyLegends = MyOuverture.LoadLEGENDE(FO.FileName)
            If Not Legs Is Nothing Then
                Initialisation(Legs)
                mLegend.GetProprietesFromObjets(Legs)
                P.Invalidate()
            End If
        End If
    End Sub
#End Region

#Region "Save"
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerRapportSous()
    End Sub
    ''' <summary>
    ''' Saves the edited legend in its current state to the file the user chose; a cancelled dialog
    ''' or a missing legend saves nothing.
    ''' </summary>
    Friend Sub EnregistrerRapportSous()

        If Not mLegend Is Nothing Then
            Dim FS As Selrazo.Windows.Forms.Librairies.SaveFile = New Selrazo.Windows.Forms.Librairies.SaveFile()
            Dim re As System.Windows.Forms.DialogResult
            FS.Filter = "Légende de carte Cynorel (*.miglgd)|*.miglgd"
            re = FS.ShowDialog

            If re = System.Windows.Forms.DialogResult.OK Then
                MyOuverture.SaveLEGENDE(mLegend, FS.FileName)
            End If

        End If
    End Sub

#End Region

#Region "Modify Texte"
    ''' <summary>
    ''' While True, the SchCoul and SchText handlers ignore selection changes, so re-selecting a
    ''' list entry from code does not reapply a preset over the current settings.
    ''' </summary>
    Private IsLock As Boolean = False
    ''' <summary>
    ''' After the background dialog is accepted, the preset list is re-synced under IsLock before
    ''' the items are updated and the preview is redrawn.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not mLegend Is Nothing Then
            If mLegend.mLeg.Back.SetBackgroundSimple() Then
                IsLock = True
                InitListe()

                mLegend.ChangeProprietesItems()
                P.Invalidate()
                IsLock = False
            End If
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If Not mLegend Is Nothing Then
            If mLegend.mLeg.mT.SetProprietes(False, False) Then
                IsLock = True
                InitListe()
                ' Button6 receives a clone of the edited text style, so its own copy is separate
                ' from the legend's.
                Button6.Texte = mLegend.mLeg.mT.Clone

                mLegend.ChangeProprietesItems()
                P.Invalidate()
                IsLock = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills both picture lists from the shared background and text collections, with each name
    ''' paired to its image. Each list preselects the name of the style the legend currently uses,
    ''' read through its MyXMLObjectFactory Nom.
    ''' </summary>
    Public Sub InitListe()
        If Not mLegend Is Nothing Then
            '#1
            Dim Strs As List(Of String) = MyBackgrounds.Instance.ToStrings
            Dim Imgs As List(Of Bitmap) = MyBackgrounds.Instance.Images
            Dim str As String = CType(mLegend.mLeg.Back, MyXMLObjectFactory).Nom
            SchCoul.Initialize(Strs, Imgs, str)
            '#2
            Strs = MyTextes.Instance.ToStrings
            Imgs = MyTextes.Instance.Images
            str = CType(mLegend.mLeg.mT, MyXMLObjectFactory).Nom
            SchText.Initialize(Strs, Imgs, str)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the chosen background preset by its displayed name and copies its properties into
    ''' the legend background.
    ''' </summary>
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If Not mLegend Is Nothing And Not IsLock Then
            Dim b As Utilities.Dessin.MyBackground = CType(Utilities.Dessin.MyBackgrounds.Instance.Item(SchCoul.Text), Utilities.Dessin.MyBackground)
            mLegend.mLeg.Back.GetProprietesFromBackground(b)
            mLegend.ChangeProprietesItems()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen text preset into the legend's text style, then refreshes Button6 with a
    ''' clone of the result before updating the items and the preview.
    ''' </summary>
    Private Sub SchText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchText.SelectedIndexChanged
        If Not mLegend Is Nothing And Not IsLock Then
            Dim b As Utilities.Dessin.MyTexte = CType(Utilities.Dessin.MyTextes.Instance.Item(SchText.Text), Utilities.Dessin.MyTexte)
            mLegend.mLeg.mT.GetProprietesFrom(b, False)
            Button6.Texte = CType(mLegend.mLeg.mT.Clone, MyXMLObjectFactory)
            mLegend.ChangeProprietesItems()
            P.Invalidate()
        End If
    End Sub
#End Region

End Class
End Namespace

#End Region
