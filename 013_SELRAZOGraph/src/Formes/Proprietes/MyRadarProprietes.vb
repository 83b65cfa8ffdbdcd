' Dialog that edits a radar chart's style on a clone of the radar it is given, previewing the
' result in panel P. Load fills the colour-scheme and saved-radar lists and copies mRadar into the
' controls. After that, each checkbox, list or numeric field change goes through ReInitProprietes,
' which writes every control back into mRadar and repaints P. The Lock flag keeps those
' write-backs off while the controls are being filled. Style buttons open editors on mRadar's own
' members, radars can be saved to XML by name, and saved radars can be loaded back from the
' SchRadar list.
Imports Selrazo.Utilities.Schemas

Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms

Namespace Formes.Proprietes
Public Class MyRadarProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' The radar being edited; it is public, so the edited style is read from here, not from the
    ''' object passed to the constructor.
    ''' </summary>
    Public mRadar As MyRadar
    ''' <summary>
    ''' Starts True so that CheckedChanged and SelectedIndexChanged events raised while Load fills
    ''' the controls do not run ReInitProprietes on half-filled fields; for example, CSng on a
    ''' still-empty Rayon.Text would throw.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal T As MyRadar)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not T Is Nothing Then
            ' Edits go to the object returned by T.Clone, leaving T itself untouched.
            mRadar = CType(T.Clone, MyRadar)
        End If
        ' Paint is wired here by hand rather than with Handles, so every P.Invalidate in this
        ' class ends in P_Paint.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        ' The scheme list is filled before InitProprietes writes SchCoul.Text from mRadar's scheme
        ' name.
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed radar gets an empty name, so InitListeRadar receives "" as its default entry.
        If mRadar.IsNamed Then
        Else
            mRadar.Nom = ""
        End If
        InitListeRadar(mRadar.Nom)
        Lock = False
    End Sub

    Private Sub InitProprietes()
        ' Only Radial checks the box; any other type leaves it unchecked and ReInitProprietes maps
        ' that back to Polygone.
        IsRadial.Checked = mRadar.mTypeRadar = MyRadar.TypeDeRadar.Radial

        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' Each button is given a clone of the style, so its display stays as it is until a click
        ' handler copies the edited member again.
        Button6.Texte = CType(mRadar.mPoliceValeurs.Clone, Config.ITexte)

        Button7.IsTexte = True
        Button7.Text = "Abscisses"
        Button7.Texte = CType(mRadar.mPoliceAbscisses.Clone, Config.ITexte)

        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = CType(mRadar.mLegend.mT.Clone, Config.ITexte)

        Button8.IsBack = True
        Button8.Back = CType(mRadar.mBackRadar.Clone, Config.IBackground)

        Button5.Back = CType(mRadar.mPuce.Back.Clone, Config.IBackground)
        Button5.IsBack = True

        Button10.Back = CType(mRadar.mBack.Clone, Config.IBackground)
        Button10.IsBack = True

        Rayon.Text = mRadar.mR.ToString
        PosX.Text = mRadar.Coord1.X.ToString
        PosY.Text = mRadar.Coord1.Y.ToString

        IsPoint.Checked = mRadar.mIsPoint
        IsValeur.Checked = mRadar.mIsValuesLabel
        IsAbscisses.Checked = mRadar.mIsAbscisseLabel
        IsSchema.Checked = mRadar.mIsSchema
        SchCoul.Text = mRadar.mSchema.Nom
    End Sub

    ''' <summary>
    ''' Rewrites every property from the controls, not just the changed one. The numeric fields go
    ''' through CSng with the current culture, so under a comma culture "12,5" in Rayon sets mR to
    ''' 12.5.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        If IsRadial.Checked Then
            mRadar.mTypeRadar = MyRadar.TypeDeRadar.Radial
        Else
            mRadar.mTypeRadar = MyRadar.TypeDeRadar.Polygone
        End If

        mRadar.mIsAbscisseLabel = IsAbscisses.Checked
        mRadar.mIsValuesLabel = IsValeur.Checked
        mRadar.mIsPoint = IsPoint.Checked
        mRadar.mIsSchema = IsSchema.Checked

        ' The scheme is looked up by the name shown in SchCoul.
        mRadar.mSchema = Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance(SchCoul.Text)
        mRadar.mR = CSng(Rayon.Text)
        mRadar.Coord1 = New PointF(CSng(PosX.Text), CSng(PosY.Text))
        P.Invalidate()
    End Sub

    Private Sub Button5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The sub-editors change mRadar's members in place; a False return is taken to mean
        ' nothing is to be refreshed, so the button and preview are left as they were.
        If mRadar.mPuce.SetProprietes() Then
            Button5.Back = CType(mRadar.mPuce.Back.Clone, Config.IBackground)
            Button5.IsBack = True
            Button5.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' MacroTexte is set before the editor opens, and SetProprietes is given the same arguments
        ' here as for the abscissa font.
        mRadar.mPoliceValeurs.MacroTexte = "Valeurs"
        If mRadar.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = CType(mRadar.mPoliceValeurs.Clone, Config.ITexte)
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mRadar.mBackRadar.SetBackgroundSimple() Then
            Button8.Back = CType(mRadar.mBackRadar.Clone, Config.IBackground)
            Button8.IsBack = True
            Button8.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mRadar.mBack.SetBackgroundSimple() Then
            Button10.Back = CType(mRadar.mBack.Clone, Config.IBackground)
            Button10.IsBack = True
            Button10.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        mRadar.mPoliceAbscisses.MacroTexte = "Abscisses"
        If mRadar.mPoliceAbscisses.SetProprietes(True, False) Then
            Button7.Texte = CType(mRadar.mPoliceAbscisses.Clone, Config.ITexte)
            Button7.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mRadar.mLegend.SetProprietes Then
            Button9.Texte = CType(mRadar.mLegend.mT.Clone, Config.ITexte)
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves PosX, PosY and Rayon. Lock is raised only while the text is rewritten and
    ''' is lowered before ReInitProprietes, which would otherwise exit at once.
    ''' </summary>
    Private Sub PosX_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PosX.LostFocus, PosY.LostFocus, Rayon.LostFocus
        If Lock Then Exit Sub
        Lock = True
        Dim T As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' A dot becomes the current decimal separator, so "12.5" is written back as "12,5" under a
        ' comma culture before IsNumeric and CSng parse it.
        Dim txt As String = T.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        T.Text = txt
        Lock = False
        If IsNumeric(txt) Then
            ReInitProprietes()
        Else
            ' Non-numeric text is replaced by "0", and mRadar takes that value too.
            T.Text = "0"
            ReInitProprietes()
        End If
    End Sub

    ''' <summary>
    ''' All five checkboxes share this handler, because ReInitProprietes reads them all anyway.
    ''' </summary>
    Private Sub Is3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsPoint.CheckedChanged, IsAbscisses.CheckedChanged, IsValeur.CheckedChanged, IsRadial.CheckedChanged, IsSchema.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Returns True in every case, so Button3 always sets OK.
    ''' </summary>
    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not IsValide() Then Exit Sub
        ' Setting DialogResult on a modal form closes it; mRadar then holds the edits.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The data dialog gets mRadar itself; on OK, clones of its data source and series replace
        ' mRadar's own.
        Using GP As New MyDataSourceProprietes(mRadar)
        If GP.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mRadar.mDataSource = CType(GP.mS.mDataSource.Clone, MyDataSource)
            mRadar.mSeries = CType(GP.mS.mSeries.Clone, MyGraphSerie)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Handles Button11. The name is read before saving so that the refreshed list selects the
    ''' radar just saved.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim NomRadar As String = NomFic.Text
        If SaveXML() Then InitListeRadar(NomRadar)
    End Sub

    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le radar", 64, "Couleurs")
            Return False
        End If

        ' Names for which IsAssembly is True are refused, so saving cannot take the name of an
        ' internal radar; MsgBox style 64 is the information icon.
        If Not MyRadar.IsAssembly(NomFic.Text) Then
            mRadar.SaveXML(NomFic.Text)
            MsgBox("Le radar " & NomFic.Text & " est créé.", 64, "Couleurs")
            Return True
        Else
            MsgBox("Le radar " & NomFic.Text & " est un radar interne Cynorel." & vbCrLf & "Choisissez un autre nom.", 64, "Couleurs")
            Return False
        End If
    End Function

    Public Sub InitListeSchemasCouleurs()
        Dim Libelles As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim Schemas As List(Of System.Drawing.Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Libelles, Schemas, "")
    End Sub

    Public Sub InitListeRadar(ByVal Defaut As String)
        ' The list labels and their images come from two separate calls and are handed to SchRadar
        ' together, with Defaut as the entry to select.
        Dim Libelles As List(Of String) = MyRadar.GetListe(False)
        Dim Schemas As List(Of System.Drawing.Bitmap) = MyRadar.GetListeImages
        SchRadar.Initialize(Libelles, Schemas, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        ' A name that Open cannot load returns Nothing and is ignored, leaving mRadar unchanged.
        Dim New_Radar As MyRadar = MyRadar.Open(SchRadar.Text)
        If Not New_Radar Is Nothing Then
            mRadar.GetProprietesFromOpen(New_Radar)
            mRadar.Nom = New_Radar.Nom
            ' NomFic takes the loaded name, so a later save uses it unless it is edited.
            NomFic.Text = SchRadar.Text
            ' Lock is held while InitProprietes refills the controls, so the change events those
            ' updates raise do not write back into mRadar until the refill is finished.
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
        ' A new bitmap the size of P is built on every paint and disposed once it has been drawn.
        Dim B As Bitmap = mRadar.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
