' Runs a dialog that edits a cloned line-chart style and shows a live preview of it in panel P.
' Load fills the colour-scheme and saved-style lists, copies the clone's settings into the
' controls, and only then clears Lock. After that, control events write their values back through
' ReInitProprietes. Button clicks open sub-editors and repaint the preview. The style can be saved
' as a named file or reloaded from the list.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.MyStrings


Namespace Formes.Proprietes
Partial Public Class MyLigneProprietes
    Inherits MyToolBoxStyle
    Public mLigne As MyLigne
    ''' <summary>
    ''' True while controls are being filled from mLigne, so that their change events do not write
    ''' partial values back through ReInitProprietes.
    ''' </summary>
    Private Lock As Boolean

    Public Sub New(ByVal T As MyLigne)
        MyBase.New()
        Lock = True
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The dialog edits a clone, so the object passed in is not changed; the edited copy is
        ' exposed through the public mLigne field.
        If Not (T Is Nothing) Then mLigne = CType(T.Clone(), MyLigne)
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed line gets an empty name, so InitListeRadar receives an empty default rather
        ' than the line's existing name.
        If (Not (mLigne.IsNamed())) Then mLigne.Nom = ""
        InitListeRadar(mLigne.Nom)
        ' Lock is cleared only here, after every control holds its initial value, so changes made
        ' during loading are ignored.
        Lock = False
    End Sub

    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' Each button receives its own clone to display, so its appearance changes only when a
        ' click handler assigns a fresh clone.
        Button6.Texte = CType(mLigne.mPoliceValeurs.Clone(), Selrazo.Config.ITexte)
        Button7.IsTexte = True
        Button7.Text = "Abscisses"
        Button7.Texte = CType(mLigne.mPoliceAbscisses.Clone(), Selrazo.Config.ITexte)
        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = CType(mLigne.mLegend.mT.Clone(), Selrazo.Config.ITexte)
        Button8.IsBack = True
        Button8.Back = CType(mLigne.mBack.Clone(), Selrazo.Config.IBackground)
        Button10.Back = CType(mLigne.mPuce.Back.Clone(), Selrazo.Config.IBackground)
        Button10.IsBack = True
        IsPoint.Checked = mLigne.mIsPoint
        IsSchema.Checked = mLigne.mIsSchema
        SchCoul.Text = mLigne.mSchema.Nom
    End Sub

    Private Sub ReInitProprietes()
        ' Control events fire while InitProprietes sets checkboxes and the scheme combo; this
        ' guard stops them copying values back mid-load.
        If Lock Then Exit Sub
        mLigne.mIsPoint = IsPoint.Checked
        mLigne.mIsSchema = IsSchema.Checked
        ' The scheme is looked up by the combo's text, so the selected entry's name must match a
        ' name known to MySchemaCouleurs.
        mLigne.mSchema = MySchemaCouleurs.Instance(SchCoul.Text)
        P.Invalidate()
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The button and preview are refreshed only when SetProprietes returns True; otherwise
        ' nothing is redrawn.
        If mLigne.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = CType(mLigne.mPoliceValeurs.Clone(), Selrazo.Config.ITexte)
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mLigne.mBack.SetBackgroundSimple() Then
            Button8.Back = CType(mLigne.mBack.Clone(), Selrazo.Config.IBackground)
            Button8.IsBack = True
            Button8.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mLigne.mPoliceAbscisses.SetProprietes(True, False) Then
            Button7.Texte = CType(mLigne.mPoliceAbscisses.Clone(), Selrazo.Config.ITexte)
            Button7.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mLigne.mLegend.SetProprietes Then
            Button9.Texte = CType(mLigne.mLegend.mT.Clone(), Selrazo.Config.ITexte)
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub


    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Lock Then GoTo fin
        ' Lock is set around the Text assignment so the rewrite does not re-enter this handler or
        ' ReInitProprietes.
        Lock = True
        Dim tx As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' Dots become commas, so "1.5" is rewritten as "1,5" before IsNumeric checks it.
        Dim t As String = tx.Text.Replace(".", ",")
        tx.Text = t
        Lock = False
        If IsNumeric(t) Then
            ReInitProprietes()
        Else
            ' Non-numeric input is replaced by "0" and leaves mLigne unchanged.
            tx.Text = "0"
        End If
fin:
    End Sub

    Private Sub Epaisseur3D_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ReInitProprietes()
    End Sub

    Private Sub Is3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSchema.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub


    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Using disposes the data-source dialog; its data source and series are copied back only
        ' on OK, as clones.
        Using td As New MyDataSourceProprietes(mLigne)
        If td.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mLigne.mDataSource = CType(td.mS.mDataSource.Clone(), MyDataSource)
            mLigne.mSeries = CType(td.mS.mSeries.Clone(), MyGraphSerie)
        End If
        End Using
    End Sub

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is read before saving so that the rebuilt list can preselect the new entry.
        Dim s As String = NomFic.Text
        If SaveXML() Then
            InitListeRadar(s)
        End If
    End Sub

    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les Lignes", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        ' Names for which MyPie.IsAssembly returns True are refused and nothing is written.
        If Not (MyPie.IsAssembly(NomFic.Text)) Then
            mLigne.SaveXML(NomFic.Text)
            MsgBox("Le slice " + NomFic.Text + " est créé.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("Les Lignes " + NomFic.Text + " est un type Lignes interne Cynorel." + vbCrLf _
                   + "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
    End Function


    Sub InitListeSchemasCouleurs()
        Dim L As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim L1 As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(L, L1, "")
    End Sub
    Public Sub InitListeRadar(ByVal Defaut As String)
        Dim L As List(Of String) = MyLigne.GetListe(False)
        Dim L1 As List(Of Bitmap) = MyLigne.GetListeImages()
        SchRadar.Initialize(L, L1, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        Dim A As MyLigne = MyLigne.Open(SchRadar.Text)
        If Not A Is Nothing Then
            ' Properties are copied into the existing mLigne rather than replacing it, and then
            ' the loaded name is taken as well.
            mLigne.GetProprietesFromOpen(A)
            mLigne.Nom = A.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is raised while the controls are refilled, so their change events do not run
            ' ReInitProprietes partway through the update.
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
        ' The preview is rendered at the panel's current size and disposed right after drawing, so
        ' one bitmap is created and released on every paint.
        Dim B As Bitmap = mLigne.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
