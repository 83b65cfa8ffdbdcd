' Changes the projection of the map shown in a CartesControl. If the map has no projection yet, or
' IsTransform is False, only the destination projection is attached and the coordinates stay as
' they are. Otherwise a source-to-destination transform is built: it reprojects the map's objects
' and saves them under a new .msh name, or, for an empty map, it moves only the origin bounds.
' Both paths emit the SETPROJECTION syntax and end with onProjectionChanged.
Namespace Base
Public Class MyProjette

    Public Shared Sub Projection(mCC As CartesControl, ProjDest As Integer, U As Parseur.GeoProjections.IProjection.UniteLongueur, A As Parseur.GeoProjections.IProjection.UniteAngle, Coord As Parseur.GeoProjections.IProjection.TypeCoordonnees, IsTransform As Boolean, Redraw As Boolean)


        Dim OrigineBounds As Parseur.GeoProjections.MyRectangleF = mCC.mCarte.OrigineBounds

        If mCC.mCarte.Projection Is Nothing Or IsTransform = False Then
            If Not Parseur.GeoProjections.Declarations.Projections.ProjByID(ProjDest) Is Nothing Then
                ' The projection comes from the registry as a clone, so setting its units does not
                ' alter the registry entry. If ProjDest is unknown, this branch does nothing.
                Dim p As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(ProjDest).Clone
                p.AngleUnite = A
                p.Unite = U
                p.TypeCoord = Coord

                mCC.mCarte.Projection = p
                mCC.GenereSyntaxeSETPROJECTION(p.ProjID, p.Unite, p.AngleUnite, p.TypeCoord, False)

                mCC.onProjectionChanged()
            End If


        Else

            'Transformer la carte
            '--------------------
            If Not Parseur.GeoProjections.Declarations.Projections.CleExiste(mCC.mCarte.Projection.Nom) Or IsNothing(Parseur.GeoProjections.Declarations.Projections.ProjByID(ProjDest)) Then Exit Sub

            Dim PD As Parseur.GeoProjections.MyProjectionTransform = New Parseur.GeoProjections.MyProjectionTransform
            Dim p As Parseur.GeoProjections.IProjection, ps As Parseur.GeoProjections.IProjection
            Dim NewFichier As String
            Dim ptB, ptH As Parseur.GeoProjections.MyTriPoint

            ' The map's projection must be prepared and read as the source before it is
            ' overwritten by the destination below.
            mCC.mCarte.SetProjectionBeforeProjecting()

            ps = Parseur.GeoProjections.Declarations.Projections.Item(mCC.mCarte.Projection.Nom).Clone()
            ps.AngleUnite = mCC.mCarte.Projection.AngleUnite
            ps.Unite = mCC.mCarte.Projection.Unite
            ps.TypeCoord = mCC.mCarte.Projection.TypeCoord
            PD.ProjectionSource = ps

            p = Parseur.GeoProjections.Declarations.Projections.ProjByID(ProjDest).Clone
            p.AngleUnite = A
            p.Unite = U
            p.TypeCoord = Coord
            PD.ProjectionDestination = p

            mCC.mCarte.Projection = p

            mCC.GenereSyntaxeSETPROJECTION(p.ProjID, p.Unite, p.AngleUnite, p.TypeCoord, True)


            If mCC.mCarte.Count > 0 Then

                ' On success the result is saved next to the source file with the projection ID
                ' appended, so carte.msh with ID 27572 becomes carte_27572.msh. On failure the
                ' source file is reopened.
                If mCC.mCarte.ProjectSansRedraw(PD) Then
                    If TypeOf mCC Is CartesControl Then
                        NewFichier = mCC.mCarte.FichierSourceMSH
                        NewFichier = NewFichier.Substring(0, NewFichier.LastIndexOf("."))

                        NewFichier = NewFichier & "_" & p.ProjID.ToString & ".msh"
                        mCC.mCarte.SauverMSH(NewFichier)
                        mCC.mCarte.FichierSourceMSH = NewFichier
                    End If
                Else
                    mCC.OuvreChoixMSH(mCC.mCarte.FichierSourceMSH, False)
                End If
            Else
                ' An empty map has no objects to reproject, so only the two corners of its origin
                ' bounds are transformed.
                ptB = New Parseur.GeoProjections.MyTriPoint(mCC.mCarte.OrigineBounds.X, mCC.mCarte.OrigineBounds.Y)
                ptH = New Parseur.GeoProjections.MyTriPoint(mCC.mCarte.OrigineBounds.Right, mCC.mCarte.OrigineBounds.Bottom)

                ptB = PD.Transform(ptB)
                ptH = PD.Transform(ptH)
                mCC.mCarte.OrigineBounds = New Parseur.GeoProjections.MyRectangleF(ptB, ptH)
            End If

            ' The zoom is reset and the ratio and layer bounds rebuilt, since the coordinates
            ' changed scale.
            mCC.mCarte.ZoomFactor = 1
            mCC.mCarte.AjusterRapportSansRedraw()
            mCC.mCarte.RecalculBoundsCouches()
            If Redraw Then
                mCC.mCarte.ReDraw()
                mCC.P.Invalidate()
            End If
            mCC.onProjectionChanged()
        End If
    End Sub
    Public Sub New()
    End Sub
End Class
End Namespace
