' Dialog for editing a bullet: a clone of the given MyPuce is shown in the controls, every control
' change is written back into it through ReInitProprietes, and the PApercu panel draws it live.
' The shared Lock flag stops control events from writing half-loaded values back while
' InitProprietes fills the controls. Bullets can also be loaded from, saved to or deleted from the
' MyPuces.Instance registry by name, and OK or Cancel just sets DialogResult so the caller reads
' mPuce afterwards.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Namespace Formes.Proprietes
Public Class Puces
    ''' <summary>
    ''' While True, ReInitProprietes ignores control events, so programmatic updates of the controls
    ''' do not overwrite the bullet.
    ''' </summary>
    Public Lock As Boolean = False
#Region "Initialisation"

    ''' <summary>
    ''' Works on a clone of the given bullet; with Nothing, mPuce stays empty until Puces_Load
    ''' creates a default one.
    ''' </summary>
    Public Sub New(ByVal mR As MyPuce)
        MyBase.New()
        InitializeComponent()
        If Not mR Is Nothing Then _
        mPuce = CType(mR.Clone(), MyPuce)
    End Sub 'New

#End Region
    Public mPuce As MyPuce

    Private Sub P1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles P1.Click
        Dim B As Button = CType(sender, Button)
        Dim Dlg As New Cyotek.Windows.Forms.ColorPickerDialog
        ' The picker starts from the colour currently shown on the button; the chosen colour
        ' becomes both the interior colour and the border colour.
        Dlg.Color = B.Back.Background.Col1
        If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            B.BackColor = Dlg.Color
            mPuce.Back.Interieur.Col1 = P1.BackColor
            mPuce.Back.Bord.Color1 = P1.BackColor
            ReInitProprietes()
        End If
        Dlg.Dispose()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Largeur.ValueChanged, Hauteur.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles LPuce.SelectedIndexChanged
        ReInitProprietes()
    End Sub


    ''' <summary>
    ''' Rebuilds the bullet from the controls, then refreshes the colour button and the preview.
    ''' </summary>
    Public Sub ReInitProprietes()
        If Lock Then Exit Sub
        If mPuce Is Nothing Then Exit Sub
        ' Gestion des boutons
        ' -------------------------------------------------------
        mPuce.Bounds = New Rectangle( _
             Convert.ToInt32(Decimal.Divide(-(Largeur.Value), 2)), _
             Convert.ToInt32(Decimal.Divide(-(Hauteur.Value), 2)), _
             Convert.ToInt32(Largeur.Value), _
             Convert.ToInt32(Hauteur.Value) _
        )
        mPuce.IsSymbol = IsSymbole.Checked
        Try
            ' If the combo text is not a TypeDePuce member name, the exception is swallowed and
            ' the previous type is kept.
            mPuce.Puce = DirectCast(System.Enum.Parse( _
                GetType(MyPuce.TypeDePuce), LPuce.Text), _
            MyPuce.TypeDePuce)
        Catch ex As Exception
        End Try

        InvalidateBoutons()
        ' Gestion de l'apercu
        ' -------------------------------------------------------
        PApercu.Invalidate()
    End Sub

    Private Sub InvalidateBoutons()
        Dim B As MyBackground
        ' Gestion des boutons sur l'interface
        ' 1 ) Background
        B = New MyBackground(False)
        B.Interieur.Col1 = mPuce.Back.Interieur.Col1
        B.Interieur.IsBack = mPuce.Back.Interieur.IsBack
        P1.Back = B
        P1.IsBack = True
        P1.Invalidate()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles PApercu.Paint
        If mPuce Is Nothing Then Exit Sub
        ' Draws at the panel centre, which together with the origin-centred bounds shows the
        ' bullet centred; width 101 gives 101 / 2 = 50.5, rounded to 50.
        Dim x As Integer = CType(PApercu.Width / 2, Integer)
        Dim y As Integer = CType(PApercu.Height / 2, Integer)
        mPuce.Draw(e.Graphics, x, y)
    End Sub

    Private Sub Puces_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Dim Nom As String
        Dim S() As String
        If mPuce Is Nothing Then mPuce = New MyPuce
        ' Stays True until InitProprietes finishes, so the combo and spin boxes filled below do
        ' not trigger writes.
        Lock = True
        ' BACKGROUND
        P1.IsBack = True
        P1.Back = CType(mPuce.Back.Clone(), MyBackground)
        ' Gestion du nom 
        ' -------------------------------------------------------
        If Not mPuce.IsNamed Then mPuce.Nom = ""
        InitListePuce(mPuce.Nom)
        LPuce.Items.Clear()
        ' Combo
        S = [Enum].GetNames(GetType(MyPuce.TypeDePuce))
        For Each Nom In S
            LPuce.Items.Add(Nom)
        Next
        InitProprietes()
    End Sub
    Public Sub InitProprietes()
        Lock = True
        LPuce.Text = mPuce.Puce.ToString
        IsSymbole.Checked = mPuce.IsSymbol
        Largeur.Value = CType(mPuce.Bounds.Width, Decimal)
        Hauteur.Value = CType(mPuce.Bounds.Height, Decimal)
        Lock = False
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button2.Click
        ' The background is only replaced and redrawn when SetBackgroundSimple reports True.
        If mPuce.Back.SetBackgroundSimple Then
            Button2.IsBack = True
            Button2.Back = CType(mPuce.Back.Clone(), MyBackground)
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button4.Click
        ' Deletes the named entry after a yes/no confirmation, then rebuilds the list of saved
        ' bullets.
        If MyPuces.Instance.ContainsKey(NomFic.Text) Then
            If LANGMESSAGES.GetOuiNon("Utilities.10", "PUCE", NomFic.Text) = System.Windows.Forms.DialogResult.Yes Then
                If MyPuces.Instance.Remove(NomFic.Text) Then
                    InitListePuce(NomFic.Text)
                End If
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button3.Click
        Dim D As New OpenFile
        D.Filter = LANGMESSAGES.GetStringByNumber("Filtre.14")
        If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Replaces the symbol with one built from the chosen file.
            mPuce.Symbol = New MySymbole(D.FileName)
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub IsSymbole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSymbole.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Button5.Click
        ' The name is captured before saving so the refreshed list can select it.
        Dim s As String = NomFic.Text
        If SaveXML() Then
            InitListePuce(s)
        End If
    End Sub
    Private Function SaveXML() As Boolean
        ' An empty name only shows a warning, and nothing is stored.
        If NomFic.Text = "" Then
            LANGMESSAGES.GetAvertissement("Utilities.6")
            Return False
        End If
        MyPuces.Instance.Add(NomFic.Text, mPuce)
        Return True
    End Function
    Public Sub InitListePuce(ByVal Defaut As String)
        Dim MyLList As List(Of String) = MyPuces.Instance.ToStrings()
        Dim MyLImage As List(Of Bitmap) = MyPuces.Instance.Images
        ' Passes the saved names, their images and the entry to select to the list control.
        SchCoul.Initialize(MyLList, MyLImage, Defaut)
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles SchCoul.SelectedIndexChanged
        ' Copies the properties of the selected saved bullet into mPuce, keeps that bullet's name,
        ' and reloads the controls under Lock.
        Dim X As MyPuce = CType(MyPuces.Instance(SchCoul.Text), MyPuce)
        If X Is Nothing Then Exit Sub
        mPuce.GetProprietesFromOpen(X)
        mPuce.Nom = X.Nom
        NomFic.Text = SchCoul.Text
        Lock = True
        InitProprietes()
        Lock = False
        PApercu.Invalidate()
    End Sub

End Class
End Namespace
