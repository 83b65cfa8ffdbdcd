' Edits a working copy of a circle layer's label, opacity, background and zoom settings in a
' dialog, and shows the fill and border in a preview panel. The constructor builds the copy from
' the layer it is given, and Load guarantees a copy exists even without a map. The text and
' opacity handlers write into that copy only, and OK or Cancel leaves it to the caller to use it
' or not.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes.Generiques
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base

Namespace Formes.Dessin.Cercles
Partial Public Class DessinCerclesProprietes : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Variables"

    'Buffer servant lors de l'initialisation de l'IHM (la première modif est ic,i pas déclenchement des évènements)
    'Evite que la première modif qui se produit lors de l'init ne déclenche les événements de modifications
    Public Lock As Boolean = False
    Public mCercles As MyCercles
    Public mCarte As MyCartes
    Public mBounds As MyRectangleF
    Public HasPositionEtiquetteChanged As Boolean = False

#End Region

#Region "Initialisation"

    Public Sub New(ByVal Carte As MyCartes, ByVal Ps As MyCercles)
        MyBase.New()

        InitializeComponent()
 
        ' With no map, the passed layer is ignored and the copy is created empty in Load.
        If Not Carte Is Nothing Then

            mCarte = Carte
            ' These controls are filled before mCercles exists, so their change handlers return
            ' early and the copy is not touched.
            LabelCouche.Text = Ps.LabelCouche
            Opacite.Value = Ps.Opacite

            'Clone le cercle
            mCercles = New MyCercles()
            mCercles.GetProprietesFromCercles(Ps)
            ' The new table only gets the source's Fichier, so the copy does not share the
            ' original's table object.
            If Ps.TableSELRAZO IsNot Nothing Then
                mCercles.TableSELRAZO = New Selrazo.Data.MyTable()
                mCercles.TableSELRAZO.Fichier = Ps.TableSELRAZO.Fichier
            End If
        End If

        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

#End Region


#Region "Boutons"


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On a modal form, setting DialogResult closes it and hands the result to the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
 
    End Sub


    Private Sub DessinCerclesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mCercles Is Nothing Then mCercles = New MyCercles()
        If mCarte IsNot Nothing Then mBounds = mCarte.Bounds
 
    End Sub

#End Region

#Region "Boutons"
 
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The preview is repainted so the reset background shows at once.
        mCercles.Back.SetBackgroundSimple()
        PApercu.Invalidate()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mCercles.SetZoomProprietes()
    End Sub

#End Region


    ''' <summary>
    ''' The preview shows one circle in the layer's fill and border.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mCercles Is Nothing Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' A 120×120 square centred in the panel: a 200×150 panel gives a square at (40, 15).
        Dim R As New RectangleF(PApercu.Width / 2 - 60, PApercu.Height / 2 - 60, 120, 120)
        mCercles.Back.Interieur.DrawDisque(e.Graphics, R)
        ' The border is drawn after the fill so it stays visible on top.
        mCercles.Back.Bord.DrawDisque(e.Graphics, R)
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        ' Skipped while Lock is set so that filling the controls does not count as a user edit.
        If Lock = True Then Exit Sub
        If mCercles Is Nothing Then Exit Sub
        mCercles.LabelCouche = LabelCouche.Text
 
    End Sub
 
    Private Sub Opacite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged
        If Lock = True Then Exit Sub
        If mCercles Is Nothing Then Exit Sub
        mCercles.Opacite = Opacite.Value 
 
    End Sub
End Class
End Namespace
