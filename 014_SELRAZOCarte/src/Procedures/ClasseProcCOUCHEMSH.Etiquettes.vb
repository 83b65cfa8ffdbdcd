' Handles the map commands that configure the selected layer (IA) of the open map (mCC.mCarte):
' catchment zones built from a point layer, circle radii, labels, and the fill and border style.
' Each handler first checks its preconditions and throws MyErreurException when one fails. It then
' reads its arguments from Op.Args and applies the result in one of two ways. With a selection
' active, it changes each selected item, found through ItemByPositionDansFichier. Otherwise it
' changes the layer as a whole, often through its template, and then pushes that to every item.
' Isochrone and label definitions live in the map's mIsochrone and mEtiquettes collections, keyed
' by their ID argument.
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Carte.Geocodage
Imports Selrazo.Carte.Getinfo
Imports Selrazo.Carte.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Isochrones
Imports Selrazo.Carte.Outils
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Algorithms
Imports Selrazo.Utilities
Imports Selrazo.Carte.Couches.Gprs
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches.IsoLignes
Imports Selrazo.Carte.Algorithms.SqueletteVoronoi
Imports Selrazo.Utilities.Dessin

Namespace Procedures
Partial Public Class ClasseProcCOUCHEMSH
    Implements IDisposable




    ''' <summary>
    ''' Defines, updates or deletes the catchment definition named by ID. It works on a clone, mIso,
    ''' and only copies the result into the stored entry at the end, so argument checks that fail
    ''' midway leave the stored properties untouched. A new entry is, however, already added before
    ''' those checks.
    ''' </summary>
    Private Sub GestionSETCHALANDISE(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable catégorielle.", Op)
        End If
        If IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        End If
        If Me.IA.TypeParent <> TypeDeParent.Point Then
            Throw New MyErreurException("Vous devez sélectionner une couche de points avant de déterminer des zones de chalandise.", Op)
        End If
        If Me.IsSelection Then
            Throw New MyErreurException("Vous ne pouvez pas définir de zones de chalandise sur une sélection.", Op)
        End If
        If Not Op.Args("ID").IsInit Then
            Throw New MyErreurException("Vous devez choisir un nom de zone de chalandise.", Op)
        End If
        ' When either credential argument is given, both settings are rewritten. The missing one
        ' falls back to its current value through GetString, and the configuration is then saved
        ' to disk.
        If Op.Args("APPID").IsInit Or Op.Args("APPCODE").IsInit Then
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID = Op.Args("APPID").GetString(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode = Op.Args("APPCODE").GetString(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode)
            Config.Configuration.MyCONFIG.Save()
        End If

        Dim mIso As MyIsochrone
        ' For an existing ID, mIso is a clone of the stored entry. For a new ID, the collection
        ' receives a clone of mIso. In both cases mIso is separate from the stored object, which
        ' is why GetProprietesFrom is needed further down.
        If mCC.mCarte.mIsochrone.IsochroneExiste(Op.Args("ID").GetString("")) Then
            mIso = mCC.mCarte.mIsochrone.Item(Op.Args("ID").GetString("")).Clone
            If Op.Args("SUPPRIMER").IsInit Then
                mCC.mCarte.mIsochrone.Remove(mIso.ID)
            End If
        Else
            If Not Op.Args("SUPPRIMER").IsInit Then
                mCC.mCarte.mIsochrone.oC = mCC.mCarte
                mIso = New MyIsochrone
                mIso.ID = Op.Args("ID").GetString("")
                mIso.Oc = mCC.mCarte
                mCC.mCarte.mIsochrone.Add(mIso.Clone)
            End If
        End If
        ' With SUPPRIMER and an unknown ID, mIso is still Nothing. This exit is what keeps it from
        ' being used.
        If Op.Args("SUPPRIMER").IsInit Then Exit Sub


        ' Exactly one of CIBLE (existing target polygons) or SORTIE (output polygon file) must be
        ' given. These two checks together reject both none and both.
        If Op.Args("SORTIE").IsInit And Op.Args("CIBLE").IsInit Then
            Throw New MyErreurException("Vous ne pouvez pas choisir les options CIBLE et SORTIE simultanément.", Op)
        End If
        If Not Op.Args("SORTIE").IsInit And Not Op.Args("CIBLE").IsInit Then
            Throw New MyErreurException("Vous devez saisir une des options CIBLE ou SORTIE.", Op)
        End If

        With CType(IA, MyVilles)
            mIso.FichierPoints = .FichierSourceMSH

            If Op.Args("BORNES").IsInit Then
                mIso.Bornes = Op.Args("BORNES").GetString("")
            Else
                Throw New MyErreurException("Vous devez choisir des bornes (liste en minutes séparée par des ,).", Op)
            End If

            ' Variable names are matched in upper case. An unknown weight variable only logs a
            ' warning and clears the weight, so the command still goes on.
            If Op.Args("VARPOIDS").IsInit Then
                If Me.IA.TableSELRAZO Is Nothing Then
                    Throw New MyErreurException("Aucune table d'attributs n'est définie pour la couche de points sélectionnée.", Op)
                End If
                Dim varPoids As String = Op.Args("VARPOIDS").GetString("")
                Dim mVar As MyVariable = Me.IA.TableSELRAZO.VariablesAttributs.Variable(varPoids.ToUpper)
                If mVar IsNot Nothing Then
                    mIso.VarPoids = varPoids.ToUpper
                Else
                    onInfoLogATTENTION("La variable de poids n'appartient pas à la table " + Me.IA.TableSELRAZO.Fichier)
                    mIso.VarPoids = ""
                End If
            Else
                mIso.VarPoids = ""
            End If

            ' Without SCHEMACOULEURS, mSchema keeps whatever the clone already held. An unknown
            ' name is replaced by DEFAUT.
            If Op.Args("SCHEMACOULEURS").IsInit Then
                Dim schema As String = Op.Args("SCHEMACOULEURS").GetString("")
                If Not Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(schema) Then
                    onInfoLogATTENTION("Le schéma de couleurs " + schema + " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    schema = "DEFAUT"
                End If
                mIso.mSchema = schema
            End If

            ' The target path gets a .msh extension and must match a polygon layer already open in
            ' the map. In the other two cases only a warning is logged and IsPolysCible is left as
            ' it was.
            If Op.Args("CIBLE").IsInit Then
                Dim pathMSH = RenvoiFichier(Op.Args("CIBLE").GetString(""), ".msh", False)
                Dim myCf = mCC.GetIAFromPathMSH(pathMSH)
                If myCf IsNot Nothing Then
                    If myCf.TypeParent = TypeDeParent.Polygone Then
                        mIso.FichierPolysCibles = pathMSH
                        mIso.IsPolysCible = True
                    Else
                        onInfoLogATTENTION("La couche ciblée n'est pas une couche de polygônes.")
                    End If
                Else
                    onInfoLogATTENTION("La couche de polygônes n'est pas ouverte dans la carte en cours.")
                End If
            Else
                mIso.IsPolysCible = False
            End If

            If Op.Args("SORTIE").IsInit Then
                mIso.FichierPolygones = Op.Args("SORTIE").GetString("")
            End If

            ' Copies the collected settings from the clone into the stored entry, which
            ' SetIsolines then uses.
            mCC.mCarte.mIsochrone.Item(Op.Args("ID").GetString("")).GetProprietesFrom(mIso)
        End With

        ' If building the isolines fails, the whole entry is removed, even one that existed before
        ' this call. The message is rethrown as a MyErreurException.
        Try
            mCC.mCarte.mIsochrone.Item(Op.Args("ID").GetString("")).SetIsolines()
        Catch ex As Exception
            mCC.mCarte.mIsochrone.Remove(Op.Args("ID").GetString(""))
            Throw New MyErreurException(ex.Message, Op)
        End Try
    End Sub


    ''' <summary>
    ''' Sets circle radii on a circle layer. VAR takes precedence over RAYON. VAR binds the radius
    ''' to an attribute column, and only for the whole layer. RAYON sets one fixed radius on the
    ''' selected circles, or on the whole layer when nothing is selected.
    ''' </summary>
    Private Sub GestionSETRAYONCERCLES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de rayon pour les cercles.", Op)
        End If
        If Me.IA Is Nothing Then
            Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
        Else
            If Me.IA.TypeParent <> TypeDeParent.Cercle Then
                Throw New MyErreurException("L'option SETRAYONCERCLES ne peut s'appliquer qu'à une couche de cercles.", Op)
            End If
        End If
        If Op.Args("VAR").IsInit Then
            Dim varRayon As String = Op.Args("VAR").GetString("")
            If Me.IsSelection Then
                Throw New MyErreurException("Vous ne pouvez pas définir de variable rayon sur une sélection.", Op)
            End If
            If Me.IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            Else
                Dim mVar As MyVariable = Me.IA.TableSELRAZO.VariablesAttributs.Variable(varRayon.ToUpper)
                If mVar IsNot Nothing Then
                    Dim Cls As MyCercles = CType(Me.IA, MyCercles)
                    ' The layer receives the column's index rather than its name. The variable
                    ' lookup above only confirms that the name exists.
                    Dim mIndex As Integer = Me.IA.TableSELRAZO.VariablesAttributs.IndiceVariable(varRayon.ToUpper)
                    Cls.SetVarRayonIndex(mIndex)
                Else
                    ' An unknown radius variable raises MyAttentionException rather than an error.
                    Throw New MyAttentionException("La variable " + varRayon + " n'existe pas dans la table " + Me.IA.TableSELRAZO.Fichier, Op)
                End If
            End If
        ElseIf Op.Args("RAYON").IsInit Then
            ' 10000 is the fallback handed to GetNumber for the RAYON value.
            Dim mRayondefault As Double = Op.Args("RAYON").GetNumber(10000)
            Dim Cl As MyCoucheFactory = Me.IA
            If Me.IsSelection Then
                ' Selection indices are offset by one before lookup, so selected index 0 is
                ' fetched as position 1.
                For i = 0 To Me.ArrayIndexSelection.Count - 1
                    Dim cc As MyCercle = CType(Cl.ItemByPositionDansFichier(Me.ArrayIndexSelection(i) + 1), MyCercle)
                    cc.SetRayon(mRayondefault)
                Next
            Else
                Dim Cls As MyCercles = CType(Cl, MyCercles)
                Cls.SetRayon(mRayondefault)
            End If
        Else
            Throw New MyAttentionException("L'option SETRAYONCERCLES requiert la définition d'une variable avec l'argument VAR.", Op)
        End If
    End Sub

    ''' <summary>
    ''' Creates, updates or clears label sets. With CLEAR, it returns before the layer check, so
    ''' clearing works even with no layer selected.
    ''' </summary>
    Private Sub GestionSETETIQUETTES(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir d'étiquettes.", Op)
        End If

        If Op.IsInit Then

            Try
                If Op.Args("CLEAR").IsInit Then
                    If Not Op.Args("ID").IsInit Then
                        ' Without an ID, every label set is first gathered into a list and
                        ' detached from its parent object. Only then is the map's whole collection
                        ' cleared.
                        Dim lst As New List(Of MyEtiquette)

                        For Each kvp As DictionaryEntry In mCC.mCarte.mEtiquettes
                            lst.Add(kvp.Value)
                        Next

                        For Each Eti0 As MyEtiquette In lst
                            If Eti0.ParentObjet IsNot Nothing Then
                                Eti0.ParentObjet.RemoveEtiquettes(Eti0.mNom)
                            End If
                        Next

                        mCC.mCarte.mEtiquettes.Clear()
                    Else
                        ' With an ID, that one set is detached from its parent object. An unknown
                        ' ID is silently ignored.
                        If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString("")) Then
                            Dim mEti As MyEtiquette = mCC.mCarte.mEtiquettes.Item(Op.Args("ID").GetString(""))
                            If mEti.ParentObjet IsNot Nothing Then
                                mEti.ParentObjet.RemoveEtiquettes(mEti.mNom)
                            End If
                        End If
                    End If
                    Exit Sub
                End If

                If Me.IA Is Nothing Then
                    Throw New MyErreurException("Aucune couche n'est définie pour y associer des étiquettes.", Op)
                End If

                ' Resolves the target set. An existing ID is reused and an unknown ID creates a
                ' set under that name. With no ID, Eti stays Nothing and the next block creates a
                ' set under a free ID.
                Dim Eti As IEtiquettes
                If Op.Args("ID").IsInit Then
                    If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ID").GetString("")) Then
                        Eti = mCC.mCarte.mEtiquettes.Item(Op.Args("ID").GetString(""))
                    Else
                        Eti = MyEtiquettes.GetNewEtiquettes(Me.IA)
                        Eti.ID = Op.Args("ID").GetString("")
                        mCC.mCarte.mEtiquettes.Add(Op.Args("ID").GetString(""), Eti)
                    End If
                End If

                If Eti Is Nothing Then
                    Eti = MyEtiquettes.GetNewEtiquettes(Me.IA)
                    Eti.ID = mCC.mCarte.mEtiquettes.GetFreeID
                    mCC.mCarte.mEtiquettes.Add(Eti.ID, Eti)
                ElseIf Eti.ParentObjet IsNot Me.IA Then
                    Eti = MyEtiquettes.GetNewEtiquettes(Me.IA)
                    Eti.ID = mCC.mCarte.mEtiquettes.GetFreeID
                    mCC.mCarte.mEtiquettes.Add(Eti.ID, Eti)
                End If

                ' A merge link is only made when the FUSIONID set exists and shares this set's
                ' parent. ISFUSIONFOND is recorded only in that case.
                If Op.Args("FUSIONID").IsInit Then
                    If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("FUSIONID").GetString("")) Then
                        Dim mEtiF As MyEtiquette = mCC.mCarte.mEtiquettes.Item(Op.Args("FUSIONID").GetString(""))
                        If mEtiF.ParentObjet Is Eti.ParentObjet Then
                            Eti.FusionID = mEtiF.ID
                            Eti.IsFusionFond = Op.Args("ISFUSIONFOND").IsInit
                        End If
                    End If
                End If

                ' Text properties are merged from the options onto the current text. FILTRE is
                ' always overwritten, so leaving it out clears an existing filter.
                Eti.T = MyTexte.GetTexteFromOption(Op, Eti.T)
                Eti.Filtre = Op.Args("FILTRE").GetString("")
                Eti.PositionRelative = New Point(Op.Args("POSITIONX").GetInteger(0), Op.Args("POSITIONY").GetInteger(0))
                ' The position defaults to (0,0) on the set itself. It is pushed to the items only
                ' when POSITIONX or POSITIONY is given, so existing item offsets survive a
                ' style-only change.
                Dim ChangeProprietesPositions As Boolean = Op.Args("POSITIONX").IsInit Or Op.Args("POSITIONY").IsInit
                If Me.IsSelection Then
                    For i = 0 To Me.ArrayIndexSelection.Count - 1
                        ' Each selected item holds its own copy of the set under the same ID. The
                        ' name and properties are copied onto that copy, one item at a time.
                        Dim et As IEtiquettes = Me.IA.ItemByPositionDansFichier(Me.ArrayIndexSelection(i) + 1).Etiquettes.Item(Eti.ID)
                        CType(et.T, MyXMLObjectFactory).Nom = CType(Eti.T, MyXMLObjectFactory).Nom
                        et.T.GetProprietesFrom(Eti.T, True)
                        If ChangeProprietesPositions Then
                            et.PositionRelative = Eti.PositionRelative
                        End If
                    Next
                Else
                    ' Without a selection, the set's properties are propagated to every item.
                    ' Positions are then assigned for indices 0 to Count-1.
                    Me.IA.ChangeProprietesItemsEtiquettes(Eti.ID)
                    If ChangeProprietesPositions Then
                        For i = 0 To Me.IA.Count - 1
                            Me.IA.ItemEtiquette(Eti.ID, i).PositionRelative = Eti.PositionRelative
                        Next
                    End If
                End If

            Catch mEx As MyErreurException
                ' Validation errors propagate to the caller. Any other exception is only logged as
                ' a warning, so the command sequence goes on.
                Throw mEx
            Catch ex As Exception
                onInfoLog("ATTENTION:" + ChrW(9) + "Mauvaise valeurs pour les arguments de l'option SETETIQUETTES, " + vbCrLf + "ATTENTION:" + ChrW(9) + ex.Message)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Sets the fill style of the selected items, or of the whole layer.
    ''' </summary>
    Private Sub GestionBACKGROUND(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        End If
        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                ' The interior is built from the options starting from a new MyInterieur, not from
                ' the layer's current one. Properties not given therefore take that object's
                ' initial values.
                Dim mInterieur As New MyInterieur
                mInterieur = MyInterieur.GetBackFromOption(Op, mInterieur)
                Dim Cl As MyCoucheFactory = Me.IA
                If Me.IsSelection Then
                    For i = 0 To Me.ArrayIndexSelection.Count - 1
                        Cl.ItemByPositionDansFichier(Me.ArrayIndexSelection(i) + 1).GetProprietesFromBackground(mInterieur)
                    Next
                Else
                    ' The template gets a clone, so it does not share state with mInterieur.
                    ' ChangeProprietesItemsInterieur then applies it to every item.
                    Cl.Back.Interieur = CType(mInterieur.Clone, MyInterieur)
                    Cl.ChangeProprietesItemsInterieur()
                End If
                ' Any messages gathered while parsing the options are written to the log.
                If Op.IsMessages Then onInfoLog(Op.GetMessages)
            Catch mEx As MyErreurException
                ' Both of the program's own exception types propagate. Any other exception only
                ' logs a warning.
                Throw mEx
            Catch mEx As MyAttentionException
                Throw mEx
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option BACKGROUND, " + vbCrLf + "ATTENTION:" + ChrW(9) + ex.Message)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Sets the border style the same way GestionBACKGROUND sets the fill. A MyBord is built from
    ''' the options starting from a new instance. It is applied per selected item, or cloned into
    ''' the layer template and propagated to all items.
    ''' </summary>
    Private Sub GestionBORDER(ByVal Op As MyOption)
        If mCC.mCarte Is Nothing Then
            Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
        End If
        If IA Is Nothing Then
            Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        End If

        If Op.IsInit Then
            Try
                Dim mBord As New MyBord
                mBord = MyBord.GetBordFromOption(Op, mBord)
                Dim Cl As MyCoucheFactory = Me.IA
                If Me.IsSelection Then
                    For i = 0 To Me.ArrayIndexSelection.Count - 1
                        Cl.ItemByPositionDansFichier(Me.ArrayIndexSelection(i) + 1).GetProprietesFromBord(mBord)
                    Next
                Else
                    ' Cloning keeps the template separate from mBord before
                    ' ChangeProprietesItemsBordures copies it to each item.
                    Cl.Back.Bord = CType(mBord.Clone, MyBord)
                    Cl.ChangeProprietesItemsBordures()
                End If
                If Op.IsMessages Then onInfoLog(Op.GetMessages)
            Catch mEx As MyErreurException
                ' As with BACKGROUND, the program's own exceptions propagate, while others only
                ' log a warning.
                Throw mEx
            Catch mEx As MyAttentionException
                Throw mEx
            Catch ex As Exception
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option BORDER, " + vbCrLf + "ATTENTION:" + ChrW(9) + ex.Message)
            End Try
        End If


    End Sub



End Class
End Namespace
