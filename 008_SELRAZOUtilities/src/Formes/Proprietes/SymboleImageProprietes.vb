' A Windows Forms dialog for editing the properties of an image symbol item. On Load, Init copies
' the item's values into the controls. After that, every control change writes straight back onto
' the same item rather than waiting for OK. The Lock flag keeps those write-backs off while Init
' is filling the controls. Picking a new file reloads the item and runs Init again under Lock. The
' two buttons only set DialogResult.
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Formes.Proprietes
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Namespace Formes.Proprietes
Public Class SymboleImageProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The item being edited; handlers change its properties directly as the controls change.
    ''' </summary>
    Friend mImage As MySymboleItemImage
    Public Sub New(ByVal Image As MySymboleItemImage)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mImage = Image
    End Sub
    Private Sub DessinImagesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lock is still True from its initializer here, so value-change events raised by Init do
        ' not write back onto the item.
        Init()
        Lock = False
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Appliquer always returns True, so this button always closes with OK.
        If Appliquer() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Function Appliquer() As Boolean
        Return True
    End Function
    Sub Init()
        IsTransparent.Checked = mImage.IsTransparent
        Opac.Value = mImage.Opacite
        PTrans.BackColor = mImage.ColorTransparent
        ' Bounds are copied only when mOp exists and is empty; if mOp is Nothing or has entries,
        ' the four position and size boxes keep their current values.
        If Not mImage.Points.mOp Is Nothing AndAlso mImage.Points.mOp.Count <= 0 Then
            LGR.Value = mImage.Bounds.X
            TGR.Value = mImage.Bounds.Y
            WGR.Value = mImage.Bounds.Width
            HGR.Value = mImage.Bounds.Height
        End If
        IsConserve.Checked = mImage.ConserveProportion
        Path.Text = mImage.FullPath
    End Sub
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If Not mImage Is Nothing Then
            If Not mImage.mBytes Is Nothing Then
                ' The bytes are decoded on every paint only to get the native size; a 200x100
                ' image is drawn into Rectangle(0,0,200,100) from the top-left corner.
                Dim stream As New IO.MemoryStream(mImage.mBytes)
                Dim Src As Bitmap = Bitmap.FromStream(stream)
                mImage.Draw(e.Graphics, New Rectangle(0, 0, Src.Width, Src.Height))
                Src.Dispose()
                stream.Dispose()
            End If
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim b As New Windows.Forms.Librairies.OpenFile
        b.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf"
        Dim re As DialogResult = b.ShowDialog()
        If re = System.Windows.Forms.DialogResult.OK AndAlso System.IO.File.Exists(b.FileName) Then
            mImage.OpenImage(b.FileName, False)
            TailleX.Text = mImage.OriWidth
            TailleY.Text = mImage.OriHeight
            ' Init refills the controls from the newly opened image; Lock stops those updates from
            ' writing back a second time.
            Lock = True
            Init()
            Lock = False
        End If
    End Sub
    ''' <summary>
    ''' Starts True so that events fired before Load finishes are ignored.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Shared by all four boxes; any one change rebuilds the whole rectangle from all four current
    ''' values, and only once image bytes are loaded.
    ''' </summary>
    Private Sub LGR_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LGR.ValueChanged, TGR.ValueChanged, HGR.ValueChanged, WGR.ValueChanged
        If Lock Then
            Exit Sub
        End If
        If Not mImage Is Nothing Then
            If Not mImage.mBytes Is Nothing Then
                mImage.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(LGR.Value, TGR.Value, WGR.Value, HGR.Value)
            End If
        End If
    End Sub

    Private Sub ReinitProprietes()
        ' Copies the transparency flag, transparent colour and opacity onto the item; it does
        ' nothing while Lock is set.
        If Lock Then Exit Sub
        mImage.IsTransparent = IsTransparent.Checked
        mImage.ColorTransparent = PTrans.BackColor
        mImage.Opacite = Opac.Value
    End Sub

    Private Sub TransIcone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransIcone.Click
        ' The colour picker needs the source file on disk and transparency switched on; it reads
        ' from FullPath, not from the stored bytes.
        If mImage Is Nothing OrElse System.IO.File.Exists(mImage.FullPath) = False OrElse Me.IsTransparent.Checked = False Then Exit Sub
        Dim Src As Bitmap = New Bitmap(mImage.FullPath)
        Dim X As New ChoixCouleurTransparent(Src, PTrans.BackColor)
        If X.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            PTrans.BackColor = X.P.BackColor
        End If
        Src.Dispose()
        X.Close()
        ' Runs even when the picker was cancelled, which simply copies the unchanged values again.
        ReinitProprietes()
        Exit Sub
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PTrans.Click
        Dim P As PictureBox = sender
        CDCol.Color = P.BackColor
        ' The dialog result is not checked, so whatever CDCol.Color holds afterwards is applied.
        CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = CDCol.Color
        ReinitProprietes()
    End Sub

    Private Sub Opac_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opac.ValueChanged
        ReinitProprietes()
    End Sub

    Private Sub IsTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTransparent.CheckedChanged
        ReinitProprietes()
    End Sub
End Class
End Namespace
