' Holds a map layer as a list of items and handles item lookup by identifier, display settings
' (opacity, visibility, fill, border, arrow and bullet styles) and saving and loading its
' configuration as XML. SetXML clears the layer and reads the shared style through SetXMLBase. It
' then loads geometry and the attribute table from the MSH file named in the Fichier element,
' copies the parsed items in and rebuilds the spatial index, and finally restores the identifier
' and value variables, classes or categories, graphs, labels and per-item settings. SetXMLStyle
' reapplies only the styling to a layer that is already loaded. GetXML and GetXMLBase write the
' elements these readers look for. Legends are registered with and redrawn through the map's dock
' manager.
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Parseur
Imports System.Xml.XPath
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config


Namespace Couches

Partial Public MustInherit Class MyCoucheFactory
    Inherits List(Of MyCoucheItemFactory)
    Implements ICoucheMSH, IAttributable, IEtiquettable, IRequetable


#Region "Items"

#Region "Indexing"
    ''' <summary>
    ''' Linear search by Identifiant: the getter returns the first item whose identifier equals ID,
    ''' or Nothing when none match. The setter replaces every matching item, not just the first, and
    ''' adds nothing when no item matches.
    ''' </summary>
    Default Public Overridable Shadows Property Item(ID As String) As MyCoucheItemFactory
        Get
            For Each Zone As MyCoucheItemFactory In Me
                If Zone.Identifiant = ID Then
                    Return Zone
                End If
            Next

            'On n'a pas trouvé
            Return Nothing
        End Get
        Set(value As MyCoucheItemFactory)
            For I = 0 To Me.Count - 1
                If Me(I).Identifiant = ID Then
                    Me(I) = value
                End If
            Next
        End Set
    End Property

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Shows this layer in the panel by writing its parent type into the group list and its
    ''' upper-cased name into the group name field.
    ''' </summary>
    Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
        CarteControl.mPanelDC.ListeGroupe.Text = TypeParent.ToString
        CarteControl.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
    End Sub


    ''' <summary>
    ''' The XML readers assign this field directly rather than through Opacite, so loading a
    ''' configuration does not push the value to the map bitmaps.
    ''' </summary>
    Protected mOpacite As Integer

    ''' <summary>
    ''' Setting the value also copies it onto each base-layer bitmap that exists in Carte.ListeBMP.
    ''' Names returned by GetCalquesBase that have no bitmap are skipped.
    ''' </summary>
    Public Property Opacite As Integer Implements IAttributable.Opacite
        Get
            Return mOpacite
        End Get
        Set(value As Integer)

            mOpacite = value

            'Calques Fonds
            Dim Calques As List(Of String) = GetCalquesBase()

            For C = 0 To Calques.Count - 1
                Dim NomCalque = Calques(C)
                If Me.Carte.ListeBMP.Contains(NomCalque) Then
                    Carte.ListeBMP(NomCalque).Opacite = mOpacite
                End If
            Next

        End Set
    End Property


    ''' <summary>
    ''' Drops the last four characters, assuming a dot and a three-letter extension. For example,
    ''' "x\a.abc" gives "x\a.selrazo" and "x\a.msh". Without a table, nothing changes.
    ''' </summary>
    Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche
        Dim NewMIGpath As String = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
        Dim NewMSHpath As String = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
        ' The paths are computed before this check, so the string handling runs even when the
        ' layer has no table.
        If Me.TableSELRAZO Is Nothing Then Return
        Me.TableSELRAZO.Fichier = NewMIGpath
        Me.FichierSourceMSH = NewMSHpath
        ' The point data is closed and reopened only after both new paths are stored, so the
        ' reopening sees the renamed files.
        Me.ClosePTS()
        Me.OpenPTS()
    End Sub

#Region "LabelCouche"
#Region "variables"

    'Texte utilisé pour légender les diagrammes
    Private mLabelCouche As String
#End Region

    ''' <summary>
    ''' Free text stored apart from NomCouche. GetXMLBase writes it as Libelle and SetXMLBase reads
    ''' it back.
    ''' </summary>
    Public Property LabelCouche() As String Implements ILegendable.LabelCouche
        Get
            Return mLabelCouche
        End Get
        Set(ByVal Value As String)
            mLabelCouche = Value
        End Set
    End Property

#End Region

    'Variable Visible de la couche
#Region "IsCoucheVisible"
#Region "variables"

    'La couche est elle visible ou non ?
    Friend mIsCoucheVisible As Boolean

#End Region

    ''' <summary>
    ''' SetVisible is called on every assignment, but its argument is True only when the value
    ''' actually changed and Redraw was requested. For example, setting True on an already visible
    ''' layer with Redraw = True still calls SetVisible(False).
    ''' </summary>
    Public Property IsCoucheVisible(Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
        Get
            Return mIsCoucheVisible
        End Get
        Set(ByVal value As Boolean)

            Dim R As Boolean = False
            If mIsCoucheVisible <> value Then
                mIsCoucheVisible = value
                If Redraw Then R = True
            End If

            SetVisible(R)

        End Set
    End Property

#End Region


#Region "Implemente IMyMSH"

    'MSH
    Dim mMSH As MyMSH
    Public Property MSH() As Formats.MSH.MyMSH
        Get
            Return mMSH
        End Get
        Set(ByVal value As Formats.MSH.MyMSH)
            mMSH = value
        End Set
    End Property

#Region "Couche"


    'Fichier Source
    Dim mFichierSourceMSH As String
    Public Property FichierSourceMSH() As String Implements ICoucheMSH.FichierSourceMSH
        Get
            Return mFichierSourceMSH
        End Get
        Set(ByVal value As String)
            mFichierSourceMSH = value
        End Set
    End Property

    Dim mNom As String
    ''' <summary>
    ''' The name is what labels are matched against in GetXMLBase, and SetXML removes this name from
    ''' the map's layer list.
    ''' </summary>
    Public Overridable Property NomCouche() As String Implements ILegendable.NomCouche
        Get
            Return mNom
        End Get
        Set(ByVal Value As String)
            mNom = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when every item reports its point data as open; a layer with no items gives True.
    ''' </summary>
    Public Overridable ReadOnly Property IsOpenPTS() As Boolean Implements ICoucheMSH.IsOpenPTS
        Get
            For Each Item As ICoucheItemMSH In Me
                If Not Item.IsOpenPTS Then Return False
            Next
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Read from TypeAnalyse in SetXML, written by GetXMLBase, and checked in RedrawLegende, where
    ''' the Proportionnelle value suppresses the class legends.
    ''' </summary>
    Dim mTypeAnalyse As TypeAnalyseEnum

#End Region

#End Region


#Region "Format"

#Region "Background"

#Region "Variables"
    Dim mFleche As MyFleche
    Dim mBack As MyBackground
    Dim mPuce As MyPuce
#End Region


    Public Property Fleche() As MyFleche
        Get
            Return mFleche
        End Get
        Set(ByVal value As MyFleche)
            mFleche = value
        End Set
    End Property

    Public Overridable Property Back() As MyBackground
        Get
            Return mBack
        End Get
        Set(ByVal value As MyBackground)
            mBack = value
        End Set
    End Property

    Public Property Puce() As MyPuce
        Get
            Return mPuce
        End Get
        Set(ByVal value As MyPuce)
            mPuce = value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the fill object, so Back must be assigned before this or Bord is used, or the
    ''' access throws a NullReferenceException.
    ''' </summary>
    Public Overridable Property BackInterieur() As MyInterieur
        Get
            Return mBack.Interieur
        End Get
        Set(ByVal value As MyInterieur)
            mBack.Interieur = value
        End Set
    End Property

    Public Overridable Property Bord() As MyBord
        Get
            Return mBack.Bord
        End Get
        Set(ByVal value As MyBord)
            mBack.Bord = value
        End Set
    End Property

#End Region

#End Region

#End Region

    ''' <summary>
    ''' The clone is taken only when the layer has no projection yet; an existing projection is kept
    ''' and Pr is ignored.
    ''' </summary>
    Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection)
        If Projection Is Nothing Then
            Projection = Pr.Clone
        End If
    End Sub



#Region "Bounds and treeindex"

    ''' <summary>
    ''' The order matters: each item's bounds are recomputed while the point data is open, and the
    ''' spatial index is rebuilt only from the fresh bounds before closing.
    ''' </summary>
    Public Sub RecalculBounds()
        Me.OpenPTS()
        For Each item As MyCoucheItemFactory In Me
            item.RecalculBounds()
        Next
        ReBuildSpatialIndex()
        Me.ClosePTS()
    End Sub

#End Region

#Region "XML"

    ''' <summary>
    ''' Reads the name attribute and the optional style elements of a Couche node. Each element that
    ''' is absent leaves the current value untouched. When Background, Bord, Fleche or Puce is
    ''' present, the matching object must already exist.
    ''' </summary>
    Sub SetXMLBase(ByVal It2 As XPathNodeIterator)


        Me.NomCouche = It2.Current.GetAttribute("Nom", "")

        Dim It3 As XPathNodeIterator

        ' Classes are cleared here, even if no class data follows, so a reload never keeps classes
        ' from a previous configuration.
        Me.Intervals.Clear()

        'Libelle de la couche
        It3 = It2.Current.Select("Libelle")
        If It3.MoveNext Then
            Me.LabelCouche = It3.Current.Value
        End If

        'Background
        It3 = It2.Current.Select("Background")
        If It3.MoveNext Then Me.Back.SetXMLAll(It3)

        'Bord
        It3 = It2.Current.Select("Bord")
        If It3.MoveNext Then Me.Bord.SetXMLAll(It3)

        'Fleche
        It3 = It2.Current.Select("Fleche")
        If It3.MoveNext Then Me.Fleche.SetXMLAll(It3)

        'Puce
        It3 = It2.Current.Select("Puce")
        If It3.MoveNext Then Me.Puce.mPuce.SetXMLAll(It3)

        'SchemaDeCouleur
        It3 = It2.Current.Select("SchemaCouleur")
        If It3.MoveNext Then Me.SchemaDeCouleurs = It3.Current.Value

        'SchemaDePuce
        It3 = It2.Current.Select("SchemaPuce")
        If It3.MoveNext Then Me.SchemaDePuces = It3.Current.Value

        'SchemaDeBordures
        It3 = It2.Current.Select("SchemaBordure")
        If It3.MoveNext Then Me.SchemaDeBordures = It3.Current.Value

        'SchemaDeFleches
        It3 = It2.Current.Select("SchemaFleche")
        If It3.MoveNext Then Me.SchemaDeFleches = It3.Current.Value


        It3 = It2.Current.Select("TypeSchema")
        ' The schema type is matched ignoring case; a name that is not in TypeDeSchemaEnum makes
        ' Enum.Parse throw.
        If It3.MoveNext Then Me.TypeDeSchema = System.Enum.Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)


        'Opacity
        It3 = It2.Current.Select("Opacite")
        If It3.MoveNext Then mOpacite = Integer.Parse(It3.Current.Value)


    End Sub

    ''' <summary>
    ''' Clearing first keeps a second load from duplicating items. If the Fichier element is missing
    ''' or its resolved file does not exist, the layer ends up empty with only the base style read.
    ''' </summary>
    Public Overridable Sub SetXML(ByVal It2 As XPathNodeIterator)

        Me.Clear()

        SetXMLBase(It2)

        Dim It3 = It2.Current.Select("Fichier")
        If It3.MoveNext Then

            'Chemin du MSH
            Dim FichierMSH = It3.Current.Value
            ' The stored value is resolved to a full path with the .msh extension before the
            ' existence test.
            FichierMSH = Selrazo.Config.Fonctions.RenvoiFichier(FichierMSH, ".msh", False)


            If System.IO.File.Exists(FichierMSH) Then

                'Nouveau Chargeur MSH
                Dim MshParse As New Formats.MSH.MyMSH
                Dim NewItem As MyCoucheFactory
                If Me Is Carte Then
                    ' The map's own zones are read as a map (its MyCarte items), not as a layer of it.
                    MshParse.Lance(FichierMSH, NomCouche, False)
                    NewItem = MshParse.Cs
                Else
                    MshParse.Lance(Carte, FichierMSH, NomCouche)
                    NewItem = MshParse.IA
                End If

                'Zones
                Me.Projection = NewItem.Projection
                Me.FichierSourceMSH = NewItem.FichierSourceMSH
                Me.TableSELRAZO = NewItem.TableSELRAZO
                ' Items parsed into the temporary layer are moved into this one together with its
                ' projection, source path and attribute table.
                For I = 0 To NewItem.Count - 1
                    Me.Add(NewItem(I))
                Next


                ' The index is built on this layer once its items are in, as an MSH opening builds
                ' it on the layer it opens (the parser's own, built on another thread for a map,
                ' was often not there yet when it was copied).
                Me.ReBuildSpatialIndex()

                ' Re-parents the copied items to this layer's map; a map that is itself the layer
                ' also refreshes its own parent links.
                Me.SetParentCarte(Me.Carte)
                If Me Is Carte Then Carte.SetParentCarte()

                ' Pushes the layer-level style just read by SetXMLBase down to the items.
                ChangeProprietesItems()

                'On vient redéfinir la couche dans cette configuration
                Me.Carte.mListeCouches.Remove(Me.NomCouche)


                'AJOUT Des variables à la liste des variables globales
                Variables.AddImport(Me.TableSELRAZO.VariablesAttributs)

                Dim VarItem As Selrazo.Parseur.MyVariable

                ' A variable name in KeyIndex takes precedence. The numeric IDIndex element is
                ' read only when KeyIndex is absent or names no known variable, and in that case
                ' the element is expected to be present and numeric.
                It3 = It2.Current.Select("KeyIndex")
                If It3.MoveNext Then
                    Dim KeyName As String
                    KeyName = It3.Current.Value
                    VarItem = Me.TableSELRAZO.VariablesAttributs.Variable(KeyName)
                    If VarItem IsNot Nothing Then
                        Me.IDIndex = Me.TableSELRAZO.VariablesAttributs.IndiceVariable(VarItem.Nom)
                    End If
                End If

                If VarItem Is Nothing Then
                    It3 = It2.Current.Select("IDIndex")
                    It3.MoveNext()
                    Me.IDIndex = Integer.Parse(It3.Current.Value)

                    'Attribution de la clé
                    VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.IDIndex)

                End If

                ' When a variable was found, the identifier is set by name; otherwise the raw
                ' index is used, which may not correspond to any variable.
                If VarItem IsNot Nothing Then
                    Me.SetIDVar(VarItem.Nom)
                Else
                    Me.SetIDIndex(Me.IDIndex)
                End If

                'TypeValeur
                It3 = It2.Current.Select("ValeurType")
                It3.MoveNext()
                ' The value type element is required, and unlike TypeSchema it is matched
                ' case-sensitively.
                Me.ValueType = [Enum].Parse(GetType(Fonctions.TypeValeur), It3.Current.Value)


                'TypeAnalyse
                It3 = It2.Current.Select("TypeAnalyse")
                It3.MoveNext()
                ' TryParse does not throw, but on an unknown name it sets mTypeAnalyse to the
                ' enum's default value.
                [Enum].TryParse(It3.Current.Value, True, mTypeAnalyse)


                It3 = It2.Current.Select("MaxWidthObjects")
                It3.MoveNext()
                ' Written by ToString under the current culture; a comma separator is read as a
                ' dot so values load whatever the decimal separator.
                Me.MaxWidthObjects = Single.Parse(It3.Current.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)

                It3 = It2.Current.Select("MinWidthObjects")
                It3.MoveNext()
                Me.MinWidthObjects = Single.Parse(It3.Current.Value.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)

                ' VarItem is reset here, so ValeurIndex is read from the numeric element unless
                ' the ValeurKey lookup resolves a variable.
                VarItem = Nothing
                It3 = It2.Current.Select("ValeurKey")
                Dim NewValKey As String
                If It3.MoveNext Then
                    NewValKey = It3.Current.Value
                    VarItem = Me.TableSELRAZO.VariablesAttributs.Variable(NewValKey)
                    If VarItem IsNot Nothing Then
                        Me.ValeurIndex = Me.TableSELRAZO.VariablesAttributs.IndiceVariable(VarItem.Nom)
                    End If
                End If

                If VarItem Is Nothing Then
                    It3 = It2.Current.Select("ValeurIndex")
                    It3.MoveNext()
                    Me.ValeurIndex = Integer.Parse(It3.Current.Value)

                End If


                ' An index of -1 means no value variable has been chosen, and the layer then gets
                ' no classes or categories.
                If Me.ValeurIndex > -1 Then

                    VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.ValeurIndex)

                    If VarItem IsNot Nothing Then

                        'Intervalles
                        It3 = It2.Current.Select("Intervalles")
                        ' The classes are read twice. The first read gives the setters the saved
                        ' settings. Because SetValeurVar clears the classes, the second read
                        ' restores them, and they are then applied to the items without redrawing.
                        If It3.MoveNext Then

                            'On lance SetValeurVar qui 
                            'doit changer les propriété de rendu si necessaire
                            Me.Intervals.SetXML(It3, False)

                            If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                                Me.SetCategorieVar(VarItem.Nom, False, False)
                            Else
                                'SetValeurVar efface les intervalles
                                Me.SetValeurVar(VarItem.Nom, False, False)
                            End If

                            'Réapplique la configuration
                            Intervals.SetXML(It3, True)

                            If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                                Me.AppliquerCategoriesSansRedraw()
                            Else
                                Me.AppliquerIntervallesSansRedraw()
                            End If


                        End If

                    Else

                        ' If the index matches no variable, the index-based setters are used
                        ' instead, with no class data read.
                        If ValueType = Fonctions.TypeValeur.Categorielle Then
                            SetCategorieIndex(ValeurIndex)
                        Else
                            SetValeurIndex(ValeurIndex)
                        End If

                    End If

                End If

                'GRAPHS XML
                It3 = It2.Current.Select("Graphs")
                ' Graphs receive the layer's variables before reading their XML, and statistics
                ' are recomputed after the graphs are loaded.
                If It3.MoveNext Then
                    Me.Graphs.Vars = Me.Variables
                    Me.Graphs.SetXML(It3)
                    CalculeSTATS()
                End If

                'Etiquettes
                It3 = It2.Current.Select("Etiquettes")
                If It3.MoveNext Then

                    Dim It4 = It3.Current.Select("Etiquette")
                    ' Each Etiquette element creates a fresh label for this layer. The label is
                    ' named from its Nom attribute and stored in the map-wide label dictionary
                    ' under that name.
                    While It4.MoveNext

                        Dim EtiquetteName As String = It4.Current.GetAttribute("Nom", "")
                        Dim NewEti As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                        NewEti.mNom = EtiquetteName
                        NewEti.SetXML(It4)
                        NewEti.ParentObjet = Me
                        Carte.mEtiquettes.Add(EtiquetteName, NewEti)
                    End While

                End If

                'Ok j'ai plus qu'à porter les infos diagrammes associé à leur object
                Dim Xpath As String = "CoucheItem"
                ' When no CoucheItem elements exist, the element name is chosen from the parent
                ' type; for example, a Point layer then reads Point elements. Any other parent
                ' type keeps CoucheItem.
                Dim NodeType As XPathNodeIterator = It2.Current.Select(Xpath).Clone
                'Copie l'iterator pour pouvoir le réutuiliser
                If Not NodeType.MoveNext Then
                    'Charge une autre methode
                    Select Case Me.TypeParent
                        Case Fonctions.TypeDeParent.Carte
                            Xpath = "Zone"
                        Case Fonctions.TypeDeParent.Cercle
                            Xpath = "Cercle"
                        Case Fonctions.TypeDeParent.Flux
                            Xpath = "Flu"
                        Case Fonctions.TypeDeParent.Point
                            Xpath = "Point"
                        Case Fonctions.TypeDeParent.Polygone
                            Xpath = "Polygone"
                        Case Fonctions.TypeDeParent.Reseau
                            Xpath = "Reseau"
                    End Select
                End If


                Dim IdxParent = 0
                Dim Zone As MyCoucheItemFactory
                Dim Key As String
                Dim idx As String

                ' Each element is matched to an item by its Key attribute first, then by its Index
                ' attribute when that is below Count. For example, Key="" and Index="3" on a
                ' five-item layer selects the fourth item. Elements matching neither are skipped.
                It3 = It2.Current.Select(Xpath)
                While It3.MoveNext

                    'zone search
                    Key = It3.Current.GetAttribute("Key", "")

                    Zone = Nothing

                    If Key <> "" Then
                        Zone = Me(Key)
                    End If

                    If Zone Is Nothing Then
                        idx = It3.Current.GetAttribute("Index", "")
                        If idx <> "" Then
                            Dim index As Integer = Integer.Parse(idx)
                            If index < Me.Count Then
                                Zone = Me(index)
                            End If
                        End If
                    End If

                    'Avec ID ou Key
                    If Zone IsNot Nothing Then

                        Zone.SetXML(It3)

                        IdxParent += 1

                    End If

                End While

            End If  'Si le MSH existe

        End If 'Si le nom du fichier msh existe

    End Sub

    ''' <summary>
    ''' Reapplies only the style of a loaded layer: the name, label text, file, items and identifier
    ''' or value variables are not read from XML. IDIndex and ValeurIndex already on the layer are
    ''' used to re-derive the analysis, and nothing beyond the base style runs when there is no
    ''' attribute table.
    ''' </summary>
    Sub SetXMLStyle(ByVal It2 As XPathNodeIterator)


        'Vidage de la liste des intervalles
        Me.Intervals.Clear()

        'Background
        Dim It3 = It2.Current.Select("Background")
        If It3.MoveNext Then Me.Back.SetXMLAll(It3)

        'Bord
        It3 = It2.Current.Select("Bord")
        If It3.MoveNext Then Me.Bord.SetXMLAll(It3)

        'Fleche
        It3 = It2.Current.Select("Fleche")
        If It3.MoveNext Then Me.Fleche.SetXMLAll(It3)

        'Puce
        It3 = It2.Current.Select("Puce")
        If It3.MoveNext Then Me.Puce.mPuce.SetXMLAll(It3)

        'SchemaDeCouleur
        It3 = It2.Current.Select("SchemaCouleur")
        If It3.MoveNext Then Me.SchemaDeCouleurs = It3.Current.Value

        'SchemaDePuce
        It3 = It2.Current.Select("SchemaPuce")
        If It3.MoveNext Then Me.SchemaDePuces = It3.Current.Value

        'SchemaDeBordures
        It3 = It2.Current.Select("SchemaBordure")
        If It3.MoveNext Then Me.SchemaDeBordures = It3.Current.Value

        'SchemaDeFleches
        It3 = It2.Current.Select("SchemaFleche")
        If It3.MoveNext Then Me.SchemaDeFleches = It3.Current.Value


        It3 = It2.Current.Select("TypeSchema")
        If It3.MoveNext Then Me.TypeDeSchema = System.Enum.Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)


        'Opacity
        It3 = It2.Current.Select("Opacite")
        If It3.MoveNext Then mOpacite = Integer.Parse(It3.Current.Value)


        'Application des changements
        ChangeProprietesItems()


        'Variable de l'identifiant
        If Me.TableSELRAZO IsNot Nothing Then

            Dim VarItem As Selrazo.Parseur.MyVariable
            ' Uses the identifier index already held by the layer, not any KeyIndex or IDIndex
            ' element in the style XML.
            VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.IDIndex)

            If VarItem IsNot Nothing Then
                Me.SetIDVar(VarItem.Nom)
            Else
                Me.SetIDIndex(Me.IDIndex)
            End If

            If Me.ValeurIndex > -1 Then

                VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.ValeurIndex)

                If VarItem IsNot Nothing Then

                    'Intervalles
                    It3 = It2.Current.Select("Intervalles")
                    If It3.MoveNext Then

                        'On lance SetValeurVar qui 
                        'doit changer les propriété de rendu si necessaire
                        Me.Intervals.SetXML(It3, False)

                        If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                            Me.SetCategorieVar(VarItem.Nom, False, False)
                        Else
                            'SetValeurVar efface les intervalles
                            Me.SetValeurVar(VarItem.Nom, False, False)
                        End If

                        'Réapplique la configuration
                        Intervals.SetXML(It3, True)

                        If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                            Me.AppliquerCategoriesSansRedraw()
                        Else
                            Me.AppliquerIntervallesSansRedraw()
                        End If


                    End If

                Else

                    If ValueType = Fonctions.TypeValeur.Categorielle Then
                        SetCategorieIndex(ValeurIndex)
                    Else
                        SetValeurIndex(ValeurIndex)
                    End If

                End If


            End If

            'GRAPHS XML
            It3 = It2.Current.Select("Graphs")
            If It3.MoveNext Then
                Me.Graphs.Vars = Me.Variables
                Me.Graphs.SetXMLStyle(It3)
                CalculeSTATS()
            End If

            'Etiquettes
            It3 = It2.Current.Select("Etiquettes")
            If It3.MoveNext Then

                Dim It4 = It3.Current.Select("Etiquette")
                ' Existing labels of this layer, in dictionary order, are paired with Etiquette
                ' elements in document order. Extra elements are ignored, and labels left without
                ' an element keep their settings.
                For Each EtiqItem As DictionaryEntry In Carte.mEtiquettes
                    Dim Etiq As MyEtiquette = CType(EtiqItem.Value, MyEtiquette)
                    If Etiq.ParentObjet Is Me Then
                        If It4.MoveNext Then
                            Dim NewEti As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                            NewEti.SetXML(It4)

                            'Conserve le MacroTexte de l'étiquette
                            Dim MacroTexte = Etiq.MacroTexte
                            ' Properties are copied into the existing label instead of replacing
                            ' it, so its dictionary entry and ID stay valid for the per-item
                            ' updates below.
                            Etiq.GetProprietesFrom(NewEti)
                            Etiq.MacroTexte = MacroTexte

                            ChangeProprietesItemsEtiquettes(Etiq.ID)
                            ' Every item's copy of this label takes the layer label's relative
                            ' position.
                            For J = 0 To CountEtiquette - 1
                                ItemEtiquette(Etiq.ID, J).PositionRelative = Etiq.PositionRelative
                            Next
                        End If
                    End If
                Next

            End If

        End If


    End Sub

    'Version 2011 avec couche Item
    Function GetXMLBase(ByVal niveau As Integer) As String
        ' Builds the inner elements of a Couche node in the order SetXML expects. Tab1 is one
        ' level deeper than niveau and is used only for the empty Intervalles element.
        Dim X As New Text.StringBuilder
        Dim Tab As String = ""
        For i = 1 To niveau : Tab += vbTab : Next
        Dim Tab1 = Tab & vbTab

        MyXML.SetBalise(X, niveau + 1, "Libelle", MyXML.GetXMLString(Me.LabelCouche))

        If Me.Back IsNot Nothing Then X.Append(Me.Back.GetXML(False, niveau + 1))
        If Me.Bord IsNot Nothing Then X.Append(Me.Bord.GetXML(False, niveau + 1))
        If Me.Puce IsNot Nothing Then X.Append(Me.Puce.mPuce.GetXML(False, niveau + 1))
        If Me.Fleche IsNot Nothing Then X.Append(Me.Fleche.GetXML(False, niveau + 1))

        MyXML.SetBalise(X, niveau + 1, "SchemaCouleur", Me.SchemaDeCouleurs)
        MyXML.SetBalise(X, niveau + 1, "SchemaPuce", Me.SchemaDePuces)
        MyXML.SetBalise(X, niveau + 1, "SchemaBordure", Me.SchemaDeBordures)
        MyXML.SetBalise(X, niveau + 1, "SchemaFleche", Me.SchemaDeFleches)
        MyXML.SetBalise(X, niveau + 1, "TypeSchema", Me.TypeDeSchema.ToString)


        MyXML.SetBalise(X, niveau + 1, "Opacite", mOpacite.ToString)

        MyXML.SetBalise(X, niveau + 1, "TypeAnalyse", mTypeAnalyse.ToString)

        MyXML.SetBalise(X, niveau + 1, "MaxWidthObjects", Me.MaxWidthObjects.ToString)
        MyXML.SetBalise(X, niveau + 1, "MinWidthObjects", Me.MinWidthObjects.ToString)

        'Fichier Source MSH
        If Me.TableSELRAZO IsNot Nothing Then
            ' The file is stored as a library-dot-name form of the MSH path, which SetXML later
            ' resolves back to a path. Without a table, no Fichier element is written, so
            ' reloading this XML loads no geometry.
            MyXML.SetBalise(X, niveau + 1, "Fichier", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierSourceMSH))
        End If

        If Me.TableSELRAZO IsNot Nothing Then

            Dim VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.IDIndex)
            If VarItem IsNot Nothing Then
                ' The name is upper-cased here, and SetXML resolves it back through
                ' Variable(KeyName), with IDIndex written as a fallback.
                MyXML.SetBalise(X, niveau + 1, "KeyIndex", VarItem.Nom.ToUpper)
            End If
            MyXML.SetBalise(X, niveau + 1, "IDIndex", Me.IDIndex.ToString)

            'Type Analyse
            MyXML.SetBalise(X, niveau + 1, "ValeurType", Me.ValueType.ToString)

            VarItem = Me.TableSELRAZO.VariablesAttributs.Item(Me.ValeurIndex)
            If VarItem IsNot Nothing Then
                ' This element is indented one level deeper than its siblings; that changes only
                ' the layout, since the reader selects it by name.
                MyXML.SetBalise(X, niveau + 2, "ValeurKey", VarItem.Nom.ToUpper)
            End If
            MyXML.SetBalise(X, niveau + 1, "ValeurIndex", Me.ValeurIndex.ToString)

        Else

            'Type Analyse
            MyXML.SetBalise(X, niveau + 1, "IDIndex", Me.IDIndex.ToString)
            MyXML.SetBalise(X, niveau + 1, "ValeurType", Me.ValueType.ToString)

            MyXML.SetBalise(X, niveau + 1, "ValeurIndex", Me.ValeurIndex.ToString)

        End If


        'Intervalles
        If Intervals IsNot Nothing Then
            If Intervals.Count > 0 Then
                X.Append(Me.Intervals.GetXML(False, niveau + 1))
            Else
                X.Append(Tab1 & "<Intervalles />" & vbCrLf)
            End If
        Else
            X.Append(Tab1 & "<Intervalles />" & vbCrLf)
        End If

        'Graph
        X.Append(Me.Graphs.GetXML(False, niveau + 1))

        'Etiquettes
        MyXML.SetBaliseOuvre(X, niveau + 1, "Etiquettes")

        'Pour les retrouver on passe par la liste générale
        For Each EtiquetteItem As DictionaryEntry In Me.Carte.mEtiquettes
            Dim Etiquette As MyEtiquette = CType(EtiquetteItem.Value, MyEtiquette)

            'Extraction du type de l'objet
            Dim ParentObjet As IEtiquettable = Etiquette.ParentObjet

            If ParentObjet.NomCouche = Me.NomCouche Then
                X.Append(Etiquette.GetXML(False, niveau + 2))
            End If
        Next

        MyXML.SetBaliseFerme(X, niveau + 1, "Etiquettes")

        ' Only items whose background or label differs from the layer are written. Each carries
        ' its position I, which SetXML uses as the Index fallback, and a flag telling whether an
        ' identifier index is set.
        For I = 0 To Me.Count - 1
            Dim Zone = Me(I)

            If Me.HasBackgroundChanged(Zone) Or Me.HasEtiquetteChanged(Zone) Then

                X.Append(Zone.GetXML(False, niveau + 1, I, Me.IDIndex > -1))

            End If
        Next

        Return X.ToString
    End Function

    ''' <summary>
    ''' Wraps GetXMLBase in a Couche element with the escaped layer name, which SetXMLBase reads
    ''' back, and the parent type. When IsHeader is True, an XML declaration comes first.
    ''' </summary>
    Public Overridable Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim X As New Text.StringBuilder
        Dim Tab As String = ""
        For i = 1 To niveau : Tab += vbTab : Next
        Dim Tab1 = Tab & vbTab

        If IsHeader Then
            X.Append("<?xml version='1.0' encoding='UTF-8'?>")
            X.Append(vbCrLf)
            X.Append(vbCrLf)
        End If

        X.Append(Tab & "<Couche Nom='" & System.Security.SecurityElement.Escape(Me.NomCouche) & "' Type='" & Me.TypeParent.ToString & "'>" & vbCrLf)


        X.Append(Me.GetXMLBase(niveau + 1))

        MyXML.SetBaliseFerme(X, niveau, "Couche")

        Return X.ToString
    End Function


#End Region

#Region "diagramme de flux"

    ''' <summary>
    ''' Rebuilds the value analysis from the current variable, but only when the index is within the
    ''' variable list and a table exists. SetValeurVar is used here whatever the value type.
    ''' </summary>
    Friend Sub RecreerAnalyse()
        If Me.ValeurIndex > -1 AndAlso Me.TableSELRAZO IsNot Nothing AndAlso Me.Variables IsNot Nothing AndAlso Me.ValeurIndex < Me.Variables.Count Then
            Me.SetValeurVar(Me.Variables(Me.ValeurIndex).Nom, False, False)
        End If
    End Sub

    ''' <summary>
    ''' The diagram layer name is derived from the upper-cased layer name, so renaming the layer
    ''' changes it.
    ''' </summary>
    Public Function GetCalqueDiagrammes() As String
        Return "DIAGRAMMES DE LA COUCHE " & Me.NomCouche.ToUpper
    End Function

#End Region

#Region "Diagrammes"

    ''' <summary>
    ''' When the layer has items, a non-proportional analysis and at least one class, both legends
    ''' are registered with the dock manager and redrawn. In every other case the two legend layers
    ''' are removed, and a layer with no items also drops its zone layers.
    ''' </summary>
    Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
        If Me.Carte Is Nothing Then Return
        Dim CalqueL = GetCalqueLegendeAnalyse()
        Dim CalqueLS = GetCalqueLegendeAnalyseHisto()

        If Me.Count > 0 Then

            If Me.mTypeAnalyse <> TypeAnalyseEnum.Proportionnelle AndAlso Intervals.Count > 0 Then

                ' When the legend has no layer name yet, entries under both names are cleared
                ' before the legends are registered with them.
                If Me.Intervals.mLegends.Calque = Nothing Then
                    Carte.mDockManager.Remove(CalqueL)
                    Carte.mDockManager.Remove(CalqueLS)
                End If

                Me.Intervals.mLegends.Calque = CalqueL
                Intervals.mGraphLegend.Calque = CalqueLS

                Carte.mDockManager.Add(Me.Intervals.mLegends, AddressOf Me.DrawLegende, AddressOf Me.GetCalqueLegendeObject)
                Carte.mDockManager.Add(Me.Intervals.mGraphLegend, AddressOf Me.DrawLegendeHisto, AddressOf Me.GetCalqueLegendeObject)

                'Attention si les deux ancres sont dans la meme position elles sont redessinées en meme temps via la legende
                If Intervals.mLegends.Ancre = Intervals.mGraphLegend.Ancre And Intervals.mLegends.Ancre <> AncreEnum.Flottant Then
                    Carte.mDockManager.Redraw(Carte, Intervals.mLegends)
                    Return
                Else
                    Carte.mDockManager.Redraw(Carte, Intervals.mLegends)
                    Carte.mDockManager.Redraw(Carte, Intervals.mGraphLegend)
                    Return
                End If

            End If

        Else

            'Supression des calques dévolus des Zones
            Me.RemoveCalques()

        End If

        Carte.mDockManager.Remove(CalqueL)
        Carte.mDockManager.Remove(CalqueLS)

    End Sub


#End Region


End Class
End Namespace
