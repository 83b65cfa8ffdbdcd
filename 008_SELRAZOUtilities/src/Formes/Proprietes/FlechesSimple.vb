' Edits an arrow style held in mFleche, which starts as the result of cloning the arrow passed in,
' or as a new MyFleche when none is given. Each edit in a control writes every control value back
' into mFleche through ReInitProprietes, then repaints the colour button and the preview panel.
' InitProprietes does the reverse and sets Lock while it fills the controls, so the events it
' raises do not write half-set values back. Picking a saved arrow or fill from the shared
' MyFleches or MyInterieurs collections copies its properties in, and saving adds mFleche to
' MyFleches under the typed name. The caller reads mFleche once DialogResult is OK.
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows
Imports Selrazo.Windows.Forms

Namespace Formes.Proprietes
Public Class FlechesSimple
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Starts True so that value-changed events raised during InitializeComponent and Load are
    ''' ignored until InitProprietes first clears it.
    ''' </summary>
    Public Lock As Boolean = True
    Public mFleche As New MyFleche

    Public Sub New(ByVal Fleche As MyFleche)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Fleche Is Nothing Then mFleche = DirectCast(Fleche.Clone(), MyFleche)

        ' Attached by hand here because the Paint handler has no Handles clause.
        AddHandler PApercu.Paint, AddressOf PApercu_Paint

    End Sub

    ''' <summary>
    ''' Opens the colour picker on the button's current fill colour. On OK the new BackColor is what
    ''' ReInitProprietes copies into Interieur.Col1.
    ''' </summary>
    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P1.Click
        Dim IB As Selrazo.Windows.Forms.Button = DirectCast(sender, Selrazo.Windows.Forms.Button)
        Dim CD As New Cyotek.Windows.Forms.ColorPickerDialog

        CD.Color = IB.Back.Background.Col1
        If CD.ShowDialog = DialogResult.OK Then
            IB.BackColor = CD.Color
            ReInitProprietes()
        End If
        ' Runs whether the picker returned OK or not.
        CD.Dispose()

    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EpMax.ValueChanged, Tension.ValueChanged, Esp1.ValueChanged, Esp2.ValueChanged, Ep2.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub ListeTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeTypes.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub IsPlein_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsFleche.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()

        ' Set while InitProprietes loads the controls, which would otherwise re-enter here once
        ' for each control it sets.
        If Lock Then Exit Sub

        mFleche.Interieur.Col1 = P1.BackColor
        mFleche.IsFleche = IsFleche.Checked
        mFleche.Width = EpMax.Value
        mFleche.Tension = Tension.Value

        mFleche.LargeurCap = System.Convert.ToSingle(Esp1.Value)
        mFleche.HauteurCap = System.Convert.ToSingle(Esp2.Value)
        mFleche.Retrait = System.Convert.ToSingle(Ep2.Value)
        System.Enum.TryParse(ListeTypes.Text, True, mFleche.TypeFleche)

        ' The swatch is rebuilt from mFleche, so it shows the stored fill rather than just the raw
        ' BackColor.
        InvalidateBoutons()
        PApercu.Invalidate()

    End Sub
    Private Sub InvalidateBoutons()

        ' A fresh background carrying only the fill colour and the IsBack flag, so the swatch
        ' shows nothing else of the fill.
        Dim mB As New MyBackground(False)
        mB.Interieur.Col1 = mFleche.Interieur.Col1
        mB.Interieur.IsBack = mFleche.Interieur.IsBack
        P1.Back = mB

        P1.IsBack = True
        P1.Invalidate()

    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' The fill is edited in a separate dialog. Its result is copied into mFleche only on OK,
        ' then the controls are reloaded.
        Using BF As New BackZones(mFleche.Interieur)
            If BF.ShowDialog = DialogResult.OK Then
                mFleche.Interieur.GetProprietesFromBackground(BF.mBack.Interieur)
                Call InitProprietes()
            End If
        End Using

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub BackFlux_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Before Nom becomes the default selection in InitListeFleches, it is cleared when the
        ' arrow is not named.
        If Not mFleche.IsNamed Then
            mFleche.Nom = ""
        End If

        ListeTypes.Items.Clear()
        Dim a As [String]
        ' These names are what ReInitProprietes parses back, case-insensitively, into TypeFleche.
        For Each a In [Enum].GetNames(GetType(TypeLigneEnum))
            ListeTypes.Items.Add(a)
        Next

        Call InitListeBack(mFleche.Interieur.Nom)
        Call InitListeFleches(mFleche.Nom)
        Call InitProprietes()

    End Sub

    ''' <summary>
    ''' The order matters here: Lock is set first, the controls are filled, and Lock is cleared last
    ''' so later user edits take effect.
    ''' </summary>
    Public Sub InitProprietes()

        Lock = True

        P1.BackColor = mFleche.Interieur.Col1
        IsFleche.Checked = mFleche.IsFleche
        Tension.Value = mFleche.Tension
        EpMax.Value = mFleche.Width
        ListeTypes.Text = mFleche.TypeFleche.ToString
        Esp1.Value = mFleche.LargeurCap
        Esp2.Value = mFleche.HauteurCap
        Ep2.Value = mFleche.Retrait

        InvalidateBoutons()
        PApercu.Invalidate()
        Lock = False
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ' The name is captured before saving so the rebuilt list can reselect the saved entry.
        Dim s As String = NomFic.Text
        If SaveXML() Then
            Call InitListeFleches(s)
        End If

    End Sub
    Private Function SaveXML() As Boolean

        ' An empty name shows a warning and saves nothing, so the list is not rebuilt.
        If NomFic.Text = "" Then
            LANGMESSAGES.GetAvertissement("Utilities.18")
            Return False
        End If

        MyFleches.Instance.Add(NomFic.Text, mFleche)
        Return True

    End Function
    Public Sub InitListeFleches(ByVal Defaut As String)

        Dim Liste As New List(Of String)
        Dim Images As New List(Of Bitmap)
        Liste = MyFleches.Instance.ToStrings
        Images = MyFleches.Instance.Images

        lbFleche.Initialize(Liste, Images, Defaut)

    End Sub

    Private Sub lbFleche_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFleche.SelectedIndexChanged
        ' Ignored while Lock is set, for example when Initialize selects the default entry during
        ' Load.
        If Lock Then Exit Sub

        ' Looks the selected name up in the shared collection. If nothing comes back, mFleche is
        ' left unchanged.
        Dim Elt As MyFleche = DirectCast(MyFleches.Instance.Item(lbFleche.Text), MyFleche)
        If Elt IsNot Nothing Then
            mFleche.GetProprietesFromFleche(Elt)
            mFleche.Nom = Elt.Nom
            NomFic.Text = lbFleche.Text
            InitProprietes()
            PApercu.Invalidate()
        End If

    End Sub

    Public Sub InitListeBack(ByVal Defaut As String)
        Dim Liste As New List(Of String)
        Dim Images As New List(Of Bitmap)
        Liste = MyInterieurs.Instance.ToStrings
        Images = MyInterieurs.Instance.Images
        lbBack.Initialize(Liste, Images, Defaut)
    End Sub

    Private Sub lbBack_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbBack.SelectedIndexChanged

        If Lock Then Exit Sub

        ' Only the fill is copied from the chosen entry. The arrow's shape settings are kept.
        Dim Elt As MyInterieur = DirectCast(MyInterieurs.Instance.Item(lbBack.Text), MyInterieur)
        If Elt IsNot Nothing Then
            mFleche.Interieur.GetProprietesFromBackground(Elt)
            InitProprietes()
            PApercu.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Preview of the edited arrow, redrawn after each change.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Draws a horizontal arrow across the panel's middle with a 10-pixel margin at each end.
        ' For example, a 200×60 panel gives an arrow from (10,30) to (190,30).
        mFleche.Draw(e.Graphics, New PointF(10, PApercu.Height / 2), New PointF(PApercu.Width - 10, PApercu.Height / 2))
    End Sub
End Class
End Namespace
