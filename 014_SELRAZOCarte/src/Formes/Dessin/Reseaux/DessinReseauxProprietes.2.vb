' Dialog for editing a network layer's properties on a working copy instead of the layer passed
' in. The constructor copies the layer's label and properties into a new MyReseaux, label edits
' flow back into that copy, and the OK and close buttons only set DialogResult for the caller.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Reseaux

Namespace Formes.Dessin.Reseaux
    Public Class DessinReseauxProprietes
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' When True, label edits are not written back to the copy.
        ''' </summary>
        Public Lock As Boolean = False


        Public Sub New(ByVal Cs As MyCartes, ByVal mR As MyReseaux)
            ' Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            ' Ajoutez une initialisation après l'appel InitializeComponent()
            mCarte = Cs

            LabelCouche.Text = mR.LabelCouche

            ' Properties go into a fresh object, so edits stay off mR; the table is rebuilt on the
            ' same file rather than shared.
            mReseaux = New MyReseaux
            mReseaux.GetProprietesFromReseaux(mR)
            If Not mR.TableSELRAZO Is Nothing Then
                mReseaux.TableSELRAZO = New SELRAZO.Data.MyTable
                mReseaux.TableSELRAZO.Fichier = mR.TableSELRAZO.Fichier
            End If

            AddHandler PApercu.Paint, AddressOf PApercu_Paint
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            mCarte.mP.ChangerEtiquettesSelection()
        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            mReseaux.Trait.SetBordure()
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            mReseaux.SetZoomProprietes()
        End Sub

        Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
            If Lock = True Then Exit Sub
            ' Skips TextChanged raised before the copy exists, such as by the constructor's label
            ' assignment.
            If mReseaux Is Nothing Then Exit Sub
            mReseaux.LabelCouche = LabelCouche.Text
        End Sub
    End Class
End Namespace
