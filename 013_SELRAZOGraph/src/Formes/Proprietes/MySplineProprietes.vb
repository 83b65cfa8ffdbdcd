' Provides a dialog that edits a cloned spline chart style and shows it in the preview panel P.
' The constructor clones the given spline. Load then fills the colour-scheme and saved-style
' lists, copies the clone's settings into the controls, and only then clears Lock. Checkbox,
' tension and scheme changes all go through ReInitProprietes, which writes the controls back into
' mSpline and repaints P. The font, background, legend and bullet buttons edit mSpline's objects
' through their own dialogs. Picking a saved style in SchRadar loads its settings into mSpline,
' and SaveXML stores mSpline under the name typed in NomFic.
Imports System.Drawing
Imports System.Windows.Forms.ListBox
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Conversion
Imports Selrazo.Utilities.MFonction
Imports Selrazo.Windows.Forms.Constantes
Imports Selrazo.Graph.Formes

Namespace Formes.Proprietes
Partial Public Class MySplineProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' The working copy that every handler reads and writes. It is set from T.Clone rather than T,
    ''' so edits land on that clone instead of on the argument object.
    ''' </summary>
    Public mSpline As MySpline
    ''' <summary>
    ''' Starts True so that change events raised while Load fills the controls do not write half-set
    ''' values into mSpline. ReInitProprietes exits while it is set.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal T As MySpline)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If T IsNot Nothing Then
            mSpline = CType(T.Clone, MySpline)
        End If

        ' Attached by hand rather than with Handles. Each repaint of P redraws the preview from
        ' the current mSpline.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        P.Invalidate()
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed spline gets an empty name, so no stale name is passed to InitListeRadar as
        ' the default selection.
        If Not mSpline.IsNamed() Then mSpline.Nom = ""
        InitListeRadar(mSpline.Nom)
        ' Only from here on do control changes update mSpline.
        Lock = False
    End Sub

    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' The buttons get Clones for their own display. Each edit handler below hands them a fresh
        ' clone after a successful change.
        Button6.Texte = mSpline.mPoliceValeurs.Clone()
        Button7.IsTexte = True
        Button7.Text = "Abscisses"
        Button7.Texte = mSpline.mPoliceAbscisses.Clone()
        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = mSpline.mLegend.mT.Clone()
        Button8.IsBack = True
        Button8.Back = mSpline.mBack.Clone()
        Button10.Back = mSpline.mPuce.Back.Clone()
        Button10.IsBack = True
        IsPoint.Checked = mSpline.mIsPoint
        ' Tension is stored as a fraction and shown as a percentage. For example, 0.5 appears as
        ' 50, and ReInitProprietes divides by 100 to get 0.5 back.
        Tension.Value = CDec(mSpline.mTension * 100.0F)
        IsSchema.Checked = mSpline.mIsSchema
        SchCoul.Text = mSpline.mSchema.Nom

    End Sub

#Region "Initialisation"

#End Region

#Region "MAJ"
    ''' <summary>
    ''' Copies every control into mSpline in one pass, whichever one changed, so all change handlers
    ''' can share it.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mSpline.mIsPoint = IsPoint.Checked
        mSpline.mIsSchema = IsSchema.Checked

        ' The scheme is looked up by the name currently shown in SchCoul.
        mSpline.mSchema = MySchemaCouleurs.Instance(SchCoul.Text)
        mSpline.mTension = CSng(Tension.Value / 100)
        P.Invalidate()
    End Sub

#End Region

#Region "Personnalisation"

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The button and preview are refreshed only when SetProprietes returns True. Otherwise
        ' nothing is redrawn.
        If mSpline.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mSpline.mPoliceValeurs.Clone()
            Button6.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mSpline.mBack.SetBackgroundSimple() Then
            Button8.Back = mSpline.mBack.Clone()
            Button8.IsBack = True
            Button8.Invalidate()
            P.Invalidate()
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mSpline.mPoliceAbscisses.SetProprietes(True, False) Then
            Button7.Texte = mSpline.mPoliceAbscisses.Clone()
            Button7.Invalidate()
            P.Invalidate()
        End If

    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mSpline.mLegend.SetProprietes Then
            Button9.Texte = mSpline.mLegend.mT.Clone()
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub


#End Region


#Region "Methodes de MAJ"

    ''' <summary>
    ''' Turns a decimal point into a comma before IsNumeric, so "1.5" becomes "1,5". Lock is raised
    ''' while the text is rewritten so that the text change does not reach ReInitProprietes.
    ''' Non-numeric text is reset to "0".
    ''' </summary>
    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Lock Then Exit Sub
        Lock = True

        Dim T As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim Txt As String = T.Text.Replace(".", ",")
        T.Text = Txt
        Lock = False
        If IsNumeric(Txt) Then
            ReInitProprietes()
        Else
            T.Text = "0"
        End If
    End Sub


    Private Sub Epaisseur3D_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tension.ValueChanged
        ReInitProprietes()
    End Sub


    Private Sub Is3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSchema.CheckedChanged
        ReInitProprietes()
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub


#End Region

#Region "Bouton puces"
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mSpline.mPuce.SetProprietes Then
            Button10.Back = mSpline.mPuce.Back.Clone()
            Button10.IsBack = True
            Button10.Invalidate()
            P.Invalidate()
        End If
    End Sub
#End Region

#Region "Apparence"


#End Region

    Private Function IsValide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog with OK.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.IsValide() Then Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The data source dialog works on its own object. Only on OK are its data source and
        ' series cloned back into mSpline. Using disposes the dialog on either outcome.
        Using Pr As New MyDataSourceProprietes(mSpline)
        If CType(Pr, System.Windows.Forms.Form).ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mSpline.mDataSource = CType(Pr.mS.mDataSource.Clone(), MyDataSource)
            mSpline.mSeries = CType(Pr.mS.mSeries.Clone(), MyGraphSerie)
        End If
        End Using
    End Sub
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is captured before saving so the rebuilt list can preselect the style just
        ' saved.
        Dim S As String = NomFic.Text
        If Me.SaveXML() Then
            InitListeRadar(S)
        End If
    End Sub
    ''' <summary>
    ''' Returns False for an empty name or for a name MyPie.IsAssembly reports as built in. The
    ''' caller rebuilds the list only after a real save.
    ''' </summary>
    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les Splines", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        If MyPie.IsAssembly(NomFic.Text) = False Then
            mSpline.SaveXML(NomFic.Text)
            MsgBox("Les Splines " + NomFic.Text + " sont créés.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("Les Splines " + NomFic.Text + " sont un type Splines interne Cynorel." + vbNewLine + "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
    End Function

    Public Sub InitListeSchemasCouleurs()
        Dim Liste As List(Of String) = MySchemaCouleurs.Instance.ToStrings()
        Dim Images As List(Of Bitmap) = MySchemaCouleurs.Instance.Images

        SchCoul.Initialize(Liste, Images, "")

    End Sub
    Public Sub InitListeRadar(ByVal Defaut As String)
        ' Defaut names the entry to preselect once the list is rebuilt.
        Dim Liste As List(Of String) = MySpline.GetListe(False)
        Dim Images As List(Of Bitmap) = MySpline.GetListeImages()
        SchRadar.Initialize(Liste, Images, Defaut)
    End Sub
    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        ' Open may return Nothing, and then the dialog is left as it was.
        Dim V As MySpline = MySpline.Open(SchRadar.Text)
        If V IsNot Nothing Then
            mSpline.GetProprietesFromOpen(V)
            mSpline.Nom = V.Nom
            ' Copies the chosen name into NomFic, so saving without retyping stores the style
            ' under that name.
            NomFic.Text = SchRadar.Text
            ' Lock is raised so that refilling the controls does not call ReInitProprietes partway
            ' through and write mixed values back.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' A bitmap the size of the panel is built on every paint and disposed right after drawing,
        ' so none is kept between repaints.
        Dim B As Bitmap = mSpline.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
