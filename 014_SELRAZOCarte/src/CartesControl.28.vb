' Handles mouse-driven moving and resizing of the map's title, scale, legends, graph legends,
' diagram legends, statistical reports and tables inside the CartesControl user control. Drags
' follow a two-phase pattern: an EnCours method runs on each pointer move, updates the object's
' bounds or position and invalidates P. A Fin or Termine method then commits the result, collects
' the affected IDs into mCarte.mFileIDs, asks mCarte.mDockManager to redraw, and rebuilds the
' final bitmap fully or partially. The fields IsPucesFlottantes, oldAncrage, NewAncrage and
' mPoint, together with the selections onTitre, onLegende, onGraphDiag, mSelRapp and mSelTableau,
' carry state between these calls. A docked object only detaches and floats once the pointer has
' moved more than 100 pixels from mPoint on either axis.
Option Strict Off
Option Explicit On
Imports System.Math
Imports SELRAZO.Data.MySQLDBFactory
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Utilities.MyGraphisMapAI
Imports SELRAZO.Utilities.MyImage
Imports SELRAZO.Utilities.Maths
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Calques
Imports SELRAZO.Carte.Couches.Couches
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Rapports
Imports SELRAZO.Carte.Couches.Elements
Imports SELRAZO.Carte.Couches.Textes
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Legendes.Intervals
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Contours
Imports SELRAZO.Carte.Couches.Axes
Imports SELRAZO.Carte.Couches.CadreMarge
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Graph.MyGraphisME
Imports SELRAZO.Carte.Couches.Graticules
Imports SELRAZO.Carte.Couches.Templates
Imports SELRAZO.Carte.Colors
Imports SELRAZO.Carte.Imports.GenerateSyntaxe
Imports SELRAZO.Data.MyTables
Imports SELRAZO.Graph.Statistiques
Imports SELRAZO.Parseur

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Computes the rectangle ID would take if the handle selected by mode were dragged to (x, y).
    ''' The Milieu case can also switch ID.Ancre to Flottant and set IsPucesFlottantes and
    ''' oldAncrage. On any exception the current ID.Bounds is returned unchanged.
    ''' </summary>
    Private Function GetRectangleIDockableEnCours(ByVal ID As IDockable, ByVal mode As Fonctions.ModeDeplacementObjet, ByVal x As Integer, ByVal y As Integer) As Rectangle
        Try
            Dim mRect As Rectangle

            ' définition de la taille de la puce de titre en fonction de la puce tirée
            mRect = ID.Bounds

            ' Rectangle is a structure, so mRect is a working copy, and ID.Bounds is untouched
            ' until a caller assigns the result.
            Select Case mode
                ' Bottom-right handle, with the top-left corner fixed. Anchors Bas, BasDroite and
                ' Droite block the resize entirely, BasGauche keeps the height, and Haut and
                ' HautDroite keep the width. Example: bounds (10, 20, 50, 30) with an
                ' unconstrained anchor and the pointer at (80, 70) give width 80 - 10 = 70 and
                ' height 70 - 20 = 50. A pointer left of or above the fixed corner yields a
                ' negative size.
                Case Fonctions.ModeDeplacementObjet.CoinBasDroit
                    'en fonction des enplacements automatiser afin de ne plus modifier qu 'une dimension à la fois....

                    If ID.Ancre = AncreEnum.Bas Or _
                        ID.Ancre = AncreEnum.BasDroite Or _
                        ID.Ancre = AncreEnum.Droite Then
                    Else
                        If ID.Ancre <> AncreEnum.BasGauche Then
                            mRect.Height = (y - mRect.Top)
                        End If

                        If ID.Ancre = AncreEnum.HautDroite Or _
                            ID.Ancre = AncreEnum.Haut Then
                        Else
                            mRect.Width = (x - mRect.Left)
                        End If

                    End If

                ' Bottom-left handle: the right edge stays put because the width shrinks by
                ' exactly the distance X moves. Bas, BasGauche and Gauche block it, BasDroite
                ' keeps the height, and Haut and HautGauche keep the width.
                Case Fonctions.ModeDeplacementObjet.CoinBasGauche
                    If ID.Ancre = AncreEnum.Bas Or _
                        ID.Ancre = AncreEnum.BasGauche Or _
                        ID.Ancre = AncreEnum.Gauche Then
                    Else
                        If ID.Ancre <> AncreEnum.BasDroite Then
                            mRect.Height = (y - mRect.Top)
                        End If

                        If ID.Ancre = AncreEnum.HautGauche Or _
                            ID.Ancre = AncreEnum.Haut Then
                        Else
                            ' The width is taken from the old Left before X is overwritten on the
                            ' next line. Swapping the two lines would measure from the new X and
                            ' always give back the old width.
                            mRect.Width = (mRect.Width - (x - mRect.Left))
                            mRect.X = x
                        End If
                    End If

                ' Top-right handle, with the bottom edge fixed. Haut, HautDroite and Droite block
                ' it, HautGauche keeps the height, and Bas and BasDroite keep the width.
                Case Fonctions.ModeDeplacementObjet.CoinHautDroit
                    If ID.Ancre = AncreEnum.Haut Or _
                    ID.Ancre = AncreEnum.HautDroite Or _
                    ID.Ancre = AncreEnum.Droite Then
                    Else
                        If ID.Ancre <> AncreEnum.HautGauche Then
                            ' The height is reduced using the old Top before Y moves to the
                            ' pointer, which keeps Bottom constant.
                            mRect.Height = mRect.Height - (y - mRect.Top)
                            mRect.Y = y
                        End If

                        If ID.Ancre = AncreEnum.BasDroite Or _
                            ID.Ancre = AncreEnum.Bas Then
                        Else
                            mRect.Width = (x - mRect.Left)
                        End If
                    End If

                ' Top-left handle, with both the bottom and the right edges fixed. Example: bounds
                ' (10, 20, 50, 30) and pointer (15, 25) give height 30 - 5 = 25 at Y 25 and width
                ' 50 - 5 = 45 at X 15, so Right stays 60 and Bottom stays 50.
                Case Fonctions.ModeDeplacementObjet.CoinHautGauche
                    If ID.Ancre = AncreEnum.Haut Or _
                    ID.Ancre = AncreEnum.HautGauche Or _
                    ID.Ancre = AncreEnum.Gauche Then
                    Else
                        If ID.Ancre <> AncreEnum.HautDroite Then
                            mRect.Height = mRect.Height - (y - mRect.Top)
                            mRect.Y = y
                        End If
                        If ID.Ancre = AncreEnum.BasGauche Or _
                        ID.Ancre = AncreEnum.Bas Then
                        Else
                            mRect.Width = (mRect.Width - (x - mRect.Left))
                            mRect.X = x
                        End If
                    End If

                ' Visual Basic cases do not fall through, so the four side handles have empty
                ' branches and leave the rectangle unchanged. Only Milieu runs the move logic
                ' below.
                Case Fonctions.ModeDeplacementObjet.MilieuBas
                Case Fonctions.ModeDeplacementObjet.MilieuDroit
                Case Fonctions.ModeDeplacementObjet.MilieuGauche
                Case Fonctions.ModeDeplacementObjet.MilieuHaut
                Case Fonctions.ModeDeplacementObjet.Milieu

                    ' An object that is already floating follows the pointer at once. oldAncrage
                    ' captures its anchor only on the first call of a drag, while
                    ' IsPucesFlottantes is still False.
                    If ID.Ancre = AncreEnum.Flottant Then
                        If Not Me.IsPucesFlottantes Then
                            oldAncrage = ID.Ancre
                        End If
                        Me.IsPucesFlottantes = True

                    Else
                        ' A docked object stays put until the pointer is more than 100 pixels from
                        ' mPoint on either axis: a move of 80 across and 101 down detaches it,
                        ' while 100 and 100 does not. On detaching, its previous anchor is saved
                        ' in oldAncrage and it becomes Flottant.
                        If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                            If Not Me.IsPucesFlottantes Then
                                oldAncrage = ID.Ancre
                            End If
                            Me.IsPucesFlottantes = True
                            ID.Ancre = AncreEnum.Flottant
                        Else
                            ' Within the threshold, the unchanged bounds are returned.
                            Return mRect
                        End If
                    End If

                    If ID.Ancre = AncreEnum.Flottant Then
                        ' Floating objects are centred on the pointer. With Option Strict Off, the
                        ' halved size gives a Double that is converted back to Integer with
                        ' banker's rounding: height 25 and y 100 give 87.5, stored as 88.
                        mRect.Y = y - mRect.Height / 2
                        mRect.X = x - mRect.Width / 2
                    End If
            End Select
            Return mRect
        Catch ex As Exception
            ' Any failure leaves the caller with the object's current bounds, so a failing drag
            ' step shows no change.
            Return ID.Bounds
        End Try
    End Function

#Region "MDI gestion de l'affichage des objets Titre, Echelle, Legende, Diagramme....."

    '//////////////////////////////////// GESTION POUR LE DEPLACMENT DES OBJETS TITRE //////////////////////////////////////////////////

    Private Function DeplacementCoinTitreEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Title drag step. The rectangle comes from GetRectangleIDockableEnCours using the handle
        ' held in mModeTITRE and is written into the field onTitre.mBounds, whereas
        ' DefinitionDeplacementTitreFin goes through the Bounds property.
        Try
            Dim mRect As Rectangle
            Dim oTitre As IDockable
            oTitre = onTitre
            mRect = GetRectangleIDockableEnCours(oTitre, mModeTITRE, x, y)

            ' For a Milieu move the threshold check is repeated here. While the pointer is within
            ' 100 pixels of mPoint, the function leaves before the title's bounds are touched, so
            ' small movements of a docked title are ignored.
            If mModeTITRE = ModeDeplacementObjets.Milieu Then
                If oTitre.Ancre = AncreEnum.Flottant Then
                    If Not Me.IsPucesFlottantes Then
                        oldAncrage = oTitre.Ancre
                    End If
                    Me.IsPucesFlottantes = True
                Else
                    If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                        If Not Me.IsPucesFlottantes Then
                            oldAncrage = oTitre.Ancre
                        End If
                        Me.IsPucesFlottantes = True
                        oTitre.Ancre = AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                End If
            End If
            ' The title keeps its drawn position until this assignment runs, which only happens
            ' after the threshold check.
            onTitre.mBounds = mRect
            P.Invalidate()
        Catch ex As Exception
            ' If anything in the step fails, the drag is closed through
            ' DefinitionDeplacementTitreFin rather than left half-done.
            DefinitionDeplacementTitreFin()
        End Try
    End Function
    ''' <summary>
    ''' Commits a title move when the control is already in ModifieTitre mode. Called in any other
    ''' mode, it only switches to ModifieTitre, so the first call starts title editing and a second
    ''' call commits it.
    ''' </summary>
    Sub DefinitionDeplacementTitreFin()
        If mMode = ModificationMode.ModifieTitre Then

            Dim oTitre As IDockable = onTitre
            If Me.IsPucesFlottantes Then

                ' When the target anchor differs, the object is first put back on oldAncrage. The
                ' dock manager's SetAncrage is then called while the object still carries its
                ' original anchor, with NewAncrage as the target.
                If oldAncrage <> NewAncrage Then
                    oTitre.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(oTitre, NewAncrage)
                End If
                oTitre.Ancre = NewAncrage
                ' Assigning Bounds to itself runs the property setter again, now that Ancre holds
                ' NewAncrage.
                oTitre.Bounds = oTitre.Bounds
                mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
                P.Invalidate()
                ' Both anchor fields are reset to Flottant here, so whenever this block ran, the
                ' comparison further down finds them equal and takes the partial redraw.
                Me.IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant

            End If
            Me.IsPucesFlottantes = False
            ' Only a title still floating continues; a docked one returns once the anchor fields
            ' are cleared.
            If oTitre.Ancre <> AncreEnum.Flottant Then
                Me.IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
                Exit Sub
            End If

            ' The IDs that MyBMPCalques.GetFileIDs returns for the title's bounds on a map of
            ' mWidth by mHeight are merged into mCarte.mFileIDs, keeping any IDs already
            ' collected.
            mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oTitre.Bounds))

            mCarte.mDockManager.Redraw(mCarte, oTitre)
            ' An unchanged anchor needs only the partial final-bitmap rebuild; a change of anchor
            ' rebuilds it completely.
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
            Else
                mCarte.RedrawBMPFinal()
            End If

            P.Invalidate()

            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        Else
            mMode = ModificationMode.ModifieTitre
        End If
    End Sub
    ''' <summary>
    ''' Leaves title editing. It resets both mode fields, redraws the title and the final bitmap
    ''' when a title is selected, and clears onTitre either way. Declared without a return type, it
    ''' returns Nothing as Object.
    ''' </summary>
    Function TermineDeplacementTitre()
        Me.mMode = ModificationMode.Normal
        mModeTITRE = ModeDeplacementObjets.Normal

        If Not onTitre Is Nothing Then
            mCarte.mDockManager.Redraw(mCarte, onTitre)
            mCarte.RedrawBMPFinal()
        End If

        onTitre = Nothing
        Me.P.Invalidate()
    End Function

    '//////////////////////////////////// GESTION POUR LE DEPLACMENT DES OBJETS ECHELLE //////////////////////////////////////////////////
    Sub DefinitionDeplacementEchelleFin()
        ' Scale counterpart of DefinitionDeplacementTitreFin, working on mCarte.mEchelle with the
        ' same enter-then-commit toggle on ModifieEchelle. A scale that ends docked returns
        ' without resetting oldAncrage and NewAncrage.
        Dim oEchelle As IDockable
        If Me.mMode = ModificationMode.ModifieEchelle Then


            oEchelle = mCarte.mEchelle
            If Me.IsPucesFlottantes Then

                If oldAncrage <> NewAncrage Then
                    oEchelle.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(oEchelle, NewAncrage)
                End If
                oEchelle.Ancre = NewAncrage
                oEchelle.Bounds = oEchelle.Bounds
                mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
                P.Invalidate()
                Me.IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant

            End If
            Me.IsPucesFlottantes = False
            If oEchelle.Ancre <> AncreEnum.Flottant Then
                Exit Sub
            End If

            mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oEchelle.Bounds))

            mCarte.mDockManager.Redraw(mCarte, oEchelle)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
            Else
                mCarte.RedrawBMPFinal()
            End If


            Me.P.Invalidate()

            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        Else
            Me.mMode = ModificationMode.ModifieEchelle
        End If
    End Sub
    ''' <summary>
    ''' Leaves scale editing and redraws mCarte.mEchelle. There is no Nothing check here, so
    ''' mEchelle must be set.
    ''' </summary>
    Function TermineDeplacementEchelle()
        Me.mMode = ModificationMode.Normal
        mModeECHELLE = ModeDeplacementObjets.Normal
        mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
        mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
        Me.P.Invalidate()
    End Function


    '#Region "DEPLACEMENT D'UN RAPPORT A L'INTERIEUR D'UNE COUCHE"
    Sub DefinitionDeplacementRapportEnCours(ByVal x As Short, ByVal y As Short)
        ' Report drag step: moves mSelRapp to the pointer with SetPosition on every move and
        ' repaints P. Nothing is committed until DefinitionDeplacementRapportFin.
        P.Cursor = Cursors.SizeAll
        mSelRapp.SetPosition(x, y)
        P.Invalidate()
    End Sub
    Sub DefinitionDeplacementRapportFin()
        ' Commits the report move. mSelRapp must still be in the parent's RapportStatistiques
        ' list, because its slot is found with IndexOf and replaced by mSelRapp.Clone, taken
        ' before mSelRapp is disposed at the end.
        P.Cursor = Cursors.Default
        Me.mMode = ModificationMode.Normal
        Dim Iapp As IRapportable = GetIRapportableSelected()

        ' rafraichit l'affichage du rapport en cours de déplacement
        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelRapp.GetBounds))

        ' redéfinition du rapport
        Iapp.RapportStatistiques.Item(Iapp.RapportStatistiques.IndexOf(mSelRapp)) = mSelRapp.Clone

        ' création de la syntaxe
        GenereSyntaxeDEPLACEMENTRAPPORT(Iapp.TypeParent, Iapp.NomCouche, mSelRapp.ID, mSelRapp.Position.X, mSelRapp.Position.Y)

        ' rafraichit totalement l'affichage
        mCarte.onInitialiseProgressBar(2)
        ' The progress bar is started before the parent redraws its reports and the final bitmap
        ' is partially rebuilt.
        Me.onDemarreProgress()
        Iapp.RedrawRapports()
        mCarte.RedrawBMPFinalPartiel()

        ' Enleve  le rapport seléctionner
        Me.mSelRapp.Dispose()
        ' Clearing the field after Dispose stops later code from reaching the disposed object
        ' through mSelRapp, while the list keeps the clone.
        Me.mSelRapp = Nothing
        P.Invalidate()
    End Sub
    '#End Region

    ' ultimes méthode pour finaliser les différents mouvements
    '#Region "DEPLACEMENT D'UN TABLEAU"
    Sub DefinitionDeplacementTableauEnCours(ByVal x As Short, ByVal y As Short)
        ' Table drag step, as for reports: SetPosition on mSelTableau at each move, with the
        ' commit left to DefinitionDeplacementTableauFin.
        P.Cursor = Cursors.SizeAll
        mSelTableau.SetPosition(x, y)
        P.Invalidate()
    End Sub
    Sub DefinitionDeplacementTableauFin()
        ' Commits a table move. It collects the IDs under the table's bounds, redraws only the
        ' table whose ID matches mSelTableau.ID, rebuilds the final bitmap partially, and drops
        ' the selection without disposing it.
        P.Cursor = Cursors.Default
        Me.mMode = ModificationMode.Normal

        ' rafraichit l'affichage
        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelTableau.GetBounds))

        ' rafraichit totalement l'affichage
        mCarte.RedrawTableaux(mSelTableau.ID)
        mCarte.RedrawBMPFinalPartiel()

        ' Enleve le tableau sélectionné
        mSelTableau = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds a table built from Ta. A free ID with the prefix "Requete " is reserved and the new
    ''' MyTableau is added under it. The table is then looked up by that ID to bind Ta with the
    ''' flags False and True before drawing.
    ''' </summary>
    Sub AddTableauSansConnect(ByVal Ta As MyTable)
        Dim mID As String = mCarte.mTableaux.GetFreeID("Requete ")
        Dim Tabl As New MyTableau
        Tabl.ID = mID
        mCarte.mTableaux.Add(Tabl)
        mCarte.mTableaux(mID).InitDatasource(Ta, False, True)
        Tabl.ReDraw()
    End Sub
    '#End Region
    Sub DefinitionDeplacementLegendeEnCours(ByVal x As Short, ByVal y As Short)
        ' Legend drag step. It applies the same 100-pixel detach rule as
        ' GetRectangleIDockableEnCours, then centres the floating legend on the pointer. Example:
        ' a 120 by 60 legend with the pointer at (300, 200) is placed at (240, 170).
        Dim oLegende As IDockable
        P.Cursor = Cursors.SizeAll
        oLegende = onLegende

        If oLegende.Ancre = AncreEnum.Flottant Then
            If Not Me.IsPucesFlottantes Then
                oldAncrage = oLegende.Ancre
            End If
            Me.IsPucesFlottantes = True
        Else
            If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                If Not Me.IsPucesFlottantes Then
                    oldAncrage = oLegende.Ancre
                End If
                Me.IsPucesFlottantes = True
                oLegende.Ancre = AncreEnum.Flottant
            Else
                ' A docked legend still within the threshold keeps its place, and P is not
                ' repainted.
                Exit Sub
            End If
        End If
        If onLegende.Ancre = AncreEnum.Flottant Then
            onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
            P.Invalidate()
        End If

    End Sub
    Sub DefinitionDeplacementLegendeFin()

        ' Commits a legend move for the selected layer. onLegende, the legend moved during the
        ' drag, supplies the position written into the layer's Intervals.mLegends.
        P.Cursor = Cursors.Default
        Me.mMode = ModificationMode.Normal

        Dim oAttr As IAttributable = GetIAttributableSelected()
        Dim oLegende As IDockable = onLegende

        If IsPucesFlottantes Then
            ' The position is copied before the anchor change is applied, so SetAncrage and the
            ' Bounds reassignment run with the moved position in place.
            oAttr.Intervals.mLegends.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                oAttr.Intervals.mLegends.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(oAttr.Intervals.mLegends, NewAncrage)
            End If
            oAttr.Intervals.mLegends.Ancre = NewAncrage
            oAttr.Intervals.mLegends.Bounds = oAttr.Intervals.mLegends.Bounds
            mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
            mRectIsOn = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            Me.IsPucesFlottantes = False
            ' A drag that docks the legend ends here with a full redraw, and no move command is
            ' generated.
            If oAttr.Intervals.mLegends.Ancre <> AncreEnum.Flottant Then
                onLegende = Nothing
                Exit Sub
            End If
        End If
        Me.IsPucesFlottantes = False
        ' A legend docked at this point ends without collecting IDs or generating a move command.
        If oLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            Exit Sub
        End If

        ' mFileIDs is replaced, not merged, with the IDs under the layer legend's bounds taken
        ' before the position copy below. The union two lines later adds the IDs after the copy,
        ' so the set covers both areas.
        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Intervals.mLegends.GetBounds())

        oAttr.Intervals.mLegends.mLeg.mPosition = onLegende.mLeg.mPosition

        oAttr.Intervals.mLegends.Bounds = oAttr.Intervals.mLegends.Bounds
        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Intervals.mLegends.GetBounds()))

        mCarte.mDockManager.Redraw(mCarte, oAttr.Intervals.mLegends)
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
        Else
            mCarte.RedrawBMPFinal()
        End If

        ' création de la syntaxe de deplace legende
        ' définition du nom de la couche
        GenereSyntaxeDEPLACEMENTLEGENDE(oAttr.TypeParent, oAttr.NomCouche, onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y)

        ' The selection and anchor fields are cleared only after the move command has been
        ' generated, because that command reads onLegende's position.
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        P.Invalidate()

    End Sub
    ''' <summary>
    ''' Hit test for a handle: true when PtSouris lies in the square of side 2 * Rayon centred on
    ''' PtCoin. Rectangle.Contains includes the left and top edges but not the right and bottom
    ''' ones. With PtCoin (100, 100) and Rayon 5 the square is (95, 95, 10, 10), so x = 95 hits and
    ''' x = 105 misses.
    ''' </summary>
    Friend Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim rect As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If rect.Contains(PtSouris.X, PtSouris.Y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' True when (x, y) falls inside IA's graph legend. The AndAlso chain returns False for a
    ''' missing layer, missing intervals, zero intervals or a graph that is not displayed, without
    ''' touching the later members.
    ''' </summary>
    Private Function IsOnGraph(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean

        If Not IA Is Nothing AndAlso Not IA.Intervals Is Nothing AndAlso IA.Intervals.Count > 0 AndAlso IA.Intervals.mGraphLegend.IsAffiche Then
            Dim pt As PointF
            Dim SizeGr As Size
            pt = IA.Intervals.mGraphLegend.CenterGraph
            Dim Rect As Rectangle
            SizeGr = IA.Intervals.mGraphLegend.SizeGraph
            ' The rectangle is centred on CenterGraph. Under Option Strict Off the results are
            ' converted to Integer with banker's rounding, so a centre of (50.5, 40) with size 20
            ' by 10 gives the origin (40, 35).
            Rect = New Rectangle(pt.X - SizeGr.Width / 2, pt.Y - SizeGr.Height / 2, SizeGr.Width, SizeGr.Height)
            If Rect.Contains(x, y) Then
                Return True
            End If
        End If
        Return False
    End Function
    Sub DefinitionDeplacementGraphLegendeFin()
        ' Graph-legend counterpart of the title commit, working on the selected layer's
        ' Intervals.mGraphLegend. Outside ModifieGraphLegende mode, the call only enters that
        ' mode.
        If Me.mMode = ModificationMode.ModifieGraphLegende Then
            Dim oAttr As IAttributable = GetIAttributableSelected()
            Dim oLegende As IDockable = oAttr.Intervals.mGraphLegend
            If Me.IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    oLegende.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(oLegende, NewAncrage)
                End If
                oLegende.Ancre = NewAncrage
                oLegende.Bounds = oLegende.Bounds
                mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
                Me.P.Invalidate()
                Me.IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            Me.IsPucesFlottantes = False
            ' As with the scale, a graph legend that ends docked returns without clearing the
            ' anchor fields.
            If oAttr.Intervals.mGraphLegend.Ancre <> AncreEnum.Flottant Then
                Exit Sub
            End If

            mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Intervals.mGraphLegend.GetBounds))

            mCarte.mDockManager.Redraw(mCarte, oAttr.Intervals.mGraphLegend)

            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
            Else
                mCarte.RedrawBMPFinal()
            End If
            Me.P.Invalidate()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        Else
            Me.mMode = ModificationMode.ModifieGraphLegende

        End If
    End Sub
    Function TermineDeplacementGraphLegende()

        ' Leaves graph-legend editing. GetIAttributableSelected must return a layer with
        ' intervals, since its graph legend bounds are read without checks.
        Me.mMode = ModificationMode.Normal
        mModeGRAPHLEGENDE = ModeDeplacementObjets.Normal
        Dim odem As IAttributable = GetIAttributableSelected()
        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, odem.Intervals.mGraphLegend.GetBounds))
        mCarte.mDockManager.Redraw(mCarte, odem.Intervals.mGraphLegend)
        mCarte.RedrawBMPFinalPartiel()
        Me.P.Invalidate()
    End Function

    ''' <summary>
    ''' Diagram-legend drag step with the same logic as DefinitionDeplacementLegendeEnCours: detach
    ''' past 100 pixels from mPoint, then centre on the pointer.
    ''' </summary>
    Sub DefinitionDeplacementLegendeDiagrammesEnCours(ByVal x As Short, ByVal y As Short)
        Dim oLegende As IDockable
        P.Cursor = Cursors.SizeAll
        oLegende = onLegende

        If oLegende.Ancre = AncreEnum.Flottant Then
            If Not Me.IsPucesFlottantes Then
                oldAncrage = oLegende.Ancre
            End If
            Me.IsPucesFlottantes = True
        Else
            If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                If Not Me.IsPucesFlottantes Then
                    oldAncrage = oLegende.Ancre
                End If
                Me.IsPucesFlottantes = True
                oLegende.Ancre = AncreEnum.Flottant
            Else
                Exit Sub
            End If
        End If
        If onLegende.Ancre = AncreEnum.Flottant Then
            onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))

            P.Invalidate()
        End If
    End Sub

    Sub DefinitionDeplacementLegendeDiagrammesFin()
        ' Commits a diagram-legend move into the selected layer's Graphs.mLegend. It follows the
        ' legend commit step by step but generates no move command.
        P.Cursor = Cursors.Default
        Me.mMode = ModificationMode.Normal

        Dim oAttr As IAttributable = GetIAttributableSelected()

        Dim oLegende As IDockable = onLegende

        If IsPucesFlottantes Then
            oAttr.Graphs.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                oAttr.Graphs.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(oAttr.Graphs.mLegend, NewAncrage)
            End If
            oAttr.Graphs.mLegend.Ancre = NewAncrage
            oAttr.Graphs.mLegend.Bounds = oAttr.Graphs.mLegend.Bounds
            mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
            mRectIsOn = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False

        End If
        Me.IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            Exit Sub
        End If

        ' As for layer legends, mFileIDs is first replaced with the IDs under mLeg's bounds before
        ' the position copy, then merged with the IDs after it.
        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Graphs.mLegend.mLeg.GetBounds())
        oAttr.Graphs.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition

        oAttr.Graphs.mLegend.Bounds = oAttr.Graphs.mLegend.Bounds

        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Graphs.mLegend.mLeg.GetBounds))

        mCarte.mDockManager.Redraw(mCarte, oAttr.Graphs.mLegend)
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
        Else
            mCarte.RedrawBMPFinal()
        End If

        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        P.Invalidate()

    End Sub

    Sub DefinitionDeplacementDiagrammeGraphFin()
        ' Commits a diagram graph move. The centre of onGraphDiag is copied into the selected
        ' layer's Graphs.mGraphLegend and anchors are settled as for the other objects. Only a
        ' graph still floating generates a move command for the map.
        P.Cursor = Cursors.Default
        Me.mMode = ModificationMode.Normal
        Dim oAttr As IAttributable = GetIAttributableSelected()
        Dim oLegende As IDockable = onLegende

        If IsPucesFlottantes Then
            oAttr.Graphs.mGraphLegend.CenterGraph = onGraphDiag.CenterGraph
            If oldAncrage <> NewAncrage Then
                oAttr.Graphs.mGraphLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(oAttr.Graphs.mGraphLegend, NewAncrage)
            End If
            oAttr.Graphs.mGraphLegend.Ancre = NewAncrage
            oAttr.Graphs.mGraphLegend.Bounds = oAttr.Graphs.mGraphLegend.Bounds
            mCarte.RedrawBMPFinal() 'enleve la puce du bmp final
            mRectIsOn = Nothing

            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False

        End If

        Me.IsPucesFlottantes = False
        ' onGraphDiag must be set here whichever branch ran above, since both paths read it.
        If onGraphDiag.Ancre <> AncreEnum.Flottant Then
            onGraphDiag = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Graphs.mGraphLegend.GetBounds())
        oAttr.Graphs.mGraphLegend.CenterGraph = onGraphDiag.CenterGraph

        oAttr.Graphs.mGraphLegend.Bounds = oAttr.Graphs.mGraphLegend.Bounds

        ' The move command below is issued with the map as parent and the name "CARTE". The centre
        ' is rounded by CInt, which sends halves to the even integer, so 120.5 becomes 120.
        mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, oAttr.Graphs.mGraphLegend.GetBounds))

        ' création de la syntaxe de deplace légende
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Carte, "CARTE", CInt(onGraphDiag.CenterGraph.X), CInt(onGraphDiag.CenterGraph.Y), False, True)

        mCarte.mDockManager.Redraw(mCarte, oAttr.Graphs.mGraphLegend)
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel() 'redessine le dockManager
        Else
            mCarte.RedrawBMPFinal()
        End If

        ' mRectIsOn is cleared on this final path as in the floating block. The docked early exit
        ' above leaves it untouched unless that block ran.
        onGraphDiag = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Network-legend drag step with the same detach-and-centre logic as the other legend steps. It
    ''' only moves onLegende and leaves committing to a separate call.
    ''' </summary>
    Sub DefinitionDeplacementLegendeReseauxEnCours(ByVal x As Short, ByVal y As Short)
        Dim oLegende As IDockable
        P.Cursor = Cursors.SizeAll
        oLegende = onLegende

        If oLegende.Ancre = AncreEnum.Flottant Then
            If Not Me.IsPucesFlottantes Then
                oldAncrage = oLegende.Ancre
            End If
            Me.IsPucesFlottantes = True
        Else
            If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                If Not Me.IsPucesFlottantes Then
                    oldAncrage = oLegende.Ancre
                End If
                Me.IsPucesFlottantes = True
                oLegende.Ancre = AncreEnum.Flottant
            Else
                Exit Sub
            End If
        End If
        If onLegende.Ancre = AncreEnum.Flottant Then
            onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))

            P.Invalidate()
        End If
    End Sub
#End Region '#REGION MDI
End Class
