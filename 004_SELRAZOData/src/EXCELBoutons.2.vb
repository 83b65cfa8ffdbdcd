''' <summary>
''' Turns a row of wizard buttons into a navigation bar whose layout the host picks through State,
''' and relays each button click to the host as a parameterless event. State sets which buttons are
''' visible, then calls the Interdit/Autorise helpers to grey out and disable, or restore, the
''' buttons it shows. Nothing in the class reads state back, so the host must assign State again
''' whenever its current step changes. Fermer is never hidden or disabled here, so OKFermer can
''' always be raised.
''' </summary>
Public Class EXCELBoutons
    Public Sub New()
        InitializeComponent()
        ' The SupportsTransparentBackColor style must be on before BackColor becomes Transparent,
        ' because WinForms rejects a transparent back colour on a control without that style.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub
    ''' <summary>
    ''' In each name, OK means the button is shown and enabled and KO means it is shown but
    ''' disabled; the Fin variants hide Suivant, and the Suivant variants hide Fin.
    ''' </summary>
    Friend Enum TypeDeBarre
        SuivantOKPrecedentOK
        SuivantKOPrecedentOK
        SuivantKOPrecedentKO
        SuivantOKPrecedentKO
        PrecedentOKFinKO
        PrecedentOKFinOK
    End Enum
    ''' <summary>
    ''' Every case sets all five visibilities, then the enabled state of only the two buttons it
    ''' names. A hidden button keeps its old Enabled value until a later state shows it again. There
    ''' is no Case Else, so a value outside the enum leaves the bar unchanged.
    ''' </summary>
    Friend WriteOnly Property State() As TypeDeBarre
        Set(ByVal value As TypeDeBarre)
            Select Case value
                Case TypeDeBarre.PrecedentOKFinKO
                    Me.Suivant.Visible = False
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = True
                    Me.Genere.Visible = False
                    Me.Syntaxe.Visible = False
                    AutorisePrecedent()
                    InterditFin()
                ' PrecedentOKFinOK is the only case that shows Genere and Syntaxe, so ViewSyntaxe
                ' can only follow from this layout.
                Case TypeDeBarre.PrecedentOKFinOK
                    Me.Suivant.Visible = False
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = True
                    Me.Genere.Visible = True
                    Me.Syntaxe.Visible = True
                    AutorisePrecedent()
                    AutoriseFin()
                Case TypeDeBarre.SuivantKOPrecedentKO
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    Me.Syntaxe.Visible = False
                    InterditPrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantKOPrecedentOK
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    Me.Syntaxe.Visible = False
                    AutorisePrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantOKPrecedentOK
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    Me.Syntaxe.Visible = False
                    AutorisePrecedent()
                    AutoriseSuivant()
                Case TypeDeBarre.SuivantOKPrecedentKO
                    Me.Suivant.Visible = True
                    Me.Precedent.Visible = True
                    Me.Fin.Visible = False
                    Me.Genere.Visible = False
                    Me.Syntaxe.Visible = False
                    AutoriseSuivant()
                    InterditPrecedent()
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Each helper sets the grey or normal text colour together with Enabled, so a button looks the
    ''' same as it behaves; a disabled button raises no Click, so its event cannot fire.
    ''' </summary>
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

    Friend Event OKFermer()
    Friend Event OKFin()
    Friend Event OKSuivant()
    Friend Event OKPrecedent()
    Friend Event ViewSyntaxe()

    ''' <summary>
    ''' Each handler raises its event with no arguments, so a subscriber learns which button was
    ''' pressed only from which event fired.
    ''' </summary>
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
    Private Sub Syntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.Click
        RaiseEvent ViewSyntaxe()
    End Sub
End Class
