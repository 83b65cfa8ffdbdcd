' A dialog for editing a user trace. The constructor stores a clone of the supplied trace. Load
' fills the controls from that clone and then clears IsLock. From then on, each control's change
' handler writes its value back into mUser. The two buttons only set DialogResult.
Namespace Formes.Dessin.Traces
''' <summary>
''' Classe utilisée pour la gestion de traces utilisateurs (déplacement, activité, informations contextuelles ...).
''' </summary>
Public Class UserTrace
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Instance de la trace utilisateur.
    ''' </summary>
    Friend mUser As Selrazo.Carte.Couches.Traces.MyTraceUser
    ''' <summary>
    ''' Crée une nouvelle instance de la classe UserTrace à partir d'une copie de la trace utilisateur fournie.
    ''' </summary>
    Public Sub New(ByVal User As Couches.Traces.MyTraceUser)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not User Is Nothing Then
            mUser = User.Clone
        End If
    End Sub

    Private Sub ActivationTrace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Activite.Items.Clear()
        ' With no trace, IsLock stays True, so none of the handlers below ever dereference the
        ' empty mUser.
        If Me.mUser Is Nothing Then Exit Sub
        ' The list holds the enum names, so the Text set just below matches an item and the
        ' Enum.TryParse in the selection handler can read it back.
        For Each a As String In [Enum].GetNames(GetType(Couches.Traces.TypeActiviteEnum))
            Me.Activite.Items.Add(a)
        Next
        Me.Activite.Text = Me.mUser.mActivite.ToString
        Me.Nom.Text = Me.mUser.mUser
        Me.Libelle.Text = Me.mUser.mLibelle
        Me.Observation.Text = Me.mUser.mObservation
        Me.Taille.Text = Me.mUser.mTaille
        Me.Poids.Text = Me.mUser.mPoids
        Me.DatePicker.Value = Me.mUser.mDate
        IsLock = False
    End Sub
    ''' <summary>
    ''' This starts True because filling the controls in Load raises their change events. For
    ''' example, setting Taille.Text first would otherwise re-parse a still-empty Poids and write 0
    ''' into mPoids.
    ''' </summary>
    Dim IsLock As Boolean = True
    Private Sub Poids_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Taille.TextChanged, Poids.TextChanged
        If IsLock Then Exit Sub
        ' Both values are re-parsed whenever either box changes. If parsing fails, TryParse writes
        ' 0; for example, "abc" in Taille sets mTaille to 0.
        Integer.TryParse(Me.Taille.Text, Me.mUser.mTaille)
        Single.TryParse(Me.Poids.Text, Me.mUser.mPoids)
    End Sub

    Private Sub Observation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Observation.TextChanged, Libelle.TextChanged, Nom.TextChanged
        If IsLock Then Exit Sub
        Me.mUser.mObservation = Me.Observation.Text
        Me.mUser.mLibelle = Me.Libelle.Text
        Me.mUser.mUser = Me.Nom.Text
    End Sub

    Private Sub DatePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatePicker.ValueChanged
        If IsLock Then Exit Sub
        Me.mUser.mDate = Me.DatePicker.Value
    End Sub

    Private Sub Activite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Activite.SelectedIndexChanged
        If IsLock Then Exit Sub
        ' The selected item is an enum name, so it parses back to the matching member.
        [Enum].TryParse(Activite.Text, Me.mUser.mActivite)
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' When the form is shown modally, setting DialogResult closes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
