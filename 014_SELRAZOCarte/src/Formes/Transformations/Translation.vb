' Collects an X and Y coordinate pair as text and exposes it as Double properties. OK closes the
' dialog only after both boxes parse as numbers, while Cancel closes it without any check.
Namespace Formes.Transformations
Public Class Translation : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Déclaration des variables"

#End Region

#Region "Constructeurs"
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        Call InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Get converts the box text to Double implicitly, so read it once IsValide has accepted the
    ''' dialog.
    ''' </summary>
    Public Property CoordX() As Double
        Get
            Return Me.X.Text
        End Get
        Set(ByVal Value As Double)
            Me.X.Text = Value.ToString
        End Set
    End Property
    Public Property CoordY() As Double
        Get
            Return Me.Y.Text
        End Get
        Set(ByVal Value As Double)
            Me.Y.Text = Value.ToString
        End Set
    End Property
#End Region

#Region "Evénements internes"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.IsValide = True Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region "Méthodes internes"

    ''' <summary>
    ''' Checks X before Y and stops at the first failure, so only one message shows; with X as abc,
    ''' Y is never examined. Dbl only receives the parsed value and is then discarded.
    ''' </summary>
    Private Function IsValide() As Boolean
        Dim Dbl As Double = 0

        If Not Double.TryParse(Me.X.Text, Dbl) Then
            MsgBox("Vous devez saisir un nombre valide pour la coordonnée X", , "Mauvais format")
            Return False
        End If

        If Not Double.TryParse(Me.Y.Text, Dbl) Then
            MsgBox("Vous devez saisir un nombre valide pour la coordonnée Y", , "Mauvais format")
            Return False
        End If

        Return True
    End Function


#End Region

End Class

End Namespace
