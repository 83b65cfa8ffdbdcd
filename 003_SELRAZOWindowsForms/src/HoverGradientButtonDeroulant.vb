' A band button that stands for one or more forms, held in its tooltip list's ListForm, and mForm
' is the form it acts on. A left press decides the behaviour: with several forms it toggles a
' floating list, and choosing an entry there stores that form in mForm, hides the list and brings
' the form to the front. With a single form the press sets mDoClick, and the Click that follows
' selects the button, brings mForm forward and raises Click. Hovering for one second shows an info
' tip carrying mForm's caption near the cursor, and leaving the button hides it. ImageIndex looks
' its image up in the parent band's ImageList.
Imports System.ComponentModel
Imports System.ComponentModel.Design


<DefaultEvent("Click"), Designer(GetType(IDesigner))> _
<DefaultProperty("Text"), DesignTimeVisible(True)> _
Public Class HoverGradientButtonDeroulant
    Inherits HoverGradientButton

    Public Enum TypeDeFenetre
        PGM
        Carte
        Donnees
        Dessin
        FondDeCarte
        Journal
        Graphique
        Projet
        BaseDeDonnees
        BaseDeDonneesData
        TraceGPS
    End Enum

    Public mFenetre As TypeDeFenetre = TypeDeFenetre.Carte

    Public mForm As Form
    Public mToolTip As MyListFormToolTip
    Public InfoTip As MyPBoxToolTip


    ''' <summary>
    ''' The info tip uses the system tooltip colours and a 7-point font. The list's Click handler is
    ''' wired here, so a choice made in the list reaches ItemClick.
    ''' </summary>
    Public Sub New(ParentForme As Form)
        InfoTip = New MyPBoxToolTip

        mToolTip = New MyListFormToolTip
        InfoTip = New MyPBoxToolTip
        InfoTip.BorderColor = Color.Black

        InfoTip.BackColor1 = SystemColors.Info
        InfoTip.BackColor2 = SystemColors.Info
        InfoTip.TextColor = SystemColors.InfoText
        InfoTip.Font = New Font(InfoTip.Font.FontFamily, 7, FontStyle.Regular)
        AddHandler mToolTip.Click, AddressOf ItemClick

        ' The hover timer is created disabled and runs only between MouseEnter and MouseLeave.
        mTimer = New Timer
        mTimer.Interval = 1000
        mTimer.Start()
        mTimer.Enabled = False
        mToolTip.Visible = False
        InfoTip.Visible = False

    End Sub
    ''' <summary>
    ''' The whole parent repaints with its children, so the previously selected button redraws as
    ''' well.
    ''' </summary>
    Private Sub ItemClick(F As Form)
        mForm = F
        Parent.Invalidate(True)
        mToolTip.Visible = False
        F.BringToFront()
    End Sub

    ''' <summary>
    ''' Characters are dropped one at a time until the measured width plus 5 fits within Width, and
    ''' " ..." is appended only if something was removed.
    ''' </summary>
    Private Function GetShortText(g As Graphics, ByVal Text As String, F As Font, Width As Integer) As String
        Dim i As Integer
        Dim s1 As New SizeF

        s1 = g.MeasureString(Text, F)
        i = 0
        Do While s1.Width + 5 > Width
            Text = Text.Substring(0, Text.Length - 1)
            s1 = g.MeasureString(Text, F)
            i = i + 1
        Loop
        If i > 0 Then Text = Text & " ..."
        Return Text
    End Function


    Public Event Click(Sender As Object, e As EventArgs)

    ''' <summary>
    ''' Windows Forms raises MouseDown before Click, so mDoClick has already been set here. With a
    ''' single form, mForm must already be assigned.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If mToolTip.ListForm.Count = 1 Then
            Selected = True

            Parent.Invalidate(True)
            mForm.BringToFront()
        End If
        MyBase.OnClick(e)
        If mDoClick Then RaiseEvent Click(Me, e)
    End Sub


    Private Sub HoverGradientButton_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If mToolTip.ListForm.Count > 1 Then
            mDoClick = False
            AfficheToolTip()
        Else
            CacheToolTip()
            mDoClick = True
            Invalidate()
        End If
    End Sub

    Private Sub AfficheToolTip()
        If Not mToolTip.Visible Then
            ' The Left and Top values of the button, its parent and its grandparent are summed,
            ' which places the list relative to the grandparent's container. This requires two
            ' levels of parents. The list is drawn above the button, shifted down by 50.
            mToolTip.Left = Left + Parent.Left + Parent.Parent.Left
            mToolTip.Top = Top - mToolTip.Height + Parent.Top + Parent.Parent.Top + 50
            mToolTip.affichageFlottant()
        Else
            CacheToolTip()
        End If
    End Sub

    Private Sub CacheToolTip()
        mToolTip.Visible = False
    End Sub
    Private Sub HoverGradientButtonDeroulant_MouseEnter(sender As System.Object, e As System.EventArgs) Handles MyBase.MouseEnter
        mTimer.Start()
    End Sub
    Private Sub HoverGradientButtonDeroulant_MouseLeave(sender As System.Object, e As System.EventArgs) Handles MyBase.MouseLeave
        mTimer.Enabled = False
        InfoTip.Visible = False
    End Sub

    'TOOL TIP
    Private WithEvents mTimer As Timer
    Private mTimerValue As Integer

    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles mTimer.Tick
        ' Checking visibility means the tip is shown once per hover rather than on every
        ' one-second tick. mForm must be set before this runs.
        If mTimer.Enabled = True AndAlso InfoTip.Visible = False Then

            InfoTip.Left = Cursor.Position.X
            InfoTip.Top = Cursor.Position.Y + 20
            InfoTip.Text = mForm.Text
            InfoTip.AffichageFlottant()

        End If

    End Sub

    <DefaultValue(GetType(Integer), "-1")> _
    Public Overrides Property ImageIndex() As Integer
        Get
            Return mImageIndex
        End Get
        Set(value As Integer)
            mImageIndex = value
            If value > -1 Then
                ' The parent must be a HoverButtonBandDeroulant, or Nothing. An index outside the
                ' list, or one below 0, stores the value but leaves Image unchanged.
                Dim Bar As HoverButtonBandDeroulant = DirectCast(Parent, HoverButtonBandDeroulant)
                If Bar IsNot Nothing AndAlso Bar.ImageList IsNot Nothing Then
                    If value < Bar.ImageList.Images.Count Then
                        Me.Image = Bar.ImageList.Images(value)
                    End If
                End If
            End If

            Invalidate()
        End Set
    End Property


End Class
