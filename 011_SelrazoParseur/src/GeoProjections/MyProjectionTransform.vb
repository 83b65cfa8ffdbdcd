' Converts a point from the source projection's coordinate system to the destination's, choosing a
' chain of steps from the two coordinate types (projected east/north, longitude/latitude or
' cartesian) and from whether the datum names differ. The private helpers read units, ellipsoid
' and projection formulas from whichever projection Active selects, and most of them switch Active
' to the destination once their source-side work is done, so the order of calls decides which
' units each step uses. Transform resets Active to Source on entry and on exit. HasTransformed is
' left False only when the point comes back without any conversion applied.
Imports System.Drawing

Namespace GeoProjections
    Public Class MyProjectionTransform

        ''' <summary>
        ''' Selects which of the two projections GetActiveProjection hands to the helpers; it is the
        ''' state the conversion steps share within one Transform call.
        ''' </summary>
        Private Enum ActiveProjection
            Source
            Destination
        End Enum

        Private SavedProjSource As IProjection

        Private Active As ActiveProjection = ActiveProjection.Source
        Public mProjSource As IProjection
        Public mProjDestination As IProjection

        ''' <summary>
        ''' Starts True and is recomputed by every Transform call; read it after a call to know
        ''' whether any conversion or unit change was applied.
        ''' </summary>
        Public HasTransformed As Boolean = True


        ''' <summary>
        ''' Write-only, but the same reference stays readable through the public mProjSource field.
        ''' </summary>
        Public WriteOnly Property ProjectionSource() As IProjection
            Set(ByVal value As IProjection)
                mProjSource = value
            End Set
        End Property

        Public WriteOnly Property ProjectionDestination As IProjection
            Set(ByVal value As IProjection)
                mProjDestination = value
            End Set
        End Property

        ''' <summary>
        ''' Both enum values are handled, so the final Return Nothing is reached only for a value
        ''' outside the enum.
        ''' </summary>
        Private Function GetActiveProjection() As IProjection
            Select Case Active
                Case ActiveProjection.Source
                    Return mProjSource
                Case ActiveProjection.Destination
                    Return mProjDestination
            End Select
            Return Nothing
        End Function


        ''' <summary>
        ''' The PointF is wrapped with the single-argument MyTriPoint constructor, so its height is
        ''' whatever that constructor gives; use the overload taking h to supply one.
        ''' </summary>
        Public Function Transform(Coordonnees As PointF) As MyTriPoint
            Dim Pt As New MyTriPoint(Coordonnees)
            Return Transform(Pt)
        End Function

        ''' <summary>
        ''' h becomes the Z of the point, which DeLongLatVersXYZ passes on as the height.
        ''' </summary>
        Public Function Transform(Coordonnees As PointF, h As Double) As MyTriPoint
            Dim Pt As New MyTriPoint(Coordonnees.X, Coordonnees.Y, h)
            Return Transform(Pt)
        End Function


        ''' <summary>
        ''' Both projections must be set beforehand, since their Datum, TypeCoord and unit
        ''' properties are read on every call.
        ''' </summary>
        Public Function Transform(Coordonnees As MyTriPoint) As MyTriPoint
            HasTransformed = True
            ' Reset here as well as at the end, so a call that ended in an exception cannot make
            ' the next one start on the destination.
            Active = ActiveProjection.Source

            ' Datums are compared by name only: two datums with the same Nom take the no-shift
            ' branch even if their parameters differ, while different names send every handled
            ' type combination through ChangementGeodesique or ChangementGeodesiqueXYZ.
            If mProjDestination.Datum.Nom <> mProjSource.Datum.Nom Then
                If mProjSource.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Then
                    If mProjDestination.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Then
                        ' Trace for east/north to east/north: distances are read in the source
                        ' unit and inverted by the source projection, angles leave in the
                        ' destination's unit, the datum shift goes through cartesian coordinates,
                        ' and the destination projection yields east/north in its own distance
                        ' unit.
                        Coordonnees = DeENVersLongLat(Coordonnees)
                        Coordonnees = ChangementGeodesique(Coordonnees)
                        Coordonnees = DeLongLatVersEN(Coordonnees)
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                        Coordonnees = DeENVersLongLat(Coordonnees)
                        Coordonnees = ChangementGeodesique(Coordonnees)
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
                        Coordonnees = DeENVersLongLat(Coordonnees)
                        ' The source ellipsoid is passed explicitly because DeENVersLongLat has
                        ' already made the destination active, while the point still lies on the
                        ' source datum.
                        Coordonnees = DeLongLatVersXYZ(Coordonnees, mProjSource.Datum.Ellipsoide)
                        Coordonnees = ChangementGeodesiqueXYZ(Coordonnees)
                    End If
                ElseIf mProjSource.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                    If mProjDestination.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Then
                        Coordonnees = ChangementGeodesique(Coordonnees)
                        Coordonnees = DeLongLatVersEN(Coordonnees)
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                        Coordonnees = ChangementGeodesique(Coordonnees)
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
                        ' Active is still Source here, so the source ellipsoid and angle unit are
                        ' picked up without being passed.
                        Coordonnees = DeLongLatVersXYZ(Coordonnees)
                        Coordonnees = ChangementGeodesiqueXYZ(Coordonnees)
                    End If
                ElseIf mProjSource.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
                    ' A cartesian source is shifted first; every later step then runs with the
                    ' destination active and on the destination ellipsoid, and a cartesian
                    ' destination takes the shifted point as it is.
                    Coordonnees = ChangementGeodesiqueXYZ(Coordonnees)
                    If mProjDestination.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                        Coordonnees = DeXYZVersLongLat(Coordonnees)
                    ElseIf mProjDestination.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Then
                        Coordonnees = DeXYZVersLongLat(Coordonnees)
                        Coordonnees = DeLongLatVersEN(Coordonnees)
                    End If
                End If

            Else ' même datum

                Select Case mProjSource.TypeCoord
                    Case IProjection.TypeCoordonnees.CARTESIENNES
                        Select Case mProjDestination.TypeCoord
                            Case IProjection.TypeCoordonnees.CARTESIENNES
                                ' Cartesian to cartesian on one datum is returned untouched; the
                                ' unit block below has no cartesian case, so HasTransformed stays
                                ' False.
                                HasTransformed = False
                            Case IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                                Coordonnees = DeXYZVersLongLat(Coordonnees)
                            Case IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                                Coordonnees = DeXYZVersLongLat(Coordonnees)
                                ' Switching before DeLongLatVersEN makes the destination
                                ' projection's formulas and units apply to the forward projection
                                ' step.
                                Active = ActiveProjection.Destination
                                Coordonnees = DeLongLatVersEN(Coordonnees)
                        End Select
                    Case IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                        Select Case mProjDestination.TypeCoord
                            Case IProjection.TypeCoordonnees.CARTESIENNES
                                Coordonnees = DeLongLatVersXYZ(Coordonnees)
                            Case IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                                Active = ActiveProjection.Destination
                                Coordonnees = DeLongLatVersEN(Coordonnees)
                            Case IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                                HasTransformed = False
                        End Select
                    Case IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                        Select Case mProjDestination.TypeCoord
                            Case IProjection.TypeCoordonnees.CARTESIENNES
                                Coordonnees = DeENVersLongLat(Coordonnees)
                                Coordonnees = DeLongLatVersXYZ(Coordonnees)
                            Case IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                                Coordonnees = DeENVersLongLat(Coordonnees)
                            Case IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                                ' Two east/north systems on one datum are re-projected through
                                ' longitude/latitude only when their ProjID values differ; equal
                                ' IDs fall through to the unit check below.
                                If mProjSource.ProjID <> mProjDestination.ProjID Then
                                    Coordonnees = DeENVersLongLat(Coordonnees)
                                    Active = ActiveProjection.Destination
                                    Coordonnees = DeLongLatVersEN(Coordonnees)
                                Else
                                    HasTransformed = False
                                End If
                        End Select
                End Select
            End If

            ' Runs only when no step above changed the point: a pure unit change is applied by
            ' converting in from the source unit and out to the destination unit.
            If HasTransformed = False Then
                Select Case mProjSource.TypeCoord
                    Case IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                        If mProjSource.AngleUnite <> mProjDestination.AngleUnite Then
                            Coordonnees = MyANGLE.ConversionAnglesEntree(Coordonnees, mProjSource.AngleUnite)
                            Coordonnees = MyANGLE.ConversionAnglesSortie(Coordonnees, mProjDestination.AngleUnite)
                            HasTransformed = True
                        End If
                    Case IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                        If mProjSource.Unite <> mProjDestination.Unite Then
                            Coordonnees = MyDISTANCE.ConversionDistancesEntree(Coordonnees, mProjSource.Unite)
                            Coordonnees = MyDISTANCE.ConversionDistancesSortie(Coordonnees, mProjDestination.Unite)
                            HasTransformed = True
                        End If
                End Select
            End If

            ' Leave the source active for the next call.
            Active = ActiveProjection.Source
            Return Coordonnees
        End Function

        ''' <summary>
        ''' Reads angles in the active projection's unit and projects with that projection, then
        ''' switches to the destination before converting distances out, so output distances are in
        ''' the destination's unit whichever projection did the projecting.
        ''' </summary>
        Private Function DeLongLatVersEN(Coordonnees As MyTriPoint) As MyTriPoint
            Coordonnees = MyANGLE.ConversionAnglesEntree(Coordonnees, GetActiveProjection.AngleUnite)
            Coordonnees = GetActiveProjection.LongLattoXY(Coordonnees)
            Active = ActiveProjection.Destination
            Coordonnees = MyDISTANCE.ConversionDistancesSortie(Coordonnees, GetActiveProjection.Unite)
            Return Coordonnees
        End Function

        ''' <summary>
        ''' Mirror of DeLongLatVersEN: distances are read in the active projection's unit and
        ''' inverted by that projection, then angles leave in the destination's unit.
        ''' </summary>
        Private Function DeENVersLongLat(Coordonnees As MyTriPoint) As MyTriPoint
            Coordonnees = MyDISTANCE.ConversionDistancesEntree(Coordonnees, GetActiveProjection.Unite)
            Coordonnees = GetActiveProjection.XYtoLongLat(Coordonnees)
            Active = ActiveProjection.Destination
            Coordonnees = MyANGLE.ConversionAnglesSortie(Coordonnees, GetActiveProjection.AngleUnite)
            Return Coordonnees
        End Function

        Private Function ChangeDatumMolodensky(Pt As MyTriPoint) As MyTriPoint

            Return Pt
        End Function

        Private Function ChangementGeodesique(Pt As MyTriPoint) As MyTriPoint

            ' The point still lies on the source datum, even when DeENVersLongLat has already made
            ' the destination active, so its cartesian form is taken on the source ellipsoid.
            Pt = DeLongLatVersXYZ(Pt, mProjSource.Datum.Ellipsoide)

            ' Only differences between the two datums' parameters enter the shift: source dx =
            ' -168 and destination dx = 0 give dx = 168, and identical parameters give zero
            ' shifts.
            Dim dx As Double = mProjDestination.Datum.dx - mProjSource.Datum.dx
            Dim dy As Double = mProjDestination.Datum.dy - mProjSource.Datum.dy
            Dim dz As Double = mProjDestination.Datum.dz - mProjSource.Datum.dz
            Dim rx As Double = mProjDestination.Datum.rx - mProjSource.Datum.rx
            Dim ry As Double = mProjDestination.Datum.ry - mProjSource.Datum.ry
            Dim rz As Double = mProjDestination.Datum.rz - mProjSource.Datum.rz
            ' The scale is a ratio, not a difference: equal scales give k = 1.
            Dim k As Double = mProjSource.Datum.scale / mProjDestination.Datum.scale
            Dim p As MyTriPoint

            ' ALG0013 receives the cartesian point, the three shift differences, the three
            ' rotation differences and the scale ratio, and fills p.
            MyALGO.ALG0013(Pt, dx, dy, dz, rx, ry, rz, k, p)
            ' Switched before DeXYZVersLongLat so the shifted point returns to longitude/latitude
            ' on the destination ellipsoid and in the destination's angle unit.
            Active = ActiveProjection.Destination
            p = DeXYZVersLongLat(p)
            Return p

        End Function

        ''' <summary>
        ''' Same shift as ChangementGeodesique for points already in cartesian form; it returns
        ''' cartesian coordinates and leaves the destination active for any following step.
        ''' </summary>
        Private Function ChangementGeodesiqueXYZ(Pt As MyTriPoint) As MyTriPoint

            Dim dx As Double = mProjDestination.Datum.dx - mProjSource.Datum.dx
            Dim dy As Double = mProjDestination.Datum.dy - mProjSource.Datum.dy
            Dim dz As Double = mProjDestination.Datum.dz - mProjSource.Datum.dz
            Dim rx As Double = mProjDestination.Datum.rx - mProjSource.Datum.rx
            Dim ry As Double = mProjDestination.Datum.ry - mProjSource.Datum.ry
            Dim rz As Double = mProjDestination.Datum.rz - mProjSource.Datum.rz
            Dim k As Double = mProjSource.Datum.scale / mProjDestination.Datum.scale
            Dim p As MyTriPoint

            MyALGO.ALG0013(Pt, dx, dy, dz, rx, ry, rz, k, p)
            Active = ActiveProjection.Destination
            Return p

        End Function


        Private Function DeXYZVersLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
            ' Uses the active projection's semi-major axis and e.
            Dim _a As Double = GetActiveProjection.Datum.Ellipsoide.a
            Dim e As Double = GetActiveProjection.Datum.Ellipsoide.e
            Dim h, _Lon, _Lat As Double

            ' ALG0012 returns longitude, latitude and height through its last three arguments; the
            ' height is held aside while the two angles are converted to the active projection's
            ' angle unit, then restored as Z.
            MyALGO.ALG0012(Coordonnees.X, Coordonnees.Y, Coordonnees.Z, _a, e,
                           0.00000000001, _Lon, _Lat, h)
            Coordonnees = New MyTriPoint(_Lon, _Lat)

            Coordonnees = MyANGLE.ConversionAnglesSortie(Coordonnees, GetActiveProjection.AngleUnite)
            Return New MyTriPoint(Coordonnees.X, Coordonnees.Y, h)
        End Function

        ''' <summary>
        ''' Input angles are read in the active projection's unit, and the input Z is passed as the
        ''' height. The ellipsoid is the active projection's unless one is given.
        ''' </summary>
        Private Function DeLongLatVersXYZ(LongLat As MyTriPoint, Optional Ellipsoide As MyEllipsoide = Nothing) As MyTriPoint
            LongLat = MyANGLE.ConversionAnglesEntree(LongLat, GetActiveProjection.AngleUnite)
            If Ellipsoide Is Nothing Then Ellipsoide = GetActiveProjection.Datum.Ellipsoide
            Dim _a As Double = Ellipsoide.a
            Dim e As Double = Ellipsoide.e
            Dim X, Y, Z As Double

            ' ALG0009 gets the angles after ConversionAnglesEntree, with Z as the height, and
            ' writes X, Y and Z through its last three arguments.
            MyALGO.ALG0009(LongLat.X, LongLat.Y, LongLat.Z, _a, e, X, Y, Z)
            Return New MyTriPoint(X, Y, Z)
        End Function

    End Class
End Namespace
