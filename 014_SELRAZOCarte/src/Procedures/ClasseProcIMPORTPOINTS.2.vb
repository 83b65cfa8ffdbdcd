' Runs the IMPORTPOINTS procedure. It checks that the table file exists, can be opened, and holds
' the X and Y variables named in the options. It then asks the map control to build a point layer
' from that table: as circles when the CERCLES option is set, otherwise as points styled by the
' POINTS option. An optional projection built by SETPROJECTION is kept in a field and passed to
' the layer builder. The source table is closed after validation and the layer's own table after
' building, and the map is redrawn unless NOREDRAW is given. Every failure reaches the caller as
' an InvalidCastException carrying the original message, and progress is reported through the
' Infolog event.
Imports SELRAZO.Parseur
Imports SELRAZO.Graph
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config
Imports SELRAZO.Data.General
Imports SELRAZO.Utilities

Namespace Procedures
    Public Class ClasseProcIMPORTPOINTS


        Public Event Infolog(ByVal Info As String)

        Private mCC As CartesControl

        Private Table As String
        Private MSH As String
        Private VarX As String
        Private VarY As String
        ''' <summary>
        ''' Projection passed to the layer builder. Only GestionSETPROJECTION assigns it, so without
        ''' SETPROJECTION it keeps its previous value, which is Nothing on a new instance.
        ''' </summary>
        Private Pr As GeoProjections.IProjection
        Private IsRedraw As Boolean

        Public Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim mtab As Data.MyTable
            Dim tps As TimeSpan
            Dim MDeb As Date = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc IMPORTPOINTS, " & MDeb.ToLongDateString & " " & MDeb.ToLongTimeString)
            onInfoLog("")

            Try
                ' All four options must be set. Otherwise only a syntax error is logged, no
                ' exception is raised, and the closing timing note still follows.
                If P.Item("TABLE").IsInit = True And P.Item("FICHIERMSH").IsInit = True And P.Item("VARX").IsInit = True And P.Item("VARY").IsInit = True Then
                    Table = Fonctions.RenvoiFichier(P.Item("TABLE").GetString)
                    If IO.File.Exists(Table) = False Then
                        Throw New MyErreurException("La table " & Table & " n'existe pas !", P.Item("TABLE"))
                    End If
                    ' The table is opened only to validate it. A zero N is treated as an invalid
                    ' table, and the table is closed again before the layer is built.
                    mtab = New Data.MyTable
                    mtab.Fichier = Table

                    If mtab.N = 0 Then
                        Throw New MyErreurException("La table " & Table & " n'est pas valide !", P.Item("TABLE"))
                    End If

                    MSH = Fonctions.RenvoiFichier(P.Item("FICHIERMSH").GetString, ".msh")

                    VarX = P.Item("VARX").GetString
                    VarY = P.Item("VARY").GetString

                    If mtab.VariablesAttributs.VariableExiste(VarX) = False Then
                        Throw New MyErreurException("La variable " & VarX & " n'est pas dans la table !", P.Item("VARX"))
                    ElseIf mtab.VariablesAttributs.VariableExiste(VarY) = False Then
                        Throw New MyErreurException("La variable " & VarY & " n'est pas dans la table !", P.Item("VARY"))
                    End If
                    mtab.CloseTable()

                    ' Called even when SETPROJECTION is absent, because the map check inside it
                    ' runs first. So an open map is required for every IMPORTPOINTS run.
                    GestionSETPROJECTION(P.Item("SETPROJECTION"))

                    ' Redrawing is on by default and is turned off just by the presence of
                    ' NOREDRAW.
                    IsRedraw = Not P.Item("NOREDRAW").IsInit

                    Dim IA As IAttributable
                    Dim cer As Couches.Cercles.MyCercles
                    If P.Item("CERCLES").IsInit = True Then
                        With P.Item("CERCLES")
                            ' The True flag, the radius variable and the radius value request a
                            ' circle layer. The background is applied only if its name is known,
                            ' and ChangeProprietesItems then pushes the settings to the items.
                            IA = mCC.OuvrePositionsVillesCercles(Table, MSH, VarX, VarY, Pr, True, .Args("VARRAYON").GetString, .Args("RAYON").GetNumber(1), False)
                            If IA Is Nothing = False Then
                                ' Implicit conversion: if the returned layer is not a MyCercles,
                                ' this raises, and the generic handler below rethrows it.
                                cer = IA
                                If Dessin.MyPathBackground.NomExist(.Args("BACKGROUND").GetString) Then
                                    cer.mBack = Dessin.MyPathBackground.Open(.Args("BACKGROUND").GetString)
                                End If
                                cer.ChangeProprietesItems()
                            End If
                        End With
                    Else
                        ' Without CERCLES the layer is built in plain point mode, with an empty
                        ' radius variable and a zero radius, and is then styled by GestionPOINTS.
                        IA = mCC.OuvrePositionsVillesCercles(Table, MSH, VarX, VarY, Pr, False, "", 0, False)
                        If IA Is Nothing = False Then GestionPOINTS(P.Item("POINTS"), IA)
                    End If

                    ' The layer's table is closed once building and styling are done.
                    If IA Is Nothing = False AndAlso IA.TableSELRAZO Is Nothing = False Then
                        IA.TableSELRAZO.CloseTable()
                    End If

                    ' Redraw order matters: the layer first, then the final map bitmap, then
                    ' Invalidate so the control repaints with the new bitmap.
                    If IsRedraw = True And IA Is Nothing = False Then
                        IA.Redraw()
                        mCC.mCarte.RedrawBMPFinal()
                        mCC.P.Invalidate()
                    End If

                Else
                    onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc IMPORTPOINTS")
                End If

            Catch ex As MyErreurException
                ' Each handler closes the validation table and rethrows the message as an
                ' InvalidCastException, so callers see one exception type. Messages from
                ' MyErreurException keep their ERREUR prefix and option name.
                If mtab Is Nothing = False Then
                    mtab.CloseTable()
                End If
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                If mtab Is Nothing = False Then
                    mtab.CloseTable()
                End If
                Throw New InvalidCastException(ex.Message)
            Catch ex As Exception
                If mtab Is Nothing = False Then
                    mtab.CloseTable()
                End If
                Throw New InvalidCastException(ex.Message)
            End Try

            ' Reached only on success or on the syntax-error path. The end-of-procedure note with
            ' elapsed time is likewise skipped when an exception is thrown.
            If mtab Is Nothing = False Then
                mtab.CloseTable()
            End If

            tps = Now.Subtract(MDeb)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc IMPORTPOINTS, le traitement a pris : " & Fonctions.FormatIntervalTemps(tps))
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Builds Pr from SETPROJECTION. ID is required and must match a declared projection, whose
        ''' Clone result then receives the angle unit, length unit and coordinate type.
        ''' </summary>
        Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
            Dim ang As GeoProjections.IProjection.UniteAngle
            Dim tpco As GeoProjections.IProjection.TypeCoordonnees
            Dim unit As GeoProjections.IProjection.UniteLongueur
            Dim id As Integer

            ' The map check comes before the IsInit test, so it fails even when SETPROJECTION is
            ' not given.
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de rapport statistique.", Op)
            End If

            If Op.IsInit = True Then
                Try
                    ang = 0
                    unit = 0
                    tpco = GeoProjections.IProjection.TypeCoordonnees.Geographiques
                    If Op.Args("ID").IsInit Then
                        ' Each unit argument is parsed by enum name on its own. An unparsable
                        ' value falls back to 0 for angle and length, and to Cartesiennes for
                        ' coordinates, not to the Geographiques set above.
                        Try
                            ang = [Enum].Parse(GetType(GeoProjections.IProjection.UniteAngle), Op.Args("ANGLE").Texte)
                        Catch ex As Exception
                            ang = 0
                        End Try
                        Try
                            unit = [Enum].Parse(GetType(GeoProjections.IProjection.UniteLongueur), Op.Args("UNITE").Texte)
                        Catch ex As Exception
                            unit = 0
                        End Try
                        Try
                            tpco = [Enum].Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), Op.Args("COORDONNEES").Texte)
                        Catch ex As Exception
                            tpco = GeoProjections.IProjection.TypeCoordonnees.Cartesiennes
                        End Try

                        id = Op.Args("ID").GetInteger(-1)
                        ' An ID with no declared projection is a blocking error.
                        If GeoProjections.Declarations.Projections.ProjByID(id) Is Nothing = False Then
                            Pr = GeoProjections.Declarations.Projections.ProjByID(id).Clone
                            Pr.AngleUnite = ang
                            Pr.Unite = unit
                            Pr.TypeCoord = tpco
                        Else
                            Throw New MyErreurException("L'identifiant de projection " & id.ToString & " n'est pas valide.", Op)
                        End If
                    Else
                        Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
                    End If
                Catch ex As MyErreurException
                    Throw (ex)
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Applies the PUCE bullet style to a point layer. An open map and a layer are required
        ''' even when POINTS is absent.
        ''' </summary>
        Private Sub GestionPOINTS(ByVal Op As MyOption, ByVal IA As IAttributable)
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de points.", Op)
            End If
            If IA Is Nothing Then
                Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
            End If

            If Op.IsInit = True Then
                Try
                    ' The layer is treated as MyVilles. A failed cast, like any error while
                    ' styling, is logged and does not stop the procedure.
                    With CType(IA, Couches.Points.MyVilles)
                        If Dessin.MyPuce.NomExist(Op.Args("PUCE").GetString) Then
                            .Puce.mPuce = Dessin.MyPuce.Open(Op.Args("PUCE").GetString)
                        End If
                        .ChangeProprietesItemsPuces()
                    End With
                    ' Messages collected by the option are forwarded to the log.
                    If Op.IsMessages = True Then
                        onInfoLog(Op.GetMessages)
                    End If
                Catch ex As Exception
                    RaiseEvent Infolog("Mauvaise valeurs pour les arguments de l'option POINTS, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' True only when both SCHEMA and INDICESCHEMA are set.
        ''' </summary>
        Private Function HasSchema(ByVal Op As MyOption) As Boolean
            If Op.Args("SCHEMA").IsInit = True And Op.Args("INDICESCHEMA").IsInit = True Then
                Return True
            End If
            Return False
        End Function

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

#Region "Declaration des Erreurs"
        ''' <summary>
        ''' Blocking error. The option form prefixes the text with ERREUR, the option name and a
        ''' note that processing stops.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Warning counterpart, with the ATTENTION prefix and a note that processing continues.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
#End Region

    End Class
End Namespace
