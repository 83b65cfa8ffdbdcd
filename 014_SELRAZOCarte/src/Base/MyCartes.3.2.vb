' Manages a collection of map zones (MyCarte), each found by its ID string, plus the files behind
' the map. Lookups by ID try the optional index mIDIndexIndex first, then fall back to a linear
' scan that remembers its last hit in iAccel. OpenPathMIGetMSH and SetLibrairieEtNom resolve the
' attribute table and mesh file through the configured libraries, rebuild the variables and then
' let each layer family reopen its own data. OuvreValeur loads a value table into the variables
' and intervals, and the Add overloads merge other collections after reprojecting them and turning
' their rings clockwise. The rest saves the map as XML, image or SVG and pushes the collection's
' style and labels down to every zone.
Option Strict Off
Option Explicit On


Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Index
Imports SELRAZO.Geometrie
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base.Fonctions
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Formes.Configuration
Imports SELRAZO.Xml
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Data
Imports SELRAZO.Utilities.Dessin
Namespace Base
Partial Public Class MyCartes
    Inherits CollectionBase
    Implements ICloneable, IDisposable, ISerializable, _
    SELRAZO.Carte.Base.Divers.ICalque, SELRAZO.Carte.Base.Divers.IDiscretisable, _
    SELRAZO.Carte.Base.Divers.IAttributable, _
    SELRAZO.Carte.Base.Divers.ILegendable, SELRAZO.Carte.Base.Divers.IEtiquettable, SELRAZO.Carte.Base.Divers.IDrawable, _
    SELRAZO.Carte.Base.Divers.IRapportable, SELRAZO.Carte.Base.Divers.IRequetable, _
    SELRAZO.Utilities.Tableaux.ITableauAble, _
    SELRAZO.Carte.Base.Divers.ICarte


    ''' <summary>
    ''' Set only by SetPictureBox; LissageCouleurs checks it for Nothing before touching the
    ''' progress bar. Like the fields below, it is left at its default value after deserialization.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mP As CartesControl ' représentation graphique de la couche 
    <NonSerialized(), NonSerialisable()> _
    Public IsLock As Boolean 'Carte lock, ne peut plus être modifié
    ''' <summary>
    ''' Position of the last ID match; the Item setter starts its scan here, so repeated writes to
    ''' neighbouring zones avoid rescanning from the start.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public iAccel As Integer 'Accelérateur
    <NonSerialized(), NonSerialisable()> _
    Public TaSELRAZO As MyTable 'Table des données attributaires générales
    ''' <summary>
    ''' When present, both the ID getter and setter ask this index first; a Nothing index or an
    ''' empty search result sends them to the linear scan.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mIDIndexIndex As MyIndex 'Index pour la recherche des identifiants

    'Indexeur par défaut de  la collection
    Default Public Overloads Property Item(ByVal ID As String) As MyCarte
        Get 'Renvoie un objet en fonction de son ID
            ' The index path returns the first row found; otherwise a scan from position 0 returns
            ' the first zone with an equal ID and records its position in iAccel. Returns Nothing
            ' when no zone matches, so callers must test the result.
            Dim SSIg As MyStringIndexValue
            Dim iig As MyRowIDArray
            If mIDIndexIndex IsNot Nothing Then
                SSIg = New MyStringIndexValue(ID)
                iig = mIDIndexIndex.SearchEgal(SSIg)
                If iig.Count > 0 Then Return CType(Me.Item(iig(0)), MyCarte)
            End If
            Dim ig As Integer
            For ig = 0 To List.Count - 1
                If CType(List.Item(ig), MyCarte).ID = ID Then
                    iAccel = ig
                    Return CType(List.Item(ig), MyCarte)
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MyCarte) 'Defini un objet en fonction de son ID
            ' Search order is index, then iAccel to the end, then 0 up to iAccel. Example: with 10
            ' zones and iAccel = 6, positions 6..9 are tried, then 0..6. An unknown ID changes
            ' nothing and adds no zone.
            Dim SSI As MyStringIndexValue
            Dim ii As MyRowIDArray
            'Recuperation grace à l'index
            If mIDIndexIndex IsNot Nothing Then
                SSI = New MyStringIndexValue(ID)
                ii = mIDIndexIndex.SearchEgal(SSI)
                If ii.Count > 0 Then
                    Me.Item(ii(0)) = Value
                    Exit Property
                End If
            End If

            'Recuperation à partir de l'accelerateur
            Dim c As String
            Dim i As Integer
            For i = iAccel To List.Count - 1
                c = CType(List.Item(i), MyCarte).ID
                If c = ID Then
                    iAccel = i
                    List.Item(i) = Value
                    Exit Property
                End If
            Next

            'Recuperation à partir du début
            For i = 0 To Math.Min(iAccel, List.Count - 1)
                c = CType(List.Item(i), MyCarte).ID
                If c = ID Then
                    iAccel = i
                    List.Item(i) = Value
                    Exit Property
                End If
            Next
        End Set
    End Property
    'Proprietes Encapsulées ICarte
    'Retourne ou Definit la boite englobante de la carte
    Public Property CarteBounds() As MyRectangleF
        Get
            ' Same value as Bounds, exposed again under the ICarte name.
            Return Bounds
        End Get
        Set(ByVal Value As MyRectangleF)
            Bounds = Value
        End Set
    End Property

    'Retourne ou Definit un objet étiquette de la carte
    Public Overloads Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements Divers.IEtiquettable.ItemEtiquette
        Get
            ' Any exception from the zone lookup or the label key, such as an index out of range,
            ' is swallowed and Nothing is returned. The setter has no such guard, so its errors
            ' reach the caller.
            Try
                Return Me.Item(Index).mEtiquettes(ID)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As IEtiquettes)
            Me.Item(Index).mEtiquettes(ID) = value
        End Set
    End Property
    Public ReadOnly Property CountEtiquette() As Integer
        Get
            ' One label set per zone, so the label count is the zone count.
            Return Count
        End Get
    End Property

    Public Sub SetPictureBox(ByVal P As SELRAZO.Carte.Base.Divers.ICarteControl) Implements Divers.ICarte.SetPictureBox
        ' With Option Strict Off the ICarteControl argument is converted to CartesControl at run
        ' time. Its size is copied into mWidth and mHeight, which Largeur, Hauteur and the SVG
        ' header read.
        mP = P
        mWidth = mP.Width
        mHeight = mP.Height
    End Sub

    Public Sub SetParentCarte()
        ' Points every zone back to this collection, both in the list and in the quad tree, so a
        ' zone reached through either structure has the right parent.
        Dim pp As MyCarte
        For Each pp In Me.List
            pp.oParent = Me
        Next
        If mTreeQuad IsNot Nothing Then
            For Each pp In mTreeQuad.GetAllObjects
                CType(pp, MyCarte).oParent = Me
            Next
        End If
    End Sub

#Region "Implémente ITableauAble"


#End Region

#Region "Implémente ICalque"

    Public Property LabelCouche() As String
        Get
            ' Free text label, unlike NomCouche, which is fixed.
            Return mLabelCouche
        End Get
        Set(ByVal value As String)
            mLabelCouche = value

        End Set
    End Property

    Public Property NomCouche() As String
        Get
            ' The name is always "CARTE"; the setter ignores any value it is given.
            Return "CARTE"
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public ReadOnly Property TypeParent() As TypeDeParent
        Get
            TypeParent = TypeDeParent.Carte
        End Get
    End Property

    Public Property Etiquette(ByVal ID As String) As IEtiquettes
        Get
            ' Labels owned by the collection itself; ItemEtiquette reaches the labels of a single
            ' zone.
            Return mEtiquettes(ID)
        End Get
        Set(ByVal value As IEtiquettes)
            mEtiquettes(ID) = value
        End Set
    End Property


#End Region

#Region "Implémente IRapportable"
    Public Property RapportStatistiques() As Couches.Rapports.MyRapportStatistiques
        Get
            Return mRapportStat
        End Get
        Set(ByVal value As Couches.Rapports.MyRapportStatistiques)
            mRapportStat = value
        End Set
    End Property

#End Region

#Region "Sauvegarde des fonds de carte"

    ''' <summary>
    ''' Records where the attribute table lives before each layer family saves its own paths.
    ''' Without a loaded table, PathTaSELRAZO and the library fields keep their previous values.
    ''' </summary>
    Friend Sub SavePathSELRAZO(ByVal SerialisePoints As Boolean)

        If TaSELRAZO IsNot Nothing Then
            PathTaSELRAZO = TaSELRAZO.Fichier
            SetLibrairieEtNom()
        End If
        ' Each layer family records its own source paths; the order matches OpenPathMIGetMSH.
        mVilles.SavePathSELRAZO()
        mPolygones.SavePathSELRAZO()

        mReseaux.SavePathSELRAZO()


        mFlux.SavePathSELRAZO()

        mCercles.SavePathSELRAZO()
    End Sub

    Friend Sub SetLibrairieEtNom()
        ' Precondition: the path holds a backslash and the file name holds a dot. Otherwise
        ' LastIndexOf returns -1 and Substring(0, -1) throws.
        Dim rep As MsgBoxResult
        Dim frm As Library
        ' VB string comparison treats Nothing and an empty string alike, so both skip the whole
        ' method.
        If PathTaSELRAZO <> Nothing Then

            ' A locked map never prompts. An unregistered directory on an unlocked map asks the
            ' user whether to open the Library dialog for it.
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) And Not IsLock Then
                rep = MsgBox("" & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) _
                 & " n'est pas déclaré en tant que librairie." & vbCrLf & _
                "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & vbCrLf & _
                "avec le même nom de librairie, mais pas obligatoirement le même chemin." & vbCrLf & _
                "Voulez-vous créer la librairie associée au chemin " & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "?" _
           , MsgBoxStyle.YesNo, "Librairie")

                If rep = MsgBoxResult.Yes Then
                    frm = New Library(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                    frm.ShowDialog()
                End If
            End If

            ' Checked again because the dialog may have just registered the directory. If it is
            ' still unregistered, LibTaSELRAZO, NomFicTaSELRAZO and FichierSourceMSH keep their
            ' old values.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                LibTaSELRAZO = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                NomFicTaSELRAZO = PathTaSELRAZO.Substring(PathTaSELRAZO.LastIndexOf("\") + 1)
                NomFicTaSELRAZO = NomFicTaSELRAZO.Substring(0, NomFicTaSELRAZO.LastIndexOf("."))
                ' Directory is everything before the last backslash and the base name runs up to
                ' the last dot, so the path needs both. Example: "C:\Fonds\France.selrazo" gives
                ' NomFicTaSELRAZO "France" and FichierSourceMSH "C:\Fonds\France.msh".
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "\" & NomFicTaSELRAZO & ".msh"
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True only when both the table and the mesh file are found, the variables are rebuilt
    ''' and every layer family has reopened. Each failure shows a message and returns False.
    ''' </summary>
    Friend Function OpenPathMIGetMSH() As Boolean

        Dim pp As String

        ' Replaced before any check, so a failed call still leaves a fresh, empty table in
        ' TaSELRAZO.
        TaSELRAZO = New MyTable
        ' Lookup order: stored absolute path first, then the library by name plus NomFicTaSELRAZO
        ' & ".selrazo". Any failure shows a message and returns False before variables or layers
        ' are touched.
        If IO.File.Exists(PathTaSELRAZO) Then
            '*** 2.0a ***
            TaSELRAZO.Fichier = PathTaSELRAZO
        Else

            If LibTaSELRAZO <> Nothing Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTaSELRAZO) Then
                    pp = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(LibTaSELRAZO)
                    ' The library directory joined with the stored base name; on success
                    ' PathTaSELRAZO is rewritten so later saves record the new location.
                    If IO.File.Exists(pp & "\" & NomFicTaSELRAZO & ".selrazo") Then
                        PathTaSELRAZO = pp & "\" & NomFicTaSELRAZO & ".selrazo"
                        TaSELRAZO.Fichier = PathTaSELRAZO
                    Else
                        MsgBox("Le fond de carte " & NomFicTaSELRAZO & " n'existe pas " _
                            & "dans la librairie " & LibTaSELRAZO _
                            & "." & vbCrLf & _
                            "Si vous disposez du fond de carte " & NomFicTaSELRAZO & "," & vbCrLf & _
                            " placez le dedans et réessayez.", _
                            MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                Else
                    MsgBox("Le fond de carte " & PathTaSELRAZO & " n'existe pas." & vbCrLf & _
                    "Si vous disposez du fond de carte " & NomFicTaSELRAZO & "," & vbCrLf & _
                    " placez le dedans et réessayez.", _
                    MsgBoxStyle.Information, "Avertissement")
                    Return False
                End If
            Else
                MsgBox("La librairie " & LibTaSELRAZO & " n'existe pas." & vbCrLf & _
                    "Si vous disposez du fond de carte " & NomFicTaSELRAZO & "," & vbCrLf & _
                    " créez la librairie, placez le fond de carte dedans et réessayez.", _
                    MsgBoxStyle.Information, "Avertissement")
                Return False
            End If

        End If

        Dim vb As MyVariables
        If Not Me.Vars Is Nothing Then
            ' The old variables are cloned so their settings survive. A new set is built from the
            ' table's columns, SetProprietes copies the saved settings onto it, and the clone is
            ' then disposed.
            vb = CType(Me.Vars.Clone, MyVariables)
            Me.Vars = New MyVariables()
            Me.Vars.AddImport(TaSELRAZO.VariablesAttributs) 'ne pas importer directement TaSelrazo.Variable car celui ci est persistant
            Me.Vars.SetProprietes(vb)
            vb.Dispose()
        Else
            Me.Vars = New MyVariables()
            Me.Vars.AddImport(TaSELRAZO.VariablesAttributs) 'ne pas importer directement TaSelrazo.Variable car celui ci est persistant
        End If

        ' Indices that point past the rebuilt variable list are reset to -1; e.g. mValeurIndex = 5
        ' with 4 variables becomes -1, while negative values stay as they are.
        If Me.mValeurIndex >= Me.Vars.Count Then Me.mValeurIndex = -1
        If Me.mIDIndex >= Me.Vars.Count Then Me.mIDIndex = -1

        If Not File.Exists(FichierSourceMSH) Then
            ' Fallback: mesh file in the table's own directory with the same base name. Example:
            ' "D:\Lib\France.selrazo" gives "D:\Lib\France.msh".
            FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf(".")) & ".msh"
        End If

        ' Final check after the fallback; the layers are not opened unless a mesh file exists.
        If Not IO.File.Exists(FichierSourceMSH) Then
            MsgBox("La fichier " & FichierSourceMSH & " n'existe pas." & vbCrLf & _
       "Si vous disposez du fond de carte, placez le dans la librairie " & vbCrLf & _
       "et réessayez.", MsgBoxStyle.Information, "Avertissement")
            Return False
        End If
      
        If Not IO.File.Exists(FichierSourceMSH) Then
            MsgBox("La fichier " & FichierSourceMSH & " n'existe pas." & vbCrLf & _
           "Si vous disposez du fond de carte, placez le dans la librairie " & vbCrLf & _
           "et réessayez.", MsgBoxStyle.Information, "Avertissement")
            Return False
        End If

        ' Layers reopen only after the table and the mesh file are confirmed, in the same order
        ' SavePathSELRAZO saved them.
        mVilles.OpenPathMIGetMSH()
        mPolygones.OpenPathMIGetMSH()

        mReseaux.OpenPathMIGetMSH()

        mFlux.OpenPathMIGetMSH()

        mCercles.OpenPathMIGetMSH()


        Return True

    End Function

#End Region

    ''' <summary>
    ''' MyLissageCouleurs computes the smoothed colours on this collection. The progress bar gets 2
    ''' steps, one for each of the two redraws that follow, and the redraws also run when no control
    ''' is attached.
    ''' </summary>
    Public Sub LissageCouleurs(ByVal TL As MyLissageCouleurs.TypeDeLissage, ByVal RL As MyLissageCouleurs.RayonLissage, ByVal Rayon As Integer)

        Dim ML As New MyLissageCouleurs(Me, TL, RL, Rayon)
        ML.LissageCouleurs()
        If mP IsNot Nothing Then
            mP.InitialiseProgressBar(2)
            mP.onDemarreProgress()
        End If
        RedrawInterieur()
        RedrawBMPFinal()
        onFinProgress()
        Invalidate()
    End Sub
    Public Sub SetDistanceValeurFromGroupePoint(ByVal GR As String)
        MsgBox("Cette fonction est en cours d'implémentation", MsgBoxStyle.Information, "Avertissement")
    End Sub

#Region "Proprietes"
    ' *** 3.2 ***
    <ComponentModel.Category("Cadre"), ComponentModel.Description("Largeur")> Public Property Largeur() As Integer
        Get
            ' Reads and writes the same fields that SetPictureBox fills; setting them does not
            ' resize the control.
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
        End Set
    End Property
    <ComponentModel.Category("Cadre"), ComponentModel.Description("Hauteur")> Public Property Hauteur() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Integer)
            mHeight = Value
        End Set
    End Property
#End Region

#Region "Ouverture de fichiers 'classiques'"

    ''' <summary>
    ''' Needs an ID column and at least one more. Values and variables are cleared, then rebuilt
    ''' from the table, and the ID column is registered. Returns silently when neither the path nor
    ''' the library lookup finds a file.
    ''' </summary>
    Public Sub OuvreValeur(ByVal Path As String)
        Dim V As String
        Dim IDIndex As Integer '*** 2.0c ***
        If Not File.Exists(Path) Then
            'Recherche dans la premiere librairie
            Path = RenvoiFichier(Path)
            If Not File.Exists(Path) Then Exit Sub
        End If
        Dim T As New MyTable
        T.Fichier = Path

        Dim VB As SELRAZO.Parseur.MyVariables = T.VariablesAttributs
        ' Example: a table with only the ID column fails, since Count must exceed 1.
        If Not (VB.VariableExiste("ID") And VB.Count > 1) Then ' *** 2.0 ***
            MsgBox("La table Cynorel doit contenir la variable ID correspondant à l'identifiant de zone." & vbCrLf & _
            "Au moins une variable supplémentaire doit être ajoutée, plus d'autres variables de propriétés éventuelles" & vbCrLf + _
            "Modifiez la table avec la fenêtre PGM et réessayez.", _
            MsgBoxStyle.Exclamation, "Mauvais format")
            Exit Sub
        End If

        IDIndex = VB.IndiceVariable("ID") '*** 2.0.a ***
        ClearValeurs(False)

        ClearVariables()
        InitVariables(VB)

        SetIDIndex(IDIndex)

        'Première boucle de création des objets MyIntervals 
        Dim i, j As Integer
        ' SetValeurIndex runs for every non-ID column, so the last one ends up as the value column
        ' and its type sets ValueType. Example: columns ID, POP, NOM (categorical) leave index 2
        ' and Categorielle. Each categorical column met resets mInterval to a new, empty set.
        For i = 0 To VB.Count - 1
            If IDIndex <> i Then
                j = i
                SetValeurIndex(j)
                If VB.Item(j).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                    ValueType = TypeValeur.Categorielle
                    mInterval = New MyIntervals
                Else
                    ValueType = TypeValeur.Numerique
                End If
            End If

        Next

        Dim L() As String
        Dim P As MyCarte
        Dim K As Integer
        For K = 1 To T.N
            L = T.RecupLigneTexte(K)
            V = L(IDIndex)
            P = Me.Item(V) '*** 2.0c ***
        Next
        ' The table is closed before the checks below, which work only on the zones.
        T.CloseTable()

        ' Only a warning: the method goes on and applies whatever intervals exist.
        If IsAllMissingValues() Then
            MsgBox("Toutes les valeurs des zones sont manquantes, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux des zones de la carte.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
        ' Nothing is applied while mInterval is empty. For numeric values the interval array is
        ' refreshed from the current value vector first. No redraw happens here, so the caller
        ' must redraw.
        If mInterval.Count > 0 Then
            If ValueType = TypeValeur.Numerique Then mInterval.ChangeTableau(GetVecteurValeur())
            If ValueType = TypeValeur.Numerique Then
                AppliquerIntervallesSansRedraw()

            ElseIf ValueType = TypeValeur.Categorielle Then
                AppliquerCategoriesSansRedraw()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Columns are chosen by name and their indices narrowed to Short. Only the column at valindex
    ''' decides ValueType.
    ''' </summary>
    Public Sub OuvreValeur(ByVal Path As String, ByVal IDVAR As String, ByVal ValVAR As String)
        Dim V As String
        Dim IDIndex As Short, valindex As Short '*** 2.0c ***
        If Not File.Exists(Path) Then
            'Recherche dans la premiere librairie
            Path = RenvoiFichier(Path)
            If Not File.Exists(Path) Then Exit Sub
        End If
        Dim T As New MyTable
        T.Fichier = Path

        Dim VB As SELRAZO.Parseur.MyVariables = T.VariablesAttributs
        If Not (VB.VariableExiste(IDVAR) And VB.VariableExiste(ValVAR) And VB.Count > 1) Then ' *** 2.0 ***
            MsgBox("La table Cynorel doit contenir la variable " & IDVAR & " correspondant à l'identifiant de zone." & vbCrLf & _
            "Au moins une variable supplémentaire doit être ajoutée, plus d'autres variables de propriétés éventuelles" & vbCrLf + _
            "Modifiez la table avec la fenêtre PGM et réessayez.", _
            MsgBoxStyle.Exclamation, "Mauvais format")
            Exit Sub
        End If
        IDIndex = CShort(VB.IndiceVariable(IDVAR)) '*** 2.0 ***
        valindex = CShort(VB.IndiceVariable(ValVAR)) '*** 2.0 ***

        ClearValeurs(False)

        ClearVariables()

        InitVariables(VB)

        SetIDIndex(IDIndex)

        If valindex >= 0 Then SetValeurIndex(valindex)
        'Première boucle de création des objets MyIntervals 
        Dim i As Integer
        For i = 0 To VB.Count - 1
            If IDIndex <> i Then
                'Choix automatique de la deuxieme colone
                If valindex < 0 Then
                    valindex = CShort(i)
                    SetValeurIndex(valindex)
                End If
                If valindex = i Then
                    If VB.Item(CInt(valindex)).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                        ValueType = TypeValeur.Categorielle
                        mInterval = New MyIntervals
                    Else
                        ValueType = TypeValeur.Numerique
                    End If
                End If
            End If
        Next

        Dim L() As String
        Dim P As MyCarte
        Dim K As Integer
        For K = 1 To T.N
            L = T.RecupLigneTexte(K)
            V = L(IDIndex)
            P = Me.Item(V) '*** 2.0c ***
        Next
        T.CloseTable()

        If IsAllMissingValues() Then
            MsgBox("Toutes les valeurs des zones sont manquantes, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux des zones de la carte.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
        If mInterval.Count > 0 Then
            If ValueType = TypeValeur.Numerique Then mInterval.ChangeTableau(GetVecteurValeur())
            If ValueType = TypeValeur.Numerique Then
                AppliquerIntervallesSansRedraw()

            ElseIf ValueType = TypeValeur.Categorielle Then
                AppliquerCategoriesSansRedraw()

            End If
        End If

    End Sub


    ''' <summary>
    ''' Loads the elevation model and, on request, sets the Z coordinates of every network in
    ''' mReseaux from it. mReseaux is enumerated as dictionary entries whose values are the
    ''' networks.
    ''' </summary>
    Public Sub OuvreDEMFile(ByVal Path As String, ByVal SaveReseaux As Boolean)
        Dim r As DictionaryEntry
        mDem = New Formats.Externes.MyDEM(Path)
        If SaveReseaux Then
            For Each r In mReseaux
                CType(r.Value, Couches.Reseaux.MyReseaux).SetZCoordFromDem()
            Next
        End If

    End Sub
    ''' <summary>
    ''' A missing path is resolved through the libraries with the "MIC" type. If the file is still
    ''' missing the call returns without a message; otherwise the XML is read with the flag False.
    ''' </summary>
    Public Sub OuvreCARTE(ByVal Path As String)
        If Not File.Exists(Path) Then
            'Recherche dans la premiere librairie
            Path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")
            If Not File.Exists(Path) Then Exit Sub
        End If
        SetOpenXML(Path, False)
    End Sub
    ''' <summary>
    ''' Same library fallback as OuvreCARTE, but only the style part of the XML is applied.
    ''' </summary>
    Public Sub OuvreStyleCARTE(ByVal Path As String, ByVal Redessine As Boolean)
        If Not File.Exists(Path) Then
            'Recherche dans la premiere librairie
            Path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")
            If Not File.Exists(Path) Then Exit Sub
        End If
        SetOpenStyleXML(Path)

    End Sub

#End Region

#Region "Enregistrement des fichiers"

    ''' <summary>
    ''' A path that does not exist yet goes through the library lookup with the "MIC" type. The
    ''' result is written without a further existence check.
    ''' </summary>
    Public Sub EnregistreCARTE(ByVal Path As String)
        If Not File.Exists(Path) Then
            Path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetFullPath(Path, "MIC")

        End If
        SaveXML(Path)

    End Sub
    ''' <summary>
    ''' The format's ToString serves as the type key for the library lookup. The bitmap from
    ''' GetBitmap is disposed after saving.
    ''' </summary>
    Public Sub EnregistreImage(ByVal Path As String, ByVal F As ImageFormat)
        If Not File.Exists(Path) Then
            Path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetFullPath(Path, F.ToString)
        End If
        Dim b As Bitmap = GetBitmap()
        b.Save(Path, F)
        b.Dispose()
    End Sub
    ''' <summary>
    ''' Writes the header built from mWidth, mHeight and LibelleCarte. The band text follows only
    ''' when IsBandeauIGN is set, then the closing element.
    ''' </summary>
    Public Sub EnregistreSVG(ByVal Path As String)
        If Not File.Exists(Path) Then
            Path = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetFullPath(Path, "SVG")
        End If
        Dim istreamwriter As New StreamWriter(Path)
        istreamwriter.WriteLine(EnteteSVG())
        If IsBandeauIGN Then
            istreamwriter.WriteLine(GetBandeauSVG)
        End If

        istreamwriter.WriteLine(EndSVG)
        istreamwriter.Close()
    End Sub
    Private Function EnteteSVG() As String
        Dim s As String = ""
        s &= Formats.Externes.MySVG.Entete(mWidth, mHeight, LibelleCarte)
        Return s

    End Function
    Private Function EndSVG() As String
        Return Formats.Externes.MySVG.EndSVG()

    End Function
    ''' <summary>
    ''' The text is measured on a temporary 500x500 bitmap with an 8-point bold font. The measured
    ''' width and height size the text rectangle and centre the band.
    ''' </summary>
    Private Function GetBandeauSVG() As String
        Dim iGraphics As Graphics
        Dim iTaille As SizeF
        Dim iRect As RectangleF
        Dim s As String = ""
        Dim iBmp As New Bitmap(500, 500)
        Dim iFont As New Font("Arial", 8, FontStyle.Bold)
        iGraphics = Graphics.FromImage(iBmp)
        iTaille = iGraphics.MeasureString(TexteBandeauIGN, iFont)
        iGraphics.Dispose()
        iFont.Dispose()
        iBmp.Dispose()
        iRect = New RectangleF(0, 0, iTaille.Width, iTaille.Height)
        ' Vertical: translate to x = mWidth - 30, y centred on the text width, then rotate 90.
        ' Example: mWidth 800, mHeight 600 and text width 200 give translate(770, 200).
        If OrientationBandeau = Fonctions.Orientation.Vertical Then
            s &= Formats.Externes.MySVG.BeginTranslate(mWidth - 30, (mHeight - iTaille.Width) / 2.0F)
            s &= Formats.Externes.MySVG.BeginRotate(90)
        ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
            ' Horizontal: x centred and y = mHeight - 30. Example: 800x600 with text width 200
            ' gives (300, 570). Any other orientation writes the text with no transform.
            s &= Formats.Externes.MySVG.BeginTranslate(((mWidth - iTaille.Width) / 2.0F), mHeight - 30)
        End If
        s &= Formats.Externes.MySVG.GetTEXT(TexteBandeauIGN, CouleurBandeauIGN, PoliceBandeauIGN, iRect)
        ' Closing tags mirror the opening order: rotation first, then translation.
        If OrientationBandeau = Fonctions.Orientation.Vertical Then
            s &= Formats.Externes.MySVG.EndRotate
            s &= Formats.Externes.MySVG.EndTranslate
        ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
            s &= Formats.Externes.MySVG.EndTranslate
        End If
        Return s
    End Function
#End Region

    ''' <summary>
    ''' Rebuilds the ID index on every call. For bulk loads call Add(Lig, False) repeatedly, then
    ''' ConstruitIDIndex once.
    ''' </summary>
    Public Sub Add(ByVal Lig As MyCarte)
        Add(Lig, True)
    End Sub
    Public Sub Add(ByVal Lig As MyCarte, ByVal ReconstruitIndex As Boolean)
        ' The same object is stored, not a copy, and its parent becomes this collection.
        Lig.oParent = Me
        MyBase.List.Add(Lig)
        If ReconstruitIndex Then ConstruitIDIndex()
    End Sub
    ''' <summary>
    ''' Opens the source's points and reprojects the source itself when both projections are set and
    ''' differ. New IDs are added, and duplicates are renamed through GetFreeID when Forced is set,
    ''' otherwise skipped. Added zones are moved over, not copied, and a rename also changes the
    ''' zone's ID in Cs.
    ''' </summary>
    Public Sub Add(ByVal Cs As MyCartes, ByVal Forced As Boolean, ByVal ReconstruitIndex As Boolean)
        Dim ObjDecim As MyCarte
        Dim Pp As MyPoint
        Dim T As MyProjectionTransform

        If Not Cs.IsOpenPTS Then Cs.OpenPTS()
        Cs.OpenPTSItems()
        ' With either projection Nothing, the coordinates are taken as they are.
        If Me.mProjection IsNot Nothing And Cs.mProjection IsNot Nothing Then
            If Not Me.mProjection.Egale(Cs.mProjection) Then
                T = New MyProjectionTransform
                T.ProjectionSource = Cs.mProjection
                T.ProjectionDestination = Me.mProjection
                Cs.ProjectSansRedraw(T)
            End If
        End If
        For Each ObjDecim In Cs
            If Not IDExiste(ObjDecim.ID) Then
                Add(ObjDecim, False)
                For Each Pp In ObjDecim.mPts
                    ' Every ring of an added zone ends up clockwise: anti-clockwise rings are
                    ' reversed in place and their bounds recomputed.
                    If Not Pp.mOp.ClockWise Then
                        CType(Pp.mOp, ArrayList).Reverse()
                        Pp.mOp.CalculBounds()
                    End If
                Next
            ElseIf Forced Then
                ObjDecim.ID = GetFreeID(ObjDecim.ID)
                ' After a forced rename mIDIndex is cleared to -1, the same field OpenPathMIGetMSH
                ' clears when it exceeds the variable count.
                mIDIndex = -1
                Add(ObjDecim, False)
                For Each Pp In ObjDecim.mPts
                    If Not Pp.mOp.ClockWise Then
                        CType(Pp.mOp, ArrayList).Reverse()
                        Pp.mOp.CalculBounds()
                    End If
                Next
            End If
        Next
        If ReconstruitIndex Then ConstruitIDIndex()
    End Sub
    ''' <summary>
    ''' Same merge as the Forced overload, except that zones whose ID already exists are always
    ''' skipped.
    ''' </summary>
    Public Sub Add(ByVal Cs As MyCartes, ByVal ReconstruitIndex As Boolean)
        Dim ObjDecim As MyCarte
        Dim Pp As MyPoint
        Dim T As MyProjectionTransform

        If Not Cs.IsOpenPTS Then Cs.OpenPTS()
        Cs.OpenPTSItems()
        If Me.mProjection IsNot Nothing And Cs.mProjection IsNot Nothing Then
            If Not Me.mProjection.Egale(Cs.mProjection) Then
                T = New MyProjectionTransform
                T.ProjectionSource = Cs.mProjection
                T.ProjectionDestination = Me.mProjection
                Cs.ProjectSansRedraw(T)
            End If
        End If
        For Each ObjDecim In Cs
            If Not IDExiste(ObjDecim.ID) Then
                Add(ObjDecim, False)
                For Each Pp In ObjDecim.mPts
                    If Not Pp.mOp.ClockWise Then
                        CType(Pp.mOp, ArrayList).Reverse()
                        Pp.mOp.CalculBounds()
                    End If
                Next
            End If
        Next
        If ReconstruitIndex Then ConstruitIDIndex()
    End Sub

    ''' <summary>
    ''' Matches by reference (Is), so an equal but distinct zone returns -1.
    ''' </summary>
    Public Overloads Function IndexOf(ByVal R As MyCarte) As Integer
        Dim i As Integer
        For i = 0 To List.Count - 1
            If Me.Item(i) Is R Then
                Return i
            End If
        Next
        Return -1
    End Function

#Region "Changement de propriétés"

    Public Sub ChangeProprietesItems()
        Dim i As Integer
        For i = 0 To List.Count - 1
            ' Copies this collection's properties onto every zone through SetProprietesTo.
            SetProprietesTo(Me.Item(i))

        Next

    End Sub
    Public Sub ChangeProprietesItemsBordures()
        Dim i As Integer
        For i = 0 To List.Count - 1
            ' Copies only the border settings of mBack to each zone.
            CType(Me.Item(i), MyCarte).mBack.Bord.GetProprietesFromBord(mBack.Bord)

        Next

    End Sub
    Public Sub ChangeProprietesItemsInterieur()
        Dim i As Integer
        For i = 0 To List.Count - 1
            ' Copies only the fill settings of mBack to each zone.
            CType(Me.Item(i), MyCarte).mBack.Back.GetProprietesFromBackground(mBack.Back)

        Next

    End Sub
    Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements Divers.IEtiquettable.ChangeProprietesItemsEtiquettes
        Dim EtiParent As IEtiquettes
        Dim iCouche As MyCarte
        ' Acts only when the key exists and the label set is owned by this collection. Each zone's
        ' label is replaced by a clone built from its own current label, so positions stay
        ' relative to that zone.
        If mEtiquettes.CleExiste(ID) Then
            EtiParent = CType(mEtiquettes(ID), IEtiquettes)
            If EtiParent.ParentObjet Is Me Then
                For Each iCouche In List
                    iCouche.mEtiquettes(ID) = EtiParent.CloneAvecPositionsRelative(iCouche.mEtiquettes(ID))
                Next

            End If
        End If
    End Sub

    Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements Divers.IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
        Dim EtiParent As IEtiquettes
        Dim iCouche As MyCarte
        ' Same ownership check as above. Here the existing zone labels are updated in place with
        ' every property except their text.
        If mEtiquettes.CleExiste(ID) Then
            EtiParent = CType(mEtiquettes(ID), IEtiquettes)
            If EtiParent.ParentObjet Is Me Then
                For Each iCouche In List
                    iCouche.mEtiquettes(ID).GetProprietesFromSansTexte( _
                      EtiParent)

                Next

            End If
        End If

    End Sub
#End Region


End Class
End Namespace
