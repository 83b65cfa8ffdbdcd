' Imports a table of point positions into the open map as a new layer, drawn either as circles or
' as point markers. SetProcOptions checks the TABLE, FICHIERMSH, VARX and VARY options against the
' table file and lets GestionSETPROJECTION store a projection in Pr. It then asks the
' CartesControl to build the layer from the same path with that projection, and styles the layer
' from the CERCLES or POINTS option. Any exception inside the procedure reaches the caller as an
' InvalidCastException that carries only the message, after the table is closed, and all progress
' goes out through the Infolog event.
Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Formats.Internes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Carte.MyLib

Namespace Procedures
Public Class ClasseProcIMPORTPOINTS

    Public Event Infolog(ByVal Info As String)
    Private mCC As CartesControl
    ''' <summary>
    ''' Filled by SetProcOptions: the resolved table path, the resolved output mesh path, and the
    ''' names of the X and Y position variables.
    ''' </summary>
    Private Table, MSH, VarX, VarY As String
    ''' <summary>
    ''' Set only by GestionSETPROJECTION and kept between calls, so without SETPROJECTION the layer
    ''' gets the previous call's projection, or Nothing on the first call.
    ''' </summary>
    Private Pr As IProjection
    Private IsRedraw As Boolean

    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim d As MyTable
        Dim debut As DateTime = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc IMPORTPOINTS, " & debut.ToLongDateString & " " & debut.ToLongTimeString)
        onInfoLog("")
        Try
            ' All four options are required; if one is missing, nothing is opened and only a
            ' syntax error is logged, with no exception.
            If P.Item("TABLE").IsInit And P.Item("FICHIERMSH").IsInit And P.Item("VARX").IsInit And P.Item("VARY").IsInit Then
                ' verifications des fichiers en entrée
                Table = RenvoiFichier(P.Item("TABLE").GetString, ".selrazo", False)
                ' Existence is checked before opening, so a missing file gives a message tied to
                ' the TABLE option.
                If Not File.Exists(Table) Then Throw New MyErreurException("La table " & Table & " n'existe pas !", P.Item("TABLE"))
                d = New MyTable
                d.Fichier = Table
                If d.N = 0 Then Throw New MyErreurException("La table " & Table & " n'est pas valide !", P.Item("TABLE"))
                'Fichier de sortie
                MSH = RenvoiFichier(P.Item("FICHIERMSH").GetString, ".msh", False)
                'Variables de positionnement des cercles
                VarX = P.Item("VARX").GetString
                VarY = P.Item("VARY").GetString
                If Not (d.VariablesAttributs.VariableExiste(VarX)) Then
                    Throw New MyErreurException("La variable " & VarX & " n'est pas dans la table !", P.Item("VARX"))
                End If
                If Not (d.VariablesAttributs.VariableExiste(VarY)) Then
                    Throw New MyErreurException("La variable " & VarY & " n'est pas dans la table !", P.Item("VARY"))
                End If
                ' The table is opened only for these checks and is closed before the layer is
                ' built from the same path.
                d.CloseTable()
                ' Called even when SETPROJECTION is absent, because it also throws when no map is
                ' open.
                GestionSETPROJECTION(P.Item("SETPROJECTION"))
                Dim IA As MyCoucheFactory
                IsRedraw = Not (P.Item("NOREDRAW").IsInit)
                If P.Item("CERCLES").IsInit Then
                    Dim OpC As MyOption, C As MyCercles
                    OpC = P.Item("CERCLES")
                    ' Circle mode passes True, the radius variable named by VARRAYON and the RAYON
                    ' number read with GetNumber(1); the layer is then used as MyCercles.
                    IA = mCC.OuvrePositionsVillesCercles(Table, MSH, VarX, VarY, Pr, True, OpC.Args("VARRAYON").GetString, OpC.Args("RAYON").GetNumber(1), False)
                    C = IA
                    ' An unknown BACKGROUND name keeps the current background, but the item
                    ' properties are refreshed either way.
                    If MyBackgrounds.Instance.ContainsKey(OpC.Args("BACKGROUND").GetString) Then
                        C.Back = MyBackgrounds.Instance(OpC.Args("BACKGROUND").GetString)
                    End If
                    C.ChangeProprietesItems()
                Else
                    'appelle la procedure de dessin de couche
                    IA = mCC.OuvrePositionsVillesCercles(Table, MSH, VarX, VarY, Pr, False, "", 0, False)
                    If Not (IA Is Nothing) Then GestionPOINTS(P.Item("POINTS"), IA)
                End If
                ' Closes the table the layer holds; IA may be Nothing, so every use after this is
                ' guarded.
                If Not (IA Is Nothing) AndAlso Not (IA.TableSELRAZO Is Nothing) Then IA.TableSELRAZO.CloseTable()
                If IsRedraw And Not (IA Is Nothing) Then
                    ' The layer is redrawn first, then the final map bitmap, then the control is
                    ' invalidated so the new bitmap is painted.
                    IA.ReDrawIA()
                    mCC.mCarte.RedrawBMPFinal()
                    mCC.P.Invalidate()
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc IMPORTPOINTS")
            End If
        Catch ex1 As MyErreurException
            If Not d Is Nothing Then d.CloseTable()
            Throw New InvalidCastException(ex1.Message)
        Catch ex2 As MyAttentionException
            If Not d Is Nothing Then d.CloseTable()
            Throw New InvalidCastException(ex2.Message)
        Catch ex3 As Exception
            If Not d Is Nothing Then d.CloseTable()
            Throw New InvalidCastException(ex3.Message)
        End Try
        If Not d Is Nothing Then d.CloseTable()

        Dim interv As TimeSpan = Date.Now.Subtract(debut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc IMPORTPOINTS, le traitement a pris : " & FormatIntervalTemps(interv))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Builds Pr from SETPROJECTION: the ID picks a catalogue projection, and the returned copy
    ''' gets the angle unit, length unit and coordinate type. No open map, or a missing or unknown
    ''' ID, raises MyErreurException and stops the procedure. Any other failure is only logged as a
    ''' warning, and processing goes on.
    ''' </summary>
    Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, " & "vous ne pouvez pas définir de rapport statistique.", Op)
        If Not Op.IsInit Then Exit Sub
        Try
            Dim unit As IProjection.UniteAngle = 0
            Dim unitl As IProjection.UniteLongueur = 0
            Dim tc As IProjection.TypeCoordonnees = 2
            Dim id As Integer

            ' An enum argument that does not parse falls back instead of failing: 0 for ANGLE and
            ' for UNITE, 1 for COORDONNEES.
            If Op.Args("ID").IsInit Then
                Try
                    unit = [Enum].Parse(GetType(IProjection.UniteAngle), Op.Args("ANGLE").Texte)
                Catch ex As Exception
                    unit = 0
                End Try
                Try
                    unitl = [Enum].Parse(GetType(IProjection.UniteLongueur), Op.Args("UNITE").Texte)
                Catch ex As Exception
                    unitl = 0
                End Try
                Try
                    tc = [Enum].Parse(GetType(IProjection.TypeCoordonnees), Op.Args("COORDONNEES").Texte)
                Catch ex As Exception
                    tc = 1
                End Try
                id = Op.Args("ID").GetInteger(-1)
                If Not (Parseur.GeoProjections.Declarations.Projections.ProjByID(id) Is Nothing) Then
                    ' The unit settings below apply to the result of Clone, not to the entry that
                    ' ProjByID returns.
                    Pr = DirectCast(Parseur.GeoProjections.Declarations.Projections.ProjByID(id).Clone, IProjection)
                    Pr.AngleUnite = unit
                    Pr.Unite = unitl
                    Pr.TypeCoord = tc
                Else
                    Throw New MyErreurException("L'identifiant de projection " & id.ToString & " n'est pas valide.", Op)
                End If
            Else
                Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
            End If
        Catch ex1 As MyErreurException
            ' Validation errors pass through unchanged so SetProcOptions stops; everything else
            ' only produces the warning below.
            Throw ex1
        Catch ex As Exception
            onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A map and a layer are required even when POINTS is absent. IA must be a MyVilles, otherwise
    ''' the cast fails and only a warning is raised.
    ''' </summary>
    Private Sub GestionPOINTS(ByVal Op As MyOption, ByVal IA As MyCoucheFactory)
        If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, " & "vous ne pouvez pas gérer de couche de points.", Op)
        If IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Not Op.IsInit Then Exit Sub
        Try
            Dim po As MyVilles
            po = DirectCast(IA, MyVilles)
            ' An unknown PUCE name keeps the current marker, but the items are still refreshed.
            If MyPuces.Instance.ContainsKey(Op.Args("PUCE").GetString) Then
                po.Puce.mPuce = MyPuces.Instance(Op.Args("PUCE").GetString)
            End If
            po.ChangeProprietesItemsPuces()
            If Op.IsMessages Then onInfoLog(Op.GetMessages)
        Catch ex As Exception
            RaiseEvent Infolog("Mauvaise valeurs pour les arguments de l'option POINTS, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only when both the SCHEMA and INDICESCHEMA arguments are set.
    ''' </summary>
    Private Function HasSchema(ByVal Op As MyOption) As Boolean
        If Op.Args("SCHEMA").IsInit And Op.Args("INDICESCHEMA").IsInit Then Return True
        Return False
    End Function

    ' création des procédures d'appel des evènements
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub

    Private Class MyErreurException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            ' Builds two ERREUR lines: one names the option and says processing stops, the other
            ' holds the message.
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Private Class MyAttentionException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            ' Same layout as the error form, with ATTENTION lines saying processing continues.
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Class
End Namespace
