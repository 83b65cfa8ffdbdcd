' Edits a copy of a parallels setting in a dialog. Load fills the controls from the copy and then
' unlocks them, so later changes to any control write every value back to the copy. OK and Cancel
' only set the dialog result, and the caller reads mParalleles.
Namespace Formes.Transformations
Public Class Paralleles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mParalleles As Couches.Geo.MyParalleles
    ''' <summary>
    ''' Starts as True so that change events raised while Load fills the controls do not write
    ''' half-loaded values back.
    ''' </summary>
    Dim IsLock As Boolean = True
    Public Sub New(ByVal Paralleles As Couches.Geo.MyParalleles)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If Paralleles IsNot Nothing Then mParalleles = Paralleles.Clone

    End Sub


    Private Sub MyGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MP.Value = mParalleles.Pas
        MO.Value = mParalleles.Min
        MEst.Value = mParalleles.Max
        Datum_WGS84.Checked = mParalleles.IsWGS84
        IsMeridiens.Checked = mParalleles.IsAffiche

        IsLock = False
    End Sub
    Private Sub Reinitproprietes()
        If Not IsLock Then
            ' Any single change copies all five control values, so the copy always matches the
            ' whole form.
            mParalleles.Pas = MP.Value
            mParalleles.Min = MO.Value
            mParalleles.Max = MEst.Value
            mParalleles.IsAffiche = IsMeridiens.Checked
            mParalleles.IsWGS84 = Datum_WGS84.Checked
        End If
    End Sub


    Private Sub LN_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MP.ValueChanged, MEst.ValueChanged, MO.ValueChanged
        Reinitproprietes()

    End Sub

    Private Sub Datum_WGS84_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Datum_WGS84.CheckedChanged
        Reinitproprietes()
    End Sub

    Private Sub IsMeridiens_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsMeridiens.CheckedChanged
        Reinitproprietes()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' This acts on the copy's border straight away, whatever the value of IsLock.
        mParalleles.Bord.SetBordureSimple()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes a dialog shown modally.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
