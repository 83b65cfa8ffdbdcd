' A dialog edits the card it receives in the constructor, held in mFiche as the result of F.Clone.
' Load fills the controls from mFiche through InitProprietes. After that, every text, number or
' checkbox change calls Reinitproprietes, which writes all fields back into mFiche and repaints
' the PApercu preview. The IsLock flag blocks those write-backs while controls are being filled.
' The buttons open the card's own editors for background, text and arrow, save the card as XML
' under the NomFic name, or load a saved card chosen in SchCoul. OK and Cancel only set
' DialogResult, and mFiche stays public for the caller.
Namespace Formes.Proprietes
Partial Public Class MyFiche
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mFiche As Selrazo.Carte.Couches.Divers.MyFiche
    ''' <summary>
    ''' Starts True because filling the controls raises their change events, and without the lock
    ''' Reinitproprietes would copy half-filled control values into the card.
    ''' </summary>
    Dim IsLock As Boolean = True
    Public Sub New(ByVal F As Selrazo.Carte.Couches.Divers.MyFiche)
        InitializeComponent()
        If F IsNot Nothing Then
                mFiche = F.Clone
            End If
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub
    Private Sub MySymboleBarreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitProprietes()
        ' An unnamed card gets an empty name, so the list is initialized with "" as its default
        ' entry.
        If mFiche.IsNamed = False Then mFiche.Nom = ""
        InitListeTexte(mFiche.Nom)
    End Sub
    Private Sub InitProprietes()
        If mFiche.mCC IsNot Nothing Then
            ' The active flag belongs to the map's onFiche, not to the card, so without mCC there
            ' is nothing to read and the box shows unchecked.
            IsActive.Checked = mFiche.mCC.mCarte.onFiche.IsActive
        Else
            IsActive.Checked = False
        End If
        Titre.Text = mFiche.Text
        X.Value = mFiche.mPosition.X
        Y.Value = mFiche.mPosition.Y
        Largeur.Value = mFiche.mSize.Width
        Hauteur.Value = mFiche.mSize.Height

        MargeX.Value = mFiche.mMargePhoto.X
        MargeY.Value = mFiche.mMargePhoto.Y
        LPhoto.Value = mFiche.mSizePhoto.Width
        HPhoto.Value = mFiche.mSizePhoto.Height
        TLink.Text = mFiche.mLinkText
        ALink.Text = mFiche.mLinkValue
        TPhoto.Text = mFiche.mPhoto
        Button3.IsBack = True
        Button3.Back = mFiche.mTexte.Back.Clone
        Button4.IsTexte = True
        Button4.Texte = mFiche.mTexte.Clone
        ' Unlocked only after every control holds the card's values; from here any single change
        ' rewrites all fields.
        IsLock = False
        PApercu.Invalidate()
    End Sub
    ''' <summary>
    ''' Writes the dialog's fields into the card being edited (the activation into the map's card,
    ''' where InitProprietes reads it), then redraws the preview.
    ''' </summary>
    Private Sub Reinitproprietes()
        If IsLock Then Exit Sub
        ' Only a card linked to a map gets its activation written back; otherwise the checkbox has
        ' no effect.
        If mFiche.mCC IsNot Nothing Then mFiche.mCC.mCarte.onFiche.IsActive = IsActive.Checked
        mFiche.Text = Titre.Text
        mFiche.mPosition = New Point(CInt(X.Value), CInt(Y.Value))
        mFiche.mSize = New Size(CInt(Largeur.Value), CInt(Hauteur.Value))
        mFiche.mMargePhoto = New Point(CInt(MargeX.Value), CInt(MargeY.Value))
        mFiche.mSizePhoto = New Size(CInt(LPhoto.Value), CInt(HPhoto.Value))
        mFiche.mLinkText = TLink.Text
        mFiche.mLinkValue = ALink.Text
        mFiche.mPhoto = TPhoto.Text
        PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' Preview: the card at the top left of PApercu, with its title bar.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mFiche Is Nothing Then Exit Sub
        ' The real position is saved so the card can be drawn at a fixed spot in the preview, and
        ' the Finally block restores it even if Draw throws.
        Dim Position As Point = mFiche.mPosition
        mFiche.mPosition = New Point(5, 20)
        Try
            mFiche.Draw(e.Graphics, False)
        Finally
            mFiche.mPosition = Position
        End Try
    End Sub

    Private Sub Titre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Titre.TextChanged, TLink.TextChanged, ALink.TextChanged, TPhoto.TextChanged
        Reinitproprietes()
    End Sub
    Private Sub HB_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.ValueChanged, Y.ValueChanged, Largeur.ValueChanged, Hauteur.ValueChanged, MargeX.ValueChanged, MargeY.ValueChanged, LPhoto.ValueChanged, HPhoto.ValueChanged
        Reinitproprietes()
    End Sub
    Private Sub IsActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsActive.CheckedChanged
        Reinitproprietes()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The background, preview and button sample are refreshed only when SetBackgroundSimple
        ' returns True.
        If mFiche.mTexte.Back.SetBackgroundSimple = True Then
            Button3.Back = mFiche.mTexte.Back.Clone
            Button3.Invalidate()
            PApercu.Invalidate()
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The card's macro text is loaded into the text style before its editor opens. On a True
        ' result it is read back from mTexte.mMacroTexte. Button3 is refreshed too because its
        ' sample comes from mTexte.Back.
        mFiche.mTexte.MacroTexte = mFiche.mMacroTexte
        mFiche.mTexte.Texte = mFiche.mMacroTexte
        If mFiche.mTexte.SetProprietes(False, True) = True Then
            Button4.IsTexte = True
            mFiche.mMacroTexte = mFiche.mTexte.mMacroTexte
            Button4.Texte = mFiche.mTexte.Clone
            Button4.Invalidate()
            Button3.Back = mFiche.mTexte.Back.Clone
            Button3.Invalidate()
            PApercu.Invalidate()
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        If mFiche.mTexte.Fleche.SetFlecheSimple = True Then
            PApercu.Invalidate()
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The name is captured before saving so the rebuilt list selects the card just saved.
        Dim a As String = NomFic.Text
        If SaveXML() = True Then InitListeTexte(a)
    End Sub
    ''' <summary>
    ''' Saves and returns True only for a non-empty name for which MyFiche.IsAssembly is False; the
    ''' other two cases show a message and save nothing.
    ''' </summary>
    Private Function SaveXML() As Boolean
        'ture s'il n'existe pas, false sinon
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour la fiche", MsgBoxStyle.Information, "Couleurs")
            Return False
        ElseIf Couches.Divers.MyFiche.IsAssembly(NomFic.Text) = False Then
            mFiche.SaveXML(NomFic.Text)
            MsgBox("La fiche " & NomFic.Text & " est créée.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("La fiche " & NomFic.Text & " est une fiche interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
    End Function
    Public Sub InitListeTexte(ByVal Defaut As String)
        ' Names from GetListe(False) and bitmaps from GetListeImages are passed together to
        ' SchCoul, with Defaut as the entry to select.
        Dim L As List(Of String) = Couches.Divers.MyFiche.GetListe(False)
        Dim LI As List(Of System.Drawing.Bitmap) = Couches.Divers.MyFiche.GetListeImages()
        SchCoul.Initialize(L, LI, Defaut)
    End Sub
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim F As Selrazo.Carte.Couches.Divers.MyFiche = Selrazo.Carte.Couches.Divers.MyFiche.Open(SchCoul.Text)
        ' When Open returns Nothing for the chosen name, the card and controls stay as they were.
        If F IsNot Nothing Then
            mFiche.GetProprietesFrom(F, False)
            mFiche.Nom = F.Nom
            NomFic.Text = SchCoul.Text
            ' The lock is raised before refilling the controls from the loaded card, for the same
            ' reason as at Load. InitProprietes itself clears IsLock and invalidates the preview
            ' when it finishes.
            IsLock = True
            InitProprietes()
            IsLock = False
            PApercu.Invalidate()
        End If
    End Sub
End Class
End Namespace
