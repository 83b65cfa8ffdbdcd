' Shared helpers and program-wide state: colour builders, hex conversion, time formatting, zoom
' stepping, and expansion of %FORMAT(value,pattern) macros in text. RemplaceFormat drives the
' macro path. It finds each macro, uses FermePar to locate its closing parenthesis, AlimenteMacro
' to split the arguments and FormatValeur to render them. GetZoomFactor walks the ZoomAutomatiques
' levels in the direction set by ZoomSens. The public fields hold the current selection, zoom and
' per-element move modes, which other code reads and sets.
Imports Selrazo.Utilities.Outils

Public Module Fonctions
    ''' <summary>
    ''' The six move-mode enums below share the same ten names in the same order, so each name has
    ''' the same underlying value (0 to 9, Normal being 9) in every one of them.
    ''' </summary>
    Public Enum ModeDeplacement
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    Public Enum ModeDeplacementDupliquees
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    Public Enum ModeDeplacementObjet
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    Public Enum ModeDeplacementImage
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    Public Enum ModeDeplacementPOLYGONES
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    Public Enum ModeDeplacementObjets
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
    ''' <summary>
    ''' Module fields are single program-wide values, so a change made by one caller is seen by all
    ''' others; the defaults are rectangle selection, centroid test, add mode, Keep, and zooming in.
    ''' </summary>
    Public mSelectionMode As SelectionMode = SelectionMode.Rectangle
    Public mIntersection As TypeIntersection = TypeIntersection.Centroid
    Public ModeSelection As ModeSelectionEnum = ModeSelectionEnum.Add
    Public ModeSelectionVide As ModeSelectionVideEnum = ModeSelectionVideEnum.Keep
    Public mSensZoom As ZoomSens = ZoomSens.Agrandir
    Public mModeCADREDESSIN As ModeDeplacement = ModeDeplacement.Normal
    Public mModeDUPLIQUEES As ModeDeplacementDupliquees = ModeDeplacementDupliquees.Normal
    Public mModeENCART As ModeDeplacementDupliquees = ModeDeplacementDupliquees.Normal
    Public mModeGRPAPHGPS As ModeDeplacementDupliquees = ModeDeplacementDupliquees.Normal
    Public mModeIMAGE As ModeDeplacementImage = ModeDeplacementImage.Normal
    Public mModeOBJET As ModeDeplacementObjets = ModeDeplacementObjets.Normal
    Public mModeGRAPHIQUE As ModeDeplacementObjets = ModeDeplacementObjets.Normal
    Public mModeGRAPHLEGENDE As ModeDeplacementObjets = ModeDeplacementObjets.Normal
    Public mModePOLY As ModeDeplacementPOLYGONES = ModeDeplacementPOLYGONES.Normal
    Public mModeECHELLE As ModeDeplacementObjets = ModeDeplacementObjets.Normal
    Public mModeTITRE As ModeDeplacementObjets = ModeDeplacementObjets.Normal
    ''' <summary>
    ''' Looks up resources named Selrazo.Carte.Langue in this assembly. If none are embedded,
    ''' lookups throw MissingManifestResourceException.
    ''' </summary>
    Public Lang As New System.Resources.ResourceManager("Selrazo.Carte.Langue", System.Reflection.Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' Scales Index/n to 0..255 (floored), multiplies by 255 squared and hands the Long to FromOle
    ''' as an OLE colour value. The / gives a Double, so nothing is truncated before Floor. Example:
    ''' Index 1, n 2 gives 127, then 127 * 65025 = 8258175.
    ''' </summary>
    Public Function CouleurAutomatique(ByVal Index As Integer, ByVal n As Integer) As Color
        Dim Valeur As Long = 255 ^ 2 * Math.Floor(255 * Index / n)
        Return ColorTranslator.FromOle(Valeur)
    End Function
    ''' <summary>
    ''' Index must be 0 to 5, or the array access throws IndexOutOfRangeException.
    ''' </summary>
    Public Function CouleurQ6(ByVal Index As Short) As Color
        Dim toto(5) As Color
        toto(0) = Color.PeachPuff
        toto(1) = Color.Yellow
        toto(2) = Color.Gold
        toto(3) = Color.Orange
        toto(4) = Color.DarkOrange
        toto(5) = Color.Brown
        Return toto(Index)
    End Function
    ''' <summary>
    ''' Int floors i/16 to get the high digit, and b is the remainder; digits above 9 map to A..F.
    ''' Example: 171 gives a=10, b=11, so "AB", and 7 gives "07"; only 0 to 255 fit in two digits.
    ''' </summary>
    Public Function GetHexa(ByVal i As Short) As String
        Dim res As String
        Dim a As Integer
        Dim b As Integer
        a = Int(i / 16)
        b = i - 16 * a
        If a > 9 Then res = Chr(Asc("A") + a - 10) Else res = a.ToString
        If b > 9 Then res &= Chr(Asc("A") + b - 10) Else res &= b.ToString
        Return res
    End Function
    ''' <summary>
    ''' Skips the first character, such as a leading #, and reads RRGGBB; HX needs at least seven
    ''' characters, or Substring throws. Example: "#FF8000" gives 255, 128, 0 with alpha 255.
    ''' </summary>
    Public Function GetColorFromHexa(ByVal HX As String) As Color
        Dim R As String
        Dim G As String
        Dim B As String
        R = HX.Substring(1, 2)
        G = HX.Substring(3, 2)
        B = HX.Substring(5, 2)
        Return Color.FromArgb(GetHexaValue(R), GetHexaValue(G), GetHexaValue(B))
    End Function
    ''' <summary>
    ''' A character coded below A is converted implicitly from its digit text; otherwise its code
    ''' minus 65 plus 10 is used, which fits uppercase A to F. Example: "8F" gives 8*16+15 = 143.
    ''' </summary>
    Public Function GetHexaValue(ByVal V As String) As Short
        Dim a As Integer
        Dim b As Integer
        Dim x As String
        Dim y As String
        x = V.Substring(0, 1)
        y = V.Substring(1, 1)
        If Asc(x) < Asc("A") Then a = x Else a = 10 + Asc(x) - 65
        If Asc(y) < Asc("A") Then b = y Else b = 10 + Asc(y) - 65
        Return 16 * a + b
    End Function
    ''' <summary>
    ''' A free file name in a folder or a library ("TEMP", as nearly all callers here pass): the
    ''' part's calls bind to this module before Config's, which resolves library names.
    ''' </summary>
    Public Function GetFreeFile(ByVal Path As String, ByVal Nom As String, ByVal Extension As String) As String
        Return Config.Fonctions.GetFreeFile(Path, Nom, Extension)
    End Function
    Public Enum ZoomSens
        Agrandir
        Reduire
    End Enum
    ''' <summary>
    ''' These levels are ascending and all positive, which GetZoomFactor relies on when it uses 0 as
    ''' "none found".
    ''' </summary>
    Public Enum ZoomAutomatiques
        Z_MIN = 1
        Z_5 = 5
        Z_10 = 10
        Z_25 = 25
        Z_50 = 50
        Z_75 = 75
        Z_100 = 100
        Z_150 = 150
        Z_200 = 200
        Z_400 = 400
        Z_800 = 800
        Z_1600 = 1600
        Z_3200 = 3200
        Z_6400 = 6400
        Z_12800 = 12800
        Z_25600 = 25600
        Z_51200 = 51200
        Z_102400 = 102400
        Z_204800 = 204800
        Z_409600 = 409600
        Z_MAX = 819200
    End Enum
    ''' <summary>
    ''' Each smaller unit is its floored total minus the larger units already taken, and hours are
    ''' not wrapped. Example: 1 h 2 min 3.045 s gives 1, then 62-60=2, then 3723-3600-120=3, then 45
    ''' ms, so "01:02:03,045".
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim sH As String
        Dim sM As String
        Dim sS As String
        Dim sMS As String
        Dim iH As Short
        Dim iM As Short
        Dim [iS] As Short
        Dim iMS As Short
        iH = Math.Floor(TSpan.TotalHours)
        iM = Math.Floor(TSpan.TotalMinutes) - 60 * iH
        [iS] = Math.Floor(TSpan.TotalSeconds) - 3600 * iH - 60 * iM
        iMS = Math.Floor(TSpan.TotalMilliseconds) - 3600000L * iH - 60000 * iM - 1000 * [iS]
        sH = iH.ToString
        sM = iM.ToString
        sS = [iS].ToString
        sMS = iMS.ToString
        If sH.Length = 1 Then sH = "0" & sH
        If sM.Length = 1 Then sM = "0" & sM
        If sS.Length = 1 Then sS = "0" & sS
        ' Pads milliseconds to three digits: 5 becomes "005", which the next test leaves alone,
        ' and 45 becomes "045".
        If sMS.Length = 1 Then sMS = "00" & sMS
        If sMS.Length = 2 Then sMS = "0" & sMS
        Return sH & ":" & sM & ":" & sS & "," & sMS
    End Function
    ''' <summary>
    ''' A duration in OLE Automation days as hours:mm:ss, hours not wrapped at 24: 0.5 gives
    ''' "12:00:00" and 1.25 gives "30:00:00".
    ''' </summary>
    Public Function FormatDuree(ByVal Jours As Double) As String
        Dim TSpan As TimeSpan = TimeSpan.FromDays(Jours)
        ' The custom TimeSpan format needs escaped colons and supplies only minutes and seconds;
        ' the hours come from TotalHours.
        Return Math.Floor(TSpan.TotalHours).ToString("00") & TSpan.ToString("\:mm\:ss")
    End Function
    ''' <summary>
    ''' Returns the nearest level strictly above Actuel for Agrandir, or strictly below it for
    ''' Reduire. z takes the first candidate, then any closer one. Example: zooming out from 100
    ''' visits 1, then 5 (95 &lt; 99) and so on up to 75; zooming in gives 150. Past either end, it
    ''' clamps to 819200 or 1.
    ''' </summary>
    Public Function GetZoomFactor(ByVal Actuel As Double, ByVal Sens As Zoomsens) As Double
        Dim z As Double
        Dim zo As Double
        zo = Actuel
        z = 0
        For Each I As Double In [Enum].GetValues(GetType(ZoomAutomatiques))
            Select Case Sens
                Case ZoomSens.Agrandir
                    If I - zo > 0 Then
                        If z = 0 Then z = I
                        If Math.Abs(I - zo) < z - zo Then z = I
                    End If
                Case ZoomSens.Reduire
                    If I - zo < 0 Then
                        If z = 0 Then z = I
                        If Math.Abs(I - zo) < zo - z Then z = I
                    End If
            End Select
        Next
        Select Case Sens
            Case ZoomSens.Agrandir
                If z = 0 Then z = 819200
            Case ZoomSens.Reduire
                If z = 0 Then z = 1
        End Select
        Return z
    End Function
    ''' <summary>
    ''' Scans from Mid position posdeb+1 with depth 1; each ( adds one and each ) removes one. The
    ''' result is the 1-based position just past the closing bracket. RemplaceFormat passes the
    ''' 0-based index after "(", and the +1 maps it to the 1-based position. Example:
    ''' "%FORMAT(1.5,0.0)x" with posdeb 8 meets ) at 16 and returns 17. If the brackets never close,
    ''' it returns Len+1.
    ''' </summary>
    Public Function FermePar(ByVal St As String, ByVal posdeb As Integer) As Integer
        Dim a As Integer
        Dim NP As Integer
        a = posdeb + 1
        NP = 1
        While NP > 0 And a < St.Length + 1
            If Mid(St, a, 1) = "(" Then
                NP += 1
            ElseIf Mid(St, a, 1) = ")" Then
                NP -= 1
            End If
            a += 1
        End While
        Return a
    End Function
    ''' <summary>
    ''' Replaces each %FORMAT( macro, matched case-insensitively, then searches the rebuilt text
    ''' again. Nothing or "" returns "", since VB treats the two as equal.
    ''' </summary>
    Public Function RemplaceFormat(ByVal T As String) As String
        Dim Deb, Fin As Integer
        Dim res As String
        If T = Nothing Then Return ""
        While T.ToUpper.IndexOf("%FORMAT(") >= 0
            Deb = T.ToUpper.IndexOf("%FORMAT(")
            Fin = FermePar(T, Deb + 8)
            Dim TParm(2) As String
            ' A third argument makes AlimenteMacro throw; T then comes back with the earlier
            ' macros replaced and this one and later ones untouched.
            Try
                AlimenteMacro(T.Substring(Deb), TParm, Fin - Deb + 1)
            Catch ex As Exception
                Return T
            End Try
            If Deb > 0 Then
                res = T.Substring(0, Deb)
            Else
                res = ""
            End If
            res &= FormatValeur(TParm)
            ' Fin points just past the ), so Substring(Fin - 1) is the text after the macro; when
            ' the macro ends T, Fin is Length + 1 and nothing is appended.
            If Fin <= T.Length Then
                res &= T.Substring(Fin - 1)
            End If
            T = res
        End While
        Return T
    End Function

    ''' <summary>
    ''' Turns dots into commas, which fits a culture whose decimal separator is a comma, then
    ''' formats TParm(1) as a Single with the pattern in TParm(2). A missing argument leaves its
    ''' slot Nothing; that, a non-numeric value or a failing format all yield "nc".
    ''' </summary>
    Private Function FormatValeur(ByVal TParm() As String) As String
        Try
            If Not TParm Is Nothing Then
                If TParm.Length < 3 Then Return "nc"
                If IsNumeric(TParm(1).Replace(".", ",")) Then
                    Try
                        Return Format(CSng(TParm(1).Replace(".", ",")), TParm(2))
                    Catch ex As Exception
                        Return "nc"
                    End Try
                Else
                    Return "nc"
                End If
            Else
                Return "nc"
            End If
        Catch ex As Exception
            Return "nc"
        End Try
    End Function
    ''' <summary>
    ''' Fills TParm from slot 1 upward with the arguments of the first bracketed list in St.
    ''' Top-level commas end an argument. Nested brackets and quoted text, quotes included, are
    ''' copied whole, so their commas do not split. Example: "%FORMAT(1.5,'a,b')" gives "1.5" and
    ''' "'a,b'". Too many arguments throw InvalidCastException.
    ''' </summary>
    Public Sub AlimenteMacro(ByVal St As String, ByRef TParm() As String, ByVal fin As Integer)
        Dim deb As Integer
        Dim symp As Integer
        Dim Param As String
        Dim compteur As Integer
        deb = InStr(1, St, "(") + 1
        symp = 1
        Param = ""
        compteur = 1
        While symp > 0 And deb <= Len(St)
            If Mid$(St, deb, 1) = ")" Then
                symp = symp - 1
                If symp = 0 Then
                    If compteur <= UBound(TParm) Then
                        TParm(compteur) = Param
                    Else
                        Throw New InvalidCastException("ERREUR: Trop de paramètres dans l'appel de la macro :" & St)
                    End If
                    fin = deb
                    Exit Sub
                Else
                    Param &= ")"
                End If
            ElseIf Mid$(St, deb, 1) = "(" Then
                symp = symp + 1
                Param &= "("
            ElseIf Mid$(St, deb, 1) = "'" Then
                Param &= "'"
                deb = deb + 1
                ' Copies up to the matching quote, and the outer deb + 1 then steps past it; an
                ' unclosed quote runs to the end of St.
                While Mid$(St, deb, 1) <> "'" And deb <= Len(St)
                    Param &= Mid$(St, deb, 1)
                    deb = deb + 1
                End While
                Param &= "'"
            ElseIf Mid$(St, deb, 1) = """" Then
                Param &= """"
                deb = deb + 1
                While Mid$(St, deb, 1) <> """" And deb <= Len(St)
                    Param &= Mid$(St, deb, 1)
                    deb = deb + 1
                End While
                Param &= """"
            ElseIf Mid$(St, deb, 1) = "," And symp = 1 Then
                If compteur > UBound(TParm) Then Throw New InvalidCastException("ERREUR: Trop de paramètres")
                TParm(compteur) = Param
                Param = ""
                compteur = compteur + 1
            Else
                Param &= Mid$(St, deb, 1)

            End If
            deb = deb + 1
        End While
    End Sub
    Public Enum NiveauCarte
        Communes = 0
        Cantons = 1
        Departements = 2
        Regions = 3
        Pays = 4
        Continents = 5
    End Enum
    Public Enum Orientation
        Vertical = 0
        Horizontal = 1

    End Enum
    ''' <summary>
    ''' RetourneY and RetourneX share the value 6, so once stored they compare equal and cannot be
    ''' told apart.
    ''' </summary>
    Public Enum TypeRotation
        Flip0 = 0
        Flip90 = 1
        Flip180 = 2
        Flip270 = 3
        ReflectionVerticale = 4
        ReflectionHorizontale = 5

        RetourneY = 6
        RetourneX = 6
        Aucune = 8
    End Enum
    Public Enum TypeDegrade
        Horizontal = 0
        Vertical = 1
        Aucun = 3
        CentreVertical = 4
        CentreHorizontal = 5
        Radial = 6
    End Enum
    Public Enum SelectionMode
        Rectangle
        Cercle
        Lasso
    End Enum
    Public Enum TypeIntersection
        Intersection
        Inclusion
        Centroid
    End Enum
    Public Enum ModeSelectionEnum
        Add
        AddRemove
        Remove
    End Enum
    Public Enum ModeSelectionVideEnum
        Keep
        Clear
    End Enum
    Public Enum TypeValeur
        Numerique
        Categorielle
    End Enum
    Public Enum TypeDeBordObjet
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        NullePart
    End Enum
    Public Enum TypeDeParent
        Carte
        Polygone
        Point
        Reseau
        Flux
        Cercle
        Aucun
    End Enum
    ''' <summary>
    ''' Values are explicit and not contiguous, so a new mode needs a number no other member uses.
    ''' </summary>
    Public Enum ModificationMode
        Normal = 0
        SelectionRectangle = 1 'Selection rectangulaire
        DeplacementSelection = 2 'Selection rectangulaire commencée et mode déplacement activé
        DeplacementEtiquette = 3 'Déplacement d'une étiquette
        DeplacementTitre = 4 'Déplacement du titre
        TailleFenetre = 5 'Redimensionnement de la fenêtre
        SaisieTexte = 6 'Déplacement titre saisie
        DeplacementLegende = 7 'Déplacement légende
        SelectionGraphLegende = 8
        ModifieDupliquees = 9
        DeplacementPucesCarte = 10
        DeplacementLegendeDiagrammes = 11
        DeplacementGraphDiagramme = 45
        DeplacementLegendeVilles = 12
        DeplacementLegendeReseaux = 21
        DeplacementLegendePolygones = 31
        DeplacementLegendeFlux = 14
        DeplacementLegendeCercles = 65
        DeplacementLegendeIcones = 39
        DeplacementReseaux = 16
        DessinObjets = 17
        SelectionObjet = 19
        ModifieObjets = 20
        DessinVilles = 24
        SelectionDuplique = 25
        DeplacementPolygones = 28 'copie de DeplacementReseaux
        SelectionPolygone = 29 'Selection avec caddie de polygones
        ModifiePolygones = 30
        Zoom = 32
        Main = 33
        DistanceLignes = 34 'Deux points définissent une ligne, sans les sauvegarder, à la fin le nombre de pixels par km est indiqué dans la barre d'état
        SelectionRectangle2Debut = 35 'Début de sélection rectangle pour créer un nouveau polygone
        SelectionCercleDebut = 36 'Début de sélection cercle pour créer un nouveau polygone
        SelectionCercle = 37 ' Selection avec caddie de ronds
        SelectionRectangle2 = 38 'Sélection rectangle pour créer un nouveau polygone
        DeplacementRapport = 43
        DecoupePolygones = 46
        CsToAddDeplacement = 47
        SelectionAuClick = 52
        ModifieCadreDessin = 60
        IsOnCoinCarte = 62
        DeplacementFlecheNord = 63
        DeplacementTableau = 69
        SelectionGraphique = 70
        ModifieGraphique = 71
        SelectionEncart = 72
        ModifieEncart = 73
        ModifieSymbolBand = 74
        Voronoi = 75
        ModifieGraphGPS = 76
        SelectionGRAPHGPS = 77
        ModifieInfosGPS = 78
        SelectionInfosGPS = 79
        ModifieGraphLegende = 80
        ModifieEchelle = 81
        SelectionEchelle = 82
        ModifieTitre = 83
        SelectionTitre = 84
        DeplacementAnnotation = 85
        ModifieImage = 86
        SelectionImage = 87
        SelectionShape = 88
    End Enum
  
End Module
