' A dialog edits a working clone of a label (étiquette) and previews it, leaving the label it was
' given untouched. The constructor makes the clone and keeps the label's parent. Load then fills
' the variable, sort, fusion and text-style lists from that parent and the variables, and shows
' the clone's values. While Lock is set, handlers triggered by this filling do not write back.
' After that, most control changes are written into the clone and repaint the preview, which draws
' a further copy centred in the panel.
Imports Selrazo.Carte.Couches

Namespace Formes.Dessin.Etiquettes
Public Class DessinEtiquettesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Set by the constructor and by InitProprietes while controls are filled in code, and cleared
    ''' at the end of Load and InitProprietes.
    ''' </summary>
    Public Lock As Boolean = False
    Public mParent As Base.Divers.IEtiquettable
    Public mEtiquette As Couches.IEtiquettes
    Public mVs As Parseur.MyVariables
    ''' <summary>
    ''' Becomes True only in the OK handler, and only when Position ends up different from
    ''' OriPosition; nothing here resets it.
    ''' </summary>
    Public HasPositionChanged As Boolean = False
    Public Position As New Point
    Public OriPosition As New Point
    Public Sub New(ByVal Et As IEtiquettes, ByVal Vs As Parseur.MyVariables)
        ' This call is required by the Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Lock = True
        ' Without variables, no clone is made, so mEtiquette and mParent stay Nothing.
        If Vs Is Nothing = False Then
            mVs = Vs
            mEtiquette = Et.Clone
            mParent = Et.ParentObjet
            mEtiquette.ParentObjet = Et.ParentObjet
            ' The clone starts with a zero temporary position, whatever the source label had.
            mEtiquette.PositionTemporaire = New Point(0, 0)
        End If
    End Sub

    Private Sub DessinEtiquettes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim Lestr As List(Of String)
        ListVar.Items.Clear()
        LTri.Items.Clear()
        ' The blank first entry shifts every sort index by one: index 0 means no sort, and
        ' variable i sits at i + 1.
        LTri.Items.Add("")
        If Me.mVs Is Nothing = False Then
            For i = 0 To Me.mVs.Count - 1
                ListVar.Items.Add(mVs.Item(i).Nom)
                LTri.Items.Add(mVs.Item(i).Nom)
            Next
        End If
        IsChevauchement.Checked = mEtiquette.IsChevauchement
        IsTriAscendant.Checked = mEtiquette.IsTriAscendant
        IsFusionFond.Checked = mEtiquette.IsFusionFond

        Position = mEtiquette.PositionRelative
        OriPosition = mEtiquette.PositionRelative
        LFusion.Text = ""
        LFusion.Items.Clear()
        LFusion.Items.Add("")
        Lestr = mParent.ListeEtiquettes
        For i = 0 To Lestr.Count - 1
            ' Skips the label itself, and any label whose FusionID already points to this one, so
            ' two labels cannot be offered to fuse into each other.
            If mEtiquette.ID <> Lestr(i) AndAlso mParent.Etiquette(Lestr(i)).FusionID <> mEtiquette.ID Then
                LFusion.Items.Add(Lestr(i))
            End If
        Next i

        InitListeTexte(Me.mEtiquette.T.Nom)
        InitProprietes(mEtiquette)

        Lock = False
    End Sub
    Public Sub InitProprietes(ByVal R As Couches.MyEtiquette)
        Lock = True
        LFusion.Text = R.FusionID
        Me.Filtre.Text = R.Filtre
        Libelle.Text = R.MacroTexte

        ' A sort index of -1 or one past the variable list leaves the sort box as it is.
        If R.mTriIndex > -1 AndAlso R.mTriIndex < mVs.Count Then
            LTri.Text = mVs.Item(R.mTriIndex).Nom
        End If

        Lock = False
    End Sub
    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTriAscendant.CheckedChanged, IsChevauchement.CheckedChanged
        ReInitProprietes()
    End Sub
    Private Sub Libelle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged, Filtre.TextChanged
        ReInitProprietes()
    End Sub
    Public Sub ReInitProprietes()
        ' Edits made while controls are being filled in code are ignored.
        If Lock = True Then Exit Sub
        If mEtiquette Is Nothing Then Exit Sub
        mEtiquette.MacroTexte = Libelle.Text
        mEtiquette.Filtre = Filtre.Text
        mEtiquette.IsChevauchement = IsChevauchement.Checked
        mEtiquette.IsTriAscendant = IsTriAscendant.Checked
        PApercu.Invalidate()
    End Sub
   
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim t As Couches.MyEtiquette
        ' The parent's first label with the same ID is the preferred source of the stored table;
        ' otherwise a copy of the clone itself is used.
        If mEtiquette.ParentObjet.CountEtiquette > 0 And Not String.IsNullOrEmpty(mEtiquette.ID) AndAlso mEtiquette.ParentObjet.ItemEtiquette(mEtiquette.ID, 0) IsNot Nothing Then
            t = mEtiquette.ParentObjet.ItemEtiquette(mEtiquette.ID, 0).Clone
        Else
            t = mEtiquette.Clone
        End If
        If t.T.TaSELRAZO Is Nothing = False Then
            ' A new table gets only the file and the position index, so the clone does not share
            ' the source's table object.
            mEtiquette.T.TaSELRAZO = New Data.MyTable
            mEtiquette.T.TaSELRAZO.Fichier = t.T.TaSELRAZO.Fichier
            mEtiquette.T.IndexPositionDansFichier = t.T.IndexPositionDansFichier
        End If
        ' Position and arc settings are copied back only when SetProprietes returns True.
        If mEtiquette.T.SetProprietes(False, False) = True Then
            Position = mEtiquette.PositionRelative
            mEtiquette.Arc.Tension = mEtiquette.T.Arc.Tension
            mEtiquette.Arc.Signe = mEtiquette.T.Arc.Signe
            mEtiquette.Arc.Espace = mEtiquette.T.Arc.Espace
            PApercu.Invalidate()
        End If
    End Sub

   
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mVs Is Nothing Then Exit Sub
        Dim Frm As New Data.AssistPHRASE(mVs)
        If Frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Filtre.Text = Frm.GetSyntaxe
        End If
        Frm.Close()
        Frm.Dispose()
    End Sub

    Private Sub ListVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        Dim Str As String = ListVar.SelectedItem
        If Str <> Nothing Then
            ' Choosing the variable "Nom" appends "&nom"; the resulting TextChanged then writes
            ' the macro text into the clone.
            Me.Libelle.Text &= "&" & Str.ToLower
        End If
    End Sub

    Private Sub LTri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LTri.SelectedIndexChanged
        If Lock Then Exit Sub
        ' Choosing list entry 2 stores sort index 1, and the blank entry stores -1.
        mEtiquette.TriIndex = LTri.SelectedIndex - 1
    End Sub

    Private Sub IsFusionFond_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsFusionFond.CheckedChanged
        If Lock Then Exit Sub
        mEtiquette.IsFusionFond = IsFusionFond.Checked
    End Sub
    Private Sub LFusion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LFusion.SelectedIndexChanged
        ' Any selection the parent does not resolve to a label clears the fusion ID.
        If mParent.Etiquette(LFusion.SelectedItem) IsNot Nothing Then
            mEtiquette.FusionID = LFusion.SelectedItem
        Else
            mEtiquette.FusionID = ""
        End If
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        Dim Rect As Rectangle = e.ClipRectangle
        Dim b As Bitmap
        b = My.Resources.Resources.cellbackground
        ' The background texture is tiled over the clip area only, before the label is checked, so
        ' the panel is filled even with no label.
        Dim mybrush = New TextureBrush(b, System.Drawing.Drawing2D.WrapMode.Tile)
        e.Graphics.FillRectangle(mybrush, Rect)
        mybrush.Dispose()
        b.Dispose()
        If Me.mEtiquette Is Nothing Then Exit Sub
        ' The preview draws on a copy, so setting a zero relative position below never alters the
        ' edited label.
        Dim t As Couches.MyEtiquette = mEtiquette.Clone
        Dim ox, oy As Integer
        Dim lt As Couches.MyEtiquette
        ' The parent's stored label with the same ID serves as the base, and the edited properties
        ' are then laid over it.
        If mEtiquette.ParentObjet.Etiquettes.Count > 0 And Not String.IsNullOrEmpty(mEtiquette.ID) Then
            lt = mEtiquette.ParentObjet.ItemEtiquette(mEtiquette.ID, 0)
            If lt Is Nothing = False Then
                t = lt.Clone
            End If
        End If
        t.GetProprietesFrom(mEtiquette)
        ' The division gives a Double that is rounded on assignment, so a width of 101 gives 50.5,
        ' which becomes 50.
        ox = PApercu.Width / 2
        oy = PApercu.Height / 2
        t.PositionRelative = New Point(0, 0)
        t.Texte = mEtiquette.MacroTexte
        t.Draw(e.Graphics, ox, oy)
    End Sub
    Public Sub InitListeTexte(ByVal Defaut As String)
        ' Names and images come from the shared text-style list, with Defaut preselected.
        Dim L As List(Of String) = Selrazo.Utilities.Dessin.MyTextes.Instance.ToStrings
        Dim ImageList As List(Of Bitmap) = Selrazo.Utilities.Dessin.MyTextes.Instance.Images
        SchCoul.Initialize(L, ImageList, Defaut)
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim T As Selrazo.Utilities.Dessin.MyTexte
        ' The style is looked up by the displayed text; an unknown name changes nothing.
        T = Selrazo.Utilities.Dessin.MyTextes.Instance.Item(SchCoul.Text)
        If T Is Nothing = False Then
            mEtiquette.T.GetProprietesFromOpen(T, False)
            mEtiquette.T.Nom = T.Nom
            PApercu.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' The label's relative position is edited in its own window, on this label; that window
    ''' writes it as it goes, so a cancel puts the first one back.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Ori As Point = mEtiquette.PositionRelative
        Dim F As New PositionRelativeEtiquettes(mEtiquette)
        If F.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then mEtiquette.PositionRelative = Ori
        F.Close()
        ' After a cancel this is the restored original, so Position always matches the clone.
        Position = mEtiquette.PositionRelative
        PApercu.Invalidate()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only the relative position is compared; other edits do not set this flag.
        If OriPosition.Equals(Position) = False Then
            HasPositionChanged = True
        End If
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cancel only closes the dialog. The source label was never changed, because all edits
        ' went to the clone.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
