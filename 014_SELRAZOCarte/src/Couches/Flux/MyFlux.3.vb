' Applies border, colour and bullet schemes to a flow layer's legend intervals, keeps stored
' column indexes in step when an attribute variable is removed, exposes the database and query
' objects behind the layer's table, opens and closes point data, and writes the attribute table
' that holds each flow's ID, origin ID and destination ID. The named scheme methods fill
' Intervals.mLegends in order or reversed, reapply intervals or categories, and repaint through oC
' only when asked. The table methods write a temporary file and then copy it over the target path.
' Each flow's IndexPostionDansFichier is set to its 1-based row, so a later rebuild can copy that
' flow's old row back. mIDIndex, mIDOriIndex and mIDDestIndex are column positions shared by table
' creation, recreation and SetSupprimeVar, with -1 meaning no column.
Imports System.Runtime.Serialization
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Geometrie
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formats
Imports SELRAZO.Carte.Formats.MIF
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Formats.TAB
Imports SELRAZO.Graph.XYZ
Imports SELRAZO.Data
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Declarations
Imports SELRAZO.Data.Formes
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Arcview
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Carte.Pur
Imports SELRAZO.Stat

Namespace Couches.Flux
    Partial Public Class MyFlux
        Inherits CollectionBase
        Implements ICloneable, ISerializable, IDisposable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IRapportable, ICoucheMSH, IProjectable, IRequetable

#Region "Déclarations"

        'ID
        ''' <summary>
        ''' Not serialized: TaSELRAZO, oC, MSH and mDV must be reassigned after a layer is loaded,
        ''' while the path fields above persist.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public TaSELRAZO As MyTable
        ''' <summary>
        ''' Map container used here for the panel text, the progress bar and the repaint calls, so
        ''' it must be assigned before a scheme is opened with Redessine set or before Rechercher or
        ''' ActiverCouche runs.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

#End Region

#Region "Structures de données"

#Region "Déclarations"

        'GEOMETRIE
        ' Tableaux de points
        <NonSerialized()> <NonSerialisable()> Public MSH As MyMSH

#End Region

#End Region

#Region "Déclarations non sérialisées"

        'RACCOURIS AUX VARIABLES

        'SCHEMAS

#End Region

#Region "Schemas"

        '-------------------------------------------------------------------------------
        ' Procédure OuvreSchemaBordure
        ' Objet:    Ouvre un schéma de bordures
        '-------------------------------------------------------------------------------
        Public Sub OuvreSchemaBordure(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaBordure
            'Récupération du schéma
            If MySchemaBordures.NomExist(NomSchema) Then
                'Re-Récupération du schéma
                Dim sBordures As MySchemaBordures = MySchemaBordures.Open(NomSchema)
                ' Open can return Nothing even when the name is listed; the legends then keep
                ' their current look, but they are still reapplied below.
                If Not sBordures Is Nothing Then
                    Me.Intervals.IsSymbole = False
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Bordures
                    'Remplissage
                    Dim i As Integer, j As Integer
                    ' Without Inverse, scheme entry i goes to legend i. With Inverse it goes to
                    ' legend Count-1-i, so with 5 scheme entries and 3 intervals, entries 2, 3 and
                    ' 4 fill legends 2, 1 and 0, and entries 0 and 1 are skipped.
                    For i = 0 To sBordures.Count - 1
                        If Inverse Then
                            If sBordures.Count - 1 - i < Me.Intervals.Count Then
                                ' Only the border of the legend's existing background is replaced,
                                ' so fill colours set earlier by a colour scheme stay in place.
                                Me.Intervals.mLegends(sBordures.Count - 1 - i).mLeg.mBack.Bord = sBordures(i).mBord.Clone
                                Me.Intervals.mLegends(sBordures.Count - 1 - i).IsSymbole = False
                            End If
                        Else
                            If Me.Intervals.mLegends.Count > i Then
                                Me.Intervals.mLegends(i).mLeg.mBack.Bord = sBordures(i).mBord.Clone
                                Me.Intervals.mLegends(i).IsSymbole = False
                            End If
                        End If
                    Next i
                    ' When the scheme has more entries than there are intervals, one unused entry
                    ' styles the missing-value background: with 5 entries and 3 intervals that is
                    ' entry 3 in order, or entry 1 when reversed. Otherwise legends beyond the
                    ' scheme's length get a clone of the layer's default background.
                    If sBordures.Count > Me.Intervals.Count Then
                        'Plus gros
                        If Inverse Then
                            Me.Intervals.BackManquant.Bord = sBordures(sBordures.Count - Me.Intervals.Count - 1).mBord.Clone
                        Else
                            Me.Intervals.BackManquant.Bord = sBordures(Me.Intervals.Count).mBord.Clone
                        End If
                    Else
                        'Plus grand ou égal
                        For j = sBordures.Count To Me.Intervals.Count - 1
                            If Inverse Then
                                Me.Intervals.mLegends(j).mLeg.mBack = mBack.Clone
                            Else
                                Me.Intervals.mLegends(j).mLeg.mBack = mBack.Clone
                            End If
                        Next j
                    End If
                    ' The name is stored only after a successful open, so when Open returns
                    ' Nothing the previous scheme name is kept.
                    mSchemaBordure = sBordures.Nom
                End If
            Else
                ' An unknown name falls back to the first scheme in the list from GetListe; the
                ' reapply and repaint steps below still run.
                OuvreSchemaBordure(CShort(0))
            End If
            ' Reapplying depends on the value type: numeric values use intervals, categorical
            ' values use categories, and any other type is left as is. Nothing is drawn at this
            ' step.
            If Me.Intervals.Count > 0 Then
                If Me.ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()
                End If
            End If
            ' Repainting runs Redraw, rebuilds the final bitmap and then invalidates, between
            ' progress start and end, with the progress bar set up for 2 steps.
            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Redraw()
                oC.RedrawBMPFinal()
                oC.onFinProgress()
                oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Unlike the named overload, this one fills only in order, leaves legends past the
        ''' scheme's length untouched, does not reapply intervals and never repaints. The named
        ''' overload does those steps after calling it as a fallback.
        ''' </summary>
        Public Sub OuvreSchemaBordure(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaBordure
            Dim List As ArrayList = MySchemaBordures.GetListe(False)
            ' A negative index, an index past the end or an empty list does nothing.
            If Index >= 0 And Index < List.Count Then
                Dim sBordures As MySchemaBordures = MySchemaBordures.Open(CStr(List(Index)))
                If Not sBordures Is Nothing Then
                    Me.Intervals.IsSymbole = False
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Bordures
                    'Remplissage
                    Dim i As Integer
                    For i = 0 To sBordures.Count - 1
                        If Me.Intervals.mLegends.Count > i Then
                            Me.Intervals.mLegends(i).mLeg.mBack.Bord = sBordures(i).mBord.Clone
                            Me.Intervals.mLegends(i).IsSymbole = False
                        End If
                    Next i
                    If sBordures.Count > Me.Intervals.Count Then
                        'Plus gros
                        Me.Intervals.BackManquant.Bord = sBordures(Me.Intervals.Count).mBord.Clone
                    End If
                    mSchemaBordure = sBordures.Nom
                End If
            End If
        End Sub

        '-------------------------------------------------------------------------------
        ' Procédure OuvreSchemaCouleur
        ' Objet:    Ouvre un schéma de couleurs
        '-------------------------------------------------------------------------------
        Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur
            ' Same flow as OuvreSchemaBordure, but each legend gets a clone of the whole scheme
            ' background, fill and border together, and the missing-value background is replaced
            ' outright.
            If MySchemaCouleurs.NomExist(NomSchema) Then
                'Récupération du schéma
                Dim sCouleurs As MySchemaCouleurs = MySchemaCouleurs.Open(NomSchema)
                If Not sCouleurs Is Nothing Then
                    'Ferme les symboles
                    Me.Intervals.IsSymbole = False
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Couleurs
                    'Remplissage
                    Dim i As Integer, j As Integer
                    For i = 0 To sCouleurs.Count - 1
                        If Inverse Then
                            If sCouleurs.Count - 1 - i < Me.Intervals.Count Then
                                Me.Intervals.mLegends(sCouleurs.Count - 1 - i).mLeg.mBack = sCouleurs(i).mBack.Clone
                                Me.Intervals.mLegends(sCouleurs.Count - 1 - i).IsSymbole = False
                            End If
                        Else
                            If Me.Intervals.mLegends.Count > i Then
                                Me.Intervals.mLegends(i).mLeg.mBack = sCouleurs(i).mBack.Clone
                                Me.Intervals.mLegends(i).IsSymbole = False
                            End If
                        End If
                    Next i
                    If sCouleurs.Count > Me.Intervals.Count Then
                        'Plus gros
                        If Inverse Then
                            Me.Intervals.BackManquant = sCouleurs(sCouleurs.Count - Me.Intervals.Count - 1).mBack.Clone
                        Else
                            Me.Intervals.BackManquant = sCouleurs(Me.Intervals.Count).mBack.Clone
                        End If
                    Else
                        'Plus grand ou égal
                        For j = sCouleurs.Count To Me.Intervals.Count - 1
                            If Inverse Then
                                Me.Intervals.mLegends(j).mLeg.mBack = mBack.Clone
                            Else
                                Me.Intervals.mLegends(j).mLeg.mBack = mBack.Clone
                            End If
                        Next j
                    End If
                    ' Stored only when the scheme opened, as for borders.
                    mSchemaCouleur = sCouleurs.Nom
                End If
            Else
                OuvreSchemaCouleur(CShort(0))
            End If
            If Me.Intervals.Count > 0 Then
                If Me.ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()
                End If
            End If
            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Redraw()
                oC.RedrawBMPFinal()
                oC.onFinProgress()
                oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Index-based colour fallback: fills in order only, with no reapply and no repaint.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur
            Dim List As ArrayList = MySchemaCouleurs.GetListe(False)
            If Index >= 0 And Index < List.Count Then
                Dim sCouleurs As MySchemaCouleurs = MySchemaCouleurs.Open(CStr(List(Index)))
                If Not sCouleurs Is Nothing Then
                    'Ferme les symboles
                    Me.Intervals.IsSymbole = False
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Couleurs
                    'Remplissage
                    Dim i As Integer
                    For i = 0 To sCouleurs.Count - 1
                        If Me.Intervals.mLegends.Count > i Then
                            Me.Intervals.mLegends(i).mLeg.mBack = sCouleurs(i).mBack.Clone
                            Me.Intervals.mLegends(i).IsSymbole = False
                        End If
                    Next i
                    If sCouleurs.Count > Me.Intervals.Count Then
                        'Plus gros
                        Me.Intervals.BackManquant = sCouleurs(Me.Intervals.Count).mBack.Clone
                    End If
                    mSchemaCouleur = sCouleurs.Nom
                End If
            End If
        End Sub

        '-------------------------------------------------------------------------------
        ' Procédure OuvreSchemaPuce
        ' Objet:    Récupère un schéma prédéfini de puces
        '-------------------------------------------------------------------------------
        Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            ' Bullet schemes switch the intervals to symbol mode and write into each legend's
            ' mSymbole instead of its background. Nothing entries in the scheme are skipped, so
            ' that legend keeps its previous symbol.
            If MySchemaPuces.NomExist(NomSchema) Then
                'Récupération du schéma
                Dim sPuces As MySchemaPuces = MySchemaPuces.Open(NomSchema)
                If Not sPuces Is Nothing Then
                    'Ouvre les symboles
                    Me.Intervals.IsSymbole = True
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Puces
                    'Remplissage
                    Dim i As Integer, j As Integer
                    For i = 0 To sPuces.Count - 1
                        If Inverse Then
                            If sPuces.Count - 1 - i < Me.Intervals.Count Then
                                If Not sPuces(i) Is Nothing Then
                                    Me.Intervals.mLegends(sPuces.Count - 1 - i).mSymbole = sPuces(i).Clone
                                    Me.Intervals.mLegends(sPuces.Count - 1 - i).IsSymbole = True
                                End If
                            End If
                        Else
                            If Me.Intervals.mLegends.Count > i Then
                                If Not sPuces(i) Is Nothing Then
                                    Me.Intervals.mLegends(i).mSymbole = sPuces(i).Clone
                                    Me.Intervals.mLegends(i).IsSymbole = True
                                End If
                            End If
                        End If
                    Next i
                    If sPuces.Count > Me.Intervals.Count Then
                        If Inverse Then
                            ' The missing-value symbol copies its properties from the extra bullet
                            ' rather than taking a clone of it.
                            Me.Intervals.SymboleSchemaManquant.GetProprietesFromPuce(sPuces(sPuces.Count - Me.Intervals.Count - 1))
                        Else
                            Me.Intervals.SymboleSchemaManquant.GetProprietesFromPuce(sPuces(Me.Intervals.Count))
                        End If
                    Else
                        'Plus grand ou égal
                        For j = sPuces.Count To Me.Intervals.Count - 1
                            If Inverse Then
                                ' Legends past the scheme's length get a fresh default MyPuce and
                                ' stay in symbol mode.
                                Me.Intervals.mLegends(j).mSymbole = New MyPuce
                                Me.Intervals.mLegends(j).IsSymbole = True
                            Else
                                Me.Intervals.mLegends(j).mSymbole = New MyPuce
                                Me.Intervals.mLegends(j).IsSymbole = True
                            End If
                        Next j
                    End If
                    mSchemaPuce = sPuces.Nom
                End If
            Else
                OuvreSchemaPuce(CShort(0))
            End If
            If Me.Intervals.Count > 0 Then
                If Me.ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()
                End If
            End If
            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Redraw()
                oC.RedrawBMPFinal()
                oC.onFinProgress()
                oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Index-based bullet fallback: fills in order, skips Nothing entries, and does no reapply
        ''' or repaint.
        ''' </summary>
        Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            Dim List As ArrayList = MySchemaPuces.GetListe(False)
            If Index >= 0 And Index < List.Count Then
                Dim sPuces As MySchemaPuces = MySchemaPuces.Open(CStr(List(Index)))
                If Not sPuces Is Nothing Then
                    'Ouvre les symboles
                    Me.Intervals.IsSymbole = True
                    'Configuration du type de schéma
                    mTypeDeSchema = TypeDeSchemaEnum.Puces
                    'Remplissage
                    Dim i As Integer
                    For i = 0 To sPuces.Count - 1
                        If Me.Intervals.mLegends.Count > i Then
                            If Not sPuces(i) Is Nothing Then
                                Me.Intervals.mLegends(i).mSymbole = sPuces(i).Clone
                                Me.Intervals.mLegends(i).IsSymbole = True
                            End If
                        End If
                    Next i
                    If sPuces.Count > Me.Intervals.Count Then
                        Me.Intervals.SymboleSchemaManquant.GetProprietesFromPuce(sPuces(Me.Intervals.Count))
                    End If
                    mSchemaPuce = sPuces.Nom
                End If
            End If
        End Sub

#End Region

#Region "Variables"

        ''' <summary>
        ''' Supprime les références a une variable
        ''' </summary>
        ''' <param name="NomVar">Nom de la variable</param>
        Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
            'Découplage de la valeur d'index
            If Me.mValeurIndex > -1 Then
                ' Each stored column index is compared with the position of the removed variable
                ' in Vars. If they are equal, the index becomes -1. If the variable lies to the
                ' left, the index shifts left by one. If it lies to the right, the index is
                ' unchanged. For example, removing the variable at 1 when mIDDestIndex is 2 makes
                ' it 1.
                Dim Ind As Integer = Vars.IndiceVariable(NomVar)
                ' Only losing the value variable clears the layer's values; losing an ID column
                ' only unlinks that column.
                If Ind = Me.mValeurIndex Then
                    'Suppression de la variable
                    Me.mValeurIndex = -1
                    'Clear des valeurs
                    Me.ClearValeurs(Redessine)
                ElseIf Ind < Me.mValeurIndex Then
                    'Décalage de la valeur d'index vers la gauche
                    Me.mValeurIndex -= 1
                End If
            End If
            'Découplage de l'ID
            If Me.mIDIndex > -1 Then
                ' The same comparison and shift are repeated for the flow ID, origin ID and
                ' destination ID columns, each looked up separately.
                Dim Ind As Integer = Vars.IndiceVariable(NomVar)
                If Ind = Me.mIDIndex Then
                    'Suppression de la variable
                    Me.mIDIndex = -1
                ElseIf Ind < Me.mIDIndex Then
                    'Décalage de la valeur d'index vers la gauche
                    Me.mIDIndex -= 1
                End If
            End If
            'Découplage de l'ID d'origine
            If Me.mIDOriIndex > -1 Then
                Dim Ind As Integer = Vars.IndiceVariable(NomVar)
                If Ind = Me.mIDOriIndex Then
                    'Suppression de la variable
                    Me.mIDOriIndex = -1
                ElseIf Ind < Me.mIDOriIndex Then
                    'Décalage de la valeur d'index vers la gauche
                    Me.mIDOriIndex -= 1
                End If
            End If
            'Découplage de l'ID de destination
            If Me.mIDDestIndex > -1 Then
                Dim Ind As Integer = Vars.IndiceVariable(NomVar)
                If Ind = Me.mIDDestIndex Then
                    'Suppression de la variable
                    Me.mIDDestIndex = -1
                ElseIf Ind < Me.mIDDestIndex Then
                    'Décalage de la valeur d'index vers la gauche
                    Me.mIDDestIndex -= 1
                End If
            End If
        End Sub

#End Region

#Region "Barre XYZ"

        ''' <summary>
        ''' Fonction de recherche dans les objets de la table (Barre XYZ)
        ''' </summary>
        Public Sub Rechercher() Implements IAttributable.Rechercher
            ' Nothing happens when no table is attached. Otherwise the panel's group fields are
            ' set to the flow parent type and the upper-case layer name before the switch.
            If Not Me.TableSELRAZO Is Nothing Then
                oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Flux.ToString
                oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
                'Bascule sur la barre XYZ
                oC.mP.onRechercher()
            End If
        End Sub

        ''' <summary>
        ''' Sets the same two panel fields as Rechercher, without the table check and without
        ''' switching bars.
        ''' </summary>
        Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
            oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Flux.ToString
            oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
        End Sub

#End Region

#Region "Rapports statistique"

#Region "Rapports statistiques"

        ''' <summary>
        ''' Builds the default statistics list, each entry as label:key:flag, where the third field
        ''' is 0 only for the count, and passes it to the full overload with an empty first
        ''' argument.
        ''' </summary>
        Public Sub SetRapportStatistique(ByVal V As MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            Dim mety As New ArrayList
            mety.Add("Somme:somme:1")
            mety.Add("N:n:0")
            mety.Add("Minimum:min:1")
            mety.Add("Maximum:max:1")
            mety.Add("Moyenne:moyenne:1")
            mety.Add("Ecart-type:std:1")
            mety.Add("Variance:variance:1")
            SetRapportStatistique("", V, mety, x, y, Redessine)
        End Sub
#End Region

#End Region

#Region "IRequetable"

        ''' <summary>
        ''' Each property in this chain returns Nothing as soon as a link is missing: no table, a
        ''' table not backed by a database, or no database.
        ''' </summary>
        Public ReadOnly Property Database() As MyDatabase
            Get
                If Not Me.DatabaseTable Is Nothing Then
                    Return Me.DatabaseTable.DataBase
                End If
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property IsDatabaseTable() As Boolean
            Get
                ' AndAlso stops at a missing table, so the table's own flag is read only when a
                ' table exists.
                Return Not Me.TableSELRAZO Is Nothing AndAlso Me.TableSELRAZO.IsDataBaseTable
            End Get
        End Property
        Public ReadOnly Property DatabaseTable() As MyDatabaseTable
            Get
                If Me.IsDatabaseTable Then
                    Return Me.TableSELRAZO.DataBaseTable
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The setter does nothing when no database can be reached.
        ''' </summary>
        Public Property Requetes() As MyDatabaseRequetes
            Get
                If Not Me.Database Is Nothing Then
                    Return Me.Database.Requetes
                End If
                Return Nothing
            End Get
            Set(ByVal Value As MyDatabaseRequetes)
                If Not Me.Database Is Nothing Then
                    Me.Database.Requetes = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Plain access to mDV, with no checks; the value is not serialized, so it has to be set
        ''' again after loading.
        ''' </summary>
        Public Property DonneesView() As DatabaseDonneeView
            Get
                Return Me.mDV
            End Get
            Set(ByVal Value As DatabaseDonneeView)
                Me.mDV = Value
            End Set
        End Property
        ''' <summary>
        ''' With a database table, the query dialog opens on it. With only a table file, the user is
        ''' asked whether to create a database in that file's folder, and OK opens the database
        ''' properties for that folder. With neither, nothing happens.
        ''' </summary>
        Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
            If Not Me.DatabaseTable Is Nothing Then
                Dim R As New Requetes(Me.DatabaseTable, Me.Requetes)
                R.ShowDialog()
            ElseIf Not Me.TaSELRAZO Is Nothing Then
                If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                    Dim fiTA As New IO.FileInfo(Me.TaSELRAZO.Fichier)
                    Dim Chemin As String = fiTA.DirectoryName
                    DataBases.SetProprietes(Chemin)
                End If
            End If
        End Sub
#End Region

#Region "PTS & Paths"

        ''' <summary>
        ''' Origin and destination points are opened first. The MSH source is read only when its
        ''' file exists, reusing an existing MyMSH and passing the layer's projection.
        ''' </summary>
        Public Sub OpenPTS() Implements ICoucheMSH.OpenPTS
            OpenPtsOri()
            OpenPtsDest()
            'Ouverture du fichier de point source
            If IO.File.Exists(Me.FichierSourceMSH) Then
                If Me.MSH Is Nothing Then
                    Me.MSH = New MyMSH
                End If
                Me.MSH.GetFileInfoAlaVolee(Me.FichierSourceMSH, Me.mProjection)
            End If
        End Sub
        Public Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems
        End Sub
        ''' <summary>
        ''' Closes in the same order as OpenPTS: origin, destination, then the MSH object. That
        ''' object is disposed and cleared only while the source file still exists.
        ''' </summary>
        Public Sub ClosePTS() Implements ICoucheMSH.ClosePTS
            ClosePtsOri()
            ClosePtsDest()
            If (IO.File.Exists(Me.FichierSourceMSH)) Then
                If Not Me.MSH Is Nothing Then
                    Me.MSH.Dispose()
                    Me.MSH = Nothing
                End If
            End If
        End Sub
        Public Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
        End Sub
        Public Sub OpenPaths() Implements ICoucheMSH.OpenPaths
        End Sub
        ''' <summary>
        ''' Adds one triple-point array per flow, in collection order; an empty layer gives an empty
        ''' result.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim Points As New MyTriPointArray
            For Each Pt As MyFlu In Me
                Points.Add(Pt.GetTriPointArray)
            Next Pt
            Return Points
        End Function

#End Region

#Region "Table Selrazo / MSH"

        ''' <summary>
        ''' Rebuilds the table at the current table's own path; it acts only when forced and when a
        ''' table exists.
        ''' </summary>
        Friend Function CreerTableSELRAZO(ByVal Forced As Boolean) As Boolean
            If Not Me.TaSELRAZO Is Nothing And Forced Then
                Return CreerTableSELRAZO(Me.TaSELRAZO.Fichier, True)
            End If
            Return Nothing
        End Function
        Friend Function CreerTableSELRAZO(ByVal Path As String, ByVal Forced As Boolean) As Boolean
            'Création du fichier tabmig source
            If Me.TaSELRAZO Is Nothing Or Forced Then
                Dim LargeurChampID As Integer
                Dim I As Integer
                ' The table is written to a free temporary file first, so the target path is
                ' overwritten only after the new table is complete.
                Dim TempPath As String = Config.Fonctions.GetFreeFile("TEMP", "_TempFlux", "selrazo")
                Dim mTa As New MyTable
                mTa.NouveauFichier = TempPath
                'Variables
                Dim Vars As New MyVariables
                ' The width starts at 1 and only grows across the three loops, so each column is
                ' at least as wide as the one before it. Longest IDs of 3, 8 and 5 characters give
                ' widths 3, 8 and 8.
                LargeurChampID = 1
                For I = 0 To Me.Count - 1
                    With Me.Item(I)
                        If .ID.Length > LargeurChampID Then LargeurChampID = .ID.Length
                    End With
                Next I
                Vars.Add("IDFLUX", MyVariable.TypeDeVariable.C, "", "", LargeurChampID)
                For I = 0 To Me.Count - 1
                    With Me.Item(I)
                        If .IDOri.Length > LargeurChampID Then LargeurChampID = .IDOri.Length
                    End With
                Next I
                Vars.Add("IDORI", MyVariable.TypeDeVariable.C, "", "", LargeurChampID)
                For I = 0 To Me.Count - 1
                    With Me.Item(I)
                        If .IDDest.Length > LargeurChampID Then LargeurChampID = .IDDest.Length
                    End With
                Next I
                Vars.Add("IDDEST", MyVariable.TypeDeVariable.C, "", "", LargeurChampID)
                ' The columns sit at positions 0, 1 and 2 in the order they were added, and the
                ' layer's three indexes are reset to match, dropping any earlier layout.
                mTa.InitTab(Vars)
                Me.mIDIndex = 0
                Me.mIDOriIndex = 1
                Me.mIDDestIndex = 2
                For I = 0 To Me.Count - 1
                    With Me.Item(I)
                        ' Row numbers in the file are 1-based, as RecupLigneTexte expects in
                        ' RecreerTableSELRAZO.
                        .IndexPostionDansFichier = I + 1
                        ' Three fields, one per column; the index checks always pass here because
                        ' the indexes were just set.
                        Dim Nouvelle_ligne(2) As String
                        If Me.mIDIndex > -1 Then Nouvelle_ligne(Me.mIDIndex) = .ID
                        If Me.mIDOriIndex > -1 Then Nouvelle_ligne(Me.mIDOriIndex) = .IDOri
                        If Me.mIDDestIndex > -1 Then Nouvelle_ligne(Me.mIDDestIndex) = .IDDest
                        ' Every flow has its drawing flag cleared, since each one now has a row of
                        ' its own in the new file.
                        .IsDessine = False
                        'Ecriture de la ligne
                        Vars.SetValues(Nouvelle_ligne)
                        mTa.RempliTab(Vars, True)
                    End With
                Next I
                ' The temporary table is finalized before the existing table is closed and its
                ' file overwritten.
                mTa.RempliFin()
                'Fermeture de la table
                If Not Me.TaSELRAZO Is Nothing Then
                    Me.TaSELRAZO.CloseTable()
                End If
                'Déplacement du fichier temporaire vers le répertoire de travail
                IO.File.Copy(TempPath, Path, True)
                IO.File.Delete(TempPath)
                ' TaSELRAZO is not reassigned here and still refers to the table closed above.
                Return True
            End If
        End Function
        ''' <summary>
        ''' Rewrites the table so that each flow keeps its other attribute values, by copying its
        ''' old row and then overwriting the three ID columns. When there is no table, or its file
        ''' is gone, it falls back to a fresh three-column table.
        ''' </summary>
        Friend Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
            If Not Me.TaSELRAZO Is Nothing Then
                If IO.File.Exists(Me.TaSELRAZO.Fichier) Then
                    Dim TempPath As String = Config.Fonctions.GetFreeFile("TEMP", "_TempFlux", "selrazo")
                    Dim mTa As New MyTable
                    mTa.NouveauFichier = TempPath
                    'Variables
                    Dim Variables As MyVariables = Me.TaSELRAZO.VariablesAttributs
                    If Me.mIDIndex > -1 Then
                        ' Widths only grow: a stored width of 6 with IDs up to 9 characters
                        ' becomes 9, while a longest ID of 4 keeps 6.
                        Dim lngIDX As Integer = Variables.Item(Me.mIDIndex).Longueur
                        Dim I As Integer
                        For I = 0 To Me.Count - 1
                            With Me.Item(I)
                                If .ID.Length > lngIDX Then lngIDX = .ID.Length
                            End With
                        Next I
                        Variables.Item(Me.mIDIndex).Longueur = lngIDX
                    End If
                    If Me.mIDOriIndex > -1 Then
                        Dim lngIDX As Integer = Variables.Item(Me.mIDOriIndex).Longueur
                        Dim I As Integer
                        For I = 0 To Me.Count - 1
                            With Me.Item(I)
                                If .IDOri.Length > lngIDX Then lngIDX = .IDOri.Length
                            End With
                        Next I
                        Variables.Item(Me.mIDOriIndex).Longueur = lngIDX
                    End If
                    If Me.mIDDestIndex > -1 Then
                        Dim lngIDX As Integer = Variables.Item(Me.mIDDestIndex).Longueur
                        Dim I As Integer
                        For I = 0 To Me.Count - 1
                            With Me.Item(I)
                                If .IDDest.Length > lngIDX Then lngIDX = .IDDest.Length
                            End With
                        Next I
                        Variables.Item(Me.mIDDestIndex).Longueur = lngIDX
                    End If
                    mTa.InitTab(Variables)
                    'boucle de remplissage de la table
                    Dim n As Integer
                    For n = 0 To Me.Count - 1
                        With Me.Item(n)
                            ' The position is set after the check below, so a flow not pending
                            ' drawing takes its own stored row. Past the old row count it falls
                            ' back to row 1.
                            Dim NvLigne() As String
                            ' A flow with the drawing flag set takes row 1 as a template for its
                            ' other columns, receives its IDs, and then has the flag cleared.
                            If .IsDessine Then
                                NvLigne = Me.TaSELRAZO.RecupLigneTexte(1)
                                If Me.mIDIndex > -1 Then
                                    NvLigne(Me.mIDIndex) = .ID
                                End If
                                If Me.mIDOriIndex > -1 Then
                                    NvLigne(Me.mIDOriIndex) = .IDOri
                                End If
                                If Me.mIDDestIndex > -1 Then
                                    NvLigne(Me.mIDDestIndex) = .IDDest
                                End If
                                .IsDessine = False
                            ' A position of 0, from a flow that was never written, also falls back
                            ' to row 1. For example, with 10 old rows, position 4 reuses row 4.
                            ElseIf .IndexPostionDansFichier <= Me.TaSELRAZO.N And .IndexPostionDansFichier > 0 Then
                                NvLigne = Me.TaSELRAZO.RecupLigneTexte(.IndexPostionDansFichier)
                            Else
                                NvLigne = Me.TaSELRAZO.RecupLigneTexte(1)
                            End If
                            .IndexPostionDansFichier = n + 1
                            ' The IDs are written on every branch, so copied rows never keep stale
                            ' identifiers.
                            If Me.mIDIndex > -1 Then NvLigne(Me.mIDIndex) = .ID
                            If Me.mIDOriIndex > -1 Then NvLigne(Me.mIDOriIndex) = .IDOri
                            If Me.mIDDestIndex > -1 Then NvLigne(Me.mIDDestIndex) = .IDDest
                            Variables.SetValues(NvLigne)
                            mTa.RempliTab(Variables, True)
                        End With
                    Next n
                    ' Finalized before the old table is closed, because the rows above are still
                    ' read from it.
                    mTa.RempliFin()
                    'Fermeture de la table
                    Me.TaSELRAZO.CloseTable()
                    'Déplacement du fichier temporaire vers le répertoire de travail
                    IO.File.Copy(TempPath, Path, True)
                    IO.File.Delete(TempPath)
                    Return True
                Else
                    Return CreerTableSELRAZO(Path, True)
                End If
            Else
                Return CreerTableSELRAZO(Path, True)
            End If
        End Function
#End Region

        ''' <summary>
        ''' Interface entry that forwards to the Friend method of the same name, as do the other
        ''' ICoucheMSH members below.
        ''' </summary>
        Private Shadows Function ICoucheMSH_RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
            Return Me.RecreerTableSELRAZO(Path)
        End Function
        ''' <summary>
        ''' Sets the drawing flag on every flow. RecreerTableSELRAZO reads this flag to choose
        ''' between a template row and the flow's own stored row.
        ''' </summary>
        Friend Function SetDessine(ByVal IsDraw As Boolean) As Boolean
            'Passage de l'état a dessiner
            Dim I As Integer
            For I = 0 To Me.Count - 1
                Me.Item(I).IsDessine = IsDraw
            Next I
        End Function
        Private Function ICoucheMSH_SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            Return Me.SetDessine(IsDraw)
        End Function
        Friend Function IsDessine() As Boolean
            'retourne Vrai tant qu'un objet est à dessiner
            Dim I As Integer
            ' Stops at the first flow with the flag set.
            For I = 0 To Me.Count - 1
                If Me.Item(I).IsDessine Then Return True
            Next I
        End Function
        Private Shadows Function ICoucheMSH_IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            Return Me.IsDessine
        End Function
        Friend Function IsAllDessine() As Boolean
            'retourne Vrai si tout a dessiner
            Dim I As Integer
            ' Stops at the first flow without the flag; an empty layer counts as all flagged and
            ' gives True.
            For I = 0 To Me.Count - 1
                If Not Me.Item(I).IsDessine Then Return False
            Next I
            Return True
        End Function
        Private Function ICoucheMSH_IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            Return Me.IsAllDessine
        End Function
        ''' <summary>
        ''' Records the current table's file path and derives the library, the file name and the MSH
        ''' path from it; nothing happens when no table is attached.
        ''' </summary>
        Friend Sub SavePathSELRAZO()
            If Not TaSELRAZO Is Nothing Then
                Me.PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
        End Sub
        Private Shadows Sub ICoucheMSH_SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            Me.SavePathSELRAZO()
        End Sub
        ''' <summary>
        ''' Derives the library, the file name without extension and the .msh path from
        ''' PathTaSELRAZO. For example, \cartes\flux.selrazo gives NomFicTaSELRAZO "flux" and
        ''' FichierSourceMSH \cartes\flux.msh. An empty path compares equal to Nothing and is
        ''' skipped. The path must contain a backslash, or Substring throws.
        ''' </summary>
        Friend Sub SetLibrairieEtNom()
            'Tester si tamIG existe
            If Me.PathTaSELRAZO <> Nothing Then
                'Récupère la librairie
                If Not Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                    'Si la librairie n'existe pas, prposer de créer la librairie
                    If MsgBox(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & " n'est pas déclaré en tant que librairie." & vbNewLine & _
                              "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & vbNewLine & _
                              "avec le même nom de librairie, mais pas obligatoirement le même chemin." & vbNewLine & _
                              "Voulez-vous créer la librairie associée au chemin " & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "?", MsgBoxStyle.YesNo, _
                              "Librairie") = MsgBoxResult.Yes Then
                        ' The dialog may create the library, so the check below is repeated rather
                        ' than reusing the first result.
                        Dim [Lib] As New Formes.Configuration.Library(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                        [Lib].ShowDialog()
                    End If
                End If
                'recuperation si elle existe
                If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                    ' The library name, the file name and the MSH path are set only when the
                    ' folder is a declared library; otherwise they keep their previous values.
                    Me.LibTaSELRAZO = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                    'Recupere le nom
                    Me.NomFicTaSELRAZO = PathTaSELRAZO.Substring(PathTaSELRAZO.LastIndexOf("\") + 1)
                    ' The file name must contain a dot, since LastIndexOf returns -1 otherwise and
                    ' Substring throws.
                    Me.NomFicTaSELRAZO = Me.NomFicTaSELRAZO.Substring(0, Me.NomFicTaSELRAZO.LastIndexOf("."))
                    FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "\" & Me.NomFicTaSELRAZO & ".msh"
                End If
            End If
        End Sub
        ''' <summary>
        ''' Forwards to SetLibrairieEtNom, so it can show the same library prompt.
        ''' </summary>
        Private Shadows Sub ICoucheMSH_SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            Me.SetLibrairieEtNom()
        End Sub
    End Class
End Namespace
