' Shows a map's width and height scaled by a typed ratio, and closes with OK only for a positive
' ratio. Once the constructor has filled the boxes and cleared Lock, each ratio edit recomputes X
' and Y from the stored map.
Namespace Formes.Transformations
Public Class Rapport : Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Keeps the ratio handler idle until the map is stored; if no map is given it stays set for
    ''' good.
    ''' </summary>
    Private Lock As Boolean = True
    Private mCarte As Base.MyCartes

    Public Sub New(ByVal Cs As Base.MyCartes)
        ' Cet appel est requis par le concepteur.
        Call InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Cs Is Nothing Then
            Me.mCarte = Cs
            Me.X.Text = Me.mCarte.mWidth.ToString
            Me.Y.Text = Me.mCarte.mHeight.ToString
            Me.Rapp.Text = "1"
            Me.Lock = False
        End If
    End Sub


#Region "Evénements internes"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.IsValide = True Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Rapp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rapp.TextChanged
        If Me.Lock Then Exit Sub

        If Me.IsValide = True Then
            ' Scales from the map's own size, not from the boxes: a width of 200 with ratio 1.5
            ' gives 300.
            Me.X.Text = (Me.mCarte.mWidth * CDbl(Me.Rapp.Text)).ToString
            Me.Y.Text = (Me.mCarte.mHeight * CDbl(Me.Rapp.Text)).ToString
        End If

    End Sub

#End Region

#Region "Méthodes internes"
    Private Function IsValide() As Boolean
        ' AndAlso keeps CDbl away from non-numeric text; zero and negative ratios fail.
        If IsNumeric(Me.Rapp.Text) AndAlso CDbl(Me.Rapp.Text) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
End Namespace
