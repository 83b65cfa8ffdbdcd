' Edits the display properties of a city point layer on a separate MyVilles instance rather than
' on the layer passed in. The constructor ties that instance to the map, copies properties and the
' table file from the source layer, then the buttons forward to its symbol and zoom property
' editors or to the map's label selection. OK and Cancel only set DialogResult, leaving the edited
' copy in mVilles.
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.Clauses
Imports SELRAZO.Geocodage

Namespace Formes.Dessin.Points
Public Class DessinVillesProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle


    ''' <summary>
    ''' While True, edits to the layer label text are not pushed to mVilles.
    ''' </summary>
    Public Lock As Boolean = False

    Public mCarte As Base.MyCartes
    Public mVilles As Couches.Points.MyVilles

    Public mBounds As GeoProjections.MyRectangleF

    Public Sub New(ByVal Carte As Base.MyCartes, ByVal Vs As Couches.Points.MyVilles)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        mCarte = Carte
        LabelCouche.Text = Vs.LabelCouche
        ' oC is assigned before GetProprietesFromVilles runs, so the copy is already attached to
        ' the map when it receives Vs's properties.
        mVilles = New Couches.Points.MyVilles
        mVilles.oC = mCarte

        mVilles.GetProprietesFromVilles(Vs)
        ' Only the table's file is carried over into a new MyTable; without a table on Vs,
        ' TableSELRAZO stays as GetProprietesFromVilles left it.
        If Vs.TableSELRAZO IsNot Nothing Then
            mVilles.TableSELRAZO = New MyTable
            mVilles.TableSELRAZO.Fichier = Vs.TableSELRAZO.Fichier
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinReseauxProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The map bounds are captured when the form loads, not when it is constructed.
        mBounds = mCarte.Bounds

    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mVilles.Puce.mPuce.SetProprietes()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mCarte.mP.ChangerEtiquettesSelection()
    End Sub
    Public HasPositionEtiquetteChanged As Boolean = False

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mVilles.SetZoomProprietes()
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Lock Then Exit Sub
        ' Setting the label text before mVilles is created raises this event while mVilles is
        ' still Nothing, so this guard is needed.
        If mVilles Is Nothing Then Exit Sub
        mVilles.LabelCouche = LabelCouche.Text

    End Sub
End Class
End Namespace
