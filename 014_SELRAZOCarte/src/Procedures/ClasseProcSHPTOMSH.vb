' Converts shapefiles into the application's MSH map format, either one file or every .shp file in
' a folder, driven by the options of a parsed SHPTOMSH procedure. SetProcOptions reads the options
' in a fixed order: first the optional projection, then the conversion mode, which ends in
' LanceTraitement for each file. The projection is kept in mProjection and handed to every later
' conversion by this instance. Progress and errors are not returned to the caller; they are raised
' as Infolog events, so a caller must subscribe to see them.
Option Strict On
Option Explicit On

Imports Selrazo.Carte.Procedures
Imports Selrazo.Config
Imports Selrazo.Carte.Formats.Externes

Namespace Procedures



    ''' <summary>
    '''           Procedure SHPTOMSH
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class ClasseProcSHPTOMSH


#Region "MAIN"
        ''' <summary>
        ''' Projection chosen through the PROJECTION option; it stays Nothing until a valid ID is
        ''' found and then stays set for every later conversion by this instance.
        ''' </summary>
        Private mProjection As Selrazo.Parseur.GeoProjections.IProjection
        ''' <summary>
        ''' Entry point for one procedure run: it logs a start banner, applies the options, and logs
        ''' the elapsed time, with every outcome reported only through Infolog.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim t As DateTime = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc SHPTOMSH, " & t.ToLongDateString() & " " & t.ToLongTimeString())
            onInfoLog("")
            '--- definition de la projection dans le cas d'un SHP 85     
            If P.Item("PROJECTION").IsInit Then
                GestionSETPROJECTION(P.Item("PROJECTION"))
            End If

            '--- Import de tout un répertoire
            If P.Item("REPSOURCE").IsInit And P.Item("REPDEST").IsInit Then
                MigrerRepertoire(P.Item("REPSOURCE").Texte, P.Item("REPDEST").Texte)
            Else
                '--- Import d'un repertoire sur lui-meme
                If P.Item("REPSOURCE").IsInit Then
                    MigrerRepertoire(P.Item("REPSOURCE").Texte)
                Else
                    '--- Convertir un seul fichier 
                    If P.Item("FICHIERSHP").IsInit And P.Item("FICHIERMSH").IsInit Then
                        LanceTraitement(P.Item("FICHIERSHP").Texte, P.Item("FICHIERMSH").Texte)
                    Else
                        onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc SHPTOMSH")
                    End If
                End If
            End If

            ' Elapsed time covers projection setup and all conversions, measured from the
            ' timestamp logged at the start.
            Dim tf As TimeSpan = System.DateTime.Now.Subtract(t)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc SHPTOMSH, le traitement a pris : " & FormatIntervalTemps(tf))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' Builds a projection from the ID, ANGLE, UNITE and COORDONNEES arguments; nothing changes
        ''' unless ID is given and matches a known projection.
        ''' </summary>
        Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
            If Op.IsInit Then
                Try
                    Dim UA As Selrazo.Parseur.GeoProjections.IProjection.UniteAngle = Nothing
                    Dim UL As Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur = Nothing
                    Dim TC As Selrazo.Parseur.GeoProjections.IProjection.TypeCoordonnees = Parseur.GeoProjections.IProjection.TypeCoordonnees.CARTESIENNES

                    If Op.Args("ID").IsInit Then
                        Dim ID As Integer
                        Try
                            ' The fallback passed to GetString is the name of the enum's default
                            ' value; if the text does not parse, decimal degrees are used, so a
                            ' bad ANGLE never stops the setup.
                            UA = CType([Enum].Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Op.Args("ANGLE").GetString(UA.ToString)), Parseur.GeoProjections.IProjection.UniteAngle)
                        Catch ex As Exception
                            UA = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
                        End Try
                        Try

                            ' Same pattern as the angle: an unreadable UNITE falls back to metres.
                            UL = CType([Enum].Parse(GetType(Parseur.GeoProjections.IProjection.UniteLongueur), Op.Args("UNITE").GetString(UL.ToString)), Parseur.GeoProjections.IProjection.UniteLongueur)
                        Catch ex As Exception
                            UL = Parseur.GeoProjections.IProjection.UniteLongueur.Metres
                        End Try
                        Try

                            TC = CType([Enum].Parse(GetType(Parseur.GeoProjections.IProjection.TypeCoordonnees), Op.Args("COORDONNEES").GetString(TC.ToString)), Parseur.GeoProjections.IProjection.TypeCoordonnees)
                        Catch ex As Exception
                            TC = Parseur.GeoProjections.IProjection.TypeCoordonnees.CARTESIENNES
                        End Try

                        ' A missing or unreadable ID gives -1, and the lookup below then decides
                        ' whether the projection is kept.
                        ID = Op.Args("ID").GetInteger(-1)
                        ' An unknown ID leaves mProjection as it was, so an earlier valid
                        ' projection stays in force.
                        If Not Parseur.GeoProjections.Declarations.Projections.ProjByID(ID) Is Nothing Then
                            mProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(ID)
                            mProjection.AngleUnite = UA
                            mProjection.Unite = UL
                            mProjection.TypeCoord = TC
                        End If
                    End If
                Catch ex As Exception
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Each failure is logged and swallowed, so a folder cynoreln goes on with the next file.
        ''' </summary>
        Private Sub LanceTraitement(ByVal FicSHP As String, ByVal FicMSH As String)
            ' Both paths are resolved through the configuration helper before the buffer reads or
            ' writes them.
            FicSHP = Selrazo.Config.Fonctions.RenvoiFichier(FicSHP, ".selrazo", False)
            FicMSH = Selrazo.Config.Fonctions.RenvoiFichier(FicMSH, ".selrazo", False)
            Try

                ' One buffer is built per file: it reads the shapefile, optionally takes the
                ' projection, then writes the MSH output.
                Dim SB As MySHPBuffer = New MySHPBuffer
                SB.Init(FicSHP)
                ' Without a PROJECTION option the buffer keeps whatever projection it set up
                ' itself.
                If Not mProjection Is Nothing Then SB.mProjection = mProjection
                SB.SaveAs(FicMSH)

            Catch ex As Exception
                onInfoLog("ERREUR:" & vbTab & ex.Message)
            End Try
        End Sub
#End Region

#Region "Cynoreln de repertoire"

        ''' <summary>
        ''' Lance l'import d'un repertoire shp en msh
        ''' </summary>
        ''' <param name="Rep1"></param>
        ''' <param name="Rep2"></param>
        ''' <remarks></remarks>
        Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
            ' Folder arguments may be library names from the configuration; when one matches, the
            ' mapped path replaces it before the existence checks.
            If Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep1)
            If Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep2)
            If System.IO.Directory.Exists(Rep1) Then
                If System.IO.Directory.Exists(Rep2) Then
                    Dim l() As String
                    ' Only the top level of the source folder is scanned; subfolders are ignored.
                    l = System.IO.Directory.GetFiles(Rep1, "*.shp")
                    Dim i As Integer
                    For i = 0 To l.Length - 1
                        Dim f As New System.IO.FileInfo(l(i))
                        ' The output name drops only the last extension, so Rep1\COMMUNE.shp
                        ' becomes Rep2\COMMUNE.msh and a.b.shp becomes a.b.msh.
                        LanceTraitement(l(i), IO.Path.Combine(Rep2, f.Name.Substring(0, f.Name.LastIndexOf(".")) & ".msh"))
                    Next i
                Else
                    onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
            End If
        End Sub

        ''' <summary>
        ''' Converts a folder in place: each .msh file is written beside its .shp source.
        ''' </summary>
        Public Sub MigrerRepertoire(ByVal Rep As String)
            MigrerRepertoire(Rep, Rep)
        End Sub

#End Region

#Region "Infolog"

        Public Event Infolog(ByVal Info As String)
        ''' <summary>
        ''' Raising with no subscriber does nothing, so messages from an unobserved instance are
        ''' lost.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub



#End Region


    End Class

End Namespace
