' Edits the display settings of a city point layer in a dialog. The constructor copies the given
' layer's label, opacity and properties into a new MyVilles bound to the map. The controls' change
' handlers then write into that copy, not the layer passed in. OK and close set DialogResult, and
' loading captures the map's bounds.
Imports Selrazo.Parseur
Imports Selrazo.Windows
Imports Selrazo.Data
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base


Namespace Formes.Dessin.Points
Public Class DessinVillesProprietes

    ''' <summary>
    ''' While True, the label and opacity handlers leave mVilles unchanged.
    ''' </summary>
    Public Lock As Boolean = False
    Public mCarte As MyCartes
    Public mVilles As MyVilles
    Public mBounds As GeoProjections.MyRectangleF
    Public HasPositionEtiquetteChanged As Boolean = False

    Public Sub New(ByVal Carte As MyCartes, ByVal Vs As MyVilles)

        InitializeComponent()

        ' With no map, mVilles stays Nothing and both change handlers exit early.
        If Not Carte Is Nothing Then

            mCarte = Carte
            ' These controls are filled before mVilles exists, so their change handlers exit
            ' instead of writing.
            LabelCouche.Text = Vs.LabelCouche
            Opacite.Value = Vs.Opacite

            ' Copie des propriétés dans un nouvel objet
            Me.mVilles = New MyVilles
            mVilles.Carte = Me.mCarte
            mVilles.GetProprietesFromVilles(Vs)

            ' The copy gets a new MyTable holding only the source table's Fichier.
            If Not Vs.TableSELRAZO Is Nothing Then
                Me.mVilles.TableSELRAZO = New MyTable
                Me.mVilles.TableSELRAZO.Fichier = Vs.TableSELRAZO.Fichier
            End If

        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinReseauxProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' mCarte is set only when the constructor received a map.
        mBounds = mCarte.Bounds
    End Sub


    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mVilles.Puce.mPuce.SetProprietes()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.mVilles.SetZoomProprietes()
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Me.Lock Then Exit Sub
        If Me.mVilles Is Nothing Then Exit Sub
        Me.mVilles.LabelCouche = LabelCouche.Text
    End Sub

    Private Sub Opacite_ValueChanged(sender As Object, e As EventArgs) Handles Opacite.ValueChanged
        If Me.Lock Then Exit Sub
        If Me.mVilles Is Nothing Then Exit Sub
        Me.mVilles.Opacite = Opacite.Value
    End Sub

End Class
End Namespace
