' Measures distances on the displayed map in a tool window. Each click is converted to real
' coordinates and appended to the map control's shared DistancePts list. The window shows the
' running total and the distance from the last point to the cursor, both computed by
' MyIntersection.DistanceZ with the map's projection as source and mPDest as output projection.
' The user can change mPDest through a projection dialog, and the pattern chosen in the Format box
' is applied to every figure shown.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base

Namespace Formes.Tools
''' <summary>
''' Outil de mesure de distance sur la carte affichée
''' </summary>
Public Class Distance
    Inherits Selrazo.Carte.Formes.Tools.ToolWindowFactory

    ''' <summary>
    ''' Projection the distances are reported in. It stays Nothing when the map has no projection,
    ''' and then the projection button only shows a message.
    ''' </summary>
    Private mPDest As Selrazo.Parseur.GeoProjections.IProjection

    Public Sub New(ByVal Appliform As System.Windows.Forms.Form, ByVal Cs As Selrazo.Carte.Base.Divers.ICarteControl)
        MyBase.New()
        '
        ' Requis pour la prise en charge du Concepteur Windows Form
        '
        InitializeComponent()

        Key = ToolWindowEnum.Distance
        ' Without a map control the form is still built, but ICarteControl is left unset, so the
        ' measuring methods must not be called on it.
        If Cs Is Nothing Then Exit Sub

        ICarteControl = Cs
        TopMost = True
        Owner = Appliform
        If Not ICarteControl.Carte.Projection Is Nothing Then
            ' The output projection starts from the Clone result of the map projection, so it can
            ' later be replaced without assigning a new projection to the map.
            mPDest = ICarteControl.Carte.Projection.Clone()
            SetProjection()
        End If
    End Sub

#Region "FromDesigner"

        Private Sub ADistance_Load( _
                ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles MyBase.Load
            ' These are patterns handed to Strings.Format; for example 0.00 turns 1234.5 into
            ' 1234.50.
            Format.Items.Add("# ### ##0")
            Format.Items.Add("# ### ##0.0")
            Format.Items.Add("# ### ##0.00")
            Format.Items.Add("# ### ##0.000")
            Format.Items.Add("0")
            Format.Items.Add("0.0")
            Format.Items.Add("0.00")
            Format.Items.Add("0.000")
            '11/08/2014 : oubli du IsLock = False
            IsLock = False
        End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sums DistanceZ over each pair of consecutive points and shows the total in DCum; for points
    ''' A, B, C it adds A to B and B to C. It runs after each add or removal, after a projection
    ''' change and when the format changes.
    ''' </summary>
    Friend Sub CalculCumul()
        ' A total needs at least two points. With zero or one point, DCum is cleared.
        If ICarteControl.DistancePts.Count > 1 Then
            Dim cumul As Double = 0
            Dim d As Double
            Dim res As MyTriPoint
            For i As Integer = 1 To ICarteControl.DistancePts.Count - 1
                Dim tp1 As MyTriPoint = ICarteControl.DistancePts(i - 1)
                Dim tp2 As MyTriPoint = ICarteControl.DistancePts(i)
                d = Base.MyIntersection.DistanceZ(tp1, tp2, ICarteControl.Carte.Projection, mPDest)
                cumul += d
            Next

            If ICarteControl.Carte.Projection Is Nothing Then
                DCum.Text = Strings.Format(cumul, Me.Format.Text)
            Else
                ' The total is passed through a MyTriPoint and only its X is kept before
                ' formatting.
                res = New MyTriPoint(cumul, cumul) 'Format du résultat (mètre => Km)
                cumul = res.X
                DCum.Text = Strings.Format(cumul, Me.Format.Text)
            End If
        Else
            DCum.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Takes the cursor's screen position, shows its real coordinates in X and Y, and shows the
    ''' length of the segment from the last recorded point to the cursor.
    ''' </summary>
    Friend Sub DistanceEnCours(ByVal ptX As Integer, ByVal ptY As Integer)
        Dim lTp As MyTriPoint = ICarteControl.Carte.GetReelCoordonneesFromPTPBox(ptX, ptY)
        X.Text = Strings.Format(lTp.X, Me.Format.Text)
        Y.Text = Strings.Format(lTp.Y, Me.Format.Text)
        If ICarteControl.DistancePts.Count > 0 Then
            Dim d As Double
            Dim TpPrec As MyTriPoint = ICarteControl.DistancePts(ICarteControl.DistancePts.Count - 1)
            d = Base.MyIntersection.DistanceZ(lTp, TpPrec, ICarteControl.Carte.Projection, mPDest)
            If ICarteControl.Carte.Projection Is Nothing Then
                Dist.Text = Strings.Format(d, Me.Format.Text)
            Else
                Dim res As MyTriPoint = New MyTriPoint(d, d) 'Format du résultat (mètre => Km)
                d = res.X
                Dist.Text = Strings.Format(d, Me.Format.Text)
                If Not mPDest Is Nothing Then Unite.Text = MyProjectionFactory.ToStringUnite(mPDest.Unite)
            End If
        Else
            Dist.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Converts the clicked screen point to real coordinates and stores it, then redraws the
    ''' picture so the new segment appears, then refreshes the total.
    ''' </summary>
    Friend Sub AjoutePoint(ByVal ptX As Integer, ByVal ptY As Integer)
        ICarteControl.DistancePts.Add(ICarteControl.Carte.GetReelCoordonneesFromPTPBox(ptX, ptY))
        ICarteControl.Picture.Invalidate()
        CalculCumul()
    End Sub

#End Region

#Region "OnEvent"

    Private Sub Button1_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles Button1.Click
        ' Removes only the last point, undoing one click; with no points nothing happens.
        If ICarteControl.DistancePts.Count > 0 Then
            ICarteControl.DistancePts.RemoveAt(ICarteControl.DistancePts.Count - 1)
            ICarteControl.Picture.Invalidate()
            CalculCumul()
        End If
    End Sub


    Private Sub Format_SelectedIndexChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles Format.SelectedIndexChanged
        ' Only the total is reformatted here; X, Y and Dist pick up the new pattern on the next
        ' cursor move.
        CalculCumul()
    End Sub

    Protected Overrides Sub OnFormClosing( _
            ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        If e.CloseReason = CloseReason.WindowsShutDown OrElse e.CloseReason = CloseReason.FormOwnerClosing Then Exit Sub

        ' Closing only hides the window, so the same instance can be shown again. The
        ' exceptions are a Windows shutdown and the owner closing, which close normally.
        e.Cancel = True
        Config.Déclarations.CONFIG.CARTE.ToolDistanceLocation = Me.Location
        Config.Déclarations.CONFIG.CARTE.ToolDistanceVisible = False
        Config.Configuration.MyCONFIG.Save()
        Visible = False
        ' The map goes back to Normal mode and the point list is emptied and set to Nothing, so
        ' the redraw shows no segments.
        ICarteControl.Mode = Fonctions.ModificationMode.Normal
        If Not ICarteControl.DistancePts Is Nothing Then
            ICarteControl.DistancePts.Clear()
            ICarteControl.DistancePts = Nothing
        End If
        ToolWindowFactory.onVisibilityChanged(False, ToolWindowEnum.Distance)
        ICarteControl.Picture.Invalidate()
        If Not CarteControl Is Nothing Then
            CarteControl.Focus()
        End If
    End Sub

    Public Overrides Sub onMoveEnd()
        ' While IsLock is set, moves are not saved; Load clears it.
        If Me.IsLock Then Exit Sub
        Config.Déclarations.CONFIG.CARTE.ToolDistanceLocation = Me.Location
        Config.Configuration.MyCONFIG.Save()
    End Sub

#End Region

#Region "Projection"
    Private Sub Button2_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Button2.Click
        ' mPDest is Nothing when the map had no projection at construction.
        If Me.mPDest IsNot Nothing Then
            Dim Cp As Selrazo.Carte.Formes.Transformations.ChoixProj
            Cp = New Selrazo.Carte.Formes.Transformations.ChoixProj(Me.mPDest)
            If Cp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Only an OK result replaces the projection; labels and total are then recomputed
                ' with it.
                mPDest = Cp.mPr
                SetProjection()
                CalculCumul()
            End If
        Else
            MsgBox("La carte n'a pas de projection ==> le calcul des distances est en coordonnées écran", MsgBoxStyle.Information, "Distances")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' With no projection the labels keep their previous text.
    ''' </summary>
    Private Sub SetProjection()
        If Not Me.mPDest Is Nothing Then
            Me.ProjectionSource.Text = Me.mPDest.Nom
            Me.CoordSource.Text = Me.mPDest.TypeCoord.ToString()
            Me.Unite.Text = MyProjectionFactory.ToStringUnite(Me.mPDest.Unite)
        End If
    End Sub
#End Region

End Class

End Namespace
