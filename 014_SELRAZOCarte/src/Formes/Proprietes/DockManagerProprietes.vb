' A properties dialog that edits a clone of a dock manager and applies it back on request. On
' load, it fills the anchor and alignment lists from enum names, and Initialisation copies the
' grouping flag, margin and legend text into the controls. Each change handler writes into the
' clone only while Lock is false, so values set during loading are not written back. The apply
' buttons copy the clone into the owner's dock manager, optionally push it to docked objects, then
' redraw. OK and Cancel only set DialogResult.
Option Strict Off
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base.Controles
Imports Selrazo.Carte.Base.Legendes
Imports Selrazo.Config

Namespace Formes.Proprietes
Public Class DockManagerProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public mGroup As MyDockManager
    ''' <summary>
    ''' Starts True so that handlers fired while the controls are being filled are ignored;
    ''' Initialisation clears it as its last step.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal Leg As MyDockManager)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Leg Is Nothing Then
            ' Editing a clone keeps changes out of the source manager until an apply button copies
            ' them through GetProprietesFrom.
            mGroup = Leg.Clone
        End If
        ' Both numeric inputs share one handler, because a change to either one rebuilds the whole
        ' margin point.
        AddHandler GY.ValueChanged, AddressOf GX_ValueChanged
        AddHandler GX.ValueChanged, AddressOf GX_ValueChanged
    End Sub

    Private Sub DefLegende_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TNam As String
        Dim Ts() As String
        Dim Ti As Integer
        Ancrage.Items.Clear()
        Ts = [Enum].GetNames(GetType(AncreEnum))
        For Ti = 0 To Ts.Length - 1
            TNam = Ts(Ti)
            Ancrage.Items.Add(TNam)
        Next
        ' Setting Text selects the enum name matching the current anchor, and Lock is still True,
        ' so the selection handler leaves the clone untouched.
        Ancrage.Text = mGroup.mAncre.ToString

        Aligne.Items.Clear()
        Ts = [Enum].GetNames(GetType(AlignementEnum))
        For Ti = 0 To Ts.Length - 1
            TNam = Ts(Ti)
            Aligne.Items.Add(TNam)
        Next
        Aligne.Text = mGroup.mAlign.ToString
        Lock = True
        Call InitListe()
        Call Initialisation()
    End Sub

    Friend Sub Initialisation()

        Lock = True
        Grouper.Checked = mGroup.mGroupByDock
        GX.Value = mGroup.mMarge.X.ToString
        GY.Value = mGroup.mMarge.Y.ToString

        Button6.IsTexte = True
        ' A clone is shown so that the button preview is a separate object from the legend's live
        ' text.
        Button6.Texte = mGroup.mLeg.mT.Clone

        Lock = False
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Opens the legend's own property editor; the preview is refreshed only when that call
        ' returns True.
        If mGroup.mLeg.SetProprietes Then
            Dim t As MyTexte = mGroup.mLeg.mT.Clone
            Button6.Texte = t
            Button6.Invalidate()
        End If
    End Sub


    Private Sub GX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Lock Then Exit Sub
        ' Reads both inputs together, so GX 5 and GY 3 give a margin of (5, 3).
        mGroup.mMarge = New Point(CInt(GX.Value), CInt(GY.Value))
    End Sub

    Private Sub Grouper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grouper.CheckedChanged
        If Lock Then Exit Sub
        mGroup.mGroupByDock = Grouper.Checked
    End Sub

    Private Sub Aligne_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Aligne.SelectedIndexChanged
        If Lock Then Exit Sub
        ' The list items come from this enum's own names, so the text parses (case-insensitively),
        ' and the result is written straight into the clone's field.
        [Enum].TryParse(Aligne.Text, True, mGroup.mAlign)
    End Sub

    Private Sub Ancrage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ancrage.SelectedIndexChanged
        If Lock Then Exit Sub
        [Enum].TryParse(Ancrage.Text, True, mGroup.mAncre)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Copies the clone into the live manager, then redraws the manager, the final bitmap and
        ' the control, in that order.
        mGroup.oC.DockManager.GetProprietesFrom(mGroup)
        mGroup.oC.DockManager.RedrawAll()
        mGroup.oC.RedrawBMPFinal()
        mGroup.oC.Invalidate()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mGroup.oC.DockManager.GetProprietesFrom(mGroup)
        ' Also pushes the copied settings to every object the manager holds.
        mGroup.oC.DockManager.SetProprietesToAllObjects()
        mGroup.oC.DockManager.RedrawAll()
        mGroup.oC.RedrawBMPFinal()
        mGroup.oC.Invalidate()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mGroup.oC.DockManager.GetProprietesFrom(mGroup)
        ' Same as above, but the call is given the clone's anchor.
        Call mGroup.oC.DockManager.SetProprietesToAllObjects(mGroup.Ancre)
        mGroup.oC.DockManager.RedrawAll()
        mGroup.oC.RedrawBMPFinal()
        mGroup.oC.Invalidate()

    End Sub

    Public Sub InitListe()
        If Not mGroup.mLeg Is Nothing Then
            ' Fills the text-style chooser from the shared text list and preselects the legend's
            ' current style name.
            SchText.Initialize(MyTextes.Instance.ToStrings, MyTextes.Instance.Images, mGroup.mLeg.mT.Nom)
        End If
    End Sub

    Private Sub SchText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchText.SelectedIndexChanged
        If Not mGroup.mLeg Is Nothing And Not Lock Then
            ' Picking a style copies that shared style's properties into the legend's own text
            ' object rather than replacing the object.
            Dim b As MyTexte = MyTextes.Instance(SchText.Text)
            mGroup.mLeg.mT.GetProprietesFrom(b, False)
            b = Nothing
        End If
    End Sub

End Class
End Namespace
