' Provides a dialog for editing a flow layer's properties and drawing a live preview of its arrow
' style. The constructor fills a separate MyFlux from the one passed in. Load seeds that copy,
' attaches the map, fills the parent-type lists and pushes the copy's values into the controls
' through InitProprietes. The Lock flag mutes change handlers while code sets controls. Once Lock
' is released, each user change is written into mFlux through ReInitProprietes, which also
' repaints the preview panel.
Imports Selrazo.Carte.Base
Imports System.Windows.Forms
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Utilities.Dessin
Imports System.Drawing
Imports Selrazo.Parseur
Imports Selrazo.Config.Geometrie
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Geocodage
Imports Selrazo.Data
Imports System.Math
Imports Selrazo.Carte.Formes.Dessin.Flux.Proprietes

Namespace Formes.Dessin.Flux
Public Class DessinFluxProprietes

    ''' <summary>
    ''' Starts True so that change events raised while the constructor and Load set controls do not
    ''' write partial values into mFlux. Load sets it to False only at the end.
    ''' </summary>
    Public Lock As Boolean = True
    Public mCarte As MyCartes
    Public mFlux As MyFlux

    Public Sub New(ByVal Carte As MyCartes, ByVal Fs As MyFlux)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        ' When Carte is Nothing, Fs is never read and mFlux stays Nothing until Load creates an
        ' empty one.
        If Carte IsNot Nothing Then
            mCarte = Carte
            LabelCouche.Text = Fs.LabelCouche
            Opacite.Value = Fs.Opacite
            ' Edits go to this new instance, filled from Fs by GetProprietesFromFlux, rather than
            ' being assigned to Fs.
            mFlux = New MyFlux


            mFlux.GetProprietesFromFlux(Fs)

            ' Only the table's file reference is carried over, into a new MyTable.
            If Fs.TableSELRAZO IsNot Nothing Then
                mFlux.TableSELRAZO = New MyTable
                mFlux.TableSELRAZO.Fichier = Fs.TableSELRAZO.Fichier
            End If
        End If
        ' L'initialisation est ajoutée après l'appel à InitializeComponent()
    End Sub

    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReInitProprietes()
    End Sub


    Private Sub Discretisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discretisation.CheckedChanged, TailleProportionnelle.CheckedChanged, Discret_Proportion.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Tension_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Rebuilds mFlux from the controls: the analysis type, both group names and both parent types.
    ''' It then applies the result and repaints the preview. If no radio button is checked,
    ''' TypeAnalyse keeps its previous value.
    ''' </summary>
    Public Sub ReInitProprietes()

        If Lock Then Exit Sub
        If mFlux Is Nothing Then Exit Sub

        If Discretisation.Checked Then
            mFlux.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discretisation
        ElseIf TailleProportionnelle.Checked Then
            mFlux.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
        ElseIf Discret_Proportion.Checked Then
            mFlux.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
        End If

        mFlux.GRORI = GRORI.Text
        mFlux.GRDEST = GRDest.Text

        ' Parsing ignores case. If the origin text does not parse, the exception is swallowed and
        ' the destination assignment is skipped too, so both parent types keep their old values.
        Try
            mFlux.TypeDeFluORI = System.Enum.Parse(GetType(TypeDeParent), ParentORI.Text, True)
            mFlux.TypeDeFluDEST = System.Enum.Parse(GetType(TypeDeParent), ParentDEST.Text, True)
        Catch ex As Exception

        End Try

        ' Invalidate makes PApercu_Paint run again with the values just applied.
        mFlux.ChangeProprietesItems()
        PApercu.Invalidate()


    End Sub

    ''' <summary>
    ''' These only set DialogResult; on a form shown with ShowDialog, that closes it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Draws two sample arrows: a diagonal from A to B and a horizontal one from C to D, both inset
    ''' 20 pixels from the sides.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If mCarte Is Nothing Then Exit Sub
        If mFlux Is Nothing Then Exit Sub

        Dim A As New PointF(20, 50)
        Dim B As New PointF(PApercu.Width - 20, PApercu.Height - 20)
        Dim C As New PointF(20, PApercu.Height - 50)
        Dim D As New PointF(PApercu.Width - 20, PApercu.Height - 50)

        ' For curved types, each arc passes through a control point offset from the segment
        ' midpoint, perpendicular to the segment, by Tension percent of half its length.
        If mFlux.Fleche.TypeFleche = TypeLigneEnum.CourbeBizaute Or mFlux.Fleche.TypeFleche = TypeLigneEnum.CourbeNormale Then
            Dim M As PointF = New PointF((A.X + B.X) / 2, (A.Y + B.Y) / 2)
            Dim U As New PointF(A.X - M.X, A.Y - M.Y)
            Dim Ut As MyTriPoint
            ' (U.Y, -U.X) is U turned a quarter turn. For a 240x200 panel: A=(20,50), B=(220,180),
            ' M=(120,115), U=(-100,-65). With Tension 50 this gives Ut=(87.5,165). With Tension 0,
            ' Ut equals M and the three points are collinear.
            Ut = New MyTriPoint(M.X + mFlux.Fleche.Tension / 100 * U.Y, M.Y - mFlux.Fleche.Tension / 100 * U.X)
            Dim Arc As MyArc = New MyArc(A, Ut.ToPointF, B)
            mFlux.Fleche.DrawFleche(e.Graphics, mFlux.Fleche.Width, Arc.GetPointsArc(100))

            M = New PointF((C.X + D.X) / 2, (C.Y + D.Y) / 2)
            U = New PointF(C.X - M.X, C.Y - M.Y)
            ' C and D share a Y, so U=(-(Width-40)/2, 0) and the offset is purely vertical: Ut.Y =
            ' M.Y + Tension/100*(Width-40)/2.
            Ut = New MyTriPoint(M.X + mFlux.Fleche.Tension / 100 * U.Y, M.Y - mFlux.Fleche.Tension / 100 * U.X)
            Arc = New MyArc(C, Ut.ToPointF, D)
            mFlux.Fleche.DrawFleche(e.Graphics, mFlux.Fleche.Width, Arc.GetPointsArc(100))

        Else
            mFlux.Fleche.DrawFleche(e.Graphics, mFlux.Fleche.Width, New PointF() {A, B})
            mFlux.Fleche.DrawFleche(e.Graphics, mFlux.Fleche.Width, New PointF() {C, D})
        End If

    End Sub

    ''' <summary>
    ''' The order matters. mFlux must exist and hold at least one item, named "Test" when empty,
    ''' before the map is attached and the controls are initialised. Lock is still True here, so the
    ''' combo updates below cannot write into mFlux.
    ''' </summary>
    Private Sub DessinFluxProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mFlux Is Nothing Then mFlux = New MyFlux

        If mFlux.Count = 0 Then
            Dim ItFlux As New MyFlu
            ItFlux.Identifiant = "Test"
            mFlux.AddIfNotExist(ItFlux)
        End If

        mFlux.SetParentCarte(mCarte)

        ParentORI.Items.Clear()
        ParentDEST.Items.Clear()

        Dim I As String
        For Each I In [Enum].GetNames(GetType(TypeDeParent))
            ParentORI.Items.Add(I)
            ParentDEST.Items.Add(I)
        Next
        ' Setting Text to a listed name can select it and raise SelectedIndexChanged, which
        ' rebinds the group lists. The ReInitProprietes call at the end of that rebinding exits
        ' while Lock is True.
        ParentORI.Text = TypeDeParent.Carte.ToString
        ParentDEST.Text = TypeDeParent.Carte.ToString

        InitProprietes(mFlux)

        Lock = False

    End Sub

    ''' <summary>
    ''' Pushes R's values into the controls under Lock. Lock is set to False on exit whatever its
    ''' value was on entry.
    ''' </summary>
    Public Sub InitProprietes(ByVal R As MyFlux)

        Lock = True

        ' Any other TypeAnalyse value leaves the radio buttons as they were.
        If R.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discretisation Then
            Discretisation.Checked = True
            Discret_Proportion.Checked = False
            TailleProportionnelle.Checked = False

        ElseIf R.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle Then
            TailleProportionnelle.Checked = True
            Discretisation.Checked = False
            Discret_Proportion.Checked = False
        ElseIf R.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle Then
            Discret_Proportion.Checked = True
            Discretisation.Checked = False
            TailleProportionnelle.Checked = False
        End If

        ' Parent types are set first, then BindNomGroupes refills the group lists and preselects
        ' their first keys. Only after that are the stored group names restored; in the reverse
        ' order, the rebinding would overwrite them. Any exception skips the remaining
        ' assignments.
        Try
            ParentORI.Text = R.TypeDeFluORI.ToString
            ParentDEST.Text = R.TypeDeFluDEST.ToString

            BindNomGroupes()

            GRORI.Text = R.GRORI
            GRDest.Text = R.GRDEST

        Catch ex As Exception

        End Try

        Lock = False

    End Sub

    Private Sub ParentDEST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentDEST.SelectedIndexChanged
        BindNomGroupesDEST()
    End Sub

    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        BindNomGroupesORI()
    End Sub

    Public Sub BindNomGroupes()
        BindNomGroupesORI()
        BindNomGroupesDEST()
    End Sub

    ''' <summary>
    ''' Enum.Parse here is case-sensitive, unlike in ReInitProprietes, and throws on text that is
    ''' not a TypeDeParent name. The Carte type hides the group list and its label and leaves the
    ''' list empty. Every other type lists the keys of the matching map dictionary.
    ''' </summary>
    Public Sub BindNomGroupesORI()

        If mCarte Is Nothing Then Exit Sub

        Dim TypeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), ParentORI.Text)
        GRORI.Items.Clear()

        Dim PTs As DictionaryEntry
        Dim Flux As DictionaryEntry
        Dim Pls As DictionaryEntry
        Dim Rs As DictionaryEntry

        Select Case TypeParent
            Case TypeDeParent.Carte
                GRORI.Visible = False
                LORI.Visible = False
            Case Else
                GRORI.Visible = True
                LORI.Visible = True
        End Select

        Select Case TypeParent
            Case TypeDeParent.Carte

            Case TypeDeParent.Point
                For Each PTs In mCarte.Points
                    GRORI.Items.Add(PTs.Key)
                Next
            Case TypeDeParent.Flux
                For Each Flux In mCarte.Flux
                    GRORI.Items.Add(Flux.Key)
                Next
            Case TypeDeParent.Polygone
                For Each Pls In mCarte.Polygones
                    GRORI.Items.Add(Pls.Key)
                Next
            Case TypeDeParent.Reseau
                For Each Rs In mCarte.Reseaux
                    GRORI.Items.Add(Rs.Key)
                Next
        End Select

        ' An empty list gets no preselection.
        If GRORI.Items.Count > 0 Then
            GRORI.Text = GRORI.Items(0)
        End If

        ' Writes the new selection into mFlux, unless Lock is set.
        ReInitProprietes()

    End Sub

    ''' <summary>
    ''' Mirrors BindNomGroupesORI for the destination, using ParentDEST, GRDest and LDest.
    ''' </summary>
    Public Sub BindNomGroupesDEST()

        If mCarte Is Nothing Then Exit Sub

        Dim TypeParent As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), ParentDEST.Text)
        GRDest.Items.Clear()

        Dim PTs As DictionaryEntry
        Dim Flux As DictionaryEntry
        Dim Pls As DictionaryEntry
        Dim Rs As DictionaryEntry

        Select Case TypeParent
            Case TypeDeParent.Carte
                GRDest.Visible = False
                LDest.Visible = False
            Case Else
                GRDest.Visible = True
                LDest.Visible = True
        End Select

        Select Case TypeParent
            Case TypeDeParent.Carte

            Case TypeDeParent.Point
                For Each PTs In mCarte.Points
                    GRDest.Items.Add(PTs.Key)
                Next
            Case TypeDeParent.Flux
                For Each Flux In mCarte.Flux
                    GRDest.Items.Add(Flux.Key)
                Next
            Case TypeDeParent.Polygone
                For Each Pls In mCarte.Polygones
                    GRDest.Items.Add(Pls.Key)
                Next
            Case TypeDeParent.Reseau
                For Each Rs In mCarte.Reseaux
                    GRDest.Items.Add(Rs.Key)
                Next
        End Select

        If GRDest.Items.Count > 0 Then
            GRDest.Text = GRDest.Items(0)
        End If

        ReInitProprietes()

    End Sub

    ''' <summary>
    ''' Shared by both group lists. ReInitProprietes rereads both lists, so it does not matter which
    ''' one fired.
    ''' </summary>
    Private Sub GRORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GRORI.SelectedIndexChanged, GRDest.SelectedIndexChanged

        If Lock Then Exit Sub

        ReInitProprietes()

    End Sub

    ''' <summary>
    ''' Unlike ReInitProprietes, this requests no repaint of the preview.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        mFlux.Fleche.SetFlecheSimple()

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        mFlux.SetZoomProprietes()
    End Sub

    ''' <summary>
    ''' The label and the opacity are written straight into mFlux. They bypass ReInitProprietes, so
    ''' ChangeProprietesItems is not called and the preview is not redrawn.
    ''' </summary>
    Private Sub LabelCouche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Lock Then Exit Sub
        If mFlux Is Nothing Then Exit Sub
        mFlux.LabelCouche = LabelCouche.Text
    End Sub

    Private Sub Opacite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged
        If Lock Then Exit Sub
        If mFlux Is Nothing Then Exit Sub
        mFlux.Opacite = Opacite.Value
    End Sub

End Class
End Namespace
