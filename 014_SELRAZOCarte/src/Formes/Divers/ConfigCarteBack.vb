' Serves as a dialog whose two buttons close it with an OK or Cancel result. Its Load handler
' calls SetListe on every selector control in a fixed order and then clears Lock.
Imports Selrazo.Graph
Imports SELRAZO.Config

Namespace Formes.Divers
Public Class ConfigCarteBack
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Lock starts True and is cleared only at the end of the Load handler, so it stays True until
    ''' SetListe has run on every selector.
    ''' </summary>
    Public Lock As Boolean = True
    Public IsInterieurOnly As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On a form shown modally, setting DialogResult closes it and returns this value to the
        ' caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SelectionBord.SetListe()
        SelectionPuce.SetListe()
        SelectionBack.SetListe()
        SurvolBord.SetListe()
        SurvolPuce.SetListe()
        SurvolBack.SetListe()


        DefautBord.SetListe()
        DefautPuce.SetListe()
        DefautZone.SetListe()
        DefautPolygone.SetListe()
        BackCadre.SetListe()
        BackArrierePlan.SetListe()
        BackMissing.SetListe()

        SchemaCouleurDefaut.SetListe()
        SchemaPucesDefaut.SetListe()
        SchemaBordureDefaut.SetListe()

        Titre.SetListe()
        Etiquette.SetListe()
        Legende.SetListe()
        ' Lock is cleared only after all SetListe calls.
        Lock = False
    End Sub


End Class
End Namespace
