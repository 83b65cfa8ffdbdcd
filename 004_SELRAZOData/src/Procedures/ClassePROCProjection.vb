' Reprojects the coordinate columns of a .selrazo table row by row and writes each transformed row
' to an output table. SetProcOptions runs the steps in a fixed order: GestionTABLE opens the
' input, GestionTABLEOUT names the output, GestionPROJPARAMS builds the shared transform Proj,
' GestionVARIABLES turns the source coordinate columns into iX, iY and iZ, and Execute loops over
' the rows. Execute needs Proj and those indices to be set first, and GestionVARIABLES reads
' Proj's source coordinate type, so the order cannot change. Panel messages from both tables are
' passed on through AffichePanels.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Namespace Procedures
    Public Class ClassePROCProjection
        Public Event InfoLog(ByVal Info As String)
        Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOUT As String, ByVal KeepVars As String)

        ''' <summary>
        ''' Ta is the input table opened in GestionTABLE; TaOUT receives the transformed rows and is
        ''' closed at the end of Execute.
        ''' </summary>
        Dim Ta As New MyTable
        Dim TaOUT As New Data.MyTable

        ''' <summary>
        ''' Built by GestionPROJPARAMS; its source coordinate type picks the input columns in
        ''' GestionVARIABLES, and its destination type picks the output columns in Execute.
        ''' </summary>
        Dim Proj As GeoProjections.MyProjectionTransform
        ''' <summary>
        ''' Zero-based positions of the source coordinate columns in a row array, with -1 meaning
        ''' unset. iZ only gets a value for a Cartesian source (case 0), and while it stays -1
        ''' Execute builds a two-component point.
        ''' </summary>
        Dim iX As Integer = -1
        Dim iY As Integer = -1
        Dim iZ As Integer = -1

        Dim mP As MyProc

        ''' <summary>
        ''' Passes progress panel messages from both tables on to this class's own AffichePanel
        ''' event.
        ''' </summary>
        Public Sub New()
            AddHandler Ta.AffichePanel, AddressOf AffichePanels
            AddHandler TaOUT.AffichePanel, AddressOf AffichePanels
        End Sub
        Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
            RaiseEvent AffichePanel(Index, Info)
        End Sub
        ''' <summary>
        ''' Stores the options for the Gestion methods, then runs them and Execute in order and
        ''' times the whole run. Exceptions thrown by GestionTABLE or GestionVARIABLES are not
        ''' caught here, so they leave the method before the closing log lines.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            mP = P
            Dim Y As DateTime = Now
            Dim Ecart As TimeSpan
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc PROJECTION, " & Y.ToLongDateString & " " & Y.ToLongTimeString)
            onInfoLog("")
            ' Without a TABLE option nothing is read or written; only an error line is logged.
            If P.Item("TABLE").IsInit Then
                GestionTABLE()
                GestionTABLEOUT()
                GestionPROJPARAMS()
                GestionVARIABLES()
                Execute()
            Else
                onInfoLog("ERREUR:" & vbTab & "Aucune table n'est spécifiez")
            End If
            Ecart = DateTime.Now.Subtract(Y)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc PROJECTION, le traitement a pris : " & FormatIntervalTemps(Ecart))
            onInfoLog("")
        End Sub
        ''' <summary>
        ''' Works on a clone of the input variable list, so the output can gain destination columns
        ''' the input lacks; a column that already has the same name is reused and overwritten.
        ''' </summary>
        Public Sub Execute()

            Dim NVar As Parseur.MyVariables
            NVar = Ta.VariablesAttributs.Clone
            Dim iX1, iY1, iZ1 As Integer
            ' Case 0 adds X, Y and Z, case 1 adds LAMBDA and PHI, and case 2 adds EST and NORD;
            ' iX1, iY1 and iZ1 then point at those variables in NVar. iZ1 is only set and written
            ' for case 0.
            Select Case Proj.mProjDestination.TypeCoord
                Case 0
                    If Not NVar.VariableExiste("X") Then NVar.Add("X", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Coordonnées X")
                    If Not NVar.VariableExiste("Y") Then NVar.Add("Y", Parseur.MyVariable.TypeDeVariable.Numeric, "0.000", "Coordonnées Y")
                    If Not NVar.VariableExiste("Z") Then NVar.Add("Z", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Coordonnées Z")
                    iX1 = NVar.IndiceVariable("X")
                    iY1 = NVar.IndiceVariable("Y")
                    iZ1 = NVar.IndiceVariable("Z")
                Case 1
                    If Not NVar.VariableExiste("LAMBDA") Then NVar.Add("LAMBDA", Parseur.MyVariable.TypeDeVariable.Numeric, "0.000", "Longitude")
                    If Not NVar.VariableExiste("PHI") Then NVar.Add("PHI", Parseur.MyVariable.TypeDeVariable.Numeric, "0.000", "Latitude")
                    iX1 = NVar.IndiceVariable("LAMBDA")
                    iY1 = NVar.IndiceVariable("PHI")
                Case 2
                    If Not NVar.VariableExiste("EST") Then NVar.Add("EST", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Coordonnées Est projetées")
                    If Not NVar.VariableExiste("NORD") Then NVar.Add("NORD", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Coordonnées Nord Projetées")
                    iX1 = NVar.IndiceVariable("EST")
                    iY1 = NVar.IndiceVariable("NORD")
            End Select


            Dim L() As String
            For iL As Integer = 1 To Ta.N
                L = Ta.RecupLigneTexte(iL)
                ' Grows the row by two slots, since the new upper bound is the old length plus
                ' one: a 5-value row gets upper bound 6, so 7 slots, to hold the destination
                ' columns added to NVar.
                ReDim Preserve L(0 To L.Length + 1)
                If Proj.mProjDestination.TypeCoord = 0 Then
                    ' A Cartesian destination needs a third slot, so the 7-slot row becomes 8.
                    ReDim Preserve L(0 To L.Length)
                End If
                ' A row whose point construction or transform throws is skipped and not written to
                ' TaOUT.
                Try
                    ' The iX and iY columns, and iZ for a Cartesian source, are passed as text.
                    Dim Coord As GeoProjections.MyTriPoint
                    If iZ >= 0 Then
                        Coord = New GeoProjections.MyTriPoint(L(iX), L(iY), L(iZ))
                    Else
                        Coord = New GeoProjections.MyTriPoint(L(iX), L(iY))
                    End If
                    ' The result replaces Coord, and its components go back into the row as text
                    ' in the destination columns.
                    Coord = Proj.Transform(Coord)
                    If Proj.mProjDestination.TypeCoord = 0 Then
                        L(iX1) = Coord.X.ToString
                        L(iY1) = Coord.Y.ToString
                        L(iZ1) = Coord.Z.ToString
                    Else
                        L(iX1) = Coord.X.ToString
                        L(iY1) = Coord.Y.ToString
                    End If
                    ' The whole row, original columns included, is loaded into NVar and appended
                    ' to the output table.
                    NVar.SetValues(L)
                    TaOUT.RempliTab(NVar, False)
                Catch ex As Exception

                End Try
            Next
            ' RempliFin and then CloseTable run once after the loop, even when no row was written.
            TaOUT.RempliFin()
            TaOUT.CloseTable()
        End Sub

        Public Sub GestionTABLE()
            Ta.Fichier = RenvoiFichier(mP.Item("TABLE").Texte, ".selrazo")
            ' An empty or missing table stops the proc by throwing; SetProcOptions does not catch
            ' it.
            If Ta.N = 0 Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & mP.Item("TABLE").Texte & " n'existe pas ou est vide")
            End If
        End Sub

        Public Sub GestionTABLEOUT()

            Dim NomTableOut As String
            ' Without TABOUT, results go to the TEMP._ProjectionResultat table.
            If mP.Item("TABOUT").IsInit Then
                NomTableOut = RenvoiFichier(mP.Item("TABOUT").Texte, ".selrazo")
            Else
                NomTableOut = RenvoiFichier("TEMP._ProjectionResultat", ".selrazo")
            End If
            TaOUT.NouveauFichier = NomTableOut
        End Sub

        ''' <summary>
        ''' The defaults are decimal degrees, a longitude/latitude source and an east/north
        ''' destination. Each option that is present overrides one of them, and an unknown value is
        ''' logged and replaced by the default.
        ''' </summary>
        Public Sub GestionPROJPARAMS()
            Dim Proj1, Proj2 As GeoProjections.IProjection
            Proj1 = Nothing
            Proj2 = Nothing
            Dim UniteAngulaire As GeoProjections.IProjection.UniteAngle = GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX

            Dim SysCoordSource As GeoProjections.IProjection.TypeCoordonnees = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            Dim SysCoordDestination As GeoProjections.IProjection.TypeCoordonnees = GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD
            If mP.Item("SOURCEPROJECTION").IsInit Then
                If Projections.CleExiste(mP.Item("SOURCEPROJECTION").Texte) Then
                    Proj1 = Projections(mP.Item("SOURCEPROJECTION").Texte)
                Else
                    onInfoLog("ATTENTION:" & vbTab & mP.Item("SOURCEPROJECTION").Texte & " n'est pas une projection référencée.")
                    onInfoLog("ATTENTION:" & vbTab & "Aucune projection ne sera utilisée par défaut.")
                End If
                ' The destination starts out as the source projection, so giving only
                ' SOURCEPROJECTION keeps the same system with other coordinate types; a valid
                ' DESTINATIONPROJECTION replaces it.
                Proj2 = Proj1
            End If
            If mP.Item("DESTINATIONPROJECTION").IsInit Then
                If Projections.CleExiste(mP.Item("DESTINATIONPROJECTION").Texte) Then
                    Proj2 = Projections(mP.Item("DESTINATIONPROJECTION").Texte)
                Else
                    onInfoLog("ATTENTION:" & vbTab & mP.Item("DESTINATIONPROJECTION").Texte & " n'est pas une projection référencée.")
                    onInfoLog("ATTENTION:" & vbTab & "Aucune projection ne sera utilisée par défaut.")
                End If

            End If
            If mP.Item("SOURCESYSTEMECOORDONNEES").IsInit Then
                Try
                    SysCoordSource = [Enum].Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), mP.Item("SOURCESYSTEMECOORDONNEES").Texte.ToUpper)
                    ' Enum.Parse also accepts numeric text, so a value such as "7" parses without
                    ' error; IsDefined rejects numbers outside the enum and sends them to the
                    ' fallback in the Catch.
                    If Not [Enum].IsDefined(GetType(GeoProjections.IProjection.TypeCoordonnees), SysCoordSource) Then
                        Throw New ArgumentException(mP.Item("SOURCESYSTEMECOORDONNEES").Texte)
                    End If
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & mP.Item("SOURCESYSTEMECOORDONNEES").Texte.ToUpper & " n'est pas un argument correct pour l'option SOURCESYSTEMECOORDONNEES.")
                    onInfoLog("ATTENTION:" & vbTab & "LONGITUDES_LATITUDES sera utilisée par défaut.")
                    SysCoordSource = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                End Try
            End If
            If mP.Item("DESTINATIONSYSTEMECOORDONNEES").IsInit Then
                Try
                    ' Same check as for the source: numeric text outside the enum falls back to
                    ' PROJECTION_EST_NORD.
                    SysCoordDestination = [Enum].Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), mP.Item("DESTINATIONSYSTEMECOORDONNEES").Texte.ToUpper)
                    If Not [Enum].IsDefined(GetType(GeoProjections.IProjection.TypeCoordonnees), SysCoordDestination) Then
                        Throw New ArgumentException(mP.Item("DESTINATIONSYSTEMECOORDONNEES").Texte)
                    End If
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & mP.Item("DESTINATIONSYSTEMECOORDONNEES").Texte.ToUpper & " n'est pas un argument correct pour l'option DESTINATIONSYSTEMECOORDONNEES.")
                    onInfoLog("ATTENTION:" & vbTab & "PROJECTION_EST_NORD sera utilisée par défaut.")
                    SysCoordDestination = GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                End Try
            End If
            If mP.Item("UNITEANGULAIRE").IsInit Then
                Try
                    UniteAngulaire = [Enum].Parse(GetType(GeoProjections.IProjection.UniteAngle), mP.Item("UNITEANGULAIRE").Texte.ToUpper)
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & mP.Item("UNITEANGULAIRE").Texte.ToUpper & " n'est pas un argument correct pour l'option UNITEANGULAIRE.")
                    onInfoLog("ATTENTION:" & vbTab & "DEGRES sera utilisée par défaut.")
                    UniteAngulaire = GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
                End Try
            End If


            ' Builds a fresh transform on each call. The angle unit is written onto the projection
            ' objects taken from Projections; the destination is a clone, and when no destination
            ' was found a clone of the source takes its place.
            Proj = New GeoProjections.MyProjectionTransform
            If Proj1 IsNot Nothing Then
                Proj1.Unite = UniteAngulaire
                Proj.ProjectionSource = Proj1
                If Proj2 IsNot Nothing Then
                    Proj2.Unite = UniteAngulaire
                    Proj.ProjectionDestination = Proj2.Clone
                Else
                    Proj.ProjectionDestination = Proj1.Clone
                End If
            End If

            ' Coordinate types are set on the transform's own source and destination whether or
            ' not a projection was assigned above.
            Proj.mProjSource.TypeCoord = SysCoordSource
            Proj.mProjDestination.TypeCoord = SysCoordDestination


        End Sub

        ''' <summary>
        ''' Checks, by source coordinate type, that the coordinate variables named in the options
        ''' exist in the input table, and stores their positions. IsVarInTab reports missing names
        ''' through Err, and any missing or unspecified name throws.
        ''' </summary>
        Public Sub GestionVARIABLES()
            Dim Err As String

            Select Case Proj.mProjSource.TypeCoord
                Case 0
                    If mP.Item("X").IsInit And mP.Item("Y").IsInit And mP.Item("Z").IsInit Then
                        Ta.IsVarInTab(mP.Item("X").Texte & " " & mP.Item("Y").Texte & " " & mP.Item("Z").Texte, Err)
                        If Err <> "" Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "Le fichier " & mP.Item("TABLE").Texte & " ne contient pas les variables " & Err)
                        End If
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables de coordonnées cartésiennes X, Y et Z doivent être spécifiées.")
                    End If
                    ' The -1 turns the position IndiceVar returns into an index into the
                    ' zero-based row array from RecupLigneTexte: position 3 is read from L(2).
                    iX = Ta.IndiceVar(mP.Item("X").Texte) - 1
                    iY = Ta.IndiceVar(mP.Item("Y").Texte) - 1
                    iZ = Ta.IndiceVar(mP.Item("Z").Texte) - 1
                Case 1

                    If mP.Item("VARLONGITUDE").IsInit And mP.Item("VARLATITUDE").IsInit Then
                        Ta.IsVarInTab(mP.Item("VARLONGITUDE").Texte & " " & mP.Item("VARLATITUDE").Texte, Err)
                        If Err <> "" Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "Le fichier " & mP.Item("TABLE").Texte & " ne contient pas les variables " & Err)
                        End If
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables de coordonnées angulaires VARLONGITUDE et VARLATITUDE doivent être spécifiées.")
                    End If
                    iX = Ta.IndiceVar(mP.Item("VARLONGITUDE").Texte) - 1
                    iY = Ta.IndiceVar(mP.Item("VARLATITUDE").Texte) - 1
                Case 2
                    If mP.Item("XEST").IsInit And mP.Item("YNORD").IsInit Then
                        Ta.IsVarInTab(mP.Item("XEST").Texte & " " & mP.Item("YNORD").Texte, Err)
                        If Err <> "" Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "Le fichier " & mP.Item("TABLE").Texte & " ne contient pas les variables " & Err)
                        End If
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables de coordonnées en projection XEST et YNORD doivent être spécifiées.")
                    End If
                    iX = Ta.IndiceVar(mP.Item("XEST").Texte) - 1
                    iY = Ta.IndiceVar(mP.Item("YNORD").Texte) - 1


            End Select

        End Sub

        ''' <summary>
        ''' Every log line of the proc passes through here to the InfoLog event.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

    End Class
End Namespace
