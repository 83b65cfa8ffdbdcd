''' <summary>
''' A navigation bar user control with a transparent background. Its State setter chooses which of
''' the Suivant, Precedent and Fin buttons are shown and which are usable, and each button click is
''' passed on to the host as an event with no parameters. The host sets State whenever its step
''' changes, and the setter always shows Precedent and shows either Suivant or Fin, never both.
''' Because the click events carry no data, the host must track its own position. Fermer raises
''' OKFermer, but State never changes Fermer.
''' </summary>
Public Class MMTBoutons
    Inherits System.Windows.Forms.UserControl

#Region "Déclaration des évènements"
    Public Event OKFermer()
    Public Event OKSuivant()
    Public Event OKPrecedent()
    Public Event OKFin()
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Each member gives the wanted state of the buttons it names: OK maps to an Autorise helper
    ''' (enabled) and KO to an Interdit helper (greyed out and disabled).
    ''' </summary>
    Public Enum TypeDeBarre
        SuivantOKPrecedentOK
        SuivantKOPrecedentOK
        SuivantKOPrecedentKO
        SuivantOKPrecedentKO
        PrecedentOKFinKO
        PrecedentOKFinOK
    End Enum

    Public Sub New()

        InitializeComponent()

        ' WinForms rejects a transparent BackColor unless SupportsTransparentBackColor is set
        ' first, so these two lines must stay in this order.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

    End Sub
#End Region

#Region "Proriétés publiques"
    ''' <summary>
    ''' The property is write-only, so the current state cannot be read back. For example,
    ''' SuivantKOPrecedentOK shows Suivant and Precedent, hides Fin, enables Precedent and greys out
    ''' Suivant. There is no Case Else, so a value outside the enum leaves every button as it was.
    ''' </summary>
    Public WriteOnly Property State() As TypeDeBarre
        Set(ByVal value As TypeDeBarre)
            Select Case value
                Case TypeDeBarre.PrecedentOKFinKO
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True

                    Me.AutorisePrecedent()
                    Me.InterditFin()

                Case TypeDeBarre.PrecedentOKFinOK
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True

                    Me.AutorisePrecedent()
                    Me.AutoriseFin()

                Case TypeDeBarre.SuivantKOPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False

                    Me.InterditPrecedent()
                    Me.InterditSuivant()

                Case TypeDeBarre.SuivantKOPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False

                    Me.AutorisePrecedent()
                    Me.InterditSuivant()

                Case TypeDeBarre.SuivantOKPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False

                    Me.AutorisePrecedent()
                    Me.AutoriseSuivant()

                Case TypeDeBarre.SuivantOKPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False

                    Me.AutoriseSuivant()
                    Me.InterditPrecedent()
            End Select

        End Set
    End Property

#End Region

#Region "Méthodes"
    ''' <summary>
    ''' Each helper sets ForeColor together with Enabled so the text colour matches the state. A
    ''' disabled button cannot be clicked, so its event cannot fire.
    ''' </summary>
    Private Sub InterditSuivant()
        Suivant.ForeColor = System.Drawing.SystemColors.GrayText
        Suivant.Enabled = False
    End Sub
    Private Sub AutoriseSuivant()
        Suivant.ForeColor = System.Drawing.SystemColors.ControlText
        Suivant.Enabled = True
    End Sub
    Private Sub InterditPrecedent()
        Precedent.ForeColor = System.Drawing.SystemColors.GrayText
        Precedent.Enabled = False
    End Sub
    Private Sub AutorisePrecedent()
        Precedent.ForeColor = System.Drawing.SystemColors.ControlText
        Precedent.Enabled = True
    End Sub
    Private Sub InterditFin()
        Fin.ForeColor = System.Drawing.SystemColors.GrayText
        Fin.Enabled = False
    End Sub
    Private Sub AutoriseFin()
        Fin.ForeColor = System.Drawing.SystemColors.ControlText
        Fin.Enabled = True
    End Sub
#End Region

#Region "Activation"
    ''' <summary>
    ''' These handlers only relay the click, and the host decides what happens next.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        RaiseEvent OKFermer()
    End Sub
    Private Sub Fin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fin.Click
        RaiseEvent OKFin()
    End Sub
    Private Sub Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Suivant.Click
        RaiseEvent OKSuivant()
    End Sub
    Private Sub Precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Precedent.Click
        RaiseEvent OKPrecedent()
    End Sub
#End Region

End Class
