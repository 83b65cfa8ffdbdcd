' A dialog that edits a slice chart held in the public field mSlice: the constructor stores a
' clone of the given MySlice, Load fills the controls from it, and each control change writes
' every value back through ReInitProprietes and repaints the preview panel P. The Lock flag
' decides whether control events may write back; it starts True, is cleared at the end of Load,
' and is set again while a predefined slice refills the controls. Predefined slices are listed in
' SchRadar, loaded into mSlice when one is selected, and saved by name with Button11. OK and
' Cancel only set DialogResult.
Imports Selrazo.Graph.Formes
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities


Namespace Formes.Proprietes
Public Class MySliceProprietes : Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Starts True so the ValueChanged and CheckedChanged events raised while Load fills the
    ''' controls return early instead of writing half-filled values into mSlice.
    ''' </summary>
    Dim Lock As Boolean = True
    Public mSlice As MySlice

    Public Sub New(ByVal T As MySlice)
        InitializeComponent()
        If Not (T Is Nothing) Then
            mSlice = T.Clone
        End If
        ' The preview is wired with AddHandler here; P_Paint has no Handles clause.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed slice gets an empty Nom, so InitListeRadar receives "" as its default
        ' selection.
        If Not (mSlice.IsNamed()) Then
            mSlice.Nom = ""
        End If
        InitListeRadar(mSlice.Nom)

        Lock = False
    End Sub

    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        Button6.Texte = mSlice.mPoliceValeurs.Clone
        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = mSlice.mLegend.mT.Clone
        Button2.Bord = mSlice.Bord.Clone
        Button2.IsBord = True

        Is3D.Checked = mSlice.mIs3D
        Epaisseur3D.Value = CDec(mSlice.Epaisseur3D)
        Extrusion.Value = CDec(mSlice.Extrusion)
        Inclinaison.Value = CDec(mSlice.Inclinaison)
        Rayon.Text = mSlice.Rayon.ToString
        IsValeur.Checked = mSlice.mIsValuesLabel

        PosX.Text = mSlice.Coord1.X.ToString
        PosY.Text = mSlice.Coord1.Y.ToString

        SchCoul.Text = mSlice.mSchema.Nom
    End Sub

    ''' <summary>
    ''' Copies every control back into mSlice, not just the one that changed.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mSlice.mIs3D = Is3D.Checked
        ' The colour schema is looked up by the name shown in SchCoul.
        mSlice.mSchema = MySchemaCouleurs.Instance(SchCoul.Text)

        mSlice.Epaisseur3D = CShort(Epaisseur3D.Value)
        mSlice.Extrusion = CShort(Extrusion.Value)
        mSlice.Inclinaison = CShort(Inclinaison.Value)
        ' Rayon, PosX and PosY are read with CDbl, then narrowed to Single; PosX_LostFocus first
        ' rewrites a dot as the culture's decimal separator.
        mSlice.Rayon = CSng(CDbl(Rayon.Text))
        mSlice.mIsValuesLabel = IsValeur.Checked

        mSlice.Coord1 = New PointF(CSng(CDbl(PosX.Text)), CSng(CDbl(PosY.Text)))

        P.Invalidate()
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' The button sample and preview are only refreshed when SetProprietes returns True.
        If mSlice.mLegend.SetProprietes() Then
            Button9.Texte = mSlice.mLegend.mT.Clone
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' MacroTexte is set to "Valeurs" before the font dialog opens.
        mSlice.mPoliceValeurs.MacroTexte = "Valeurs"
        If mSlice.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mSlice.mPoliceValeurs.Clone
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mSlice.Bord.SetBordureSimple() Then
            Button2.Bord = mSlice.Bord.Clone
            Button2.IsBord = True
            P.Invalidate()
        End If
    End Sub

    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PosX.LostFocus, PosY.LostFocus, Rayon.LostFocus
        If Lock Then
            Return
        End If

        ' Lock stays set while the text is rewritten and is cleared before ReInitProprietes, which
        ' would otherwise return at once.
        Lock = True
        Dim V As TextBox = DirectCast(sender, TextBox)
        ' A dot is accepted as the decimal separator and rewritten as the current culture's decimal
        ' separator, e.g. "12.5" becomes "12,5" under a comma culture, before IsNumeric and CDbl read it.
        Dim TT As String = V.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        V.Text = TT
        Lock = False
        If IsNumeric(TT) Then
            ReInitProprietes()
        Else
            ' Non-numeric text is reset to "0", and mSlice takes that value too.
            V.Text = "0"
            ReInitProprietes()
        End If
    End Sub

    Private Sub Epaisseur3D_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Epaisseur3D.ValueChanged, Extrusion.ValueChanged, Inclinaison.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub Is3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Is3D.CheckedChanged, IsValeur.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Always returns True, so Button3 always closes with OK.
    ''' </summary>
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

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

        ' On OK only mDataSource and mSeries are taken, as clones, from DSP.mS; any other result
        ' changes nothing here.
        Using DSP As MyDataSourceProprietes = New MyDataSourceProprietes(mSlice)
            If DSP.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mSlice.mDataSource = DSP.mS.mDataSource.Clone
                mSlice.mSeries = DSP.mS.mSeries.Clone
            End If
        End Using
    End Sub

#Region "Radar predefinis"


    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        ' The name is read before saving so the rebuilt list can select it again.
        Dim S As String = NomFic.Text
        If SaveXML() Then
            InitListeRadar(S)
        End If
    End Sub

    ''' <summary>
    ''' Returns False for an empty name or for a name that MySlice.IsAssembly accepts; only other
    ''' names are written with mSlice.SaveXML. For example, an empty NomFic shows a message and
    ''' returns False without saving.
    ''' </summary>
    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le slice", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        If Not (MySlice.IsAssembly(NomFic.Text)) Then
            mSlice.SaveXML(NomFic.Text)
            MsgBox("Le slice " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("Le slice " & NomFic.Text & " est un slice interne Cynorel." & vbNewLine & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
        End If
        Return False
    End Function


#End Region

#Region "shema de couleur"
    Public Sub InitListeSchemasCouleurs()
        ' Names and preview images both come from the MySchemaCouleurs singleton; "" is passed as
        ' the default selection.
        Dim Noms As List(Of String) = Utilities.Schemas.MySchemaCouleurs.Instance.ToStrings
        Dim img As List(Of Drawing.Bitmap) = Utilities.Schemas.MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Noms, img, "")
    End Sub
#End Region

    Public Sub InitListeRadar(ByVal Defaut As String)
        Dim Noms As List(Of String) = MySlice.GetListe(False)
        Dim Img As List(Of Drawing.Bitmap) = MySlice.GetListeImages
        SchRadar.Initialize(Noms, Img, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SchRadar.SelectedIndexChanged

        ' MySlice.Open may return Nothing, in which case nothing changes. Otherwise its properties
        ' and name go into mSlice, and NomFic takes the selected name so Button11 saves under it.
        Dim T As MySlice = MySlice.Open(SchRadar.Text)
        If T IsNot Nothing Then
            mSlice.GetProprietesFromOpen(T)
            mSlice.Nom = T.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is set around InitProprietes so the control events it raises do not write back
            ' into mSlice while the controls are refilled.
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
        ' A bitmap the size of the panel is built on each paint, drawn at the origin, then
        ' disposed.
        Dim B As Bitmap = mSlice.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
