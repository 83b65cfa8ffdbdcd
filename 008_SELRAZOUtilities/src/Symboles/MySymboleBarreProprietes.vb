' A properties dialog for one symbol button band. The first constructor creates a new custom band
' and adds it to the control's band list, and the second edits a band that is passed in. On load
' the dialog copies the band's values into its editors and fills both combo boxes with enum names.
' After that, any edit writes every value back to the band at once and lays its buttons out again.
' The other buttons open a viewer of the band's buttons or edit its background and text.
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Namespace Symboles
Public Class MySymboleBarreProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCC As Selrazo.Utilities.Symboles.IBarreSymboleControl
    Private mBarre As MySymboleButtonBand
    ''' <summary>
    ''' Starts True so that the change events raised while Load fills the editors do not write
    ''' half-set values back to the band; Load clears it last.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New(CC As IBarreSymboleControl)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()
        If CC IsNot Nothing Then
            mBarre = New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Personalisée, CC)
            mCC = CC
            ' The new band joins the control's list here, before the user confirms anything.
            mCC.SymbolesButtonBandXml.Add(mBarre)
        End If

        'Ajoutez tous les composants d'initialisation après l'appel de InitializeComponent()

    End Sub

    ''' <summary>
    ''' The given band is not added to any list here; edits apply to it directly.
    ''' </summary>
    Public Sub New(CC As IBarreSymboleControl, Barre As MySymboleButtonBand)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()
        mBarre = Barre
        mCC = CC
        'Ajoutez tous les composants d'initialisation après l'appel de InitializeComponent()

    End Sub

    Private Sub MySymboleBarreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Titre.Text = mBarre.Text
        X.Value = mBarre.Location.X
        Y.Value = mBarre.Location.Y
        MargeX.Value = mBarre.MargeXButton
        MargeY.Value = mBarre.MargeYButton
        HB.Value = mBarre.HauteurButton
        IsAffiche.Checked = mBarre.Visible
        Orientation.Items.Clear()
        Dim MyMembers As String()
        Dim Membre As String
        Dim I As Integer

        ' Names come from the enum itself, so each item is text that Reinitproprietes can parse
        ' back; the current value is then shown by setting Text to its name.
        MyMembers = System.Enum.GetNames(GetType(MySymboleButtonBand.OrientationBarre))

        For I = 0 To MyMembers.Length - 1
            Membre = MyMembers(I)
            Orientation.Items.Add(Membre)
        Next I

        Orientation.Text = mBarre.Orientation.ToString

        StyleBarre.Items.Clear()
        Dim MyMembers1 As String()
        Dim Membre1 As String
        Dim I1 As Integer

        MyMembers1 = System.Enum.GetNames(GetType(MySymboleButtonBand.StyleBarre))

        For I1 = 0 To MyMembers1.Length - 1
            Membre1 = MyMembers1(I1)
            StyleBarre.Items.Add(Membre1)
        Next I1

        StyleBarre.Text = mBarre.Style.ToString
        Button3.IsBack = True
        Button3.Back = mBarre.mBack.Clone
        ' From here on, every change handler applies the editors to the band.
        IsLock = False
    End Sub

    ''' <summary>
    ''' Applies the controls to the bar at once (title, place, margins, button height, visibility,
    ''' orientation, style) and lays its buttons out again. Nothing is applied while IsLock is set.
    ''' </summary>
    Private Sub Reinitproprietes()
        If IsLock Then Exit Sub
        mBarre.Text = Titre.Text
        mBarre.Location = New Point(CInt(X.Value), CInt(Y.Value))
        mBarre.MargeXButton = CInt(MargeX.Value)
        mBarre.MargeYButton = CInt(MargeY.Value)
        mBarre.HauteurButton = CInt(HB.Value)
        mBarre.Visible = IsAffiche.Checked
        ' The band's properties are passed ByRef, so VB reads each one into a temporary and writes
        ' the parsed result back after the call.
        [Enum].TryParse(Orientation.Text, mBarre.Orientation)
        [Enum].TryParse(StyleBarre.Text, mBarre.Style)
        mBarre.ArrangeButton()
    End Sub

    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
        Me.Reinitproprietes()
    End Sub

    ''' <summary>
    ''' One handler serves both combo boxes, since Reinitproprietes rewrites all values anyway.
    ''' </summary>
    Private Sub Orientation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Orientation.SelectedIndexChanged, StyleBarre.SelectedIndexChanged
        Me.Reinitproprietes()
    End Sub

    Private Sub Titre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Titre.TextChanged
        Me.Reinitproprietes()
    End Sub

    ''' <summary>
    ''' The five numeric editors share this handler for the same reason.
    ''' </summary>
    Private Sub HB_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HB.ValueChanged, X.ValueChanged, Y.ValueChanged, MargeX.ValueChanged, MargeY.ValueChanged
        Me.Reinitproprietes()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Values were already applied live, so OK only sets the result that closes the dialog.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim mv As New MySymboleButtonViewer(mBarre)
        mv.ShowDialog()
        mv.Dispose()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The preview is refreshed only when SetBackgroundSimple returns True.
        If mBarre.mBack.SetBackgroundSimple Then
            Button3.Back = mBarre.mBack.Clone
            Button3.Invalidate()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Sample text is set before the text editor opens, and the preview button takes a clone of
        ' the result only when SetProprietes returns True.
        mBarre.mT.MacroTexte = "Texte des listes"
        If mBarre.mT.SetProprietes(False, True) Then
            Button4.IsTexte = True
            Button4.Texte = mBarre.mT.Clone
            Button4.Invalidate()
        End If
    End Sub

End Class
End Namespace
