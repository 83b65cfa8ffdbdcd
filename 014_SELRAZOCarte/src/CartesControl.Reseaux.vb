' Exposes the map commands that the host calls on this control: legends, background, images,
' tooltips, banner, colour schemes, smoothing, grid, layers, labels, undo and redo, and the
' network tools. Most commands first check that a map (mCarte) is loaded, some also call IsExpire,
' then find their target either through GetCoucheFactorySelected or by parsing
' mPanelDC.ListeGroupe.Text as a TypeDeParent and looking up mPanelDC.NomGroupe.Text in
' mCarte.Reseaux or mCarte.Points. Changes made through a dialog are redrawn in a fixed order: a
' two-step progress bar is set up and started, the changed part is redrawn, RedrawBMPFinal
' rebuilds the composite, the progress bar is finished and the panel is invalidated. The network
' commands share the DReseaux window field. EnregistrerPointsSous saves points to MSH, then
' rebuilds the saved .selrazo table through a temporary table to add successor columns.
Imports System.Drawing.Drawing2D
Imports System.IO

Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Base
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes


#Const NoSLIM = True

Partial Public Class CartesControl
    Inherits UserControl
    Implements Base.Divers.ICarteControl

#Region "Declaration des variables"

#Region "Variables générales"

#End Region

#Region "Variables Membres de la classe"


#End Region

#End Region


#Region "Methodes"

#Region "Methodes Publiques"


    ''' <summary>
    ''' Opens the legend property editor of the selected layer. Nothing happens when no layer is
    ''' selected or IsExpire(False) returns True, and warning Carte.1 is shown when no map is
    ''' loaded.
    ''' </summary>
    Public Sub Legendes()

        If Not mCarte Is Nothing Then
            If IsExpire(False) Then
                Exit Sub
            End If
            Dim mCF As Couches.MyCoucheFactory
            mCF = GetCoucheFactorySelected()
            If Not mCF Is Nothing Then
                mCF.SetLegendeProprietes()
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Sub

    ''' <summary>
    ''' Applies the legend stored at Path to the intervals of the selected layer, then redraws that
    ''' legend and the composite map. The layer must already have at least one interval, and warning
    ''' Carte.10 is shown when it has none.
    ''' </summary>
    Public Function OuvreMIGLGD(ByVal Path As String)
        If Not mCarte Is Nothing Then
            Dim mCF As Couches.MyCoucheFactory
            mCF = GetCoucheFactorySelected()
            If Not mCF Is Nothing Then
                Dim mIV As Base.Discretisation.MyIntervals = mCF.Intervals
                ' A missing interval set exits silently, while an empty one raises the Carte.10
                ' warning below.
                If mIV Is Nothing Then
                    Exit Function
                End If
                If mIV.Count = 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.10")
                    Exit Function
                Else
                    ' The expiry check runs only after the interval count test, so an empty layer
                    ' gets the Carte.10 warning even when IsExpire would stop the command.
                    If IsExpire(False) Then
                        Exit Function
                    End If

                    ' If the legend file cannot be loaded into an object, the method stops before
                    ' anything is recorded or redrawn.
                    Dim mLegend As Selrazo.Carte.Legendes.MyLegends = Serialisation.MyOuverture.LoadLEGENDE(Path)
                    If mLegend Is Nothing Then
                        Exit Function
                    End If

                    ' The syntax line (layer type, layer name, file path) is generated before the
                    ' legend properties are copied onto the layer's own legends.
                    Me.GenereSyntaxeOUVRELEGENDE(mCF.TypeParent, mCF.NomCouche, Path)
                    mIV.mLegends.GetProprietesFromObjets(mLegend)
                    ' The bar is sized for 2 steps, and the two redraws, legend then composite,
                    ' run between start and finish.
                    Me.InitialiseProgressBar(2)
                    Me.onDemarreProgress()

                    mCF.RedrawLegende()
                    mCarte.RedrawBMPFinal()

                    Me.onFinProgress()

                    P.Invalidate()
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Redraws the background frame only when SetCadreBackGround returns True; a False result
    ''' leaves the map unchanged. No expiry check is made here.
    ''' </summary>
    Public Function GestionArrierePlan()
        If Not mCarte Is Nothing Then

            If mCarte.mBackGround.SetCadreBackGround Then
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.RedrawCadreAP()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                P.Invalidate()
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function

    ''' <summary>
    ''' Opens the image drawing window without a modal wait and without checking that a map is
    ''' loaded.
    ''' </summary>
    Public Function GestionImages()

        Dim MD As New Formes.Dessin.Images.DessinImages(AppliForm, Me)
        MD.Show()
    End Function

    Public Function InfosBulles()
        If Not mCarte Is Nothing Then
            ' The fiche receives this control before SetProprietes runs, so it holds a reference
            ' back to the control while its properties are edited.
            mCarte.onFiche.mCC = Me
            mCarte.onFiche.SetProprietes()
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function

    ''' <summary>
    ''' Seeds the banner dialog with the map's current banner settings and copies them back only
    ''' when IsApplique is set. Either way, the dialog is closed after ShowDialog returns.
    ''' </summary>
    Public Function AffichageBandeau()

        If Not mCarte Is Nothing Then

            Dim mBandeau As New Formes.Proprietes.Bandeau
            mBandeau.IsBandeau.Checked = mCarte.IsBandeauIGN
            mBandeau.TBandeau.Text = mCarte.TexteBandeauIGN
            mBandeau.OrienteBandeau.Text = mCarte.OrientationBandeau.ToString
            mBandeau.PText.BackColor = mCarte.CouleurBandeauIGN
            mBandeau.FD.Font = mCarte.PoliceBandeauIGN

            mBandeau.ShowDialog()
            If mBandeau.IsApplique Then
                mCarte.IsBandeauIGN = mBandeau.IsBandeau.Checked
                mCarte.TexteBandeauIGN = mBandeau.TBandeau.Text
                ' The orientation round-trips through its enum name: ToString fills the text box
                ' and Enum.Parse reads it back, so text that is not a member name of Orientation
                ' throws here.
                mCarte.OrientationBandeau = CType([Enum].Parse(GetType(Fonctions.Orientation), mBandeau.OrienteBandeau.Text), Fonctions.Orientation)
                mCarte.CouleurBandeauIGN = mBandeau.PText.BackColor
                mCarte.PoliceBandeauIGN = mBandeau.FD.Font
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.RedrawBandeauIGN()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                ' Invalidate(True) repaints this control and its children, not only the panel P as
                ' the other commands do.
                Me.Invalidate(True)
            End If
            mBandeau.Close()
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function

    ''' <summary>
    ''' Chooses the modal scheme editor that matches the selected layer's TypeDeSchema. Couleurs,
    ''' TexteEtiquettes and FondEtiquettes share SchemaCouleurs, and any other schema value opens
    ''' nothing. No map check is made.
    ''' </summary>
    Public Sub SetSchema()
        Dim mCF As Couches.MyCoucheFactory
        Dim TypeS As Base.Divers.TypeDeSchemaEnum
        mCF = GetCoucheFactorySelected()
        If Not mCF Is Nothing Then
            TypeS = mCF.TypeDeSchema
            Select Case TypeS
                Case Base.Divers.TypeDeSchemaEnum.Couleurs, Base.Divers.TypeDeSchemaEnum.TexteEtiquettes, Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                    Dim mDiscr As New Formes.Discretisation.SchemaCouleurs(Me)
                    mDiscr.ShowDialog()
                    mDiscr.Close()
                Case Base.Divers.TypeDeSchemaEnum.Puces
                    Dim mDiscr As New Formes.Discretisation.SchemaPuces(Me)
                    mDiscr.ShowDialog()
                    mDiscr.Close()
                Case Base.Divers.TypeDeSchemaEnum.Bordures
                    Dim mDiscr As New Formes.Discretisation.SchemaBords(Me)
                    mDiscr.ShowDialog()
                    mDiscr.Close()
                Case Base.Divers.TypeDeSchemaEnum.Fleches
                    Dim mDiscr As New Formes.Discretisation.SchemaFleches(Me)
                    mDiscr.ShowDialog()
                    mDiscr.Close()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Asks for smoothing settings and passes them to mCarte.LissageCouleurs. When the map has
    ''' intervals, the smoothing type is parsed from the dialog. When it has none, FluideOnePass is
    ''' forced and the dialog's type choice is ignored.
    ''' </summary>
    Public Function LissageCouleurs()
        Dim RayonLISS As Base.Discretisation.MyLissageCouleurs.RayonLissage
        Dim TypeLISS As Base.Discretisation.MyLissageCouleurs.TypeDeLissage
        Dim Rayon As Integer
        If Not mCarte Is Nothing Then
            If IsExpire(True) Then
                Exit Function
            End If
            If mCarte.Intervals.Count > 0 Then
                Dim mLissCoul As New Formes.Transformations.ChoixRayon(Me)
                If mLissCoul.ShowDialog = DialogResult.OK Then
                    TypeLISS = [Enum].Parse(GetType(Base.Discretisation.MyLissageCouleurs.TypeDeLissage), mLissCoul.TypeLISS.Text)
                    RayonLISS = [Enum].Parse(GetType(Base.Discretisation.MyLissageCouleurs.RayonLissage), mLissCoul.RayonLISS.Text)
                    ' Convert.ToInt32 on the control's Decimal value rounds to the nearest
                    ' integer, with halves going to the even value, so 2.5 gives 2 and 3.5 gives
                    ' 4.
                    Rayon = Convert.ToInt32(mLissCoul.Rayon.Value)
                    mCarte.LissageCouleurs(TypeLISS, RayonLISS, Rayon)
                End If
            Else
                Dim mLissCoul As New Formes.Transformations.ChoixRayon(Me)
                If mLissCoul.ShowDialog = DialogResult.OK Then
                    TypeLISS = Base.Discretisation.MyLissageCouleurs.TypeDeLissage.FluideOnePass
                    RayonLISS = [Enum].Parse(GetType(Base.Discretisation.MyLissageCouleurs.RayonLissage), mLissCoul.RayonLISS.Text)
                    Rayon = Convert.ToInt32(mLissCoul.Rayon.Value)
                    mCarte.LissageCouleurs(TypeLISS, RayonLISS, Rayon)
                End If
            End If
            ' mRayonLissage is reset after either branch, whether the dialog was accepted or
            ' cancelled.
            mRayonLissage = 0
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function

    ''' <summary>
    ''' Edits the grid properties behind an IsExpire(True) check, and redraws the grid then the
    ''' composite map only when SetProprietes returns True.
    ''' </summary>
    Public Function Carroyage()

        If Not mCarte Is Nothing Then
            If IsExpire(True) Then
                Exit Function
            End If
            If mCarte.mCarroyage.SetProprietes Then
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.mCarroyage.Redraw()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                P.Invalidate()
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function
    ''' <summary>
    ''' Undo and Redo pass straight to the map and do nothing, with no warning, when no map is
    ''' loaded.
    ''' </summary>
    Public Sub Undo() Implements Selrazo.Carte.Base.Divers.ICarteControl.Undo
        If mCarte Is Nothing Then
            Exit Sub
        End If
        mCarte.Undo()
    End Sub
    Public Sub Redo() Implements Selrazo.Carte.Base.Divers.ICarteControl.Redo
        If mCarte Is Nothing Then
            Exit Sub
        End If
        mCarte.Redo()
    End Sub
    Public Sub GestionCouches()
        If Not mCarte Is Nothing Then
            mCarte.mListeCouches.SetProprietes()
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Sub
    ''' <summary>
    ''' Opens label settings for the selected layer, passing True to SetEtiquettes.
    ''' </summary>
    Public Sub Etiquettes()
        If Not mCarte Is Nothing Then
            Dim mCF As Couches.MyCoucheFactory
            mCF = GetCoucheFactorySelected()
            If Not mCF Is Nothing Then
                mCF.SetEtiquettes(True)
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Sub

    ''' <summary>
    ''' Redraws the label with this ID in every file of the selected layer, then partially rebuilds
    ''' the composite map. Returns True only when a selected layer with a data table was redrawn.
    ''' Every other path, including the no-map warning, returns the default False.
    ''' </summary>
    Public Function EtiquetteChanged(ByVal ID As String) As Boolean
        Dim mCF As MyCoucheFactory
        If Not mCarte Is Nothing Then
            mCF = GetCoucheFactorySelected()
            If Not mCF Is Nothing Then
                If Not mCF.TableSELRAZO Is Nothing Then
                    ' The progress bar is sized to the number of file IDs, because the loop below
                    ' makes one redraw call per file.
                    mCarte.onInitialiseProgressBar(mCarte.mFileIDs.Count)
                    onDemarreProgress()
                    Dim mEtiq As Couches.MyEtiquette = mCarte.mEtiquettes(ID)
                    'Gérer le cas de fusion d'étiquettes
                    If mCarte.mEtiquettes.IsFusionned(ID) Then
                        Dim Etiq As Couches.MyEtiquette
                        ' A fused label is redrawn through its parent: if label A is fused into B,
                        ' the ID becomes B's ID and every RedrawEtiquettes call below uses B.
                        Etiq = mCarte.mEtiquettes.GetFusionnedParent(ID)
                        ID = Etiq.ID
                    End If
                    Dim i As Integer
                    ' With 3 file IDs, RedrawEtiquettes runs 3 times with the same label ID and a
                    ' different file each time.
                    For i = 0 To mCarte.mFileIDs.Count - 1
                        mCF.RedrawEtiquettes(ID, mCarte.mFileIDs(i))
                    Next
                    ' Only the partial composite rebuild is done here, not RedrawBMPFinal.
                    mCarte.RedrawBMPFinalPartiel()
                    onFinProgress()
                    P.Invalidate()
                    Return True
                End If
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function
    ''' <summary>
    ''' Opens the identifier drawing window that matches the selected layer's parent type. Each case
    ''' except Carte casts the factory to its concrete layer class, so a factory of another class
    ''' raises InvalidCastException. Any parent type not listed opens nothing.
    ''' </summary>
    Public Sub AjouterIdentifiantIA()
        Dim mCF As Couches.MyCoucheFactory
        mCF = GetCoucheFactorySelected()
        If mCF Is Nothing Then Exit Sub
        With mCF
            Select Case .TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Dim DI As New Formes.Dessin.Cartes.DessinZonesIdentifiant(AppliForm, Me)
                    DI.Show()
                Case Fonctions.TypeDeParent.Point
                    Dim DI As New Formes.Dessin.Points.DessinVillesIdentifiants(Nothing, AppliForm, Me, CType(mCF, Couches.MyVilles))
                    DI.Show()
                Case Fonctions.TypeDeParent.Polygone
                    Dim DI As New Formes.Dessin.Polygones.DessinPolygonesIdentifiant(Nothing, AppliForm, Me, CType(mCF, Couches.MyPolygones))
                    DI.Show()
                Case Fonctions.TypeDeParent.Reseau
                    Dim DI As New Formes.Dessin.Reseaux.DessinReseauxIdentifiant(Nothing, AppliForm, Me, CType(mCF, Couches.MyReseaux))
                    DI.Show()
                Case Fonctions.TypeDeParent.Cercle
                    Dim DI As New Formes.Dessin.Cercles.DessinCerclesIdentifiant(Nothing, AppliForm, Me, CType(mCF, Couches.MyCercles))
                    DI.Show()
                Case Fonctions.TypeDeParent.Flux
                    Dim DI As New Formes.Dessin.Flux.DessinFluxIdentifiant(Nothing, AppliForm, Me, CType(mCF, Couches.MyFlux))
                    DI.Show()
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Creates a network layer through two modal dialogs: one for the group name, then one for the
    ''' properties of a fresh MyReseaux. Cancelling either dialog adds nothing to the layer list.
    ''' </summary>
    Public Sub CreerCoucheReseaux()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim NewCoucheGroupe As New Formes.Dessin.Reseaux.AddGroupe(mCarte.mListeCouches)
        If NewCoucheGroupe.ShowDialog = DialogResult.OK Then


            Dim NewR As New Couches.MyReseaux
            Dim Dr As Formes.Dessin.Reseaux.DessinReseauxProprietes
            Dr = New Formes.Dessin.Reseaux.DessinReseauxProprietes(mCarte, NewR)
            If Dr.ShowDialog = DialogResult.OK Then
                ' Properties are copied from the dialog's working object into NewR before that
                ' object is disposed, so this order must stay.
                NewR.GetProprietesFromReseaux(Dr.mReseaux)
                Dr.mReseaux.Dispose()
                ' The parent map is set before the layer is added under the group name typed in
                ' the first dialog.
                NewR.SetParentCarte(mCarte)
                mCarte.mListeCouches.Add(NewCoucheGroupe.NomGR.Text, NewR)

                ' The layer is read back from the list by that group name and cast to MyReseaux
                ' before its identifier window is opened.
                Dim D As New Formes.Dessin.Reseaux.DessinReseauxIdentifiant(Nothing, AppliForm, Me, CType(mCarte.mListeCouches(NewCoucheGroupe.NomGR.Text), Couches.MyReseaux))
                D.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves a point set as MSH, then rewrites the .selrazo table written alongside it so that each
    ''' point also carries its successors. A Nothing set, a cancelled file dialog or a missing .msh
    ''' leaves the table unchanged, and any exception ends up as a warning.
    ''' </summary>
    Private Sub EnregistrerPointsSous(ByVal Vs As Couches.MyVilles)
        If Vs Is Nothing Then Exit Sub
        Dim Reply As DialogResult
        Dim mSaveShape As New SaveFile
        mSaveShape.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        mSaveShape.IsValideNameCouche = True
        Reply = mSaveShape.ShowDialog
        If Reply = DialogResult.OK Then
            Dim NameShp As String
            NameShp = mSaveShape.FileNameWithoutExtension
            Dim TPS As New Formats.MSH.MyMIGtoMSH
            AddHandler TPS.Infolog, AddressOf onInfoLog
            Try
                Dim MaxSuccesseur As Integer
                Dim MaxNbSuccesseurs As Integer
                MaxSuccesseur = 0
                MaxNbSuccesseurs = 0
                ' First pass: each point gets its 1-based position in the file, MaxSuccesseur
                ' becomes the largest successor count of any point, and MaxNbSuccesseurs the
                ' longest successor string. For points with 2 and 3 successors and a longest entry
                ' of 5 characters, these are 3 and 5.
                For j As Integer = 0 To Vs.Count - 1
                    Dim v As Couches.MyVille = Vs.Item(j)
                    v.IndexPostionDansFichier = j + 1
                    If MaxSuccesseur < v.Successeurs.Count Then
                        MaxSuccesseur = v.Successeurs.Count
                    End If
                    For k As Integer = 0 To v.Successeurs.Count - 1
                        If MaxNbSuccesseurs < v.Successeurs.Item(k).Length Then
                            MaxNbSuccesseurs = v.Successeurs.Item(k).Length
                        End If
                    Next
                Next
                TPS.Save(NameShp, Vs, mCarte.Projection, mCarte.OrigineBounds, True)
                If System.IO.File.Exists(NameShp & ".msh") Then
                    Dim SelrazoV As New MyTable
                    SelrazoV.Fichier = NameShp & ".selrazo"
                    Dim mVA As Parseur.MyVariables = SelrazoV.VariablesAttributs
                    ' One Int32 column per successor slot is added, each named through
                    ' GetFreeName("SUCCESSEUR") with MaxNbSuccesseurs as last argument. When
                    ' MaxSuccesseur is 0, no column is added and rows are copied unchanged.
                    For i As Integer = 1 To MaxSuccesseur
                        mVA.Add(mVA.GetFreeName("SUCCESSEUR"), Parseur.MyVariable.TypeDeVariable.Int32, "", "Identifiant du successeur du point", MaxNbSuccesseurs)
                    Next
                    Dim SelrazoT As New MyTable
                    ' The temporary table is built in a free TEMP file from the extended variable
                    ' set, so the original .selrazo is only read while rows are copied.
                    SelrazoT.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "Points", "selrazo")
                    SelrazoT.InitTab(mVA)
                    Try
                    ' Row i is paired with point Vs.Item(i - 1), so the table rows must follow the
                    ' order in which Vs was saved.
                    For i As Integer = 1 To SelrazoV.N
                        Dim S() As String
                        S = SelrazoV.RecupLigneTexte(i)
                        ' The row grows by MaxSuccesseur slots. With 4 fields and MaxSuccesseur 3,
                        ' S has 7 entries; successor k goes to index 3 + k, so indices 4, 5 and 6.
                        ' A point with only 2 successors leaves index 6 as Nothing.
                        ReDim Preserve S(S.Length - 1 + MaxSuccesseur)
                        Dim v As Couches.MyVille = Vs.Item(i - 1)
                        For k As Integer = 1 To MaxSuccesseur
                            If v.Successeurs.Count >= k Then
                                S(S.Length - MaxSuccesseur + k - 1) = v.Successeurs.Item(k - 1)
                            End If
                        Next
                        mVA.SetValues(S)
                        SelrazoT.RempliTab(mVA, True)
                    Next
                    SelrazoT.RempliFin()
                    Catch
                        SelrazoT.CloseTable()
                        SelrazoV.CloseTable()
                        System.IO.File.Delete(SelrazoT.Fichier)
                        Throw
                    End Try
                    ' Both tables are closed before the copy, so the temporary file replaces the
                    ' original .selrazo in full and is then deleted.
                    SelrazoT.CloseTable()
                    SelrazoV.CloseTable()
                    System.IO.File.Copy(SelrazoT.Fichier, SelrazoV.Fichier, True)
                    System.IO.File.Delete(SelrazoT.Fichier)
                    ' The MSH is added to the map only after its .selrazo has been replaced by the
                    ' extended table.
                    AjouteMSH(NameShp & ".msh", "", True)
                End If
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Creates nodes for the network named in the data panel, when the selected group type is
    ''' Reseau. Enum.Parse throws if ListeGroupe.Text is not a TypeDeParent name. When the network
    ''' has a table, the table file is reopened in mDC and the data is rebound, DataBind before
    ''' DCBind.
    ''' </summary>
    Public Sub CreerNoeudsFictifReseau()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                If Not mR Is Nothing Then
                    mR.CreerNoeuds()
                    If Not mR.TableSELRAZO Is Nothing Then
                        mDC.OuvreDonnees(mR.TableSELRAZO.Fichier)
                        Me.DataBind(True)
                        Me.DCBind()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Builds points from the selected network and saves them through EnregistrerPointsSous, which
    ''' exits when the result is Nothing. Other group types are silently ignored.
    ''' </summary>
    Public Sub CreerPointsFromReseau()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                If Not mR Is Nothing Then
                    Me.EnregistrerPointsSous(mR.CreerPointsFromReseau())
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same as the overload above, except that the points are built from the given MyFordFulkerson
    ''' result.
    ''' </summary>
    Public Sub CreerPointsFromReseau(ByVal Ford As Couches.Reseaux.MyFordFulkerson)
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                If Not mR Is Nothing Then
                    Me.EnregistrerPointsSous(mR.CreerPointsFromReseau(Ford))
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Saves the selected network group through the DReseaux window, creating and hiding that
    ''' window when it is not open. The window is closed afterwards in both cases.
    ''' </summary>
    Public Sub EnregistrerGroupeReseauxSelectionne()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                If DReseaux Is Nothing Then
                    ' The group name is read before the window is created and written back after
                    ' it is shown, so the save targets the group selected before the window
                    ' existed.
                    Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                    DReseaux = New Formes.Dessin.Reseaux.DessinReseaux(AppliForm, Me)
                    DReseaux.Show()
                    DReseaux.Visible = False
                    mPanelDC.NomGroupe.Text = mNomGroupe
                End If
                DReseaux.EnregistrerReseauxGroupeSous(mPanelDC.NomGroupe.Text)
                DReseaux.Close()
            ' For any other group type, warning Carte.6 is shown whether or not the map holds
            ' networks.
            Case Else
                If mCarte.Reseaux.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Loads values into the selected network group through DReseaux, with the same open-if-needed,
    ''' hide, restore-name and close sequence as EnregistrerGroupeReseauxSelectionne.
    ''' </summary>
    Public Sub OuvreValeursReseauxGroupeSelectionne()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                If DReseaux Is Nothing Then
                    Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                    DReseaux = New Formes.Dessin.Reseaux.DessinReseaux(AppliForm, Me)
                    DReseaux.Show()
                    DReseaux.Visible = False
                    mPanelDC.NomGroupe.Text = mNomGroupe
                End If
                DReseaux.OuvreValeursReseaux(mPanelDC.NomGroupe.Text)
                DReseaux.Close()
            Case Else
                If mCarte.Reseaux.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Runs Ford-Fulkerson on the selected network only when the MyFordFulkerson built from it
    ''' reports IsInit. An unknown group name exits silently, and a non-network group type raises
    ''' warning Carte.9.
    ''' </summary>
    Public Sub FordFulkersonReseaux()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                If Not mR Is Nothing Then
                    Dim mFF As New Couches.Reseaux.MyFordFulkerson(mR)
                    If mFF.IsInit Then
                        mFF.LanceFordFulkerson(Me, AppliForm)
                    End If
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Carte.9")
        End Select
    End Sub
    ''' <summary>
    ''' Opens the Dijkstra window for the selected network without a modal wait. Non-network group
    ''' types raise warning Carte.9.
    ''' </summary>
    Public Sub DijkstraReseaux()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim TD As Fonctions.TypeDeParent
        TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TD
            Case Fonctions.TypeDeParent.Reseau
                Dim mNomGroupe As String = mPanelDC.NomGroupe.Text
                Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                If Not mR Is Nothing Then
                    Dim MD As New Formes.Dessin.Reseaux.Dijkstra(AppliForm, Me, mR, True)
                    MD.Show()
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Carte.9")
        End Select
    End Sub
    ''' <summary>
    ''' Writes every network layer of the map's layer list to Path in MSH format. It does nothing
    ''' without a map or when the map has no networks, and shows the text of any exception as a
    ''' warning.
    ''' </summary>
    Public Sub SauverReseauxMSH(ByVal Path As String)
        If mCarte Is Nothing Then
            Exit Sub
        End If
        If mCarte.Reseaux.Count = 0 Then
            Exit Sub
        End If
        Dim TPS As New Formats.MSH.MyMIGtoMSH
        AddHandler TPS.Infolog, AddressOf onInfoLog
        Try
            TPS.Save(Path, mCarte.mListeCouches, mCarte.Projection, mCarte.OrigineBounds, Fonctions.TypeDeParent.Reseau)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub
    Public Function DessinDeReseaux()
        If Not mCarte Is Nothing Then
            ' DReseaux is replaced on every call, and the group save and value-loading commands
            ' reuse this field while it is set.
            DReseaux = New Formes.Dessin.Reseaux.DessinReseaux(AppliForm, Me)
            DReseaux.Show()
        Else
            LANGMESSAGES.GetAvertissement("Carte.1")
        End If
    End Function

    ''' <summary>
    ''' Sets altitude on the selected layer when it is a network or a point group. Other group types
    ''' and unknown names are ignored.
    ''' </summary>
    Public Sub SetAltitudeCoucheActive()
        If Not mCarte Is Nothing Then
            Dim TD As Fonctions.TypeDeParent
            Dim mNomGroupe As String

            TD = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
            Select Case TD
                Case Fonctions.TypeDeParent.Reseau
                    mNomGroupe = mPanelDC.NomGroupe.Text
                    Dim mR As Couches.MyReseaux = mCarte.Reseaux.Item(mNomGroupe)
                    If Not mR Is Nothing Then
                        mR.SetAltitude()
                    End If
                Case Fonctions.TypeDeParent.Point
                    mNomGroupe = mPanelDC.NomGroupe.Text
                    Dim mR As Couches.MyVilles = mCarte.Points.Item(mNomGroupe)
                    If Not mR Is Nothing Then
                        mR.SetAltitude()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shows warning Carte.34 when no trace is selected. Otherwise passes mSelectedTrace to the
    ''' SaveTrace overload that takes a trace.
    ''' </summary>
    Public Sub SaveTrace() Implements Base.Divers.ICarteControl.SaveTrace
        If Me.mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.34")
            Exit Sub
        End If
        Me.SaveTrace(Me.mSelectedTrace)
    End Sub

#End Region



#End Region

End Class
