''' <summary>
''' Page d'accueil de l'assistant de création de carte (AssistCARTE, étape Accueil) : elle présente
''' les étapes qui suivent.
''' </summary>
Public Class MSHAccueil
    Inherits System.Windows.Forms.UserControl

    Private Texte As New System.Windows.Forms.Label

    Sub New()
        MyBase.New()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        Texte.Dock = DockStyle.Fill
        Texte.TextAlign = ContentAlignment.MiddleCenter
        Texte.Text = "Cet assistant crée une carte : ouverture du fond de carte, choix de l'identifiant, " &
                     "ouverture des données et choix des variables à analyser." & vbCrLf & vbCrLf &
                     "Cliquez sur Suivant pour commencer."
        Controls.Add(Texte)
    End Sub

End Class
