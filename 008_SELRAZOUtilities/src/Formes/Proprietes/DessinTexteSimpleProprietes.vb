' Dialog for editing a simple text shape: it works on a clone of the text it is given, lets the
' user change the label, font and background, and previews the result centred in panel P. Named
' texts can be saved, reloaded from the SchCoul list, or deleted from the shared MyTextes store.
' The Lock flag starts True so that filling the controls in code does not write back into mTexte;
' Load clears it once everything is set. The caller reads the edited text from mTexte after an OK
' result.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Utilities.Dessin

Namespace Formes.Proprietes
Partial Public Class DessinTexteSimpleProprietes
    Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Edited copy, public so the caller can read the result after the dialog closes.
    ''' </summary>
    Public mTexte As MyTexteSimple
    ''' <summary>
    ''' While True, ReInitProprietes and Libelle_TextChanged do nothing.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal T As MyTexteSimple)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not T Is Nothing Then
            ' The form edits the result of T.Clone rather than T itself.
            mTexte = DirectCast(T.Clone, MyTexteSimple)
        End If
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitProprietes()
        P.Invalidate()
        ' Unnamed texts never carry a name into the list's default selection.
        If mTexte.IsNamed = False Then mTexte.Nom = ""
        InitListeTexte(mTexte.Nom)
        Button2.IsBack = True
        Button2.Back = DirectCast(mTexte.BackTexte.Clone, Config.IBackground)
        Lock = False
    End Sub

    Private Sub InitProprietes()
        ' An empty macro text shows the default label "Texte".
        If mTexte.MacroTexte = "" Then
            Libelle.Text = "Texte"
        Else
            Libelle.Text = mTexte.MacroTexte
        End If
        FD.Font = mTexte.F
    End Sub

    ''' <summary>
    ''' Copies the control values back into mTexte and refreshes the preview; Texte and MacroTexte
    ''' both receive the label.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock = True Then Exit Sub
        mTexte.MacroTexte = Libelle.Text
        mTexte.Texte = Libelle.Text
        mTexte.F = DirectCast(FD.Font.Clone, Drawing.Font)
        If mTexte.IsNamed = False Then
            mTexte.Nom = ""
            NomFic.Text = ""
        End If
        P.Invalidate()
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim T As MyTexteSimple = DirectCast(mTexte.Clone, MyTexteSimple)
        T.MacroTexte = Libelle.Text

        ' CInt rounds to even, so a width of 201 gives a centre at 100.
        Dim I As Int32 = CInt(P.Width / 2)
        Dim J As Int32 = CInt(P.Height / 2)

        T.Draw(e.Graphics, I, J)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Resp As DialogResult

        ' Deletes only a stored name the user confirms; the list is rebuilt only if Remove
        ' succeeds.
        If MyTextes.Instance.ContainsKey(NomFic.Text) = True Then
            Resp = LANGMESSAGES.GetOuiNon("Utilities.12", "TEXTE", NomFic.Text)
            If Resp = System.Windows.Forms.DialogResult.Yes Then
                If MyTextes.Instance.Remove(NomFic.Text) = True Then
                    InitListeTexte(NomFic.Text)
                End If
            End If
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        FD.Font = mTexte.F
        Dim Res As DialogResult = FD.ShowDialog()
        ' If the user cancels, FD.Font still holds the font set above, so mTexte.F keeps its
        ' value.
        If Res <> System.Windows.Forms.DialogResult.None Then
            mTexte.F = FD.Font
        End If
        ReInitProprietes()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Background and button swatch change only when the background editor reports a change.
        Dim B As Boolean = mTexte.BackTexte.SetInterieurSimple
        If B = True Then
            ReInitProprietes()
            Button2.IsBack = True
            Button2.Back = DirectCast(mTexte.BackTexte.Clone, Config.IBackground)
        End If
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        If Lock = True Then Exit Sub
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' The only check is that the label is not empty.
    ''' </summary>
    Private Function IsValide() As Boolean
        If Libelle.Text = "" Then Return False
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() = True Then
            If mTexte.IsNamed = False Then
                mTexte.Nom = ""
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Aucun texte n'a été saisi pour le texte", MsgBoxStyle.Information, "Texte")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The typed name is kept so the rebuilt list can reselect the saved entry.
        Dim X As String = NomFic.Text
        Dim B As Boolean = SaveXML()
        If B = True Then InitListeTexte(X)

    End Sub

    Private Function SaveXML() As Boolean
        ' An empty name shows a warning and returns False, so the list is not rebuilt.
        If NomFic.Text = "" Then
            LANGMESSAGES.GetAvertissement("Utilities.3")
            Return False
        Else
            mTexte.SaveXML(NomFic.Text)
            LANGMESSAGES.GetAvertissement("Utilities.4", "TEXTE", NomFic.Text)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the SchCoul list from the stored names and their preview images, selecting Defaut.
    ''' </summary>
    Public Sub InitListeTexte(ByVal Defaut As String)
        Dim Liste As List(Of String) = MyTexteSimple.GetListe(False)
        Dim Images As List(Of System.Drawing.Bitmap) = MyTexteSimple.GetListeImages
        SchCoul.Initialize(Liste, Images, Defaut)
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim Forme As Selrazo.Utilities.Dessin.MyTexteSimple = Selrazo.Utilities.Dessin.MyTexteSimple.Open(SchCoul.Text)
        If Not Forme Is Nothing Then
            mTexte.GetProprietesFromOpen(Forme)
            mTexte.Nom = Forme.Nom
            NomFic.Text = SchCoul.Text
            ' Without the lock, setting Libelle.Text would run ReInitProprietes before FD.Font is
            ' loaded and overwrite the opened font.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub
End Class
End Namespace
