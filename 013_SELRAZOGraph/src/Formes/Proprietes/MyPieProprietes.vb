' Edits a cloned pie chart in a dialog and shows a live preview of it. Load fills the controls
' from mPie while Lock is held. After that, each control event copies every control back through
' ReInitProprietes and repaints panel P. Named styles can be saved to XML under NomFic's name and
' reloaded from the SchRadar list. OK and Cancel only set DialogResult.
Imports Selrazo.Graph.Formes
Imports Selrazo.Utilities.Schemas

Namespace Formes.Proprietes
Public Class MyPieProprietes

    ''' <summary>
    ''' Every edit goes into this clone, not into the object passed to the constructor.
    ''' </summary>
    Public mPie As MyPie

    ''' <summary>
    ''' Starts True so that control events raised while the form is built and filled cannot reach
    ''' ReInitProprietes.
    ''' </summary>
    Private Lock As Boolean = True 'Verrou pour synchroniser la mise à jour

    Public Sub New(ByVal T As MyPie)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If Not T Is Nothing Then mPie = T.Clone

        ' Attached here because P_Paint carries no Handles clause.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

#Region "Initialisations"
    Private Sub DessinTitreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()

        ' The scheme list is filled before InitProprietes sets SchCoul.Text, so that name is
        ' looked for among loaded items.
        InitListeSchemasCouleurs()
        InitProprietes()

        ' An unnamed pie passes an empty default to InitListeRadar rather than whatever Nom holds.
        If Not mPie.IsNamed Then mPie.Nom = ""
        InitListeRadar(mPie.Nom)

        ' From here on, control changes are written back into mPie.
        Lock = False
    End Sub

    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' Clones keep the button samples from sharing objects with mPie.
        Button6.Texte = mPie.mPoliceValeurs.Clone

        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = mPie.mLegend.mT.Clone

        Button2.Bord = mPie.Bord.Clone
        Button2.IsBord = True

        Me.Is3D.Checked = mPie.mIs3D
        Me.Epaisseur3D.Value = CInt(mPie.Epaisseur3D)
        Me.Extrusion.Value = CInt(mPie.Extrusion)
        Me.Inclinaison.Value = CInt(mPie.Inclinaison)
        Me.Rayon.Text = mPie.Rayon.ToString

        Me.IsValeur.Checked = mPie.mIsValuesLabel

        Me.PosX.Text = mPie.Coord1.X.ToString
        Me.PosY.Text = mPie.Coord1.Y.ToString

        Me.SchCoul.Text = mPie.mSchema.Nom

    End Sub

    Private Sub ReInitProprietes()
        ' While Lock is set, control changes are ignored, so half-filled controls never overwrite
        ' mPie.
        If Lock Then Exit Sub

        mPie.mIs3D = Me.Is3D.Checked

        ' The scheme is fetched by its displayed name from the shared MySchemaCouleurs registry.
        mPie.mSchema = MySchemaCouleurs.Instance.Item(SchCoul.Text)
        mPie.Epaisseur3D = CShort(Me.Epaisseur3D.Value)
        mPie.Extrusion = CShort(Me.Extrusion.Value)
        mPie.Inclinaison = CShort(Me.Inclinaison.Value)
        ' CDbl parses with the current culture, which is why PosX_LostFocus swaps "." first; on a
        ' comma culture "12.5" becomes "12,5" and gives 12.5.
        mPie.Rayon = CSng(CDbl(Me.Rayon.Text))

        mPie.mIsValuesLabel = Me.IsValeur.Checked

        mPie.Coord1 = New PointF(CSng(CDbl(Me.PosX.Text)), CSng(CDbl(Me.PosY.Text)))

        P.Invalidate()

    End Sub
#End Region

#Region "Evènements boutons"

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Only when SetProprietes returns True are the button sample and preview refreshed;
        ' otherwise nothing changes here.
        If mPie.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mPie.mPoliceValeurs.Clone
            Button6.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mPie.mLegend.SetProprietes() Then
            Button9.Texte = mPie.mLegend.mT.Clone
            Button9.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mPie.Bord.SetBordureSimple() Then
            Button2.Bord = mPie.Bord.Clone
            Button2.IsBord = True
            P.Invalidate()
        End If

    End Sub

#End Region

#Region "EvènementsTextbox"
    ''' <summary>
    ''' This one handler serves all three text boxes; ReInitProprietes reads all of them whichever
    ''' one lost focus.
    ''' </summary>
    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PosX.LostFocus, PosY.LostFocus, Rayon.LostFocus
        If Lock Then Exit Sub

        Lock = True
        Dim T As TextBox = CType(sender, TextBox)
        ' A typed point is turned into the current decimal separator before the IsNumeric test and
        ' the CDbl reads. Lock is held while the text is rewritten.
        Dim v As String = T.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        T.Text = v
        Lock = False


        ' Non-numeric text is reset to "0", and mPie takes that value too.
        If Not IsNumeric(v) Then T.Text = "0"
        ReInitProprietes()

    End Sub


#End Region

#Region "Evènements numericupdown"

    ''' <summary>
    ''' All three spin boxes share this handler, and every property is re-read whatever the sender.
    ''' </summary>
    Private Sub Epaisseur3D_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Epaisseur3D.ValueChanged, Extrusion.ValueChanged, Inclinaison.ValueChanged
        ReInitProprietes()
    End Sub
#End Region

#Region "Evènements checkboxes"

    Private Sub Is3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Is3D.CheckedChanged, IsValeur.CheckedChanged
        ReInitProprietes()

    End Sub
#End Region

#Region "Evènements comboboxes"
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub
#End Region

#Region "Traitement OK, Annuler"
    ''' <summary>
    ''' Button3 closes with OK whenever this returns True.
    ''' </summary>
    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Using disposes the data source dialog; on OK, clones are stored so mPie shares no
        ' objects with diag.mS.
        Using diag As New MyDataSourceProprietes(Me.mPie)
        If diag.ShowDialog() = DialogResult.OK Then
            mPie.mDataSource = CType(diag.mS.mDataSource.Clone, Utilities.MyDataSource)
            mPie.mSeries = CType(diag.mS.mSeries.Clone, MyGraphSerie)
        End If
        End Using
    End Sub

#End Region

#Region "Slices prédéfinis"

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click

        ' The name is kept so the rebuilt list can select the style just saved.
        Dim n As String = NomFic.Text
        If SaveXML() Then InitListeRadar(n)

    End Sub

    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le slice", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If

        ' Names reported by IsAssembly are refused with a message and nothing is written.
        If Not MyPie.IsAssembly(NomFic.Text) Then
            mPie.SaveXML(NomFic.Text)
            MsgBox("Le slice " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
            Return True

        Else
            MsgBox("Le slice " & NomFic.Text & " est un slice interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If

    End Function

    Public Sub InitListeSchemasCouleurs()
        Dim Schs As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim Images As List(Of System.Drawing.Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Schs, Images, "")
    End Sub

    Public Sub InitListeRadar(ByVal Defaut As String)
        Dim Radars As List(Of String) = MyPie.GetListe(False)
        Dim Images As List(Of System.Drawing.Bitmap) = MyPie.GetListeImages
        SchRadar.Initialize(Radars, Images, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        ' When Open returns Nothing, mPie and the controls stay as they were.
        Dim newPie As MyPie = MyPie.Open(SchRadar.Text)
        If Not (newPie Is Nothing) Then
            mPie.GetProprietesFromOpen(newPie)
            mPie.Nom = newPie.Nom
            NomFic.Text = SchRadar.Text

            ' Lock is held so control updates made by InitProprietes do not write partly loaded
            ' values back through ReInitProprietes.
            Lock = True
            InitProprietes()
            Lock = False

            P.Invalidate()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' A new bitmap the size of the panel is rendered on each paint and disposed once drawn.
        Dim B As Bitmap = mPie.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
