' Properties dialog for a set of polygons. The constructor copies the label, opacity and other
' properties of the given polygons into a separate working MyPolygones (mPolys), and the control
' handlers then write edits into that copy. The OK and close buttons only set DialogResult, so the
' caller reads mPolys once the dialog has closed. While Lock is True, the change handlers ignore
' control edits.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Data

Namespace Formes.Dessin.Polygones
Public Class DessinPolygonesProprietes
    Private mCarte As MyCartes

    Public Lock As Boolean = False
    Public mPolys As MyPolygones

    Public HasPositionEtiquetteChanged As Boolean = False

#Region "Procedures de forms"

    ''' <summary>
    ''' If Carte is Nothing, the constructor returns right after InitializeComponent and mPolys
    ''' stays unset, so the Load handler then supplies an empty MyPolygones.
    ''' </summary>
    Public Sub New(ByVal Carte As MyCartes, ByVal Ps As MyPolygones)
        InitializeComponent()

        If Carte Is Nothing Then
            Exit Sub
        End If

        mCarte = Carte
        
        ' These assignments can raise TextChanged and ValueChanged, but mPolys is still Nothing at
        ' this point, so those handlers exit without touching anything.
        LabelCouche.Text = Ps.LabelCouche
        Opacite.Value = Ps.Opacite
        mPolys = New MyPolygones
        mPolys.GetProprietesFromPolygones(Ps)
        ' The working copy gets a new MyTable holding only the source table's Fichier, rather than
        ' sharing Ps.TableSELRAZO itself.
        If Ps.TableSELRAZO IsNot Nothing Then
            mPolys.TableSELRAZO = New MyTable
            mPolys.TableSELRAZO.Fichier = Ps.TableSELRAZO.Fichier

        End If
    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult on a form shown modally closes it, and the caller then applies
        ' mPolys.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mPolys Is Nothing Then mPolys = New MyPolygones
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The reset acts on the working copy's background, and Invalidate makes the preview panel
        ' repaint.
        mPolys.Back.SetBackgroundSimple()
        PApercu.Invalidate()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mPolys.SetZoomProprietes()
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Lock Then Exit Sub
        If mPolys Is Nothing Then Exit Sub
        mPolys.LabelCouche = LabelCouche.Text

    End Sub

    Private Sub Opacite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged
        If Lock Then Exit Sub
        If mPolys Is Nothing Then Exit Sub

        mPolys.Opacite = CInt(Opacite.Value)

    End Sub

    Private Sub PApercu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PApercu.Click

    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint

    End Sub

    Private Sub Label14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label14.Click

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub LabelCouche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.Load

    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
End Namespace
