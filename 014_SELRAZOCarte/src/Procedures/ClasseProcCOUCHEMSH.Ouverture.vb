' Handles script options that act on the open map: printer setup and printing, choosing a
' projection, exporting layer names into a macro, raster group display, and opening map, raster
' and online tile sources. Each Gestion method receives a parsed MyOption, reads its named
' arguments through Op.Args.Item with a fallback value, and works on the shared mCC object, whose
' mCarte is the current map. Most of these methods throw MyErreurException carrying the option
' when no map is open. Lesser problems, such as an unknown printer or paper name, are logged
' through onInfoLog and that setting is skipped. Several opening paths set the shared IA field to
' the new layer or Nothing, set IsSelection to False and clear the selection.
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Parseur


Namespace Procedures
Partial Public Class ClasseProcCOUCHEMSH
    Implements IDisposable


    ''' <summary>
    ''' Configures the shared PrintDocument from the option's arguments in a fixed order: printer,
    ''' paper, resolution, orientation, margins, fit flag, optional resizing of the map to the
    ''' printable area, copies, then printing. The order matters because paper sizes and resolutions
    ''' are read from the printer just selected, and the resizing step reads the paper, margins,
    ''' resolution and orientation set before it.
    ''' </summary>
    Private Sub GestionIMPRESSION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas positionner les éléments.", Op)
        End If
        Dim PDoc As System.Drawing.Printing.PrintDocument = mCC.mPrint.PDoc
        ' When the option is not initialised, nothing is changed, but the no-map check above has
        ' already run.
        If Op.IsInit Then
            'On trouve l'argument de l'IMPRIMANTE
            If Op.Args.Item("IMPRIMANTE").IsInit Then
                Dim NumImp As Integer = -1

                'On memorise la valeur de base de l'imprimante
                Dim ValeurImpBase As String = PDoc.PrinterSettings.PrinterName
                ' NumImp ends as the index of the last installed printer whose name equals the
                ' argument; only whether it is 0 or more is used.
                Dim I As Integer = 0
                For Each PrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                    If PrinterName = Op.Args.Item("IMPRIMANTE").GetString("") Then
                        NumImp = I
                    End If
                    I = I + 1
                Next

                ' An unknown printer name leaves the current printer unchanged and logs every
                ' installed printer name so the script can be corrected.
                If NumImp >= 0 Then
                    PDoc.PrinterSettings.PrinterName = Op.Args.Item("IMPRIMANTE").GetString("")
                Else
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'argument IMPRIMANTE, consultez la liste ci-dessous :")
                    For Each PrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        onInfoLog(vbTab & vbTab & vbTab & PrinterName)
                    Next

                End If
            End If

            'On trouve l'argument du TYPE DE PAPIER
            If Op.Args.Item("PAPIER").IsInit Then
                Dim PapierOk As Boolean = False
                ' There is no Exit For, so if several paper sizes share the requested name the
                ' last one wins; the names compared come from the printer chosen above.
                For I As Integer = 0 To PDoc.PrinterSettings.PaperSizes.Count - 1
                    Dim Ps As System.Drawing.Printing.PaperSize = PDoc.PrinterSettings.PaperSizes(I)
                    If Op.Args.Item("PAPIER").GetString("") = Ps.PaperName Then
                        PDoc.DefaultPageSettings.PaperSize = Ps
                        PapierOk = True
                    End If
                Next

                If Not PapierOk Then
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'argument PAPIER, consultez la liste ci-dessous :")
                    For I As Integer = 0 To PDoc.PrinterSettings.PaperSizes.Count - 1
                        Dim Ps As System.Drawing.Printing.PaperSize = PDoc.PrinterSettings.PaperSizes(I)
                        onInfoLog(vbTab & vbTab & vbTab & Ps.PaperName)
                    Next
                End If
            End If

            'On trouve l'argument de la RESOLUTION de l'imprimante
            If Op.Args.Item("RESOLUTION").IsInit Then
                ' The fallback is the current horizontal resolution. Only X is compared, and the
                ' first listed resolution with that X is taken.
                Dim ValeurResol As Integer = Op.Args.Item("RESOLUTION").GetInteger(PDoc.DefaultPageSettings.PrinterResolution.X)
                Dim ResolOK As Boolean = False
                For I As Integer = 0 To PDoc.PrinterSettings.PrinterResolutions.Count - 1
                    If PDoc.PrinterSettings.PrinterResolutions.Item(I).X = ValeurResol Then
                        PDoc.DefaultPageSettings.PrinterResolution = PDoc.PrinterSettings.PrinterResolutions.Item(I)
                        ResolOK = True
                        Exit For
                    End If
                Next

                If Not ResolOK Then
                    onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'argument RESOLUTION, consultez la liste ci-dessous :")
                    For I As Integer = 0 To PDoc.PrinterSettings.PrinterResolutions.Count - 1
                        onInfoLog(vbTab & vbTab & vbTab & PDoc.PrinterSettings.PrinterResolutions.Item(I).X.ToString)
                    Next
                End If
            End If

            'On trouve l'argument de l'ORIENTATION de la page
            If Op.Args.Item("ORIENTATION").IsInit Then
                ' The starting value mirrors the current page orientation, so an unparsable
                ' ORIENTATION value leaves the orientation unchanged, because the exception is
                ' swallowed below.
                Dim ValeurOrient As Formes.Divers.NbPrint.OrientePage = Formes.Divers.NbPrint.OrientePage.Portrait
                If PDoc.DefaultPageSettings.Landscape Then
                    ValeurOrient = Formes.Divers.NbPrint.OrientePage.Paysage
                End If
                'On essaye de decouper la valeur de l'orientation
                Try
                    ValeurOrient = System.Enum.Parse(GetType(Formes.Divers.NbPrint.OrientePage), Op.Args.Item("ORIENTATION").GetString(ValeurOrient.ToString))
                Catch ex As Exception
                End Try

                PDoc.DefaultPageSettings.Landscape = IIf(ValeurOrient = Formes.Divers.NbPrint.OrientePage.Paysage, True, False)
            End If

            'On verifie sur on a bien toutes les valeurs des marges
            If Op.Args.Item("MARGEGAUCHE").IsInit Or Op.Args.Item("MARGEDROITE").IsInit Or Op.Args.Item("MARGEHAUT").IsInit Or Op.Args.Item("MARGEBAS").IsInit Then
                ' Each margin falls back to its current value, so giving one margin leaves the
                ' other three as they are; a negative value is ignored rather than applied.
                Dim MargeG As Integer = Op.Args.Item("MARGEGAUCHE").GetInteger(PDoc.DefaultPageSettings.Margins.Left)
                Dim MargeD As Integer = Op.Args.Item("MARGEDROITE").GetInteger(PDoc.DefaultPageSettings.Margins.Right)
                Dim MargeH As Integer = Op.Args.Item("MARGEHAUT").GetInteger(PDoc.DefaultPageSettings.Margins.Top)
                Dim MargeB As Integer = Op.Args.Item("MARGEBAS").GetInteger(PDoc.DefaultPageSettings.Margins.Bottom)
                If MargeG >= 0 Then
                    PDoc.DefaultPageSettings.Margins.Left = MargeG
                End If
                If MargeH >= 0 Then
                    PDoc.DefaultPageSettings.Margins.Top = MargeH
                End If
                If MargeD >= 0 Then
                    PDoc.DefaultPageSettings.Margins.Right = MargeD
                End If
                If MargeB >= 0 Then
                    PDoc.DefaultPageSettings.Margins.Bottom = MargeB
                End If
            End If

            'On cherche a ajuster la page
            mCC.mPrint.IsPage = Op.Args.Item("AJUSTERPAGE").IsInit

            'on active ou non le SET DIMENSIONS
            If Op.Args.Item("SETDIMENSIONS").IsInit Then
                ' Printable area is paper size minus margins, in the page settings' units.
                ' Example, portrait: paper 827 x 1169 with margins of 100 gives 627 x 969.
                Dim PR As New RectangleF(0, 0, PDoc.DefaultPageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right, PDoc.DefaultPageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Bottom - PDoc.DefaultPageSettings.Margins.Top)
                Dim ResolPrint As System.Drawing.Printing.PrinterResolution = PDoc.DefaultPageSettings.PrinterResolution
                Dim larg As Integer = mCC.mCarte.mWidth
                Dim haut As Integer = mCC.mCarte.mHeight
                ' largOrdi and hautOrdi keep the map size from before resizing, so the IMPRIMER
                ' step can tell whether a redraw is needed.
                Dim largOrdi As Integer = mCC.mCarte.mWidth
                Dim hautOrdi As Integer = mCC.mCarte.mHeight

                ' In landscape, paper width and height are swapped before margins are subtracted:
                ' the same paper gives 969 x 627.
                If PDoc.DefaultPageSettings.Landscape Then
                    'On met en paysage
                    PR = New RectangleF(0, 0, PDoc.DefaultPageSettings.PaperSize.Height - PDoc.DefaultPageSettings.Margins.Left - PDoc.DefaultPageSettings.Margins.Right, PDoc.DefaultPageSettings.PaperSize.Width - PDoc.DefaultPageSettings.Margins.Bottom - PDoc.DefaultPageSettings.Margins.Top)

                    ' The area is scaled by the printer resolution divided by 96. Example at 600:
                    ' 969 * 6.25 = 6056.25, floored to 6056, and 627 * 6.25 = 3918.75, floored to
                    ' 3918.
                    larg = Math.Floor(PR.Width * (ResolPrint.X / 96.0))
                    haut = Math.Floor(PR.Height * (ResolPrint.Y / 96.0))
                Else  'de paysage en portrait
                    larg = Math.Floor(PR.Width * (ResolPrint.X / 96.0))
                    haut = Math.Floor(PR.Height * (ResolPrint.Y / 96.0))
                End If

                ' ch is the largest uniform scale that fits the map in the target size. Example:
                ' target 3918 x 6056 and map 800 x 600 gives min(4.8975, 10.093) = 4.8975.
                Dim ch As Double = Math.Min(larg / mCC.Carte.GetWidth, haut / mCC.Carte.GetHeight)
                'On verifie si l'on doit adapter l'ajustement de la carte
                If Op.Args.Item("ISRAPPORT").IsInit Then
                    mCC.SizeControl = New System.Drawing.Size(mCC.SizeControl.Width * ch, mCC.SizeControl.Height * ch)
                    mCC.Carte.GetWidth = mCC.SizeControl.Width
                    mCC.Carte.GetHeight = mCC.SizeControl.Height
                    mCC.Carte.ChangeRapportSansRedraw(ch, True, True)
                Else
                    mCC.SizeControl = New Size(larg, haut)
                    mCC.Carte.GetWidth = larg
                    mCC.Carte.GetHeight = haut
                    mCC.Carte.CadreDessin = New Rectangle(0, 0, larg, haut)
                    mCC.Carte.AjusterRapportSansRedraw()
                    If Op.Args.Item("ISREDIMOBJETS").IsInit Then
                        mCC.Carte.ChangeRapportObjectsNonMovable(ch)
                    End If
                End If
                If Op.Args.Item("IMPRIMER").IsInit Then
                    ' Redraws the final bitmap and invalidates the display only when the target
                    ' size differs from the size captured before resizing.
                    If Not largOrdi = larg Or Not hautOrdi = haut Then
                        mCC.mCarte.RedrawBMPFinal()
                        mCC.P.Invalidate()
                    End If
                End If
            End If

            ' Copy count falls back to the current value when NBCOPIES is absent.
            PDoc.PrinterSettings.Copies = Op.Args.Item("NBCOPIES").GetInteger(PDoc.PrinterSettings.Copies)


            If Op.Args.Item("IMPRIMER").IsInit Then
                ' The print helper is given the current map just before printing, so it prints the
                ' map as resized above.
                mCC.mPrint.mCarte = mCC.mCarte
                mCC.mPrint.Imprimer(False)
            End If
            If Op.IsMessages Then
                onInfoLog(Op.GetMessages)
            End If
        End If

    End Sub


    'On peut rentre un argument faux dans la methode
    Private Sub GestionSETPROJECTION(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de projection.", Op)
        End If
        If Op.IsInit Then
            Try
                Dim IDProj As Integer
                Dim IDUnite As GeoProjections.IProjection.UniteAngle = GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
                Dim UniteFichier As GeoProjections.IProjection.UniteLongueur = GeoProjections.IProjection.UniteLongueur.METRES
                Dim TypeCOORD As GeoProjections.IProjection.TypeCoordonnees = GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD

                If Op.Args.Item("ID").IsInit Then
                    'On essaye de decouper la valeur de L'UNITE D'ANGLE
                    Try
                        ' The current default's name is passed as the fallback text, so a missing
                        ' ANGLE argument parses back to DEGRESDECIMAUX.
                        IDUnite = System.Enum.Parse(GetType(GeoProjections.IProjection.UniteAngle), Op.Args.Item("ANGLE").GetString(IDUnite.ToString))
                    Catch ex As Exception
                        IDUnite = GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
                    End Try

                    'On essaye de decouper la valeur de L'UNITE
                    Try
                        UniteFichier = System.Enum.Parse(GetType(GeoProjections.IProjection.UniteLongueur), Op.Args.Item("UNITE").GetString(UniteFichier.ToString))
                    Catch ex As Exception
                        UniteFichier = GeoProjections.IProjection.UniteLongueur.METRES
                    End Try

                    'On essaye de decouper la valeur de LA COORDONNEES
                    Try
                        ' A missing COORDONNEES argument yields PROJECTION_EST_NORD, but a value
                        ' that fails to parse yields LONGITUDES_LATITUDES.
                        TypeCOORD = System.Enum.Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), Op.Args.Item("COORDONNEES").GetString(TypeCOORD.ToString))
                    Catch ex As Exception
                        TypeCOORD = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                    End Try

                    'On fixe la projection pour la Carte
                    IDProj = Op.Args.Item("ID").GetInteger(-1)
                    ' The ID is checked against the known projections first; a missing ID becomes
                    ' -1 and goes through the same check.
                    If Not GeoProjections.Declarations.Projections.ProjByID(IDProj) Is Nothing Then
                        ' Transformation is on unless NOTRANSFORM is given.
                        Base.MyProjette.Projection(mCC, IDProj, UniteFichier, IDUnite, TypeCOORD, Not Op.Args.Item("NOTRANSFORM").IsInit, False)
                    Else
                        Throw New MyErreurException("L'identifiant de projection " & IDProj.ToString & " n'est pas valide.", Op)

                    End If
                Else
                    Throw New MyErreurException("Vous devez choisir une projection avec son identifiant.", Op)
                End If
            Catch mm As MyErreurException
                ' Rethrown so that validation errors reach the caller instead of being downgraded
                ' to the warning below.
                Throw mm
            Catch ex As Exception
                onInfoLog("ATTENTION:" & vbTab & "Mauvaise valeurs pour les arguments de l'option SETPROJECTION, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If

    End Sub

    'Methode qui place la liste des couches d'un type dans une macro
    Private Sub GestionLISTECOUCHES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        End If
        If Op.Args.Item("COUCHE").IsInit Then
            ' Macro name: the MACRO argument when given, otherwise the COUCHE value itself, with
            ' LISTE as the last fallback.
            Dim MacroArgs As String = Op.Args.Item("MACRO").GetString("")
            If MacroArgs = "" Then
                MacroArgs = Op.Args.Item("COUCHE").GetString("LISTE")
            End If

            Dim ListeCouches As New List(Of String)
            Dim CouchesIDS As String = ""
            Dim NbrCouches As Integer = 0
            ' The type name is parsed case-insensitively; an unknown name makes Enum.Parse throw
            ' and the exception is not caught here. Types without a Case branch leave the list
            ' empty.
            Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), Op.Args.Item("COUCHE").GetString(""), True), Fonctions.TypeDeParent)
                Case Fonctions.TypeDeParent.Cercle
                    For Each Entree As DictionaryEntry In mCC.mCarte.Cercles : ListeCouches.Add(CType(Entree.Value, Couches.MyCoucheFactory).NomCouche) : Next
                    ' After removal the list is emptied, so CouchesIDS stays empty and no macro is
                    ' compiled.
                    If Op.Args.Item("CLEAR").IsInit Then
                        For I As Integer = 0 To ListeCouches.Count - 1
                            mCC.mCarte.mListeCouches.Remove(ListeCouches(I))
                        Next
                        ListeCouches.Clear()
                    End If

                Case Fonctions.TypeDeParent.Flux
                    For Each Entree As DictionaryEntry In mCC.mCarte.Flux : ListeCouches.Add(CType(Entree.Value, Couches.MyCoucheFactory).NomCouche) : Next
                    If Op.Args.Item("CLEAR").IsInit Then
                        For I As Integer = 0 To ListeCouches.Count - 1
                            mCC.mCarte.mListeCouches.Remove(ListeCouches(I))
                        Next
                        ListeCouches.Clear()
                    End If

                Case Fonctions.TypeDeParent.Point
                    For Each Entree As DictionaryEntry In mCC.mCarte.Points : ListeCouches.Add(CType(Entree.Value, Couches.MyCoucheFactory).NomCouche) : Next
                    If Op.Args.Item("CLEAR").IsInit Then
                        For I As Integer = 0 To ListeCouches.Count - 1
                            mCC.mCarte.mListeCouches.Remove(ListeCouches(I))
                        Next
                        ListeCouches.Clear()
                    End If

                Case Fonctions.TypeDeParent.Polygone
                    For Each Entree As DictionaryEntry In mCC.mCarte.Polygones : ListeCouches.Add(CType(Entree.Value, Couches.MyCoucheFactory).NomCouche) : Next
                    If Op.Args.Item("CLEAR").IsInit Then
                        For I As Integer = 0 To ListeCouches.Count - 1
                            mCC.mCarte.mListeCouches.Remove(ListeCouches(I))
                        Next
                        ListeCouches.Clear()
                    End If
                Case Fonctions.TypeDeParent.Reseau
                    For Each Entree As DictionaryEntry In mCC.mCarte.Reseaux : ListeCouches.Add(CType(Entree.Value, Couches.MyCoucheFactory).NomCouche) : Next
                    If Op.Args.Item("CLEAR").IsInit Then
                        For I As Integer = 0 To ListeCouches.Count - 1
                            mCC.mCarte.mListeCouches.Remove(ListeCouches(I))
                        Next
                        ListeCouches.Clear()
                    End If
            End Select

            ' Joins the names with commas, without a trailing one: A, B, C gives "A,B,C".
            If ListeCouches.Count > 0 Then
                For I As Integer = 0 To ListeCouches.Count - 2
                    CouchesIDS &= ListeCouches(I) & ","
                Next

                CouchesIDS &= ListeCouches(ListeCouches.Count - 1)
            End If

            If CouchesIDS <> "" Then
                ' Example: macro LISTE with layers A and B compiles "%Let LISTE = A,B ;".
                Dim StrCode As String = "%Let " & MacroArgs & " = " & CouchesIDS & " ;"
                onCompile(StrCode, False, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Updates one raster group named by NOMCOUCHE: transparency settings for each raster in it,
    ''' then the visibility of its bitmap layer. An unknown group only logs a warning and returns.
    ''' </summary>
    Private Sub GestionRASTER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
        End If

        Dim NomCouche As String = Op.Args.Item("NOMCOUCHE").GetString("")

        If Not mCC.mCarte.mRasters.CleExiste(NomCouche) Then
            onInfoLogATTENTION("La couche de rasters " & NomCouche & " n'existe pas.")
            Exit Sub
        End If
        Dim MyRasters As Couches.Rasters.MyRasters = mCC.mCarte.mRasters.Item(NomCouche)
        ' Once any of the three transparency arguments is present, all three are written: an
        ' absent ISCOLORTRANSPARENT turns transparency off, the colour falls back to white and
        ' opacity to 100.
        Dim IsTrans As Boolean = Op.Args.Item("ISCOLORTRANSPARENT").IsInit
        Dim Couleur As Color = Op.Args.Item("COLORTRANSPARENT").GetColor(System.Drawing.Color.White)
        Dim Opacite As Integer = Op.Args.Item("OPACITE").GetInteger(100)
        Dim ZoomInf As Integer = Op.Args.Item("ZOOMINF").GetInteger(10)
        Dim ZoomSup As Integer = Op.Args.Item("ZOOMSUP").GetInteger(10000)

        If Op.Args.Item("OPACITE").IsInit Or Op.Args.Item("ISCOLORTRANSPARENT").IsInit Or Op.Args.Item("COLORTRANSPARENT").IsInit Then
            For Each Ra As Couches.Rasters.MyRaster In MyRasters
                Ra.ColorTransparent = Couleur
                Ra.IsTransparent = IsTrans 'On change la valeur de transparence pour tout le groupe
                Ra.Opacite = Opacite 'On change le taux d'opacité pour tout le groupe
            Next
        End If


        ' The group's bitmap layer is looked up by the group object itself; when none is found,
        ' visibility arguments are ignored.
        Dim BMPCalque As Base.Divers.MyBMPCalque = mCC.mCarte.ListeBMP.Item(MyRasters)

        If Not BMPCalque Is Nothing Then
            ' VISIBLE takes precedence over NOTVISIBLE, and the final bitmap is redrawn only when
            ' the visibility actually changes.
            If Op.Args.Item("VISIBLE").IsInit Then
                If BMPCalque.Visible = False Then
                    BMPCalque.Visible = True
                    mCC.mCarte.RedrawBMPFinal()
                End If
            ElseIf Op.Args.Item("NOTVISIBLE").IsInit Then
                If BMPCalque.Visible = True Then
                    BMPCalque.Visible = False
                    mCC.mCarte.RedrawBMPFinal()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens a source according to the arguments: an .msh file by default, an .mic map with MIC, or
    ''' with MIR a raster folder (DOSSIER) or single raster file (FICHIER). ISFONDCARTE chooses
    ''' between replacing the base map and adding to it. When both MIC and MIR are given with
    ''' FICHIER, the MIC branch runs; DOSSIER without MIR does nothing.
    ''' </summary>
    Private Sub GestionOUVRE(ByVal Op As MyOption)
        Dim FichierArgs As MyArg = Op.Args.Item("FICHIER")
        Dim DossierArgs As MyArg = Op.Args.Item("DOSSIER")
        'On essaye de charger la carte
        If FichierArgs.IsInit Or DossierArgs.IsInit Then
            Dim NomFichier As String
            'Si c'est un fichier .msh
            If FichierArgs.IsInit And Not Op.Args.Item("MIC").IsInit And Not Op.Args.Item("MIR").IsInit Then
                ' The name is resolved with the msh extension before the existence check, so the
                ' error reports the name as given while the check uses the resolved path.
                NomFichier = Selrazo.Config.Fonctions.RenvoiFichier(FichierArgs.GetString(""), "msh", False)
                If Not System.IO.File.Exists(NomFichier) Then
                    Throw New MyErreurException("Le fond de carte " & FichierArgs.GetString("") & " n'existe pas.", Op)
                Else
                    Dim NomCouche As String = Op.Args.Item("NOMCOUCHE").GetString("")
                    'si On determine que l'on ajoute ou non un fond de carte
                    If Op.Args.Item("ISFONDCARTE").IsInit Then
                        Dim Table As New Selrazo.Data.MyTable
                        Table.Fichier = NomFichier.Replace(".msh", ".selrazo")
                        ' Replacing the base map clears the selection with True, while adding a
                        ' layer below uses False; the opened layer's TableSELRAZO is closed right
                        ' after opening.
                        IA = mCC.OuvreMSH(NomFichier, NomCouche, False)
                        If Not IA Is Nothing Then
                            IsSelection = False
                            mCC.ClearSelected(True)
                            If Not IA.TableSELRAZO Is Nothing Then
                                IA.TableSELRAZO.CloseTable()
                            End If
                            IA.Opacite = Op.Args.Item("OPACITE").GetInteger(100)
                        End If
                    Else
                        ' Unlike the base-map path, a failed add is reported as an error.
                        IA = mCC.AjouteMSH(NomFichier, NomCouche, False)
                        If Not IA Is Nothing Then
                            IsSelection = False
                            mCC.ClearSelected(False)
                            IA.Opacite = Op.Args.Item("OPACITE").GetInteger(100)
                        Else
                            Throw New MyErreurException("L'ouverture du fichier " & NomFichier & " a échouée, vérifiez le format.", Op)
                        End If
                    End If
                End If

            ElseIf FichierArgs.IsInit And Op.Args.Item("MIC").IsInit Then
                NomFichier = Selrazo.Config.Fonctions.RenvoiFichier(FichierArgs.GetString(""), "mic", False)

                If Not System.IO.File.Exists(NomFichier) Then
                    Throw New MyErreurException("La carte " & FichierArgs.GetString("") & " n'existe pas.", Op)
                Else
                    mCC.OuvreMIC(NomFichier, False, False)
                    IA = Nothing
                    ' IA is set to the map only when it holds at least one element, otherwise it
                    ' stays Nothing.
                    If Not mCC.mCarte Is Nothing Then
                        If mCC.mCarte.Count > 0 Then
                            IA = mCC.mCarte
                            IsSelection = False
                            mCC.ClearSelected(True)
                        End If
                    End If
                End If
            ElseIf Op.Args.Item("MIR").IsInit Then
                If Op.Args.Item("DOSSIER").IsInit Then
                    NomFichier = Selrazo.Config.Fonctions.RenvoiPath(DossierArgs.GetString(""))
                    If Not System.IO.Directory.Exists(NomFichier) Then
                        Throw New MyErreurException("Le répertoire " & DossierArgs.GetString("") & " n'existe pas.", Op)
                    Else
                        'On verifie qu'il fait bien partie d'un rasters
                        Dim NameGroup As String = Op.Args.Item("NOMCOUCHE").GetString("")

                        If Op.Args.Item("ISFONDCARTE").IsInit Then
                            mCC.OuvreRepertoireRasterVierge(NomFichier)
                        Else
                            Dim DI As New System.IO.DirectoryInfo(NomFichier)
                            Dim IsNew As Boolean = False
                            ' A NOMCOUCHE naming a group that does not yet exist is used as is; an
                            ' empty or already used name is replaced by a free name derived from
                            ' the folder name.
                            If NameGroup <> "" Then
                                If Not mCC.mCarte.mRasters.CleExiste(NameGroup) Then
                                    IsNew = True
                                End If
                            End If
                            If Not IsNew Then NameGroup = mCC.mCarte.mRasters.GetFreeGroupe(DI.Name)
                            ' The empty group is registered before Open so the folder's rasters
                            ' are loaded into it.
                            mCC.mCarte.mRasters.Add(NameGroup, New Couches.Rasters.MyRasters)

                            mCC.mCarte.mRasters.Open(NomFichier, mCC.mCarte, False, NameGroup)

                        End If
                    End If
                ElseIf Op.Args.Item("FICHIER").IsInit Then 'Pour un fichier MIR
                    NomFichier = Selrazo.Config.Fonctions.RenvoiFichier(FichierArgs.GetString(""), "mir", False)
                    If Not System.IO.File.Exists(NomFichier) Then
                        Throw New MyErreurException("Le raster " & FichierArgs.GetString("") & " n'existe pas.", Op)
                    Else
                        Dim FI As New System.IO.FileInfo(NomFichier)
                        ' The file must pass IsMIRRasterFile, not only exist, before it is opened.
                        If Not Couches.Rasters.MyGroupesRasters.IsMIRRasterFile(FI) Then
                            Throw New MyErreurException("Le fichier " & FichierArgs.GetString("") & " n'est pas un raster Cynorel.", Op)
                        Else
                            Dim NameGroup As String = Op.Args.Item("NOMCOUCHE").GetString("")
                            If Op.Args.Item("ISFONDCARTE").IsInit Then
                                ' As base map, the map is reinitialised before the raster is
                                ' opened and IA is cleared afterwards; as an added layer, the
                                ' current map and selection are kept.
                                mCC.ReinitialisationCarte(False)
                                mCC.OuvreRasterMIR(NomFichier, NameGroup, False)
                                IA = Nothing
                                IsSelection = False
                                mCC.ClearSelected(True)
                            Else
                                mCC.OuvreRasterMIR(NomFichier, NameGroup, False)
                            End If
                        End If
                    End If
                End If 'Pour un fichier DOSSIER.MIR
            End If
        End If

    End Sub


    ''' <summary>
    ''' Opens online OpenStreetMap-style tiles, either as a new base map at a given centre and zoom
    ''' (ISFOND) or as a tile layer on the current map, then applies OPACITE to the first active
    ''' online raster and clears IA and the selection.
    ''' </summary>
    Private Sub GestionOPENSTREETMAP(ByVal Op As MyOption)

        ' OPACITE is read as an integer, default 100, and stored as Double before being assigned
        ' below.
        Dim OpacArgs As Double = Op.Args.Item("OPACITE").GetInteger(100)
        'METHODE D'AJOUT DU FOND
        If Op.Args.Item("ISFOND").IsInit Then

            ' Defaults: zoom 7, longitude 0, latitude 48.
            Dim ZoomArgs As Double = Op.Args.Item("ZOOMLEVEL").GetInteger(7)
            Dim LongArgs As Double = Op.Args.Item("LONGITUDE").GetNumber(0)
            Dim LatArgs As Double = Op.Args.Item("LATITUDE").GetNumber(48)

            ' Only the lower longitude bound and the upper latitude bound are clamped here.
            If LongArgs < -180 Then
                LongArgs = -180
            End If
            If LatArgs > 90 Then
                LatArgs = 90
            End If


            Dim Chaines As String = Op.Args.Item("TYPE").GetString("OpenStreetMap")
            ' TYPE is parsed case-insensitively; an unknown name throws from Enum.Parse without
            ' being caught.
            Dim TYPES As Couches.Rasters.MyOpenStreetMap.TileTypeEnum = [Enum].Parse(GetType(Couches.Rasters.MyOpenStreetMap.TileTypeEnum), Chaines, True)

            Me.mCC.OuvreOpenStreetMap(ZoomArgs, LongArgs, LatArgs, TYPES, False)

        Else

            Dim Chaines As String = Op.Args.Item("TYPE").GetString("OpenStreetMap")
            Dim TYPES As Couches.Rasters.MyOpenStreetMap.TileTypeEnum = [Enum].Parse(GetType(Couches.Rasters.MyOpenStreetMap.TileTypeEnum), Chaines, True)

            If Me.mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de carte en ligne.", Op)
            End If
            ' The third argument is True when the map's online raster is not yet active.
            Me.mCC.OuvreOpenStreetMap(TYPES, False, Not Me.mCC.mCarte.mOpenRaster.IsActive)

        End If

        Me.mCC.mCarte.mOpenRaster.GetFirstActiveRaster.Opacite = OpacArgs

        Me.IA = Nothing
        IsSelection = False
        mCC.ClearSelected(False)

    End Sub

End Class
End Namespace
