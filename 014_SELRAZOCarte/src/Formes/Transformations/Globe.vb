' Dialog that edits a copy of a globe layer. The constructor clones the given globe into mGlobe,
' and Load copies its longitude and latitude bounds, datum flag and display flag into the
' controls. After that, every control change writes all of these values back through
' Reinitproprietes. The edited copy stays in the public mGlobe field, and the OK and Cancel
' buttons only set DialogResult.
Namespace Formes.Transformations
Public Class Globe
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle


    Public mGlobe As Selrazo.Carte.Couches.Geo.MyGlobe
    ''' <summary>
    ''' Stays True until Load has filled the controls, so the change events raised while setting
    ''' them do not write half-loaded values back into mGlobe.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New(ByVal Globe As Selrazo.Carte.Couches.Geo.MyGlobe)
        MyBase.New()
        Me.InitializeComponent()
        If Not Globe Is Nothing Then
            ' All later edits go to this clone, not to the argument.
            mGlobe = DirectCast(Globe.Clone, Selrazo.Carte.Couches.Geo.MyGlobe)
        End If
    End Sub
    Private Sub MyGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MO.Value = CDec(mGlobe.MinLon)
        Me.MEst.Value = CDec(mGlobe.MaxLon)
        Me.LNord.Value = CDec(mGlobe.MaxLat)
        Me.LSud.Value = CDec(mGlobe.MinLat)

        Me.Datum_WGS84.Checked = mGlobe.IsWGS84
        Me.Datum_Autre.Checked = Not mGlobe.IsWGS84


        Me.IsGlobe.Checked = mGlobe.IsAffiche

        Me.IsLock = False
    End Sub

    ''' <summary>
    ''' Rewrites all six properties from the controls at once, converting Decimal values to Single,
    ''' so a single change event is enough to bring mGlobe in step.
    ''' </summary>
    Private Sub Reinitproprietes()
        If Me.IsLock = False Then
            Me.mGlobe.MaxLat = CSng(Me.LNord.Value)
            Me.mGlobe.MinLat = CSng(Me.LSud.Value)
            Me.mGlobe.MinLon = CSng(Me.MO.Value)
            Me.mGlobe.MaxLon = CSng(Me.MEst.Value)

            Me.mGlobe.IsAffiche = Me.IsGlobe.Checked
            Me.mGlobe.IsWGS84 = Me.Datum_WGS84.Checked
        End If
    End Sub

    Private Sub LN_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MO.ValueChanged, MEst.ValueChanged, LNord.ValueChanged, LSud.ValueChanged
        Me.Reinitproprietes()
    End Sub


    Private Sub Datum_WGS84_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Datum_WGS84.CheckedChanged
        Me.Reinitproprietes()
    End Sub


    Private Sub IsGlobe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsGlobe.CheckedChanged
        Me.Reinitproprietes()
    End Sub

    ''' <summary>
    ''' Both style buttons act directly on the clone's Back object, regardless of the lock.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.mGlobe.Back.SetBorduresSimple()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.mGlobe.Back.SetBackgroundSimple()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
