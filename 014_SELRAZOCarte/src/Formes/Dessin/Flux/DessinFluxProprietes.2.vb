' A dialog that edits the display properties of a flux layer and previews them. The constructor
' builds a new MyFlux and fills it from the given layer through GetProprietesFromFlux, and every
' later edit goes to that instance. Load fills the parent-type and line-type lists, pushes the
' instance's values into the controls with InitProprietes, and then clears Lock. After that,
' control events go through ReInitProprietes, which writes control values back and repaints the
' preview. The origin and destination group lists are refilled from the map's collections whenever
' their parent type changes.
Imports SELRAZO.Carte.Base.Interface
Namespace Formes.Dessin.Flux
Public Class DessinFluxProprietes : Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Starts True so that events raised while the designer and Load fill the controls do not write
    ''' into mFlux. InitProprietes raises it again while it fills the controls.
    ''' </summary>
    Public Lock As Boolean = True
    Public mCarte As Carte.Base.MyCartes
    Public mFlux As Couches.Flux.MyFlux
    Public Sub New(ByVal Carte As Base.MyCartes, ByVal Fs As Couches.Flux.MyFlux)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCarte = Carte

        ' Set while Lock is still True, so LabelCouche_TextChanged returns early here; mFlux is
        ' also still Nothing at this point.
        LabelCouche.Text = Fs.LabelCouche

        mFlux = New Couches.Flux.MyFlux
        mFlux.GetProprietesFromFlux(Fs)
        ' Only the table's Fichier is carried into a new MyTable. If the source has no table, the
        ' new instance keeps whatever GetProprietesFromFlux gave it.
        If Fs.TableSELRAZO IsNot Nothing Then
            mFlux.TableSELRAZO = New Data.MyTable
            mFlux.TableSELRAZO.Fichier = Fs.TableSELRAZO.Fichier
        End If
    End Sub
    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeType.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' One handler serves all three analysis-mode radio buttons.
    ''' </summary>
    Private Sub Discretisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discretisation.CheckedChanged, TailleProportionnelle.CheckedChanged, Discret_Proportion.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Tension_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tension.ValueChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Does nothing while Lock is set or before mFlux exists, so it is safe to call from every
    ''' control event, including those raised during initialisation.
    ''' </summary>
    Public Sub ReInitProprietes()
        If Lock Then Return
        If mFlux Is Nothing Then Return
        ' If no radio button is checked, mTypeAnalyse keeps its previous value.
        If Discretisation.Checked Then
            mFlux.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discretisation
        ElseIf TailleProportionnelle.Checked Then
            mFlux.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Proportionnelle
        ElseIf Discret_Proportion.Checked Then
            mFlux.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discret_et_Proportionnelle
        End If
        mFlux.GRORI = GRORI.Text
        mFlux.GRDEST = GRDest.Text
        ' The Tension control works in hundredths: a value of 35 stores 0.35, and InitProprietes
        ' reverses this with CInt(0.35 * 100) = 35.
        mFlux.Tension = CType(Tension.Value / 100, Single)
        ' The three parses share one Try. If the line type fails to parse, the two parent types
        ' are not updated either, and execution still continues to the refresh below. The line
        ' type is parsed case-sensitively, while the parent types ignore case.
        Try
            mFlux.TypeDeLigne = System.Enum.Parse(GetType(Couches.Flux.MyFlu.TypeLigneEnum), ListeType.Text)
            mFlux.TypeDeFluORI = System.Enum.Parse(GetType(Fonctions.TypeDeParent), ParentORI.Text, True)
            mFlux.TypeDeFluDEST = System.Enum.Parse(GetType(Fonctions.TypeDeParent), ParentDEST.Text, True)
        Catch ex As Exception

        End Try
        ' Pushes the new values to the items, then invalidates the panel so PApercu_Paint redraws
        ' with them.
        mFlux.ChangeProprietesItems()
        PApercu.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If mCarte Is Nothing Then Exit Sub
        If mFlux Is Nothing Then Exit Sub
        ' Draws two sample curves by adding a temporary item, drawing it and removing it again, so
        ' the collection ends as it started. On a 300 x 200 panel, the first curve runs from
        ' (20,50) to (280,180) with DWidth1, and the second runs level from (20,150) to (280,150)
        ' with DWidth2.
        Dim F As New Couches.Flux.MyFlu
        F.ID = "__test"
        mFlux.Add(F)
        With mFlux.item("__test")
            .DrawCourbe(e.Graphics, mFlux.mBack.Bord.DWidth1, New PointF(20, 50), New PointF(PApercu.Width - 20, PApercu.Height - 20))
        End With
        mFlux.Remove("__test")
        F = New Couches.Flux.MyFlu
        F.ID = "__test2"
        mFlux.Add(F)
        With mFlux.item("__test2")
            .DrawCourbe(e.Graphics, mFlux.mBack.Bord.DWidth2, New PointF(20, PApercu.Height - 50), New PointF(PApercu.Width - 20, PApercu.Height - 50))
        End With
        mFlux.Remove("__test2")
    End Sub

    Private Sub DessinFluxProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If mFlux Is Nothing Then
            mFlux = New Couches.Flux.MyFlux
        End If
        ' An empty instance gets one item with ID "Test", and that item stays in the collection.
        If mFlux.Count = 0 Then
            Dim F As New Couches.Flux.MyFlu
            F.ID = "Test"
            mFlux.Add(F)
        End If
        mFlux.SetParentCarte(mCarte)
        'Initialisation des listes du Parent
        ParentORI.Items.Clear()
        ParentDEST.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(Fonctions.TypeDeParent))
            ParentORI.Items.Add(S)
            ParentDEST.Items.Add(S)
        Next
        ' Default both parent types to Carte. Setting Text can fire the SelectedIndexChanged
        ' handlers, which rebind the group lists; their ReInitProprietes call returns because Lock
        ' is still True.
        ParentORI.Text = Fonctions.TypeDeParent.Carte.ToString
        ParentDEST.Text = Fonctions.TypeDeParent.Carte.ToString
        ListeType.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(Couches.Flux.MyFlu.TypeLigneEnum))
            ListeType.Items.Add(S)
        Next
        InitProprietes(mFlux)
        Lock = False
    End Sub


    ''' <summary>
    ''' Leaves Lock False when it finishes, whatever its value was before.
    ''' </summary>
    Public Sub InitProprietes(ByVal R As Couches.Flux.MyFlux)
        Lock = True

        Tension.Value = CInt(R.Tension * 100)

        If R.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discretisation Then
            Discretisation.Checked = True
            Discret_Proportion.Checked = False
            TailleProportionnelle.Checked = False
        ElseIf R.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Proportionnelle Then
            TailleProportionnelle.Checked = True
            Discretisation.Checked = False
            Discret_Proportion.Checked = False
        ElseIf R.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discret_et_Proportionnelle Then
            Discret_Proportion.Checked = True
            Discretisation.Checked = False
            TailleProportionnelle.Checked = False
        End If

        ' BindNomGroupes runs after the parent types are set, because it clears each group list
        ' and selects its first entry. The flux's saved group names are applied afterwards so they
        ' override that default. Any exception skips the remaining steps.
        Try
            ListeType.Text = R.TypeDeLigne.ToString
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
    ''' <summary>
    ''' Rebinds origin first, then destination; each step also calls ReInitProprietes.
    ''' </summary>
    Public Sub BindNomGroupes()
        BindNomGroupesORI()
        BindNomGroupesDEST()
    End Sub

    Public Sub BindNomGroupesORI()
        If mCarte Is Nothing Then Exit Sub

        ' Parsed without ignoring case. The combo items come from Enum.GetNames, so they match
        ' exactly, but text that does not parse throws here.
        Dim T As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), ParentORI.Text)
        GRORI.Items.Clear()
        ' Carte hides the list and its label. Point, Flux, Polygone and Reseau each fill the list
        ' with the keys of the matching map collection. A parent type not listed here leaves the
        ' list empty and its visibility unchanged.
        Select Case T
            Case Fonctions.TypeDeParent.Carte
                GRORI.Visible = False
                LORI.Visible = False
            Case Fonctions.TypeDeParent.Point
                GRORI.Visible = True
                LORI.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mVilles
                    GRORI.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                GRORI.Visible = True
                LORI.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mFlux
                    GRORI.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone
                GRORI.Visible = True
                LORI.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mPolygones
                    GRORI.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                GRORI.Visible = True
                LORI.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mReseaux
                    GRORI.Items.Add(de.Key)
                Next
        End Select
        ' Selects the first name so the group is never blank when names exist. ReInitProprietes
        ' then stores it in GRORI, unless Lock is set.
        If GRORI.Items.Count > 0 Then GRORI.Text = GRORI.Items(0)
        ReInitProprietes()
    End Sub


    ''' <summary>
    ''' Mirrors BindNomGroupesORI for the destination list and its label.
    ''' </summary>
    Public Sub BindNomGroupesDEST()
        If mCarte Is Nothing Then Exit Sub
        Dim T As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), ParentDEST.Text)
        GRDest.Items.Clear()
        Select Case T
            Case Fonctions.TypeDeParent.Carte
                GRDest.Visible = False
                LDest.Visible = False
            Case Fonctions.TypeDeParent.Point
                GRDest.Visible = True
                LDest.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mVilles
                    GRDest.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Flux
                GRDest.Visible = True
                LDest.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mFlux
                    GRDest.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Polygone
                GRDest.Visible = True
                LDest.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mPolygones
                    GRDest.Items.Add(de.Key)
                Next
            Case Fonctions.TypeDeParent.Reseau
                GRDest.Visible = True
                LDest.Visible = True
                Dim de As DictionaryEntry
                For Each de In mCarte.mReseaux
                    GRDest.Items.Add(de.Key)
                Next
        End Select
        If GRDest.Items.Count > 0 Then GRDest.Text = GRDest.Items(0)
        ReInitProprietes()
    End Sub

    Private Sub GRORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GRORI.SelectedIndexChanged, GRDest.SelectedIndexChanged
        If Lock Then Exit Sub
        ReInitProprietes()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Acts on the map directly rather than on the dialog's instance.
        mCarte.mP.ChangerEtiquettesSelection()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mFlux.mBack.SetFluxBackground()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mFlux.SetZoomProprietes()
    End Sub

    ''' <summary>
    ''' Renames mFlux only after initialisation; before that, Lock or a Nothing mFlux stops the
    ''' change.
    ''' </summary>
    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Lock Then Exit Sub
        If mFlux Is Nothing Then Exit Sub
        mFlux.LabelCouche = LabelCouche.Text
    End Sub
End Class
End Namespace
