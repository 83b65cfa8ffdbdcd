' Wizard-style button bar control offering Précédent, Suivant, Fin and Fermer buttons, with a
' transparent background so it blends into its host. The host drives it only through the
' write-only State property, which picks one of six layouts and sets each navigation button's
' visibility and enabled look. Each click is forwarded unchanged as its own argument-less event.
Imports Selrazo.Windows.Forms
Partial Public Class MMTBoutons

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' SupportsTransparentBackColor must be turned on before the next line, because a control
        ' without this style rejects a transparent BackColor with an exception.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    ' Les types de barre disponibles
    Public Enum TypeDeBarre
        ''' <summary>
        ''' In each name, OK means the button is shown enabled and KO means it is shown greyed out
        ''' and disabled.
        ''' </summary>
        SuivantOKPrecedentOK
        SuivantKOPrecedentOK
        SuivantKOPrecedentKO
        SuivantOKPrecedentKO
        PrecedentOKFinKO
        PrecedentOKFinOK
    End Enum

    ' Change l'état de la barre (affichage des boutons)
    Public WriteOnly Property State() As TypeDeBarre
        Set(ByVal valeur As TypeDeBarre)
            ' Only the three navigation buttons are set here; Fermer keeps whatever the designer
            ' gave it. A value outside the six members changes nothing, and there is no getter, so
            ' the host must track the current layout itself.
            Select Case valeur
                ' The two Fin layouts hide Suivant, and the four Suivant layouts hide Fin. For
                ' example, SuivantKOPrecedentOK shows both arrows, enables Précédent and greys out
                ' Suivant.
                Case TypeDeBarre.PrecedentOKFinKO
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True
                    AutorisePrecedent()
                    InterditFin()
                Case TypeDeBarre.PrecedentOKFinOK
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True
                    AutorisePrecedent()
                    AutoriseFin()
                Case TypeDeBarre.SuivantKOPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    InterditPrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantKOPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    AutorisePrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantOKPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    AutorisePrecedent()
                    AutoriseSuivant()
                Case TypeDeBarre.SuivantOKPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    AutoriseSuivant()
                    InterditPrecedent()
            End Select
        End Set
    End Property

    ' Procedures de Modification
    Private Sub InterditSuivant()
        ' Each helper changes ForeColor together with Enabled, so the text colour always matches
        ' whether the button can be clicked.
        Suivant.ForeColor = SystemColors.GrayText
        Suivant.Enabled = False
    End Sub
    Private Sub AutoriseSuivant()
        Suivant.ForeColor = SystemColors.ControlText
        Suivant.Enabled = True
    End Sub
    Private Sub InterditPrecedent()
        Precedent.ForeColor = SystemColors.GrayText
        Precedent.Enabled = False
    End Sub
    Private Sub AutorisePrecedent()
        Precedent.ForeColor = SystemColors.ControlText
        Precedent.Enabled = True
    End Sub
    Private Sub InterditFin()
        Fin.ForeColor = SystemColors.GrayText
        Fin.Enabled = False
    End Sub
    Private Sub AutoriseFin()
        Fin.ForeColor = SystemColors.ControlText
        Fin.Enabled = True
    End Sub

    ' Clics sur les boutons

#Region " Evènements Fermer "

    ''' <summary>
    ''' The four events carry no arguments, so the host can only tell them apart by which one fires.
    ''' </summary>
    Public Event OKFermer()
    ''' <summary>
    ''' Fermer is never disabled by State, so this event stays available in every layout.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        RaiseEvent OKFermer()
    End Sub

#End Region

#Region " Evènements Fin "

    Public Event OKFin()
    ''' <summary>
    ''' A disabled button raises no Click, so once State has run, OKFin can only fire under
    ''' PrecedentOKFinOK.
    ''' </summary>
    Private Sub Fin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fin.Click
        RaiseEvent OKFin()
    End Sub

#End Region

#Region " Evènements Suivant"

    Public Event OKSuivant()
    ''' <summary>
    ''' Under any SuivantKO layout, Suivant is disabled and OKSuivant cannot fire.
    ''' </summary>
    Private Sub Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Suivant.Click
        RaiseEvent OKSuivant()
    End Sub

#End Region

#Region " Evènements Précédent "

    Public Event OKPrecedent()
    Private Sub Precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Precedent.Click
        RaiseEvent OKPrecedent()
    End Sub

#End Region

End Class
