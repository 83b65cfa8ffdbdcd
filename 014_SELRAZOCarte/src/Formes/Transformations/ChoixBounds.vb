' The form shows the map's original bounds and its current bounds side by side, and lets the user
' reset the original bounds either to the current bounds or to four typed values. Init fills the
' labels from mCC.Carte and runs again after each change attempt, so the display follows the map.
' The typed width and height are linked so that their ratio matches the current bounds. IsLock
' stops the two linked handlers from triggering each other, and every change of OrigineBounds asks
' for confirmation first.
Namespace Formes.Transformations

Public Class ChoixBounds
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control whose Carte supplies both rectangles; the constructor sets it once and every
    ''' handler reads it, so it must be set before Load runs.
    ''' </summary>
    Public mCC As Selrazo.Carte.Base.Divers.ICarteControl
    ''' <summary>
    ''' True while one linked text handler writes the other box, so that write is ignored instead of
    ''' recomputing the first box in turn.
    ''' </summary>
    Private IsLock As Boolean = False

    Sub New(ByVal CC As Selrazo.Carte.Base.Divers.ICarteControl)

        ' Cet appel est requis par le designer.
        InitializeComponent()

        mCC = CC

    End Sub

    Private Sub ChoixBounds_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

#Region "Gestion des boutons"

    ''' <summary>
    ''' Reads both rectangles fresh each time, so calling it after an update is what refreshes the
    ''' displayed values.
    ''' </summary>
    Private Sub Init()
        Dim Boundsori As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.Carte.OrigineBounds
        Dim BoundsAct As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.Carte.Bounds

        'Remplissage des labels
        XOri.Text = Format(Boundsori.X, "# ##0.00")
        YOri.Text = Format(Boundsori.Y, "# ##0.00")
        LOri.Text = Format(Boundsori.Width, "# ##0.00")
        HOri.Text = Format(Boundsori.Height, "# ##0.00")

        XAct.Text = Format(BoundsAct.X, "# ##0.00")
        YAct.Text = Format(BoundsAct.Y, "# ##0.00")
        LAct.Text = Format(BoundsAct.Width, "# ##0.00")
        HAct.Text = Format(BoundsAct.Height, "# ##0.00")

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim rep As DialogResult = MsgBox("Le changement de ces paramètres peut changer le géoréférencement de vos données, voulez-vous continuer ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Avertissement"))
        ' Only a Yes answer changes the bounds; a No still goes on to Init, which leaves the
        ' labels showing the same values.
        If rep = System.Windows.Forms.DialogResult.OK Or rep = System.Windows.Forms.DialogResult.Yes Then
            ' Copies the current view rectangle as the new origin.
            mCC.Carte.OrigineBounds = mCC.Carte.Bounds
        End If
        Init()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Setting DialogResult closes the form when it is shown modally, without touching the
        ' bounds.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Nothing happens, not even a message, when any field is empty or not numeric.
        If IsValid() Then
            ' The dots are turned into the culture's decimal separator before CDbl, which reads the
            ' current culture, as IsValid does.
            Dim Bounds As New Selrazo.Parseur.GeoProjections.MyRectangleF(CDbl(APPX.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)), CDbl(APPY.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)), CDbl(APPW.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)), CDbl(APPH.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)))
            Dim rep As DialogResult = MsgBox("Le changement de ces paramètres peut changer le géoréférencement de vos données, voulez-vous continuer ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Avertissement"))
            If rep = System.Windows.Forms.DialogResult.OK Or rep = System.Windows.Forms.DialogResult.Yes Then
                mCC.Carte.OrigineBounds = Bounds
            End If
            Init()
        End If
    End Sub

    ''' <summary>
    ''' Checks all four fields with the same dot-to-separator rewrite that Button3_Click uses for
    ''' parsing, so a value that passes here can be converted there.
    ''' </summary>
    Private Function IsValid() As Boolean
        If APPX.Text = "" Then Return False
        If APPY.Text = "" Then Return False
        If APPW.Text = "" Then Return False
        If APPH.Text = "" Then Return False

        If Not IsNumeric(APPX.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then Return False
        If Not IsNumeric(APPY.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then Return False
        If Not IsNumeric(APPW.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then Return False
        If Not IsNumeric(APPH.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then Return False

        Return True

    End Function

    Private Sub APPW_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles APPW.TextChanged
        If IsLock Then Exit Sub
        ' A partial entry such as "-" fails IsNumeric, so the height box is left as it is until
        ' the text is a number.
        If IsNumeric(APPW.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
            IsLock = True

            ' Keeps the current bounds' aspect ratio: with bounds 200 wide and 100 high, typing 50
            ' gives 100 * 50 / 200 = 25 in the height box. This assignment fires APPH_TextChanged,
            ' which returns at once because IsLock is set.
            APPH.Text = mCC.Carte.Bounds.Height * CDbl(APPW.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) / mCC.Carte.Bounds.Width

            IsLock = False
        End If
    End Sub

    Private Sub APPH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles APPH.TextChanged
        If IsLock Then Exit Sub
        If IsNumeric(APPH.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
            IsLock = True

            ' Mirror of the width rule: with the same 200 by 100 bounds, a height of 25 gives a
            ' width of 200 * 25 / 100 = 50.
            APPW.Text = mCC.Carte.Bounds.Width * CDbl(APPH.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) / mCC.Carte.Bounds.Height

            IsLock = False
        End If
    End Sub
#End Region

End Class
End Namespace
