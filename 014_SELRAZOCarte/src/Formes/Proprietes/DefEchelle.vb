' Edits a map's scale bar in a dialog by working on a clone, mEchelle, of the map's scale, which
' callers can read through the public field after OK. Load fills the controls from the map's scale
' while Lock is set, then clears Lock. After that, each control handler writes its change into the
' clone. Pop-up dialogs for text, border, band fills and projection replace parts of the clone,
' and panel P repaints a preview of it. OK checks that the maximum and the position are numeric,
' then copies the typed fields through SetEchelle.
Option Strict Off
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base.Divers

Namespace Formes.Proprietes

Public Class DefEchelle
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCarte As Selrazo.Carte.Base.Divers.ICarte
    Public mEchelle As Selrazo.Carte.Couches.Geo.MyEchelle
    ''' <summary>
    ''' Starts True so that change events raised while Initialisation fills the controls return at
    ''' once. It is cleared only at the end of Initialisation.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' A null map leaves mCarte and mEchelle Nothing. The Paint handler of P is attached here
    ''' rather than through Handles.
    ''' </summary>
    Public Sub New(ByVal C As Selrazo.Carte.Base.Divers.ICarte)
        ' Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        If Not C Is Nothing Then
            mCarte = C
            mEchelle = C.Echelle.Clone()
            mEchelle.oC = C
        End If
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' OK waits for numbers in the maximum and the position.
        If Not (IsNumeric(Me.VMax.Text) And IsNumeric(Me.X.Text) And IsNumeric(Me.Y.Text)) Then Exit Sub
        SetEchelle()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Initialisation runs first and clears Lock, so controls set after it, such as Ancrage, write
    ''' back into mEchelle. Each button receives its own Clone of the part it shows.
    ''' </summary>
    Private Sub DefEchelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialisation()
        InitListe()
        Ancrage.Items.Clear()
        For Each s As String In System.Enum.GetNames(GetType(AncreEnum))
            Me.Ancrage.Items.Add(s)
        Next
        Me.Ancrage.Text = mEchelle.mAncre.ToString()
        P.Invalidate()
        Me.Button9.IsTexte = False
        Me.Button9.Texte = mEchelle.mTexte.Clone()
        Me.Button9.Invalidate()
        Me.Button7.IsBord = True
        Me.Button7.Bord = mEchelle.mCol1.Bord.Clone()
        Me.Button7.Invalidate()
        Me.Button5.IsBack = True
        Me.Button5.Back = mEchelle.mCol1.Clone()
        Me.Button5.Invalidate()
        Me.Button2.IsBack = True
        Me.Button2.Back = mEchelle.mCol2.Clone()
        Me.Button2.Invalidate()
    End Sub
    Public Sub Initialisation()
        Unite.Items.Clear()
        ' The unit list holds the enum names, so assigning Unite.Text later selects the entry by
        ' name.
        For Each s As String In System.Enum.GetNames(GetType(IProjection.UniteLongueur))
            Unite.Items.Add(s)
        Next
        ' Values are read from the map's scale itself, not from the clone. With Option Strict Off,
        ' numbers and strings are converted implicitly in both directions here.
        Me.IsEchelle.Checked = mCarte.Echelle.IsAffiche
        Me.VMax.Text = mCarte.Echelle.VFinal
        Me.NVInt.Value = mCarte.Echelle.nValues.ToString()
        Me.Epaisseur.Value = mCarte.Echelle.Epaisseur
        Me.Unite.Text = mCarte.Echelle.Unit.ToString()
        Me.VFormat.Text = mCarte.Echelle.VFormat
        Me.X.Text = mCarte.Echelle.Center.X
        Me.Y.Text = mCarte.Echelle.Center.Y
        Lock = False
    End Sub
    Public Sub SetEchelle()
        ' Does nothing while the form is still being filled.
        If Lock Then Exit Sub
        mEchelle.IsAffiche = Me.IsEchelle.Checked
        mEchelle.VFinal = Me.VMax.Text
        mEchelle.VFormat = Me.VFormat.Text
        ' CInt parses with the current culture and rounds halves to even, e.g. 2.5 gives 2 and 3.5
        ' gives 4.
        mEchelle.Center.X = CInt(Me.X.Text)
        mEchelle.Center.Y = CInt(Me.Y.Text)
        Lock = False
    End Sub
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' SetProprietes edits mTexte in place and returns True when the user accepts. Only then is
        ' the button and preview refreshed.
        If mEchelle.mTexte.SetProprietes(False, False) Then
            Me.Button9.IsTexte = True
            Me.Button9.Texte = mEchelle.mTexte.Clone()
            Me.Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' One border serves both bands. The chosen border is cloned separately into mCol1 and
        ' mCol2, so the two bands do not hold the same object.
        Dim f As New Utilities.Formes.Proprietes.BordReseau(mEchelle.mCol1.Bord)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol1.Bord = f.mBord.Clone
            mEchelle.mCol2.Bord = f.mBord.Clone
            Me.Button7.IsBord = True
            Me.Button7.Bord = mEchelle.mCol1.Bord.Clone()
            Me.Button7.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Each band has its own fill dialog: this one edits mCol1, and Button2 edits mCol2.
        Dim f As New Utilities.Formes.Proprietes.BackZones(mEchelle.mCol1.Interieur)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol1.Interieur = f.mBack.Interieur.Clone
            Me.Button5.IsBack = True
            Me.Button5.Back = mEchelle.mCol1.Clone()
            Me.Button5.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim f As New Utilities.Formes.Proprietes.BackZones(mEchelle.mCol2.Interieur)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mCol2.Interieur = f.mBack.Interieur.Clone
            Me.Button2.IsBack = True
            Me.Button2.Back = mEchelle.mCol2.Clone()
            Me.Button2.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Ancrage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ancrage.SelectedIndexChanged
        If Lock Then Exit Sub
        ' The items are the enum names, and matching ignores case, so a selected entry always
        ' parses.
        System.Enum.TryParse(Ancrage.Text, True, mEchelle.mAncre)
    End Sub

    Private Sub Unite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unite.SelectedIndexChanged
        If Lock Then Exit Sub
        System.Enum.TryParse(Unite.Text, True, mEchelle.Unit)
    End Sub

    ''' <summary>
    ''' Handles both spin boxes, so either change rewrites both thickness and the number of values.
    ''' </summary>
    Private Sub NVInt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NVInt.ValueChanged, Epaisseur.ValueChanged
        If Lock Then Exit Sub
        mEchelle.Epaisseur = System.Convert.ToInt32(Epaisseur.Value)
        mEchelle.nValues = System.Convert.ToInt32(NVInt.Value)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Preview: the scale bar being edited, centred in P, drawn even when it is hidden on the map.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mEchelle Is Nothing Then Exit Sub
        Dim Centre As Point = mEchelle.Center
        Dim Affiche As Boolean = mEchelle.mIsAffiche
        ' Integer division centres the bar, e.g. a 200×61 panel gives the point (100, 30).
        mEchelle.Center = New Point(P.Width \ 2, P.Height \ 2)
        mEchelle.mIsAffiche = True
        Try
            mEchelle.Draw(e.Graphics)
        Finally
            mEchelle.Center = Centre
            mEchelle.mIsAffiche = Affiche
        End Try
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim proj As IProjection = mCarte.Projection
        ' The scale's own projection takes precedence over the map's. With neither set, the scale
        ' works in screen coordinates and there is nothing to choose.
        If Not mEchelle.mProjection Is Nothing Then proj = mEchelle.mProjection
        If proj Is Nothing Then
            MsgBox("La carte n'a pas de projection ==> l'échelle est en coordonnées écran", MsgBoxStyle.Information, "Echelle")
            Exit Sub
        End If
        ' The chosen projection is stored only when the dialog returns OK.
        Dim f As New Transformations.ChoixProj(proj)
        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mEchelle.mProjection = f.mPr
        End If
    End Sub

    ''' <summary>
    ''' le textStyle choisi
    ''' </summary>
    Public Sub InitListe()
        If Not mEchelle Is Nothing Then
            ' Fills the style list with names and images from the shared text collection and
            ' preselects the scale's current style name.
            SchText.Initialize(Utilities.Dessin.MyTextes.Instance.ToStrings(), Utilities.Dessin.MyTextes.Instance.Images, mEchelle.mTexte.Nom)
        End If
    End Sub

    Private Sub SchText_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchText.SelectedIndexChanged
        If Not mEchelle Is Nothing And Not Lock Then
            ' Copies the properties of the named style into the scale's existing text object
            ' instead of replacing it.
            Dim T As Utilities.Dessin.MyTexte = Utilities.Dessin.MyTextes.Instance(SchText.Text)
            mEchelle.mTexte.GetProprietesFrom(T, False)
            P.Invalidate()
        End If
    End Sub

End Class
End Namespace
