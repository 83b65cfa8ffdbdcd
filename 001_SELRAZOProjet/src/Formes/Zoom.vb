' Dialog that collects zoom settings in one of four modes: a selection, a rectangle of
' coordinates, or a centre point in X/Y or in longitude/latitude with a percent. The constructor
' checks the radio button for the given mode and prefills every box. The radio handlers show the
' panel for the checked mode. Button1 parses the checked mode's boxes into the Friend fields and
' sets OK only when they parse; Fermer sets Cancel.
Option Strict On
Option Explicit On
#Region " Imports... "
Imports System.Drawing.Drawing2D
Imports Selrazo.Windows.Forms
#End Region

Namespace Formes
Public Class Zoom
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region " Declaration des variables... "
    ''' <summary>
    ''' The caller reads these after OK: BoundsZoom is filled only in coordinates mode, PtZoom and
    ''' mPct only in either centre mode, and in selection mode all three keep these starting values
    ''' (empty rectangle, origin, 100).
    ''' </summary>
    Friend BoundsZoom As New RectangleF
    Friend PtZoom As New PointF
    Friend mPct As Integer = 100
#End Region
#Region " Constructeur... "
    Public Sub New(ByVal TypeZoom As Outils.MyOutilZoom.TypeZoom, ByVal B As RectangleF, ByVal Pt As PointF, ByVal Pct As Integer)
        MyBase.New()

        InitializeComponent()

        ' A value outside these four cases leaves the radio buttons as the designer set them.
        Select Case TypeZoom
            Case Outils.MyOutilZoom.TypeZoom.Centre_LL_PCT
                IsSelection.Checked = False
                IsCoordonnees.Checked = False
                IsCentreXY.Checked = False
                IsCentreLL.Checked = True
            Case Outils.MyOutilZoom.TypeZoom.Centre_XY_PCT
                IsSelection.Checked = False
                IsCoordonnees.Checked = False
                IsCentreXY.Checked = True
                IsCentreLL.Checked = False
            Case Outils.MyOutilZoom.TypeZoom.Coordonnees
                IsSelection.Checked = False
                IsCoordonnees.Checked = True
                IsCentreXY.Checked = False
                IsCentreLL.Checked = False
            Case Outils.MyOutilZoom.TypeZoom.Selection
                IsSelection.Checked = True
                IsCoordonnees.Checked = False
                IsCentreXY.Checked = False
                IsCentreLL.Checked = False
        End Select

        ' Every box is filled whatever the mode, so switching mode starts from the caller's
        ' values; the same point and percent prefill both the X/Y and the longitude/latitude
        ' boxes.
        X.Text = B.X.ToString
        Y.Text = B.Y.ToString
        W.Text = B.Width.ToString
        H.Text = B.Height.ToString
        CentreX.Text = Pt.X.ToString
        CentreY.Text = Pt.Y.ToString
        PctXY.Text = Pct.ToString
        CentreLong.Text = Pt.X.ToString
        CentreLat.Text = Pt.Y.ToString
        PctLL.Text = Pct.ToString

    End Sub
#End Region

    ''' <summary>
    ''' Reads the boxes of the checked mode into BoundsZoom, or PtZoom and mPct, as numbers of the
    ''' current culture; False while one of them is not a number.
    ''' </summary>
    Private Function IsValide() As Boolean
        Try
            ' Under a comma-decimal culture "12,5" gives 12.5, while "abc" throws
            ' InvalidCastException and the function returns False.
            If IsCoordonnees.Checked Then BoundsZoom = New RectangleF(CSng(X.Text), CSng(Y.Text), CSng(W.Text), CSng(H.Text))
            If IsCentreXY.Checked Then PtZoom = New PointF(CSng(CentreX.Text), CSng(CentreY.Text)) : mPct = CInt(PctXY.Text)
            ' CInt rounds rather than truncates, so a percent typed as 150.6 under a dot-decimal
            ' culture becomes 151.
            If IsCentreLL.Checked Then PtZoom = New PointF(CSng(CentreLong.Text), CSng(CentreLat.Text)) : mPct = CInt(PctLL.Text)
        Catch ex As InvalidCastException
            Return False
        End Try
        Return True
    End Function
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' On invalid input DialogResult is left unchanged here.
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on unchecking as well as checking, so the visible panel follows
    ''' whichever of these four handlers ran last.
    ''' </summary>
    Private Sub IsCentreLL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsCentreLL.CheckedChanged
        CENTRELL.Visible = True
        CENTREXY.Visible = False
        COORDONNEES.Visible = False
    End Sub
    Private Sub IsCentreXY_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsCentreXY.CheckedChanged
        CENTRELL.Visible = False
        CENTREXY.Visible = True
        COORDONNEES.Visible = False
    End Sub
    Private Sub IsCoordonnees_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsCoordonnees.CheckedChanged
        CENTRELL.Visible = False
        CENTREXY.Visible = False
        COORDONNEES.Visible = True
    End Sub
    ''' <summary>
    ''' Selection mode takes no typed values, so every panel is hidden.
    ''' </summary>
    Private Sub IsSelection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSelection.CheckedChanged
        CENTRELL.Visible = False
        CENTREXY.Visible = False
        COORDONNEES.Visible = False
    End Sub

End Class
End Namespace
