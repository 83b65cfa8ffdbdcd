' Edits the properties of a circle layer through a dialog. The constructor gives the dialog a
' fresh MyCercles that receives Ps's properties, so edits go to that instance rather than to Ps.
' The background and zoom buttons open editors on that instance, and the background editor's
' change is redrawn in the preview panel. The layer-label text box writes its text into the
' instance unless Lock is set.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur.GeoProjections

Namespace Formes.Dessin.Cercles
    ''' <summary>
    ''' Fenêtre de propriétés d'un groupe de points 
    ''' propose de modifier divers propriétés d'un groupe
    ''' </summary>
    Public Class DessinCerclesProprietes

        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
        ''' <summary>
        ''' When True, edits in the label text box are not written to mCercles.
        ''' </summary>
        Public Lock As Boolean = False
        Public mCercles As Couches.Cercles.MyCercles
        Public mBounds As MyRectangleF
        Public HasPositionEtiquetteChanged As Boolean = False

        Public Sub New(ByVal Carte As MyCartes, ByVal Ps As Couches.Cercles.MyCercles)

            ' Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            mCarte = Carte
            ' Setting the text fires LabelCouche_TextChanged, but mCercles is still Nothing at
            ' this point, so the handler returns without writing anything.
            LabelCouche.Text = Ps.LabelCouche

            mCercles = New Couches.Cercles.MyCercles

            mCercles.GetProprietesFromCercles(Ps)
            If Ps.TableSELRAZO IsNot Nothing Then
                ' A new table object is built that carries only the source table's file name; it
                ' does not share Ps's table object.
                mCercles.TableSELRAZO = New SELRAZO.Data.MyTable
                mCercles.TableSELRAZO.Fichier = Ps.TableSELRAZO.Fichier
            End If

            AddHandler PApercu.Paint, AddressOf PApercu_Paint
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' On a modally shown form, setting DialogResult closes the dialog and returns OK to
            ' the caller; Cancel works the same way below.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        Private Sub DessinCerclesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Makes sure later handlers always find an instance to write to.
            If mCercles Is Nothing Then
                mCercles = New Couches.Cercles.MyCercles
            End If
            mBounds = mCarte.Bounds
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            mCarte.mP.ChangerEtiquettesSelection()
        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            mCercles.mBack.SetBackground()
            ' Repaints the preview panel so the newly chosen background shows.
            PApercu.Invalidate()
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            mCercles.SetZoomProprietes()
        End Sub

        Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
            If Lock Then Return
            If mCercles Is Nothing Then Return
            mCercles.LabelCouche = LabelCouche.Text
        End Sub
    End Class
End Namespace
