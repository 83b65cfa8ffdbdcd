' Dialog for editing a map's scale bar. It works on a cloned copy of the map's scale, fills its
' controls from the map, and lets sub-dialogs change the text, background, borders and the two
' column fills, repainting the preview panel P after each change. The Lock flag keeps the change
' handlers from writing into the copy while Initialisation loads the controls. The free-text
' numeric fields reach the copy only when OK is pressed and all three parse as numbers.
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Utilities

Namespace Formes.Proprietes
Public Class DefEchelle : Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Dim mCarte As SELRAZO.Carte.Base.Divers.ICarte
    Public mEchelle As Couches.Echelle.MyEchelle
    ''' <summary>
    ''' True until Initialisation finishes, so the SelectedIndexChanged and ValueChanged handlers
    ''' ignore the events raised while the controls are being filled.
    ''' </summary>
    Dim Lock As Boolean = True

    Public Sub New(ByVal C As SELRAZO.Carte.Base.Divers.ICarte)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCarte = C
        ' Edits go to this copy, not to C.Echelle; nothing in this form writes back to the map's
        ' own scale. oC is pointed at the map so the copy keeps a reference to it.
        mEchelle = C.Echelle.Clone
        mEchelle.oC = C
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' On invalid input the dialog stays open with no result set. For example, VMax = "abc"
        ' makes SaisieValide false, and the click does nothing.
        If Not SaisieValide() Then Exit Sub
        SetEchelle()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DefEchelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialisation runs first and clears Lock, so setting Ancrage.Text below does fire
        ' Ancrage_SelectedIndexChanged, which parses that same value back into mAncre.
        Initialisation()

        Ancrage.Items.Clear()
        For Each s As String In System.Enum.GetNames(GetType(SELRAZO.Carte.Base.Divers.AncreEnum))
            Ancrage.Items.Add(s)
        Next
        Ancrage.Text = mEchelle.mAncre.ToString

        P.Invalidate()
        ' Each preview button is given a separate clone rather than the object held by mEchelle.
        Button9.IsTexte = True : Button9.Texte = mEchelle.mTexte.Clone : Button9.Invalidate()
        Button6.IsBord = True : Button6.Bord = mEchelle.mBack.Bord.Clone : Button6.Invalidate()
        Button8.IsBack = True : Button8.Back = mEchelle.mBack.Clone : Button8.Invalidate()
        Button7.IsBord = True : Button7.Bord = mEchelle.mCol1.Bord.Clone : Button7.Invalidate()
        Button5.IsBack = True : Button5.Back = mEchelle.mCol1.Clone : Button5.Invalidate()
        Button2.IsBack = True : Button2.Back = mEchelle.mCol2.Clone : Button2.Invalidate()
    End Sub

    Public Sub Initialisation()
        Unite.Items.Clear()
        For Each s As String In System.Enum.GetNames(GetType(IProjection.UniteLongueur))
            Unite.Items.Add(s)
        Next
        ' Values are read from the map's scale itself rather than from mEchelle.
        IsEchelle.Checked = mCarte.Echelle.IsAffiche
        VMax.Text = mCarte.Echelle.VFinal
        ' nValues goes through a string into the NumericUpDown: 5 becomes "5" and then 5D by
        ' implicit conversion.
        NVInt.Value = mCarte.Echelle.nValues.ToString

        Epaisseur.Value = mCarte.Echelle.Epaisseur

        Unite.Text = mCarte.Echelle.Unit.ToString
        VFormat.Text = mCarte.Echelle.VFormat

        X.Text = mCarte.Echelle.Center.X
        Y.Text = mCarte.Echelle.Center.Y
        ' From here on, control changes write into mEchelle.
        Lock = False

    End Sub

    ''' <summary>
    ''' Copies the text-box values into mEchelle. VFinal and Center take them by implicit string
    ''' conversion, which is why SaisieValide must pass first. The combo and up-down values are not
    ''' read here because their handlers have already stored them.
    ''' </summary>
    Public Sub SetEchelle()
        If Lock Then Exit Sub
        If Not SaisieValide() Then Exit Sub
        mEchelle.IsAffiche = IsEchelle.Checked
        mEchelle.VFinal = VMax.Text
        mEchelle.VFormat = VFormat.Text
        mEchelle.Center.X = X.Text
        mEchelle.Center.Y = Y.Text
        Lock = False
    End Sub

    ''' <summary>
    ''' Only the three free-text numeric fields are checked; VFormat is accepted as any string.
    ''' </summary>
    Private Function SaisieValide() As Boolean
        Return IsNumeric(VMax.Text) AndAlso IsNumeric(X.Text) AndAlso IsNumeric(Y.Text)
    End Function

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.DessinTexteSimpleProprietes(mEchelle.mTexte)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Every style button follows this pattern: open the editor on the current value, and
            ' only on OK store a clone of its result, refresh the button preview and repaint P.
            mEchelle.mTexte = frm.mTexte.Clone()
            Button9.IsTexte = True : Button9.Texte = mEchelle.mTexte.Clone : Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.BordReseau(mEchelle.mBack.Bord)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mBack.Bord = frm.mBord.Clone
            Button6.IsBord = True : Button6.Bord = mEchelle.mBack.Bord.Clone : Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.BackZones(mEchelle.mBack.Back)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Only the Back part of mBack is replaced; its Bord, edited through Button6, is kept.
            mEchelle.mBack.Back = frm.mBack.Back.Clone
            Button8.IsBack = True : Button8.Back = mEchelle.mBack.Clone : Button8.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.BordReseau(mEchelle.mCol1.Bord)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol1.Bord = frm.mBord.Clone
            ' The same border is given to both column fills, so the two columns always share one
            ' outline and differ only by their Back.
            mEchelle.mCol2.Bord = frm.mBord.Clone
            Button7.IsBord = True : Button7.Bord = mEchelle.mCol1.Bord.Clone : Button7.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.BackZones(mEchelle.mCol1.Back)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol1.Back = frm.mBack.Back.Clone
            Button5.IsBack = True : Button5.Back = mEchelle.mCol1.Clone : Button5.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frm As New SELRAZO.Utilities.Formes.Proprietes.BackZones(mEchelle.mCol2.Back)
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol2.Back = frm.mBack.Back.Clone
            Button2.IsBack = True : Button2.Back = mEchelle.mCol2.Clone : Button2.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Ancrage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ancrage.SelectedIndexChanged
        If Lock Then Exit Sub
        ' The combo items are the enum names, so the parse normally succeeds; case is ignored. On
        ' failure TryParse writes the enum's default value.
        [Enum].TryParse(Of SELRAZO.Carte.Base.Divers.AncreEnum)(Ancrage.Text, True, mEchelle.mAncre)
    End Sub

    Private Sub Unite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Unite.SelectedIndexChanged
        If Lock Then Exit Sub
        [Enum].TryParse(Of IProjection.UniteLongueur)(Unite.Text, True, mEchelle.Unit)
    End Sub

    ''' <summary>
    ''' One handler serves both controls and stores both values each time either one changes.
    ''' </summary>
    Private Sub NVInt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Epaisseur.ValueChanged, NVInt.ValueChanged
        If Lock Then Exit Sub
        mEchelle.Epaisseur = Epaisseur.Value
        mEchelle.nValues = NVInt.Value
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only repaints the preview; no values are copied.
        P.Invalidate()
    End Sub

End Class
End Namespace
