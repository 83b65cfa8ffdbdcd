' Lets the user view and change the projection of the map held by an ICarteControl.
' SetCarteControl binds the control to CC and subscribes Initialisation to its ProjectionChanged
' event, so the combo boxes are refilled from the map's current projection whenever that
' projection changes. Button1 reprojects the map from the source to the destination projection,
' and Button3 swaps in the destination projection without moving any coordinate. Both read DC, the
' destination coordinate type, which the CoordDestination selection handler sets. Button4 opens
' the projection editor, saves the custom definitions and refreshes the projection list.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Carte.Formes

Namespace Formes.Transformations.Geo
Public Class ProjectionsControl
    Inherits UserControl

    ''' <summary>
    ''' The map control being edited. It is Nothing until SetCarteControl receives a control whose
    ''' Carte is set.
    ''' </summary>
    Public CC As ICarteControl
    ''' <summary>
    ''' The destination coordinate type given to the projection cloned in Button1 and Button3.
    ''' </summary>
    Public DC As IProjection.TypeCoordonnees

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Color.Transparent is accepted only because SupportsTransparentBackColor was enabled on
        ' the line above. The Load handler later replaces it with the configured colour.
        Me.BackColor = Color.Transparent

    End Sub

    Sub ProjectionsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
    End Sub

    ''' <summary>
    ''' The link to CC is rebuilt only when the argument differs from the current one, so passing
    ''' the same control again never subscribes Initialisation twice. A control without a Carte is
    ''' refused, and passing Nothing detaches the current one. The lists are refreshed in every
    ''' case.
    ''' </summary>
    Public Sub SetCarteControl(ByVal CC As ICarteControl)
        If Me.CC Is Nothing Then
            If CC IsNot Nothing Then
                If CC.Carte IsNot Nothing Then
                    Me.CC = CC
                    ' Keeps the combo boxes in step with projection changes made elsewhere on the
                    ' map.
                    AddHandler Me.CC.ProjectionChanged, AddressOf Me.Initialisation
                End If
            End If

        Else
            If Not CC Is Me.CC Then
                ' Relation de dépendance différente, il faut reconstruire le lien
                If Me.CC IsNot Nothing Then
                    ' The old control is unsubscribed before Me.CC is replaced, so it no longer
                    ' calls Initialisation.
                    RemoveHandler Me.CC.ProjectionChanged, AddressOf Me.Initialisation
                End If

                Me.CC = CC

                If Me.CC IsNot Nothing Then
                    If Me.CC.Carte IsNot Nothing Then
                        AddHandler Me.CC.ProjectionChanged, AddressOf Me.Initialisation
                    Else
                        ' A control without a map is not kept, which leaves Me.CC as Nothing.
                        Me.CC = Nothing
                    End If
                End If

            End If
        End If

        Initialisation()
    End Sub

    Private Sub Initialisation()
        Me.CoordDestination.Items.Clear()
        ' The items are the enum member names, so later Enum.Parse calls on these combo texts find
        ' a member.
        For Each s As String In System.Enum.GetNames(GetType(IProjection.TypeCoordonnees))
            CoordDestination.Items.Add(s)
        Next
        CoordDestination.Text = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES.ToString

        ReInitListeProjections()

        ' b records whether a map projection was found. Without one, the source shows "Aucune",
        ' which Button1 tests in upper case.
        Dim b As Boolean = False
        If CC IsNot Nothing Then
            If CC.Carte IsNot Nothing Then
                If CC.Carte.Projection IsNot Nothing Then
                    ProjectionSource.Text = CC.Carte.Projection.Nom
                    ProjectionDestination.Text = CC.Carte.Projection.Nom
                    CoordSource.Text = CC.Carte.Projection.TypeCoord.ToString
                    CoordDestination.Text = CC.Carte.Projection.TypeCoord.ToString
                    b = True
                End If
            End If
        End If

        If Not b Then
            ProjectionSource.Text = "Aucune"
            ' With no map projection, the first name of the sorted list becomes the default
            ' destination.
            ProjectionDestination.Text = CStr(ProjectionDestination.Items(0))
        End If
    End Sub

    Private Sub ReInitListeProjections()
        Me.ProjectionDestination.Items.Clear()
        ' Each name added here can later be looked up through Projections.CleExiste when a button
        ' is clicked.
        For Each o As Object In Projections.GetSortedArray
            ProjectionDestination.Items.Add(CStr(o))
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CC Is Nothing Then Return
        If CC.Carte Is Nothing Then Return

        Dim OldR As MyRectangleF

        'Garder la référence de l'ancien système de coordonnées (bounds)
        OldR = CC.Carte.OrigineBounds


        ' When the map has no projection yet, nothing is transformed and only the projection
        ' object is assigned.
        If ProjectionSource.Text.ToUpper = "AUCUNE" Then
            If Projections.CleExiste(ProjectionDestination.Text) Then
                'Eviter la reprojection
                'Utile en cas de changement de type de coordonnees, sans changement de la projection
                Dim i As IProjection = CType(Projections(ProjectionDestination.Text).Clone, IProjection)
                ' TypeCoord is set on the object returned by Clone, not on the entry held in
                ' Projections.
                i.TypeCoord = DC
                CC.Carte.Projection = i

                Initialisation()
            End If
        Else
            If Projections.CleExiste(ProjectionSource.Text) And Projections.CleExiste(ProjectionDestination.Text) Then

                Dim ps, pd As IProjection
                Dim Tr As New MyProjectionTransform

                'Déclarer l'utilisation du systeme de coordonnées pour l'affichage.
                'On ne repasse plus par le systeme d'origine 
                '(c'est pourquoi il y a deux bounds, il faut bien déclarer l'achangement)
                CC.Carte.SetProjectionBeforeProjecting()

                ps = CType(Projections(ProjectionSource.Text).Clone, IProjection)
                ' CoordSource.Text must name a TypeCoordonnees member, as Initialisation writes
                ' it, or Enum.Parse throws here.
                ps.TypeCoord = System.Enum.Parse(GetType(IProjection.TypeCoordonnees), CoordSource.Text)

                Tr.ProjectionSource = ps

                pd = CType(Projections(ProjectionDestination.Text).Clone, IProjection)
                pd.TypeCoord = DC

                Tr.ProjectionDestination = pd

                'Réinitialiser la projection avant projection (obligatoire)
                CC.Carte.Projection = pd
                ' A map with shapes is projected by ProjectSansRedraw. On failure, a CartesControl
                ' shows a message and reopens the MSH choice for the map's source file.
                If CC.Carte.Count > 0 Then
                    If Not CC.Carte.ProjectSansRedraw(Tr) Then
                        If TypeOf CC Is CartesControl Then
                            MsgBox("La projection a échouée. La plage de coordonnées ou les paramètres de la projection ne sont probablement pas valide.",
                                   MsgBoxStyle.Information,
                                   "Echec de la projection"
                                   )
                            CType(CC, CartesControl).OuvreChoixMSH(CType(CC.Carte, MyCartes).FichierSourceMSH, False)
                        End If
                    End If
                Else
                    ' An empty map has no shapes, so only the two corners of OrigineBounds are
                    ' transformed.
                    Dim po1 As New MyTriPoint(CC.Carte.OrigineBounds.X, CC.Carte.OrigineBounds.Y)
                    Dim po2 As New MyTriPoint(CC.Carte.OrigineBounds.Right, CC.Carte.OrigineBounds.Bottom)
                    po1 = Tr.Transform(po1)
                    po2 = Tr.Transform(po2)
                    ' Min and Abs rebuild a rectangle with positive size even when the transform
                    ' inverts an axis. For example, corners (10, 50) and (30, 20) give X 10, Y 20,
                    ' width 20 and height 30.
                    CC.Carte.OrigineBounds = New MyRectangleF(Math.Min(po1.X, po2.X), Math.Min(po1.Y, po2.Y), Math.Abs(po1.X - po2.X), Math.Abs(po1.Y - po2.Y))
                End If

                ' The zoom is reset and the aspect ratio and layer bounds are recomputed for the
                ' new coordinates before the single redraw and invalidate.
                CC.Carte.ZoomFactor = 1
                CC.Carte.AjusterRapportSansRedraw()
                CC.Carte.RecalculBoundsCouches()
                CC.Carte.ReDraw()
                CC.Picture.Invalidate()
                Initialisation()
            End If
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If CC Is Nothing Then Return
        If CC.Carte Is Nothing Then Return

        ' Same as the no-projection branch of Button1: the coordinate type changes without any
        ' reprojection.
        If Projections.CleExiste(ProjectionDestination.Text) Then
            'Eviter la reprojection
            'Utile en cas de changement de type de coordonnees, sans changement de la projection
            Dim i As IProjection = CType(Projections(ProjectionDestination.Text).Clone, IProjection)
            i.TypeCoord = DC
            CC.Carte.Projection = i

            Initialisation()
        End If
    End Sub


    Private Sub DC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordDestination.SelectedIndexChanged
        ' Runs on each selection change, so DC follows the last chosen coordinate type.
        Try
            ' Enum.Parse throws on text matching no member, so DC falls back to longitudes and latitudes.
            DC = System.Enum.Parse(GetType(IProjection.TypeCoordonnees), CoordDestination.Text)
        Catch ex As Exception
            DC = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim pf As New Formes.Transformations.Geo.Projection
        ' The dialog is modal, so the custom countries, ellipsoids, datums and projections are
        ' saved only after it closes. The list is then reloaded to show new entries.
        pf.ShowDialog()
        SaveCustomPays()
        SaveCustomEllipses()
        SaveCustomDatums()
        SaveCustomProjections()
        ReInitListeProjections()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If CC IsNot Nothing Then
            ' The reprojection work here is left to the map control.
            CC.Projection()
        End If
    End Sub


    Private Sub ProjectionsControl_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The background is reapplied from the configuration on every repaint, so a changed tool
        ' window colour shows on the next paint.
        Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
    End Sub
End Class
End Namespace
