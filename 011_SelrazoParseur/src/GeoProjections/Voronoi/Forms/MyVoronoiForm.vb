' Window that shows either a Delaunay triangulation or a Voronoi map for a given point array. The
' constructor copies each point into a list of two-component vectors once, then draws the Delaunay
' image. The rebuild button redraws from that same list, according to which radio button is
' checked. Every bitmap is rendered at 640 by 480 through Fortune.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Selrazo.Parseur.GeoProjections.Voronoi.Data
Imports Selrazo.Parseur.GeoProjections.Voronoi.Helpers
Imports Selrazo.Parseur.GeoProjections.Voronoi.Mathematics

Namespace GeoProjections.Voronoi.Forms
    Public Class MyVoronoiForm
        Inherits Form
        Dim mOp As MyTriPointArray
        ''' <summary>
        ''' Filled only in the constructor, so changes made to the source array afterwards do not
        ''' appear on rebuild.
        ''' </summary>
        Dim points As New List(Of Vector)
#Region " Constructeur "
        Public Sub New(ByVal Op As MyTriPointArray)
            ' L'appel est requis par le concepteur Windows Form.
            InitializeComponent()
            Me.mOp = Op

            ' Ajoutez le code d'initialisation après l'appel InitializeComponent
            Me.points.Clear()
            Dim axe As MyTriPoint
            ' Only X and Y of each point are copied into the vector.
            For i As Integer = 0 To Me.mOp.Count - 1
                axe = Me.mOp.Item(i)
                Me.points.Add(New Vector(New Double() {axe.X, axe.Y}))
            Next
            Dim bm As Bitmap = Fortune.GetDelaunayTriangulation(640, 480, points)
            Me.pbxVisialization.Image = bm
        End Sub
#End Region

#Region " Private Event "
        Private Sub btnRebuild_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRebuild.Click
            ' Any state other than Delaunay checked, including neither option checked, falls
            ' through to the Voronoi map.
            If Me.rbtDelaunay.Checked = True Then
                Dim bm As Bitmap = Fortune.GetDelaunayTriangulation(640, 480, Me.points)
                Me.pbxVisialization.Image = bm
            Else
                Dim bm As Bitmap = Fortune.GetVoronoyMap(640, 480, Me.points)
                Me.pbxVisialization.Image = bm
            End If
        End Sub
        Private Sub rbtVoronoi_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim bm As Bitmap = Fortune.GetVoronoyMap(640, 480, Me.points)
            Me.pbxVisialization.Image = bm
        End Sub
        Private Sub rbtDelaunay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim bm As Bitmap = Fortune.GetDelaunayTriangulation(640, 480, Me.points)
            Me.pbxVisialization.Image = bm
        End Sub
#End Region
    End Class
End Namespace
