''' <summary>
''' A WinForms button bar with Previous, Next, Finish and Generate buttons, plus a Close button that
''' the State property never changes. The container assigns State to pick one of six layouts, and
''' the bar raises a parameterless event for each clicked button it handles. Each State case sets
''' the visibility of all four navigation buttons and the enabled state of only the buttons it
''' shows, so a hidden button keeps its earlier enabled state. Genere appears only with
''' PrecedentOKFinOK, and Fin appears only in the two Precedent…Fin modes. Disabling a button also
''' greys its text, and enabling it restores ControlText, so its look always matches its state.
''' SetStyle must run before BackColor is set to Transparent, because WinForms rejects a transparent
''' back colour unless that style is on. Disabled buttons raise no Click, so the events need no
''' checks of their own.
''' </summary>
Public Class MSHBoutons


#Region "Local Enums"
    Friend Enum TypeDeBarre
        SuivantOKPrecedentOK
        SuivantKOPrecedentOK
        SuivantKOPrecedentKO
        SuivantOKPrecedentKO
        PrecedentOKFinKO
        PrecedentOKFinOK
    End Enum
#End Region


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Necessary to have transparent background. Do not put it InitializeComponent() because it is Designer generated and can be erased.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Friend WriteOnly Property State() As TypeDeBarre
        Set(ByVal value As TypeDeBarre)
            Select Case value
                Case TypeDeBarre.PrecedentOKFinKO
                    Me.Suivant.Visible = False
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = True
                    Me.Genere.Visible = False
                    AutorisePrecedent()
                    InterditFin()

                Case TypeDeBarre.PrecedentOKFinOK
                    Me.Suivant.Visible = False
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = True
                    Me.Genere.Visible = True
                    AutorisePrecedent()
                    AutoriseFin()

                Case TypeDeBarre.SuivantKOPrecedentKO
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    InterditPrecedent()
                    InterditSuivant()

                Case TypeDeBarre.SuivantKOPrecedentOK
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    AutorisePrecedent()
                    InterditSuivant()

                Case TypeDeBarre.SuivantOKPrecedentOK
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    AutorisePrecedent()
                    AutoriseSuivant()
                Case TypeDeBarre.SuivantOKPrecedentKO
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    AutoriseSuivant()
                    InterditPrecedent()
            End Select
        End Set
    End Property

    Private Sub InterditSuivant()
        Me.Suivant.ForeColor = SystemColors.GrayText
        Me.Suivant.Enabled = False
    End Sub

    Private Sub AutoriseSuivant()
        Me.Suivant.ForeColor = SystemColors.ControlText
        Me.Suivant.Enabled = True
    End Sub

    Private Sub InterditPrecedent()
        Me.Precedent.ForeColor = SystemColors.GrayText
        Me.Precedent.Enabled = False
    End Sub

    Private Sub AutorisePrecedent()
        Me.Precedent.ForeColor = SystemColors.ControlText
        Me.Precedent.Enabled = True
    End Sub

    Private Sub InterditFin()
        Me.Fin.ForeColor = SystemColors.GrayText
        Me.Fin.Enabled = False
    End Sub

    Private Sub AutoriseFin()
        Me.Fin.ForeColor = SystemColors.ControlText
        Me.Fin.Enabled = True
    End Sub


#Region "Events"

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        RaiseEvent OKFermer()
    End Sub

    Private Sub Fin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fin.Click
        RaiseEvent OKFin()
    End Sub

    Private Sub Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Suivant.Click
        RaiseEvent OKSuivant()
    End Sub

    Private Sub Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Precedent.Click
        RaiseEvent OKPrecedent()
    End Sub

    Friend Event OKFermer()
    Friend Event OKFin()
    Friend Event OKSuivant()
    Friend Event OKPrecedent()

#End Region


End Class
