' Provides a dialog that edits a working copy of a MyBord border and shows a live preview of it.
' On load, the combo boxes are filled from enum names and the controls are filled from the border.
' A list of named borders from MyBords.Instance is also loaded. After that, each control change
' goes through ReInitProprietes, which writes every value back into the border and repaints the
' preview. The Lock flag starts True so that filling the controls does not write half-loaded
' values back. Picking a saved border copies its properties in, and saving or deleting edits
' MyBords.Instance by name.
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin

Namespace Formes.Proprietes
Public Class BordReseau

    ''' <summary>
    ''' Working copy that the controls read from and write into.
    ''' </summary>
    Public mBord As MyBord
    ''' <summary>
    ''' While True, ReInitProprietes returns at once, so controls can be set in code without feeding
    ''' back into mBord.
    ''' </summary>
    Private Lock As Boolean = True
    Private AImages As List(Of Bitmap)

    Public Sub New(ByVal B As MyBord)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not (B Is Nothing) Then
            ' Cloning keeps edits off the border the caller passed in.
            mBord = CType(B.Clone, MyBord)
        Else
            mBord = New MyBord
        End If

        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Private Sub Bord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DashStyle.Items.Clear()
        For Each a As String In System.Enum.GetNames(GetType(IBord.TypeBordure))
            DashStyle.Items.Add(a)
        Next

        Pointille.Items.Clear()
        For Each b As String In System.Enum.GetNames(GetType(DashCap))
            Pointille.Items.Add(b)
        Next

        InitProprietes()
        ' An unnamed border gets an empty name before that name is used as the default selection.
        If (mBord.IsNamed = False) Then mBord.Nom = ""
        InitListeBackGround(mBord.Nom)

        Lock = False
    End Sub

    Public Sub InitProprietes()
        P.BackColor = mBord.Color1
        P2.BackColor = mBord.Color2
        Ep1.Value = mBord.DWidth1
        Ep2.Value = mBord.DWidth2
        Esp1.Value = mBord.Espace1
        Esp2.Value = mBord.Espace2
        EspT.Value = mBord.EspaceDot
        LongT.Value = mBord.LongueurDot
        Tension.Value = mBord.Tension
        Opacite.Value = mBord.Opacite
        IsBord.Checked = mBord.IsBord

        'Init du bord classique

        Dim B As New MyBord(False)
        B.Color1 = mBord.Color1
        B.Opacite = mBord.Opacite
        B.IsBord = mBord.IsBord
        ' P gets a clone because B is changed for P2 just below; sharing one object would make P
        ' show Color2.
        P.Bord = B.Clone
        P.Invalidate()
        B.Color1 = mBord.Color2
        P2.Bord = B
        P2.Invalidate()

        Try
            DashStyle.Text = mBord.mType.ToString
            Pointille.Text = mBord.Pointille.ToString
        Catch ex As Exception

        End Try

        ' This also ends the lock set in Bord_Load or SchCoul_SelectedIndexChanged.
        Lock = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P.Click, P2.Click

        Dim BP As Selrazo.Windows.Forms.Button = sender

        Dim frmColors As Cyotek.Windows.Forms.ColorPickerDialog
        frmColors = New Cyotek.Windows.Forms.ColorPickerDialog()
        ' Opacity is stored as 0–100 and turned into an alpha of 0–255, so 50 gives Int(127.5) =
        ' 127.
        frmColors.Color = Color.FromArgb(CInt(Int(BP.Bord.Opacite / 100 * 255)), BP.Bord.Color1)

        If frmColors.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            BP.BackColor = frmColors.Color
            ' Changing Opacite raises its ValueChanged handler, which already runs
            ' ReInitProprietes; BackColor is set first so that run picks up the new colour.
            Opacite.Value = Int(frmColors.Color.A / 255 * 100)
            ReInitProprietes()
            BP.Invalidate()
        End If
        frmColors.Dispose()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ep1.ValueChanged, Ep2.ValueChanged, Esp1.ValueChanged, Esp2.ValueChanged, LongT.ValueChanged, EspT.ValueChanged, Tension.ValueChanged, Opacite.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub DashStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DashStyle.SelectedIndexChanged, Pointille.SelectedIndexChanged

        ReInitProprietes()
    End Sub

    Private Sub IsBord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsBord.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()

        ' Skipped while the form is loading or copying a saved border into the controls.
        If Lock Then Return

        mBord.Color1 = CType(P.BackColor, Color)
        mBord.Color2 = CType(P2.BackColor, Color)
        mBord.DWidth1 = (Ep1.Value)
        mBord.DWidth2 = (Ep2.Value)
        mBord.Espace1 = (Esp1.Value)
        mBord.Espace2 = (Esp2.Value)
        mBord.EspaceDot = (EspT.Value)
        mBord.LongueurDot = (LongT.Value)
        mBord.IsBord = IsBord.Checked
        mBord.Tension = (Tension.Value)
        mBord.Opacite = (Opacite.Value)

        'Init du bord classique

        Dim B As New MyBord(False)
        ' The preview colour carries the alpha taken from the opacity percentage, e.g. 40 gives
        ' 102.
        B.Color1 = Color.FromArgb(Opacite.Value / 100 * 255, mBord.Color1)
        B.Opacite = mBord.Opacite
        B.IsBord = mBord.IsBord
        P.Bord = B
        Dim B2 As New MyBord(False)
        B2.Color1 = Color.FromArgb(Opacite.Value / 100 * 255, mBord.Color2)
        B2.Opacite = mBord.Opacite
        B2.IsBord = mBord.IsBord
        P2.Bord = B2
        ' Enum.Parse throws on empty or unknown combo text; the exception is swallowed, so mType
        ' and Pointille keep their previous values.
        Try
            mBord.mType = CType(System.Enum.Parse(GetType(IBord.TypeBordure), DashStyle.Text), IBord.TypeBordure)
            mBord.Pointille = CType(System.Enum.Parse(GetType(DashCap), Pointille.Text), DashCap)

        Catch ex As Exception

        End Try

        PApercu.Invalidate()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Only an existing name is offered for deletion, and only after the user confirms.
        If MyBords.Instance.ContainsKey(NomFic.Text) Then
            If LANGMESSAGES.GetOuiNon("Utilities.17", "BORD", NomFic.Text) = System.Windows.Forms.DialogResult.Yes Then
                ' The list is rebuilt only if Remove reports success.
                If MyBords.Instance.Remove(NomFic.Text) Then InitListeBackGround(NomFic.Text)
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Defaut As String = NomFic.Text
        ' The list is refreshed only when the save went through, with the saved name as the
        ' default.
        If SaveXML() Then InitListeBackGround(Defaut)
    End Sub

    Private Function SaveXML() As Boolean

        ' An empty name shows a warning and returns False, so nothing is stored.
        If NomFic.Text = "" Then LANGMESSAGES.GetAvertissement("Utilities.13") : Return False
        mBord.Nom = NomFic.Text
        ' A clone is stored so that later edits in this dialog do not change the saved entry.
        MyBords.Instance.Add(NomFic.Text, mBord.Clone)
        Return True
    End Function

    Public Sub InitListeBackGround(ByVal Defaut As String)
        Dim Liste As List(Of String) = MyBords.Instance.ToStrings
        AImages = MyBords.Instance.Images
        SchCoul.Initialize(Liste, AImages, Defaut)
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ' The lookup uses the displayed text; a Nothing result leaves the form unchanged.
        Dim A As MyBord = MyBords.Instance.Item(SchCoul.Text)
        If Not A Is Nothing Then
            mBord.GetProprietesFromBord(A)
            mBord.Nom = A.Nom
            Me.NomFic.Text = SchCoul.Text
            ' Locks the form so the control updates in InitProprietes do not run ReInitProprietes
            ' partway; InitProprietes unlocks it at its end.
            Lock = True
            InitProprietes()
            PApercu.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Preview of the edited border, redrawn after each change.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Draws a horizontal line through the vertical middle with a 10-pixel margin on each side,
        ' e.g. from (10,25) to (190,25) on a 200×50 panel.
        If mBord IsNot Nothing Then mBord.DrawLine(e.Graphics, 10, PApercu.Height / 2, PApercu.Width - 10, PApercu.Height / 2)
    End Sub
End Class
End Namespace
