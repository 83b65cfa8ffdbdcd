' Dialog that edits a north-arrow object: the constructor keeps the result of Clone of the given
' arrow in mFlecheNord, Load fills the three combo boxes with enum names and gives each style
' button its own cloned text, background or border to draw, and InitProprietes copies the arrow's
' values into the controls. Until InitProprietes ends, IsLock stays True so the change handlers
' ignore the events those assignments raise. After that, control changes are written back through
' Reinitproprietes, and each style button opens a sub-dialog whose result is stored only on OK.
' PApercu draws the arrow as a live preview, and the OK and close buttons only set DialogResult,
' so the caller reads mFlecheNord itself.
Imports SELRAZO.Utilities.Formes.Proprietes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Geo

Namespace Formes.Transformations
Public Class FlecheNord
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Public mFlecheNord As MyFlecheNord
    ''' <summary>
    ''' Blocks the change handlers while controls are being filled; it starts True and is cleared
    ''' once, at the end of InitProprietes.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New(ByVal FlecheNord As MyFlecheNord)
        MyBase.New()
        InitializeComponent()
        ' The form edits what Clone returns rather than the passed object; the caller picks up the
        ' edited arrow from the public mFlecheNord.
        mFlecheNord = FlecheNord.Clone
    End Sub
    Private Sub FlecheNord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim nom As String

        TypeFleche.Items.Clear()
        ' Items are the enum member names, so texts set later from ToString and parsed back with
        ' TryParse line up with these entries.
        For Each nom In System.Enum.GetNames(GetType(FlecheEnum))
            TypeFleche.Items.Add(nom)
        Next

        Ancrage.Items.Clear()
        For Each nom In System.Enum.GetNames(GetType(SELRAZO.Carte.Base.Divers.AncreEnum))
            Ancrage.Items.Add(nom)
        Next

        ' Set while IsLock is still True, so Ancrage_SelectedIndexChanged returns without writing
        ' the value back.
        Ancrage.Text = mFlecheNord.mAncre.ToString

        TypeText.Items.Clear()
        For Each nom In System.Enum.GetNames(GetType(TextEnum))
            TypeText.Items.Add(nom)
        Next

        ' Each style button gets its own cast clone to draw as a swatch; Invalidate makes it
        ' repaint with the new value.
        Button3.IsTexte = True
        Button3.Texte = CType(mFlecheNord.mTexte.Clone, ITexte)
        Button3.Invalidate()

        Button2.IsBack = True
        ' Button2 shows the text's whole background, but its click edits only the interior; the
        ' border part belongs to Button6.
        Button2.Back = CType(mFlecheNord.mTexte.Back.Clone, SELRAZO.Config.IBackground)
        Button2.Invalidate()

        Button6.IsBord = True
        Button6.Bord = CType(mFlecheNord.mTexte.Back.Bord.Clone, IBord)
        Button6.Invalidate()

        Button4.IsBack = True
        Button4.Back = CType(mFlecheNord.mCol2.Clone, SELRAZO.Config.IBackground)
        Button4.Invalidate()

        Button5.IsBack = True
        Button5.Back = CType(mFlecheNord.mCol1.Clone, SELRAZO.Config.IBackground)
        Button5.Invalidate()

        Button7.IsBord = True
        Button7.Bord = CType(mFlecheNord.mCol1.Bord.Clone, IBord)
        Button7.Invalidate()

        ' Called last, so IsLock is released only after every combo box already holds its items.
        InitProprietes()

    End Sub
    Public Sub InitProprietes()
        Hauteur.Value = mFlecheNord.Hauteur
        FacteurDiagonal.Value = mFlecheNord.FacteurDiago

        IsAffiche.Checked = mFlecheNord.mIsAffiche
        IsText.Checked = mFlecheNord.IsText
        TypeFleche.Text = mFlecheNord.TypeFleche.ToString
        TypeText.Text = mFlecheNord.TypeText.ToString
        ' Unlocking here, after all assignments above, keeps their change events from writing
        ' half-filled values back into the arrow.
        IsLock = False
    End Sub
    Private Sub Reinitproprietes()
        ' Every control is written back at once, so any single change also rewrites height,
        ' factor, both flags and both enum types.
        If IsLock Then Exit Sub
        mFlecheNord.Hauteur = CInt(Hauteur.Value)
        ' CInt rounds to the nearest integer with halves going to even: 2.5 gives 2, 3.5 gives 4.
        mFlecheNord.FacteurDiago = CInt(FacteurDiagonal.Value)

        mFlecheNord.mIsAffiche = IsAffiche.Checked
        mFlecheNord.IsText = IsText.Checked
        ' Parsing ignores case; if the text matches no member, TryParse returns False and yields
        ' the enum's default value.
        [Enum].TryParse(TypeFleche.Text, True, mFlecheNord.TypeFleche)
        [Enum].TryParse(TypeText.Text, True, mFlecheNord.TypeText)

        PApercu.Invalidate()
    End Sub
    Private Sub Ancrage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ancrage.SelectedIndexChanged
        If IsLock Then Exit Sub
        ' The anchor is handled apart from Reinitproprietes, with the same case-insensitive parse.
        [Enum].TryParse(Ancrage.Text, True, mFlecheNord.mAncre)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Dlg As New TexteSimple(mFlecheNord.mTexte, False, False)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The dialog's text is cloned into the arrow only on OK; on Cancel mTexte stays as it
            ' was, and the dialog is disposed on both paths.
            mFlecheNord.mTexte = CType(Dlg.mTexte.Clone, MyTexte)
            Button3.IsTexte = True
            Button3.Texte = CType(mFlecheNord.mTexte.Clone, ITexte)
            Button3.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Dlg As New BordReseau(mFlecheNord.mTexte.Back.Bord)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFlecheNord.mTexte.Back.Bord = CType(Dlg.mBord.Clone, MyBord)
            Button6.IsBord = True
            Button6.Bord = CType(mFlecheNord.mTexte.Back.Bord.Clone, IBord)
            Button6.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Dlg As New BackZones(mFlecheNord.mTexte.Back.Interieur)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Only the interior from BackZones is kept, so the text background's border set
            ' through Button6 is left as it is.
            mFlecheNord.mTexte.Back.Interieur = CType(Dlg.mBack.Interieur.Clone, MyInterieur)
            Button2.IsBack = True
            Button2.Back = CType(mFlecheNord.mTexte.Back.Clone, SELRAZO.Config.IBackground)
            Button2.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Dlg As New BackZones(mFlecheNord.mCol2.Interieur)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFlecheNord.mCol2.Interieur = CType(Dlg.mBack.Interieur.Clone, MyInterieur)
            Button4.IsBack = True
            Button4.Back = CType(mFlecheNord.mCol2.Clone, SELRAZO.Config.IBackground)
            Button4.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Dlg As New BackZones(mFlecheNord.mCol1.Interieur)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFlecheNord.mCol1.Interieur = CType(Dlg.mBack.Interieur.Clone, MyInterieur)
            Button5.IsBack = True
            Button5.Back = CType(mFlecheNord.mCol1.Clone, SELRAZO.Config.IBackground)
            Button5.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' One border dialog serves both colour zones: it opens with mCol1's border, and its result
        ' is stored into mCol2 and mCol1 through separate Clone calls.
        Dim Dlg As New BordReseau(mFlecheNord.mCol1.Bord)
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFlecheNord.mCol2.Bord = CType(Dlg.mBord.Clone, MyBord)
            mFlecheNord.mCol1.Bord = CType(Dlg.mBord.Clone, MyBord)
            Button7.IsBord = True
            Button7.Bord = CType(mFlecheNord.mCol1.Bord.Clone, IBord)
            Button7.Invalidate()
            PApercu.Invalidate()
        End If
        Dlg.Dispose()
    End Sub
    ''' <summary>
    ''' One handler serves both numeric controls; any change to either rewrites all properties.
    ''' </summary>
    Private Sub Hauteur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hauteur.ValueChanged, FacteurDiagonal.ValueChanged
        If IsLock Then Exit Sub
        Reinitproprietes()
    End Sub
    Private Sub IsAffiche_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged, IsText.CheckedChanged
        If IsLock Then Exit Sub
        Reinitproprietes()
    End Sub
    Private Sub TypeFleche_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeText.SelectedIndexChanged, TypeFleche.SelectedIndexChanged
        If IsLock Then Exit Sub
        Reinitproprietes()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes the modal form; the edits stay in mFlecheNord for the caller
        ' to read.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        ' The arrow is drawn around the panel's centre; floating division keeps halves, so a 201
        ' by 150 panel gives the point (100.5, 75).
        mFlecheNord.DrawApercu(e.Graphics, New PointF(CSng(PApercu.Width / 2), CSng(PApercu.Height / 2)))
    End Sub
End Class
End Namespace
