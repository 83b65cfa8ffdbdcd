' Edits a tooltip style in a dialog. The constructor fills mBulle from the given MyInfoBulle. Load
' then puts mBulle's font, macro text, three colours and opacity into the controls. After that,
' each control change writes all six values back into mBulle. The Lock flag keeps this write-back
' off until Load has finished filling the controls.
Imports SELRAZO.Carte.Base.MyCarte

Namespace Formes.Proprietes
Public Class DefInfosBulles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public mBulle As New SELRAZO.Carte.Base.MyCarte.MyInfoBulle

    Sub New(ByVal B As SELRAZO.Carte.Base.MyCarte.MyInfoBulle)
        MyBase.New()
        InitializeComponent()
        mBulle.GetProprieteFrom(B)
    End Sub
    ''' <summary>
    ''' Starts True so the TextChanged and ValueChanged events raised while Initialise fills Libelle
    ''' and Opac do not copy half-filled controls back into mBulle; Load clears it afterwards.
    ''' </summary>
    Private Lock As Boolean = True
    Private Sub DefLegende_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Aide.Text = "Vous pouvez saisir un format de légende en utilisant des macros variables." & _
        "Pour cela, vous devez utiliser le &. Par exemple, pour faire référence au minimum de la classe, vous pouvez tapez &min (en minuscules)." & _
        " Voici la liste des macros variables disponibles :" & vbCrLf & vbCrLf & _
        "id, gr, valeur, categorie, zone, vsup&i, libvsup&i, min, max, qmin, qmax, variance, std, moyenne, n, libelle, q#pct (ou 0<pct<100)" & vbCrLf & vbCrLf & _
        "Il est aussi possible d'appliquer un format aux valeurs numériques en tapant le texte suivant: " & vbCrLf & _
        "%FORMAT(&min,0). Voici une liste non exhaustive des formats disponibles: 0, 0.00, # ##0.00, 0.0%"
        Me.Initialise()
        Me.Lock = False
    End Sub
    Private Sub Initialise()
        Me.FD.Font = Me.mBulle.F
        Me.Libelle.Text = Me.mBulle.MacroTexte
        Me.P.BackColor = Me.mBulle.ColText
        Me.PBack.BackColor = Me.mBulle.ColBack
        Me.PBord.BackColor = Me.mBulle.ColBord
        Me.Opac.Value = Me.mBulle.Opacite
    End Sub
    ''' <summary>
    ''' Copies all six control values into mBulle at once, so any single change re-syncs every
    ''' field; does nothing while Lock is set.
    ''' </summary>
    Sub ReInitProprietes()
        If Me.Lock Then Exit Sub
        Me.mBulle.F = Me.FD.Font
        Me.mBulle.MacroTexte = Me.Libelle.Text
        Me.mBulle.ColText = Me.P.BackColor
        Me.mBulle.ColBack = Me.PBack.BackColor
        Me.mBulle.ColBord = Me.PBord.BackColor
        Me.mBulle.Opacite = Me.Opac.Value
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.FD.ShowDialog()
        Me.Invalidate(True)
        Me.ReInitProprietes()
    End Sub
    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P.Click, PBack.Click, PBord.Click
        ' One handler serves the text, background and border swatches; sender tells which
        ' PictureBox's colour is edited, and the dialog opens preset to that colour.
        Dim P As PictureBox = DirectCast(sender, PictureBox)
        Me.CDCol.Color = P.BackColor
        Me.CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = Me.CDCol.Color
        Me.ReInitProprietes()
    End Sub
    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub Opac_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opac.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult closes the form when it is shown modally and reports the outcome to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
