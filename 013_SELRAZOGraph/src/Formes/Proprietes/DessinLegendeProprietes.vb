' Edits a clone of a legend in a dialog and shows a live preview on panel P. The numeric fields,
' the checkbox and the bullet list are filled from the clone, and any change is written back
' through ReInitProprietes. Text and background styles can be edited with their own buttons or
' picked from the shared catalogues, and a saved legend can be loaded into the clone or the clone
' saved under a name. The Lock flag stops control events from writing back while the controls are
' being filled, which happens during Load and after a saved legend is opened. OK and Cancel only
' set DialogResult and leave the edited legend in the public mLeg field.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config

Namespace Formes.Proprietes
Public Class DessinLegendeProprietes
    ''' <summary>
    ''' Holds the clone made in the constructor; every edit in this dialog goes to this object, not
    ''' to the legend that was passed in.
    ''' </summary>
    Public mLeg As MyLegend
    ''' <summary>
    ''' Starts True so that the value-change events raised while Load fills the controls return
    ''' early from ReInitProprietes; it is cleared as the last step of Load.
    ''' </summary>
    Dim Lock As Boolean = True
    Dim IsLock As Boolean = False

    Public Sub New(ByVal T As MyLegend)
        MyBase.new()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()


        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If T Is Nothing = False Then mLeg = T.Clone
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        Puce.Items.Clear()

        ' The list holds the enum names so that ReInitProprietes can turn the chosen text back
        ' into a bullet type with Enum.Parse.
        For Each n As String In [Enum].GetNames(GetType(MyLegend.TypeDePuce))
            Puce.Items.Add(n)
        Next

        InitProprietes()
        ' An unnamed legend gets an empty name, so the list of saved legends opens with that empty
        ' name as its default choice.
        If mLeg.IsNamed = False Then mLeg.Nom = ""

        InitListeLegende(mLeg.Nom)

        InitListe()

        ' The two buttons show clones of the legend's text and background styles, and their click
        ' handlers refresh these clones after each edit.
        Button6.IsTexte = True
        Button6.Texte = CType(mLeg.mT.Clone, ITexte)
        Button1.IsBack = True
        Button1.Back = CType(mLeg.Back.Clone, IBackground)
        ' Control changes are written back to the legend only from this point on.
        Lock = False
    End Sub


    Private Sub InitProprietes()

        Espace.Value = mLeg.mEspacePuce

        
		PosX.Value = mLeg.mPosition.X
		PosY.Value = mLeg.mPosition.Y

		LPuce.Value = mLeg.mSizePuce.Width
        HPuce.Value = mLeg.mSizePuce.Height
        Puce.Text = mLeg.Puce.ToString

        MargeGauche.Value = mLeg.mMargeGaucheDroite.X
        MargeDroite.Value = mLeg.mMargeGaucheDroite.Y
        MargeHaut.Value = mLeg.mMargeHautBas.X
        MargeBas.Value = mLeg.mMargeHautBas.Y

        IsLegende.Checked = mLeg.IsLegende
    End Sub
    ''' <summary>
    ''' Writes the controls back into the legend and redraws the preview, except while Load fills
    ''' them.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mLeg.mEspacePuce = CShort(Espace.Value)
        ' Each pair of values is packed into one structure: for the margins, X holds left or top
        ' and Y holds right or bottom.
        mLeg.mPosition = New Point(CInt(PosX.Value), CInt(PosY.Value))
        mLeg.mSizePuce = New Size(CInt(LPuce.Value), CInt(HPuce.Value))
        ' When the bullet text is empty, the parse is skipped and the bullet type stays as it was.
        If Puce.Text <> "" Then mLeg.Puce = CType([Enum].Parse(GetType(MyLegend.TypeDePuce), Puce.Text), MyLegend.TypeDePuce)
        mLeg.mMargeGaucheDroite = New Point(CInt(MargeGauche.Value), CInt(MargeDroite.Value))
        mLeg.mMargeHautBas = New Point(CInt(MargeHaut.Value), CInt(MargeBas.Value))
        mLeg.IsLegende = IsLegende.Checked
        P.Invalidate()
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim LL As MyLegend = CType(mLeg.Clone, MyLegend)
        ' Draws a clone at the centre of the panel; a 200 by 120 panel gives the point (100, 60).
        LL.DrawSample(e.Graphics, P.Width / 2, P.Height / 2)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The button and the preview are refreshed only when SetProprietes returns True.
        If mLeg.mT.SetProprietes(False, False) Then
            Button6.Texte = CType(mLeg.mT.Clone, ITexte)
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mLeg.Back.SetBackgroundSimple Then
            Button1.Back = CType(mLeg.Back.Clone, IBackground)
            Button1.Invalidate()
            P.Invalidate()

        End If
    End Sub


    ''' <summary>
    ''' One handler serves all nine numeric controls.
    ''' </summary>
    Private Sub Espace_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MargeDroite.ValueChanged, LPuce.ValueChanged, MargeGauche.ValueChanged, PosX.ValueChanged, PosY.ValueChanged, Espace.ValueChanged, MargeHaut.ValueChanged, MargeBas.ValueChanged, HPuce.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub IsLegende_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegende.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Puce_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Puce.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Public Sub InitListe()
        If mLeg Is Nothing = False Then

            Dim T As List(Of String) = MyBackgrounds.Instance.ToStrings
            Dim n As List(Of Bitmap) = MyBackgrounds.Instance.Images
            Dim tt As String = mLeg.Back.Nom
            ' Each catalogue list is filled with its names and images, and the legend's current
            ' style name is selected.
            SchBack.Initialize(T, n, tt)

            T = MyTextes.Instance.ToStrings
            n = MyTextes.Instance.Images
            tt = mLeg.mT.Nom

            SchText.Initialize(T, n, tt)
        End If
    End Sub

    Private Sub SchBack_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchBack.SelectedIndexChanged
        If mLeg Is Nothing = False And IsLock = False Then
            ' Copies the properties of the catalogue entry named by the list text into the
            ' legend's background.
            Dim Fi As MyBackground = MyBackgrounds.Instance(SchBack.Text)
            mLeg.Back.GetProprietesFromBackground(Fi)

            P.Invalidate()
        End If
    End Sub

    Private Sub SchText_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchText.SelectedIndexChanged
        If mLeg Is Nothing = False And IsLock = False Then
            Dim Fi As MyTexte = MyTextes.Instance(SchText.Text)
            mLeg.mT.GetProprietesFrom(Fi, False)

            P.Invalidate()
        End If
    End Sub

    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() = True Then
            ' Applies the same blanking of the name as Load before the dialog closes with OK.
            If mLeg.IsNamed = False Then mLeg.Nom = ""
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The name is read before saving so that the refreshed list selects the legend just saved.
        Dim Defaut As String = NomFic.Text
        If SaveXML() = True Then
            InitListeLegende(Defaut)
        End If
    End Sub

    Private Function SaveXML() As Boolean
        ' An empty name shows a message and nothing is saved.
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour la légende", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If

        mLeg.SaveXML(NomFic.Text)
        MsgBox("La légende " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
        Return True
    End Function
    Public Sub InitListeLegende(ByVal Defaut As String)
        Dim Liste As List(Of String) = MyLegend.GetListe(False)
        Dim images As List(Of Bitmap) = MyLegend.GetListeImages()

        SchCoul.Initialize(Liste, images, Defaut)
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged

        ' When Open returns Nothing, the legend and the controls are left unchanged.
        Dim mLg As MyLegend = MyLegend.Open(SchCoul.Text)
        If mLg Is Nothing = False Then
            mLeg.GetProprietesFromOpen(mLg)
            mLeg.Nom = mLg.Nom
            NomFic.Text = SchCoul.Text
            ' Lock is raised while InitProprietes loads the opened values, so events from
            ' half-updated controls do not write back a mix of old and new values; the preview is
            ' redrawn once afterwards.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()

        End If
    End Sub
End Class
End Namespace
