' A modal dialog for editing the style of a point graph on a clone of the MyPoint it is given, so
' the caller only sees changes by reading mPoint after OK. Load fills the colour-scheme and
' saved-style lists, copies fonts, legend, bullet background and scheme into the buttons and
' controls, and only then clears Lock so control events start writing back into mPoint. Each
' sub-dialog edits mPoint directly and refreshes its button and the preview panel P. A named style
' can be saved to XML or reloaded from the saved list, which overwrites the current properties.
Imports System.Drawing.Drawing2D

Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Utilities.Schemas


Namespace Formes.Proprietes
Partial Public Class MyPointProprietes

    Public mPoint As MyPoint

    ''' <summary>
    ''' Starts True so control events raised while Load fills the form do not write half-initialised
    ''' values into mPoint.
    ''' </summary>
    Dim Lock As Boolean = True

    Public Sub New(ByVal T As MyPoint)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If (Not T Is Nothing) Then
            ' With no point given, mPoint stays Nothing.
            mPoint = CType(T.Clone, MyPoint)
        End If

    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        ' Fills SchCoul before InitProprietes assigns its Text.
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed point gets an empty name, so the saved-style list opens with an empty
        ' default.
        If Not mPoint.IsNamed() Then
            mPoint.Nom = ""
        End If

        InitListeRadar(mPoint.Nom)
        Lock = False
    End Sub


    Private Sub InitProprietes()

        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' Each button gets its own clone for its preview, so it is refreshed only after a
        ' sub-dialog returns True.
        Button6.Texte = CType(mPoint.mPoliceValeurs.Clone, ITexte)

        Button7.IsTexte = True
        Button7.Text = "Abscisses"
        Button7.Texte = CType(mPoint.mPoliceAbscisses.Clone, ITexte)

        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = CType(mPoint.mLegend.mT.Clone, ITexte)

        Button10.Back = CType(mPoint.mPuce.Back.Clone, IBackground)
        Button10.IsBack = True

        IsSchema.Checked = mPoint.mIsSchema
        SchCoul.Text = mPoint.mSchema.Nom

    End Sub

    Private Sub ReInitProprietes()
        ' Skipped while Lock is set, so it only writes back changes the user made.
        If Lock Then Exit Sub
        mPoint.mIsSchema = IsSchema.Checked
        ' The scheme is looked up again by the name shown in the combo.
        mPoint.mSchema = MySchemaCouleurs.Instance(SchCoul.Text)
        P.Invalidate()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mPoint.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = CType(mPoint.mPoliceValeurs.Clone, ITexte)
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mPoint.mPoliceAbscisses.SetProprietes(True, False) Then
            Button7.Texte = CType(mPoint.mPoliceAbscisses.Clone, ITexte)
            Button7.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mPoint.mLegend.SetProprietes Then
            Button9.Texte = CType(mPoint.mLegend.mT.Clone, ITexte)
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Is3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSchema.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' This local P is the data-source dialog, not the preview panel; only on OK are the source
        ' and series copied back as clones.
        Using P As New MyDataSourceProprietes(mPoint)
        If (P.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            mPoint.mDataSource = CType(P.mS.mDataSource.Clone(), MyDataSource)
            mPoint.mSeries = CType(P.mS.mSeries.Clone(), MyGraphSerie)
        End If
        End Using
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mPoint.mPuce.SetProprietes() Then
            Button10.Back = CType(mPoint.mPuce.Back.Clone, IBackground)
            Button10.IsBack = True
            Button10.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is read before saving and then passed to InitListeRadar, so the saved style is
        ' selected once the list is rebuilt.
        Dim Nom As String = NomFic.Text
        If SaveXML() Then InitListeRadar(Nom)
    End Sub

    Private Function SaveXML() As Boolean
        ' An empty name is refused before anything is written.
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les Points", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        ' Names for which MyPie.IsAssembly returns True are refused; any other name is saved,
        ' whether or not it already exists.
        If Not MyPie.IsAssembly(NomFic.Text) Then
            mPoint.SaveXML(NomFic.Text)
            MsgBox("Les points " & NomFic.Text & " sont créés.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("Les Points " & NomFic.Text & " sont un type Points interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
    End Function


    Public Sub InitListeSchemasCouleurs()


        Dim L As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim LI As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(L, LI, "")


    End Sub

    Public Sub InitListeRadar(ByVal Defaut As String)

        Dim L As List(Of String) = MyPoint.GetListe(False)
        Dim LI As List(Of Bitmap) = MyPoint.GetListeImages()

        SchRadar.Initialize(L, LI, Defaut)

    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        ' Nothing is changed when Open returns Nothing for the selected name.
        Dim Pt As MyPoint = MyPoint.Open(SchRadar.Text)
        If Not Pt Is Nothing Then
            mPoint.GetProprietesFromOpen(Pt)
            mPoint.Nom = Pt.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is raised while the controls are reloaded, so their change events do not write
            ' the old combo values back over the loaded style.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        ' A new bitmap the size of the panel is built on every paint and disposed right after
        ' drawing.
        Dim B As Bitmap = mPoint.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
