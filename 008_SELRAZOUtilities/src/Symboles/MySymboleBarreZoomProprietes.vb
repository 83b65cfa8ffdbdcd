' A dialog that edits a zoom symbol bar. On load it copies the bar's position, button size,
' visibility and style, plus the first button's zoom background and value list, into the controls
' and then clears IsLock. After that, each change to those controls is written straight back to
' the bar through Reinitproprietes, so edits show live rather than on OK. The background button
' copies a newly chosen zoom background onto five buttons of the movement bar. The add and remove
' buttons edit the first button's value list and rebuild the list box from it.
Imports Selrazo.Config
Imports Selrazo.Utilities.Symboles
Imports System.Windows.Forms
Imports Selrazo.Data
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Dessin

Namespace Symboles
Public Class MySymboleBarreZoomProprietes

#Region "Variables"

    Dim mCC As IBarreSymboleControl
    Dim mBarre As MySymboleButtonBand
    Dim mDepBarre As MySymboleButtonBand
    ''' <summary>
    ''' Starts True because filling the controls during Load raises their changed events, which
    ''' would otherwise write half-loaded values back to the bar; Load clears it as its last step.
    ''' </summary>
    Private IsLock As Boolean = True

#End Region

#Region "Constructeur"

    Public Sub New(ByVal CC As IBarreSymboleControl, ByVal Barre As MySymboleButtonBand, ByVal DeplacementBarre As MySymboleButtonBand)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        mBarre = Barre
        mDepBarre = DeplacementBarre
        mCC = CC

    End Sub

#End Region

#Region "Initialisation"

    Private Sub MySymboleBarreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        X.Value = mBarre.Location.X
        Y.Value = mBarre.Location.Y

        HB.Value = mBarre.HauteurButton
        Largeur.Value = mBarre.LargeurButton

        IsAffiche.Checked = mBarre.Visible

        StyleBarre.Items.Clear()
        ' The combo is filled with the enum's member names, so the text later read in
        ' Reinitproprietes can be parsed back with Enum.TryParse.
        For Each Value As String In [Enum].GetNames(GetType(MySymboleButtonBand.StyleBarre))
            StyleBarre.Items.Add(Value)
        Next
        StyleBarre.Text = mBarre.Style.ToString

        Button3.IsBack = True
        ' The zoom background and value list are read from the bar's first button, so the bar
        ' needs at least one button here and in the handlers below.
        Dim Symbole As MySymboleButton = mBarre(0)
        Button3.Back = Symbole.mBackZoom.Clone
        ListeValeur.Items.Clear()
        For i As Integer = 0 To Symbole.mValueArray.Count - 1
            ListeValeur.Items.Add(Symbole.mValueArray(i).ToString)
        Next
        IsLock = False
    End Sub


    ''' <summary>
    ''' Applies the controls to the zoom bar at once (place, button height and width, visibility,
    ''' style) and lays it out again. Nothing is applied while IsLock is set.
    ''' </summary>
    Private Sub Reinitproprietes()
        If IsLock Then Exit Sub
        mBarre.Location = New Point(CInt(X.Value), CInt(Y.Value))
        mBarre.HauteurButton = CInt(HB.Value)
        mBarre.LargeurButton = CInt(Largeur.Value)
        mBarre.Visible = IsAffiche.Checked
        ' StyleBarre.Text has to be one of the enum names that Load put in the combo for the parse
        ' to give the chosen style.
        [Enum].TryParse(StyleBarre.Text, mBarre.Style)
        mBarre.ArrangeButton()
    End Sub

    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
        Reinitproprietes()
    End Sub

    Private Sub Orientation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StyleBarre.SelectedIndexChanged
        Reinitproprietes()
    End Sub


    Private Sub HB_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HB.ValueChanged, Largeur.ValueChanged, Y.ValueChanged, X.ValueChanged
        Reinitproprietes()
    End Sub

#End Region

#Region "Style"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only closes the dialog; every edit has already been applied to the bar, and nothing is
        ' rolled back.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Symbole As MySymboleButton = mBarre(0)
        ' Copies happen only when SetBackgroundSimple returns True; each target gets its own Clone
        ' call, and Button3 is invalidated so its preview redraws.
        Dim Res As Boolean = Symbole.mBackZoom.SetBackgroundSimple
        If Res Then
            ' The first item of the movement bar must hold at least five buttons, indexes 0 to 4.
            mDepBarre(0)(0).Back = Symbole.mBackZoom.Clone
            mDepBarre(0)(1).Back = Symbole.mBackZoom.Clone
            mDepBarre(0)(2).Back = Symbole.mBackZoom.Clone
            mDepBarre(0)(3).Back = Symbole.mBackZoom.Clone
            mDepBarre(0)(4).Back = Symbole.mBackZoom.Clone
            Button3.Back = Symbole.mBackZoom.Clone
            Button3.Invalidate()
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        If IsNumeric(TVal.Text) Then
            Dim v As Double = CDbl(TVal.Text)
            Dim Symbole As MySymboleButton = mBarre(0)
            ' Duplicates are ignored, and sorting keeps the list ascending: with 1 and 4 stored,
            ' adding 2 gives 1, 2, 4, and the list box is rebuilt in that order.
            If Not Symbole.mValueArray.Contains(v) Then
                Symbole.mValueArray.Add(v)
                Symbole.mValueArray.Sort()
                ListeValeur.Items.Clear()
                For i As Integer = 0 To Symbole.mValueArray.Count - 1
                    ListeValeur.Items.Add(Symbole.mValueArray(i).ToString)
                Next
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If ListeValeur.SelectedIndex > -1 Then
            Dim v As String = ListeValeur.Items(ListeValeur.SelectedIndex).ToString()
            ' The list box shows each value's ToString text, so the selected text is parsed back
            ' to a Double to find the matching stored value before it is removed.
            Dim dv As Double = Double.Parse(v)
            Dim Symbole As MySymboleButton = mBarre(0)
            If Symbole.mValueArray.Contains(dv) Then
                Symbole.mValueArray.Remove(dv)
                ListeValeur.Items.Clear()
                For i As Integer = 0 To Symbole.mValueArray.Count - 1
                    ListeValeur.Items.Add(Symbole.mValueArray(i).ToString)
                Next
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
