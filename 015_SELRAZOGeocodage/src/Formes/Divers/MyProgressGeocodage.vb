' Shows the progress of a MyGeocode run as labels and three bars. Each Info event stores the found
' count, the reject count and the processed fraction, then marshals SetInfos onto the form's
' thread to update the text and invalidate the bars. PBox draws the processed fraction. POK and
' PKO split that fraction into found and rejected shares. FinAnticipee sets DialogResult to OK.
Imports System.Drawing.Drawing2D
Imports Selrazo.Windows.Forms

Namespace Formes.Divers
Public Class MyProgressGeocodage
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to the instance passed to the
    ''' constructor.
    ''' </summary>
    Dim WithEvents mGeo As MyGeocode
    ''' <summary>
    ''' Fractions from 0 to 1, used by the Paint handlers as width ratios of their boxes.
    ''' </summary>
    Dim PctTraitement As Single
    Dim PctOK As Single
    Dim PctKO As Single

    Dim mNTrouve As Integer
    Dim mNRejets As Integer
    Dim mPct As Single

    Public Sub New(ByVal GEO As MyGeocode)
        ' Double buffering with user painting avoids flicker when the bars are invalidated on each
        ' update.
        SetStyle( _
                ControlStyles.AllPaintingInWmPaint _
                Or ControlStyles.UserPaint _
                Or ControlStyles.DoubleBuffer, True)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Insérez le code d'initialisation dans Application.Init
        Me.mGeo = GEO

    End Sub

    Private Sub Geo_Info(ByVal NTrouve As Integer, ByVal NRejets As Integer, ByVal Pct As Single) Handles mGeo.Info
        mNTrouve = NTrouve
        mNRejets = NRejets
        mPct = Pct

        ' Counts are stored before Invoke, which runs SetInfos on the form's thread and waits for
        ' it to finish.
        Dim InvokeDelegate As New SetInfosCallBack(AddressOf SetInfos)
        Me.Invoke(InvokeDelegate)

    End Sub
    Public Delegate Sub SetInfosCallBack()

    'Puis, nous allons suivre le mécanisme indiqué précédemment :
    Private Sub SetInfos()
        ' Guards the division when both counts are zero; PctOK and PctKO then keep their previous
        ' values. Example: 30 found, 10 rejects and mPct 0.5 give 75.0%, PctOK 0.375 and PctKO
        ' 0.125.
        If mNTrouve + mNRejets > 0 Then
            PCT.Text = Format((mNTrouve / (mNTrouve + mNRejets)), "0.0%")
            PctOK = CSng(mNTrouve / (mNTrouve + mNRejets) * mPct)
            PctKO = CSng(mNRejets / (mNTrouve + mNRejets) * mPct)
        End If

        NbOK.Text = mNTrouve.ToString + " Obs. = " + Format(PctOK, "0.0%")
        NbKO.Text = mNRejets.ToString + " Obs. = " + Format(PctKO, "0.0%")
        ' A zero fraction leaves the last processed fraction displayed.
        If mPct > 0 Then
            PctTraitement = mPct
            PCT_TRAITE.Text = Format(PctTraitement, "0.0%")
        End If

        PBox.Invalidate()
        POK.Invalidate()
        PKO.Invalidate()
    End Sub
    Private Sub Geo_FinAnticipee() Handles mGeo.FinAnticipee
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub PBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PBox.Paint

        ' CInt rounds, so a bar under half a pixel is skipped, and no brush is built on an empty
        ' rectangle.
        If CInt(PBox.Width * PctTraitement) > 0 Then
            Dim ClrShadow As Brush
            Dim Rectangle1 As New System.Drawing.Rectangle(0, 0, CInt(PBox.Width * PctTraitement), PBox.Height)
            ClrShadow = New LinearGradientBrush(Rectangle1, Color.Gold, Color.Yellow, LinearGradientMode.Vertical)
            ' Gradient peaks at 30% of the height.
            CType(ClrShadow, LinearGradientBrush).SetSigmaBellShape(0.3, 0.7)
            e.Graphics.FillRectangle(ClrShadow, Rectangle1)
            ClrShadow.Dispose()
        End If
    End Sub
    Private Sub POK_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles POK.Paint
        ' Same drawing as PBox; the POK and PKO widths together equal the processed share.
        If CInt(POK.Width * PctOK) > 0 Then
            Dim ClrShadow As Brush
            Dim Rectangle1 As New System.Drawing.Rectangle(0, 0, CInt(POK.Width * PctOK), POK.Height)
            ClrShadow = New LinearGradientBrush(Rectangle1, Color.Green, Color.LightGreen, LinearGradientMode.Vertical)
            CType(ClrShadow, LinearGradientBrush).SetSigmaBellShape(0.3, 0.7)
            e.Graphics.FillRectangle(ClrShadow, Rectangle1)
            ClrShadow.Dispose()
        End If
    End Sub
    Private Sub PKO_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PKO.Paint
        If CInt(PKO.Width * PctKO) > 0 Then
            Dim ClrShadow As Brush
            Dim Rectangle1 As New System.Drawing.Rectangle(0, 0, CInt(PKO.Width * PctKO), PKO.Height)
            ClrShadow = New LinearGradientBrush(Rectangle1, Color.Red, Color.Salmon, LinearGradientMode.Vertical)
            CType(ClrShadow, LinearGradientBrush).SetSigmaBellShape(0.3, 0.7)
            e.Graphics.FillRectangle(ClrShadow, Rectangle1)
            ClrShadow.Dispose()
        End If
    End Sub
End Class
End Namespace
