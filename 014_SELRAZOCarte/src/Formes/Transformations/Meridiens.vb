' A dialog edits a copy of a meridians settings object. The constructor clones the object passed
' in, Load copies its step, min, max, WGS84 and display flags into the controls and then unlocks,
' and after that any change to these controls rewrites all five values into the copy. OK and
' Cancel only set DialogResult.
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches.Geo
Namespace Formes.Transformations
''' <summary>
''' Paramètres de définitions des bordures de carte.
''' </summary>
Public Class Meridiens
    Public mMeridiens As Selrazo.Carte.Couches.Geo.MyMeridiens
    Sub New(ByVal Meridiens As Selrazo.Carte.Couches.Geo.MyMeridiens)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If Meridiens IsNot Nothing Then
            ' The dialog's edits are made on the object returned by Clone, not on the instance
            ' passed in.
            Me.mMeridiens = CType(Meridiens.Clone(), Selrazo.Carte.Couches.Geo.MyMeridiens)
        End If
    End Sub

    ''' <summary>
    ''' Starts True so that change events fired while Load fills the controls do not write anything
    ''' back.
    ''' </summary>
    Private IsLock As Boolean = True
    Private Sub MyGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MP.Value = New Decimal(Me.mMeridiens.Pas)
        Me.MO.Value = New Decimal(Me.mMeridiens.Min)
        Me.MEst.Value = New Decimal(Me.mMeridiens.Max)
        Me.Datum_WGS84.Checked = Me.mMeridiens.IsWGS84
        Me.IsMeridiens.Checked = Me.mMeridiens.IsAffiche
        ' Unlock only after all five controls are filled; otherwise setting MP would write the
        ' not-yet-loaded MO and MEst values into Min and Max.
        Me.IsLock = False
    End Sub

    Private Sub Reinitproprietes()
        If Me.IsLock = True Then Exit Sub
        ' The Decimal control values are narrowed to Single.
        Me.mMeridiens.Pas = CSng(MP.Value)
        Me.mMeridiens.Min = CSng(MO.Value)
        Me.mMeridiens.Max = CSng(MEst.Value)
        mMeridiens.IsAffiche = Me.IsMeridiens.Checked
        mMeridiens.IsWGS84 = Datum_WGS84.Checked
    End Sub

    Private Sub LN_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MO.ValueChanged, MEst.ValueChanged, MP.ValueChanged
        Me.Reinitproprietes()
    End Sub

    Private Sub Datum_WGS84_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Datum_WGS84.CheckedChanged
        Me.Reinitproprietes()
    End Sub

    Private Sub IsMeridiens_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsMeridiens.CheckedChanged
        Me.Reinitproprietes()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Acts directly on the copy's Bord, outside the Reinitproprietes path.
        mMeridiens.Bord.SetBordureSimple()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult on a modal form closes it.
        MyBase.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        MyBase.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
