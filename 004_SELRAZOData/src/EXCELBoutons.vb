' A wizard-style button bar control. The host sets the write-only State at each step to choose one
' of six layouts. Each layout shows or hides the Suivant, Precedent, Fin, Genere and Syntaxe
' buttons and enables or greys them. Each button click is turned into a parameterless event for
' the host to handle. Fermer is never changed by State.
Imports Selrazo.Config
Imports Selrazo.Windows

Public Class EXCELBoutons
    Inherits UserControl

    ''' <summary>
    ''' In each name, OK means the named button is enabled and KO means it is greyed. A button that
    ''' is not named is hidden.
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
    ''' There is no getter, so the host must track the current step itself. Example:
    ''' SuivantKOPrecedentOK shows both arrows, enables Precedent, greys Suivant and hides Fin,
    ''' Genere and Syntaxe. A hidden button keeps whatever Enabled state it had before.
    ''' </summary>
    Friend WriteOnly Property State() As TypeDeBarre
        Set(value As TypeDeBarre)
            Select Case value
                ' This is the last step before the work is complete: Fin is visible but greyed,
                ' and Genere and Syntaxe stay hidden.
                Case TypeDeBarre.PrecedentOKFinKO
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True
                    Genere.Visible = False
                    Syntaxe.Visible = False
                    AutorisePrecedent()
                    InterditFin()
                ' This is the only layout that enables Fin and the only one that shows Genere and
                ' Syntaxe.
                Case TypeDeBarre.PrecedentOKFinOK
                    Suivant.Visible = False
                    Precedent.Visible = True
                    Fin.Visible = True
                    Genere.Visible = True
                    Syntaxe.Visible = True
                    AutorisePrecedent()
                    AutoriseFin()
                Case TypeDeBarre.SuivantKOPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    Genere.Visible = False
                    Syntaxe.Visible = False
                    InterditPrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantKOPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    Genere.Visible = False
                    Syntaxe.Visible = False
                    AutorisePrecedent()
                    InterditSuivant()
                Case TypeDeBarre.SuivantOKPrecedentOK
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    Genere.Visible = False
                    Syntaxe.Visible = False
                    AutorisePrecedent()
                    AutoriseSuivant()
                Case TypeDeBarre.SuivantOKPrecedentKO
                    Suivant.Visible = True
                    Precedent.Visible = True
                    Fin.Visible = False
                    Genere.Visible = False
                    Syntaxe.Visible = False
                    AutoriseSuivant()
                    InterditPrecedent()
            End Select
        End Set
    End Property
    ''' <summary>
    ''' ForeColor and Enabled are changed together so a disabled button's text looks grey. The
    ''' matching Autorise method restores ControlText.
    ''' </summary>
    Private Sub InterditSuivant()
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

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' This assignment is accepted only because SupportsTransparentBackColor was set just
        ' before. Without that style, a control rejects a transparent back colour with an
        ' exception.
        BackColor = Color.Transparent
    End Sub

    Friend Event OKFermer()
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        RaiseEvent OKFermer()
    End Sub
    Friend Event OKFin()
    Private Sub Fin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fin.Click
        RaiseEvent OKFin()
    End Sub
    Friend Event OKSuivant()
    Private Sub Suivant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Suivant.Click
        RaiseEvent OKSuivant()
    End Sub
    Friend Event OKPrecedent()
    Private Sub Precedent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Precedent.Click
        RaiseEvent OKPrecedent()
    End Sub

    ''' <summary>
    ''' Syntaxe raises this event, and the State setter shows Syntaxe only in the PrecedentOKFinOK
    ''' layout.
    ''' </summary>
    Friend Event ViewSyntaxe()

    Private Sub Syntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.Click
        RaiseEvent ViewSyntaxe()
    End Sub
End Class
