' Converts ESRI shapefiles to .msh maps, either one named file or every .shp of a folder.
' SetProcOptions first applies an optional PROJECTION option, kept in mProjection, then picks the
' mode from the options present. Both modes end in LanceTraitement, which converts one file and
' logs its error instead of throwing, so a folder run goes on past a failing file.
Imports SELRAZO.Config
Imports SELRAZO.Utilities

Namespace Procedures
Public Class ClasseProcSHPTOMSH
    ''' <summary>
    ''' Set by GestionSETPROJECTION and applied to every later conversion by this instance; while
    ''' Nothing, MySHPBuffer's projection is left untouched.
    ''' </summary>
    Private mProjection As Parseur.GeoProjections.IProjection

    Public Event Infolog(ByVal Info As String)

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim HeureD As DateTime = Now()
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc SHPTOMSH, " & HeureD.ToLongDateString & " " & HeureD.ToLongTimeString)
        onInfoLog("")

        If P.Exist("PROJECTION") Then GestionSETPROJECTION(P.Item("PROJECTION"))


        ' Modes are tried in order: REPSOURCE with REPDEST, REPSOURCE alone writing next to the
        ' sources, then FICHIERSHP with FICHIERMSH. Anything else only logs a syntax error.
        If P.Exist("REPSOURCE") And P.Exist("REPDEST") Then
            MigrerRepertoire(P.Item("REPSOURCE").Texte, P.Item("REPDEST").Texte)
        ElseIf P.Exist("REPSOURCE") Then
            MigrerRepertoire(P.Item("REPSOURCE").Texte)
        ElseIf P.Exist("FICHIERSHP") And P.Exist("FICHIERMSH") Then
            LanceTraitement(P.Item("FICHIERSHP").Texte, P.Item("FICHIERMSH").Texte)
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc SHPTOMSH")
        End If
        Dim MsgFin As String = "NOTE:" & vbTab & "Fin de la Proc SHPTOMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(System.DateTime.Now.Subtract(HeureD))
        onInfoLog("")
        onInfoLog(MsgFin)
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Applies only when ID is given. ANGLE, UNITE and COORDONNEES default to Degre, Metre and
    ''' LongLatt when absent, since the default string is the current enum name; a value Enum.Parse
    ''' rejects falls back to Degre, Metre and Géographique. An ID with no projection leaves
    ''' mProjection as it was, and other failures are logged as ATTENTION.
    ''' </summary>
    Private Sub GestionSETPROJECTION(ByVal Op As SELRAZO.Config.MyOption)
        If Op.IsInit Then
            Try
                Dim UnitAng = Parseur.GeoProjections.IProjection.UniteAngle.Degre
                Dim TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LongLatt
                Dim Unite = Parseur.GeoProjections.IProjection.UniteLongueur.Metre

                Dim ProjID As Integer
                TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LongLatt
                If Op.Args.Exist("ID") Then
                    Try
                        UnitAng = System.Enum.Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Op.Args("ANGLE").GetString(UnitAng.ToString()))
                    Catch ex As System.Exception
                        UnitAng = Parseur.GeoProjections.IProjection.UniteAngle.Degre
                    End Try
                    Try
                        Unite = System.Enum.Parse(GetType(Parseur.GeoProjections.IProjection.UniteLongueur), Op.Args("UNITE").GetString(Unite.ToString()))
                    Catch ex As System.Exception
                        Unite = Parseur.GeoProjections.IProjection.UniteLongueur.Metre
                    End Try
                    Try
                        TypeCoord = System.Enum.Parse(GetType(Parseur.GeoProjections.IProjection.TypeCoordonnees), Op.Args("COORDONNEES").GetString(TypeCoord.ToString()))
                    Catch ex As System.Exception
                        TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.Géographique
                    End Try
                    ProjID = Op.Args("ID").GetInteger(-1)
                    If Parseur.GeoProjections.Declarations.Projections.ItemByIDProj(ProjID) IsNot Nothing Then
                        Me.mProjection = Parseur.GeoProjections.Declarations.Projections.ItemByIDProj(ProjID)
                        Me.mProjection.AngleUnite = UnitAng
                        Me.mProjection.Unite = Unite
                        Me.mProjection.TypeCoord = TypeCoord

                    End If
                End If

            Catch ex As System.Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Resolves both names with RenvoiFichier, reads the shapefile, sets the projection if one was
    ''' chosen and saves as .msh. Any error is logged as ERREUR and not rethrown.
    ''' </summary>
    Private Sub LanceTraitement(ByVal FicSHP As String, ByVal FicMSH As String)

        FicSHP = RenvoiFichier(FicSHP)
        FicMSH = RenvoiFichier(FicMSH)

        Try
            Dim S1 As New Carte.Formats.Externes.MySHPBuffer
            S1.Init(FicSHP)
            If Me.mProjection IsNot Nothing Then S1.mProjection = Me.mProjection
            S1.SaveAs(FicMSH)

        Catch ex As Exception
            onInfoLog("ERREUR:" & vbTab & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Names registered in the configured libraries are replaced by their paths. Each .shp in Rep1
    ''' is written to Rep2 under its name up to the last dot, so routes.v2.shp gives
    ''' Rep2\routes.v2.msh; a missing folder only logs.
    ''' </summary>
    Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)

        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep1)
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep2)

        If IO.Directory.Exists(Rep1) Then
            If IO.Directory.Exists(Rep2) Then

                Dim Files() = IO.Directory.GetFiles(Rep1, "*.shp")

                For i = 0 To Files.Length - 1
                    Dim F As New IO.FileInfo(Files(i))
                    LanceTraitement(Files(i), Rep2 & "\" & F.Name.Substring(0, F.Name.LastIndexOf(".")) & ".msh")
                Next
            Else
                onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
        End If
    End Sub
    ''' <summary>
    ''' Converts a folder in place, each .msh written beside its .shp.
    ''' </summary>
    Public Sub MigrerRepertoire(ByVal Rep As String)
        MigrerRepertoire(Rep, Rep)
    End Sub

    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
End Class
End Namespace
