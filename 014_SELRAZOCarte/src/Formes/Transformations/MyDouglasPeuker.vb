' Simplifies the outlines of every map in the control with the Douglas-Peucker algorithm and saves
' the result as a new file. The OK handler flattens every point array of every map, in order, into
' one list. It runs the algorithm with the chosen tolerance and then writes the outputs back, by
' position, into a copy of the maps. The algorithm object is created on the first run and reused
' afterwards, and its events drive the progress bar. The saved file can then be opened or
' overlaid, and the dialog closes if requested.
Imports Selrazo.Parseur

Namespace Formes.Transformations
#Region "Class MyDouglasPeuker"
Public Class MyDouglasPeuker
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public CC As CartesControl
    ''' <summary>
    ''' Created on the first valid click and kept for later clicks. Later clicks only replace its
    ''' tolerance and input list, so the progress handlers are attached exactly once.
    ''' </summary>
    Private mDP As GeoProjections.MyDouglasPeuker

    Sub New(CC As CartesControl)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.CC = CC
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.IsValide = True Then
            ' range tous les points dans un tableau 1D
            Dim Array As New List(Of Parseur.GeoProjections.MyTriPointArray)
            For h As Integer = 0 To CC.mCarte.Count - 1
                Dim C As Selrazo.Carte.Base.MyCarte = CC.mCarte.Item(h)
                For i As Integer = 0 To C.mPts.Count - 1
                    Dim o As Parseur.GeoProjections.MyTriPointArray = C.mPts.Item(i).mOp.Clone
                    Array.Add(o)
                Next
            Next

            ' on exécute l'algorithme de Douglas-Peuker
            Dim Tolerance As Double = CType(Me.Tolerance.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double)
            ' Sans projection, la tolérance est en pixels de la carte affichée : convertie en unités de la carte
            If CC.mCarte.Projection Is Nothing Then Tolerance = CC.mCarte.GetReelBoundsFromPTPBox(New RectangleF(0, 0, CSng(Tolerance), CSng(Tolerance))).Width
            If mDP Is Nothing Then
                mDP = New Parseur.GeoProjections.MyDouglasPeuker(Array, Tolerance)
                AddHandler mDP.Progress, AddressOf progress
                AddHandler mDP.ProgressMax, AddressOf ProgressMax
            Else
                mDP.mTolerance = Tolerance
                mDP.mArrayOp = Array
            End If
            ' Execute runs on the UI thread while progress calls DoEvents, so the button is
            ' disabled to stop a second click from re-entering. Finally re-enables it even when
            ' Execute throws.
            Button1.Enabled = False
            Try
                mDP.Execute()
            Finally
                Button1.Enabled = True
            End Try

            ' Redimmensionne les composites
            Dim C1 As Carte.Base.MyCartes = CC.mCarte.CloneSansSpatialIndex
            ' val is a running index into mArrayOpOut. It assumes one output per input array, in
            ' input order.
            Dim val = 0
            For j As Integer = 0 To C1.Count - 1
                Dim c As Carte.Base.MyCarte = C1.Item(j)
                For i As Integer = 0 To c.mPts.Count - 1
                    c.mPts.Item(i).mOp = mDP.mArrayOpOut(val)
                    val += 1
                Next
            Next

            ' Prend en compte les longueurs/superficies réelles de la carte résultante 
            If CC.mCarte.Projection IsNot Nothing Then
                ' Bounds are recomputed only for projected maps.
                C1.OrigineBounds = C1.SetOrigineBounds
            End If

            ' Sauvegarde l'objet temporaire
            C1.SauverMSH(Me.Fond.Text)
            ' Clear is called only after the write-back and save, because both depend on
            ' mArrayOpOut.
            mDP.Clear()

            ' Affichage
            If Me.IsOuvre.Checked = True Then
                CC.OuvreMSH(Me.Fond.Text, "", True)
            ElseIf Me.IsSuperpose.Checked = True Then
                CC.AjouteMSH(Me.Fond.Text, "", True)
            End If

            ' With IsFerme unchecked, the dialog stays open for another run at a different
            ' tolerance, reusing mDP.
            If Me.IsFerme.Checked = True Then
                Me.DialogResult = DialogResult.OK
            End If
        Else
            MsgBox("Vérifiez les paramètres", MsgBoxStyle.Information, "Réduction des polygônes")
        End If
    End Sub

#Region "Progress"
    Private Sub ProgressMax(max As Integer)
        ' Execute is expected to raise ProgressMax before any progress value. Setting a
        ' ProgressBar Value outside Minimum..Maximum throws.
        Me.ProgressBar.Maximum = max
        Me.ProgressBar.Minimum = 0
    End Sub

    Private Sub progress(ByVal [Message] As String, ByVal n As Integer)
        Me.Message.Text = [Message]
        Me.ProgressBar.Value = n
        ' DoEvents lets the label and bar repaint during the long synchronous Execute.
        Application.DoEvents()
    End Sub
#End Region

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Function IsValide() As Boolean
        ' Fond holds the output path, and SauverMSH needs a non-empty path to save to.
        If Me.Fond.Text = "" Then
            Return False
        End If

        ' Same dot-to-decimal-separator conversion as the parse in Button1_Click, so anything
        ' accepted here also converts there.
        Dim Tolerance As String = Me.Tolerance.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If IsNumeric(Tolerance) = False Then
            Return False
        End If

        Return True
    End Function

    Private Sub MyVoronoi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Paramètres par défaut
        Me.Tolerance.Text = 10
        Me.Fond.Text = ""

        Me.Message.Text = ""
        ' Closing after one valid run is the default.
        Me.IsFerme.Checked = True

        ' unite par défaut
        If CC.mCarte.Projection IsNot Nothing Then
            Unite.Text = "(en " + Parseur.GeoProjections.MyProjectionFactory.ToStringUniteLong(CC.mCarte.Projection.Unite) + ")"
        Else
            Unite.Text = "(en pixels)"
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim filename As New Selrazo.Windows.Forms.Librairies.SaveFile
        filename.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        filename.IsValideNameCouche = True
        If filename.ShowDialog = DialogResult.OK Then
            Me.Fond.Text = filename.FileName
        End If
    End Sub
End Class
#End Region
End Namespace
