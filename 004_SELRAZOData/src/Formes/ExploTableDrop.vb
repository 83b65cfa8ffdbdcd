' Shows two views side by side in one user control: a tree with the loaded databases (tables and
' views with their columns, keys, indexes, queries, default values and check constraints) plus a
' "Bureau" branch of configured libraries and the machine's drives, and a file list that fills
' when a node backed by a folder is selected. DeterminerCheminDossier turns a node's FullPath into
' a disk folder by testing prefixes, so the root texts created in the constructor must stay
' exactly as written. Init must run after construction, and TypeExplo must be set before it; Init
' appends icons to ImageList2 at fixed positions that later code reads by index. Node actions and
' file double-clicks go to the host as events, and ByRef events let the host supply the lists of
' open tables and their visibility used to mark table nodes. A FileSystemWatcher on the selected
' folder redraws the list when files change, and a timer slides the whole control in and out.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Selrazo.Windows.Forms.m_Explorateur
Imports System.ComponentModel
Imports Selrazo.Data.Database
Imports Selrazo.Data.Formes.Database
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations


Namespace Formes
Public Class ExploTableDrop
    Inherits System.Windows.Forms.UserControl
    Implements IDatabaseExplo

#Region " DECLARATIONS"
    ''' <summary>
    ''' Selects the layout Init builds: Complet keeps the database root, the library and drive
    ''' branches and both context menus; Librairies removes the database root and the drive branch,
    ''' leaving only the library list.
    ''' </summary>
    Public Enum ExploType As Integer
        Complet = 0
        Librairies = 1
    End Enum
    ''' <summary>
    ''' Read by mTimer_Tick on every tick to decide whether the control slides right
    ''' (Agrandissement) or left (Reduction).
    ''' </summary>
    Private Enum ModeDeroulant
        Reduction
        Agrandissement
    End Enum
    ''' <summary>
    ''' Drives the slide animation started by Reduit and Agrandit; each tick moves the control 20
    ''' pixels until mTimer_Tick stops it.
    ''' </summary>
    Private WithEvents mTimer As System.Windows.Forms.Timer
    Private mModeDeroulant As ModeDeroulant = ModeDeroulant.Reduction
    ''' <summary>
    ''' Watches only the folder selected last; GestionFSW replaces it on each selection and
    ''' FSW_ListeFichiers pauses it while the list is redrawn.
    ''' </summary>
    Private WithEvents FSW As FileSystemWatcher
    ''' <summary>
    ''' SousRepExiste is shared between SousRepVerif and addnode: SousRepVerif must be called on a
    ''' path just before addnode for that path, because addnode reads the flag to decide whether the
    ''' new node gets an expand placeholder.
    ''' </summary>
    Dim NodeExiste As Boolean, SousRepExiste As Boolean, ExtOk As Boolean
    Dim Numicone As Int32
    ''' <summary>
    ''' Cache of the filtered files of mRepEnCours; AfficherContenuDossier rebuilds it only when the
    ''' folder or the file count changes, and otherwise only re-sorts it.
    ''' </summary>
    Dim FIs2 As New MyFileInfoArray
    ''' <summary>
    ''' The folder FIs2 was built from; setting it to Nothing or "" (as Rafraichir and
    ''' FSW_ListeFichiers do) forces the next display to rebuild.
    ''' </summary>
    Dim mRepEnCours As String
    Dim mLNom() As String
    Dim mLTaille() As Int32
    Dim mLDate() As Date
    Dim mOrdre() As Int32
    ''' <summary>
    ''' First drive other than A:\ that holds a Windows folder; Init sets it and reads the
    ''' drive-branch icon from explorer.exe on that drive.
    ''' </summary>
    Dim mWindowsLecteur As String
    ''' <summary>
    ''' The semicolon list passed to Init; IsExtensionOK strips its asterisks and compares each
    ''' entry with a file extension.
    ''' </summary>
    Dim mFilterPattern As String
    ''' <summary>
    ''' Sort key and direction start at the enums' zero values and change only in
    ''' ListView1_ColumnClick; AfficherContenuDossier passes both to FIs2.Sort on every display.
    ''' </summary>
    Dim mTri As MyFileInfos.SortType = 0
    Dim mTriOrdre As MyFileInfos.SortOrdre = 0
    ''' <summary>
    ''' Width the slide-in runs to; Reduit overwrites it with the current width so Agrandit brings
    ''' the control back at the same size.
    ''' </summary>
    Dim mMaxWidth As Integer = 200
    ''' <summary>
    ''' HashIco maps an extension to its icon or bitmap (Nothing when the icon lookup failed), and
    ''' HashIconeIndex maps the same extension to its position in ImageList1; both are cleared
    ''' together with ImageList1 whenever the file list is rebuilt.
    ''' </summary>
    Dim HashIco As New Hashtable
    Dim HashIconeIndex As New Hashtable
    ''' <summary>
    ''' While True, onCheck and onUnCheck raise nothing; RefreshCarte sets it around its own changes
    ''' to node state.
    ''' </summary>
    Private LockEvent As Boolean = False
    Private mMenuTreeview As ContextMenuStrip
    Public Event Infolog(ByVal Message As String)
    Public Event AffichePanel(ByVal Index As Int16, ByVal Message As String)
    ''' <summary>
    ''' The *_DblClick events are raised by ListView1_DoubleClick with the folder path and the file
    ''' name; one event is raised per double-click, chosen by the file's extension.
    ''' </summary>
    Public Event IMG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event SCHEMA_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event CARTE_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIGTITRE_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event SELRAZO_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIGLGD_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event SQL_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MAT_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MMG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MSH_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIP_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIV_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIS_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event MIR_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event XLS_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event LOG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event RAPP_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event Autre_DblClick(ByVal Path As String, ByVal Fichier As String)

    ''' <summary>
    ''' Carries the old library name and the new one in upper case, raised after the configuration
    ''' has been updated and saved.
    ''' </summary>
    Public Event RenameLibrairie(ByVal OldName As String, ByVal NewName As String)

    Public Event GetIsDatabase(ByVal Name As String, ByRef IsDatabase As Boolean)
    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event OuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean)
    Public Event ActiveMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event OuvreMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event AjouteMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event CloseMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event ChangeTable(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event RenameTable(ByVal Sender As Object, ByVal oldPathSelrazo As String, ByVal NewPathSelrazo As String)
    Public Event Check(ByVal Sender As Object, ByVal PathSELRAZO As String)
    Public Event UnCheck(ByVal Sender As Object, ByVal PathSELRAZO As String)
    ''' <summary>
    ''' Request half of GetListePathSELRAZOToUpperOpened and GetListeIAVisible: the host's handler
    ''' fills the ByRef list, and when no handler is attached the caller gets an empty list.
    ''' </summary>
    Public Event EventGetListePathSELRAZOToUpperOpened(ByRef Liste As MyStringArray)
    Public Event EventGetListeIAVisible(ByRef Liste As Selrazo.Config.MyBooleanArray)


#End Region

#Region " INITIALISATIONS"



    Public Sub New()
        MyBase.new()

        Me.InitializeComponent()

        ' The timer stays off until Reduit or Agrandit starts it; the slide advances 20 pixels per
        ' tick, whatever the interval.
        mTimer = New System.Windows.Forms.Timer()
        mTimer.Interval = 1
        mTimer.Enabled = False

        ' These sixteen bitmaps take ImageList2 positions 0 to 15 in this order, and later code
        ' depends on it: library nodes use index 0 and the Bureau, library and root nodes use
        ' index 15, the "Dossier" bitmap.
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Database", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("DatabaseTable", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("PrimaryKey", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("ForeignKey", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 12, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("SQL", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("ValiderVert", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("DatabaseCarte", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("DatabaseVue", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("DatabaseCarteCheck", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("DatabaseCarteUnCheck", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Dossier", True, New RectangleF(0, 0, 16, 16)))

        ' Records 16, the number of fixed images, so Init can address the images it appends after
        ' them by offset.
        NImagesBases = ImageList2.Images.Count


        ' The texts "Bases de données", "Bureau", "Librairies" and "Poste de travail" appear in
        ' every FullPath test in the class; the Substring offsets 17, 18 and 24 are the lengths of
        ' "Bases de données\", "Bureau\Librairies\" and "Bureau\Poste de travail\".
        Dim Racine As MyTreeNode = New MyTreeNode("Bases de données", -1, MyTreeNode.DatabaseType.Racine, Declarations.DataBases, Me, Nothing)
        TreeView1.Nodes.Add(Racine)
        TreeView1.Nodes.Add("Bureau")
        TreeView1.Nodes(1).Nodes.Add("Librairies")
        TreeView1.Nodes(1).Nodes.Add("Poste de travail")
    End Sub

    Private mExploType As ExploType
#End Region

    ''' <summary>
    ''' Must be set before Init runs, because Init reads mExploType once to choose which branches to
    ''' keep.
    ''' </summary>
    Public Property TypeExplo As ExploType
        Get
            Return mExploType
        End Get
        Set(ByVal Value As ExploType)
            mExploType = Value
        End Set
    End Property

    Public Property Tree() As MyTreeViewDoubleBuffer Implements IDatabaseExplo.Tree
        Get
            Return TreeView1
        End Get
        Set(ByVal value As MyTreeViewDoubleBuffer)
            TreeView1 = value
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns the global Declarations.DataBases; the setter does not store Value
    ''' but attaches this control to it through Tree2 and re-runs Init_Explorateur with the default
    ''' filter. A Nothing value is ignored.
    ''' </summary>
    Public Property Databases() As MyDatabases Implements IDatabaseExplo.Databases
        Get
            Return Declarations.DataBases
        End Get
        Set(ByVal Value As MyDatabases)
            If Value IsNot Nothing Then
                Value.Tree2 = Me
                Init_Explorateur()
            End If
        End Set
    End Property

    Public Sub Init_Explorateur() Implements IDatabaseExplo.Init_Explorateur
        ' Default filter; entries written without an asterisk (".mgp", ".gpx", ".tcx") still
        ' match, because IsExtensionOK only strips asterisks before comparing.
        Init_Explorateur("*.xml;*.log;*.inx;*.sql;*.miv;*.mis;*.mir;*.mip;*.msh;*.selrazo;*.mmg;*.mat;*.msx;*.mic;*.rapp;*.xls;*.xlsx;*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.mdb;*.txt;*.dat;*.csv;*.shp;*.dbf;*.shx;*.mid;*.mif;.mgp;.gpx;.tcx")
    End Sub

    ''' <summary>
    ''' Rebuilds every database node under the root from scratch, in the order Databases.toArray
    ''' returns, and fills each one collapsed through RefreshBase.
    ''' </summary>
    Friend Sub RefreshBases() Implements IDatabaseExplo.RefreshBases
        TreeView1.Nodes(0).Nodes.Clear()
        If Databases IsNot Nothing Then
            Dim arr As ArrayList = Databases.toArray
            Dim DB As MyDatabase
            Dim Node As MyTreeNode
            For i As Int32 = 0 To arr.Count - 1
                DB = arr(i)
                Node = New MyTreeNode(DB.DatabaseName, DB.ID, MyTreeNode.DatabaseType.Database, DB, Me, TreeView1.Nodes(0))
                TreeView1.Nodes(0).Nodes.Add(Node)
                RefreshBase(Node, DB, False)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Asks the host for the upper-cased file paths of open tables; RefreshCarte and RefreshBase
    ''' compare each table's Fichier, upper-cased, against these entries.
    ''' </summary>
    Public Function GetListePathSELRAZOToUpperOpened() As MyStringArray Implements IDatabaseExplo.GetListePathSELRAZOToUpperOpened
        Dim Liste As New MyStringArray
        RaiseEvent EventGetListePathSELRAZOToUpperOpened(Liste)
        Return Liste
    End Function

    Public Function GetListeIAVisible() As MyBooleanArray Implements IDatabaseExplo.GetListeIAVisible
        Dim Liste As New MyBooleanArray
        RaiseEvent EventGetListeIAVisible(Liste)
        Return Liste
    End Function

    ''' <summary>
    ''' Entry point that walks the whole database root; the overload below recurses until it reaches
    ''' a "Tables" category node.
    ''' </summary>
    Public Sub RefreshCarte(ByVal ListeOpen As MyStringArray, ByVal ListeVisible As MyBooleanArray) Implements IDatabaseExplo.RefreshCarte
        RefreshCarte(TreeView1.Nodes(0), ListeOpen, ListeVisible)
    End Sub

    ''' <summary>
    ''' ListeOpen and ListeVisible are parallel: the table matched at ListeOpen(i) takes
    ''' ListeVisible(i) as its check. Recursion stops at RacineTables nodes, so views and table
    ''' sub-nodes are left alone. Example: ListeOpen = {"C:\A.SELRAZO"}, ListeVisible = {False}; a
    ''' table whose Fichier is "c:\a.selrazo" becomes open and unchecked, and every other table
    ''' becomes closed and unchecked.
    ''' </summary>
    Public Sub RefreshCarte(ByVal N As MyTreeNode, ByVal ListeOpen As MyStringArray, ByVal ListeVisible As MyBooleanArray) Implements IDatabaseExplo.RefreshCarte
        If N.TypeObjet = MyTreeNode.DatabaseType.RacineTables Then

            Dim node As MyTreeNode, T As MyDatabaseTable, isopen As Boolean
            For Each node In N.Nodes
                T = node.DB_Object
                isopen = False
                For i As Int32 = 0 To ListeOpen.Count - 1
                    If ListeOpen(i) = T.Table.Fichier.ToUpper Then
                        ' The lock makes any onCheck or onUnCheck call made while Checked is set
                        ' from the host's lists return without raising Check or UnCheck back to
                        ' the host.
                        LockEvent = True
                        node.IsOpen = True
                        node.Checked = ListeVisible(i)
                        node.SetImageIndex()
                        Invalidate(node.Bounds)
                        LockEvent = False
                        isopen = True
                        Exit For
                    End If
                Next
                ' Tables absent from the open list are reset to closed and unchecked, so a table
                ' the host has closed loses its mark on the next refresh.
                If Not isopen Then
                    LockEvent = True
                    node.IsOpen = False
                    node.Checked = False
                    node.SetImageIndex()
                    Invalidate(node.Bounds)
                    LockEvent = False
                End If
            Next

        Else
            For Each Child As MyTreeNode In N.Nodes
                RefreshCarte(Child, ListeOpen, ListeVisible)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds one database node: its text, then exactly two children, "Tables" at index 0 and
    ''' "Vues" at index 1. RefreshTable(DT) and RefreshVue(V) find tables and views through those
    ''' two indexes, so the order must not change. The open and visible lists are fetched once per
    ''' call and matched against each table.
    ''' </summary>
    Friend Sub RefreshBase(ByVal N As MyTreeNode, ByVal T As MyDatabase, ByVal IsExpand As Boolean) Implements IDatabaseExplo.RefreshBase
        N.Nodes.Clear()
        Dim ListeOpen As MyStringArray = GetListePathSELRAZOToUpperOpened()
        Dim ListeVisible As MyBooleanArray = GetListeIAVisible()
        Dim arr As ArrayList

        N.Text = T.DatabaseName

        Dim N_Tables As MyTreeNode = New MyTreeNode("Tables", -1, MyTreeNode.DatabaseType.RacineTables, T, Me, N)
        N.Nodes.Add(N_Tables)
        Dim N_Vues As MyTreeNode = New MyTreeNode("Vues", -1, MyTreeNode.DatabaseType.RacineVues, T, Me, N)
        N.Nodes.Add(N_Vues)

        arr = T.toArray
        Dim DT As MyDatabaseTable, NT As MyTreeNode
        For i As Int32 = 0 To arr.Count - 1
            DT = arr(i)
            NT = New MyTreeNode(DT.TableName, DT.ID, MyTreeNode.DatabaseType.Table, DT, Me, N_Tables)
            Dim ktab As Int32
            ' The first open-list entry matching the table's file marks the node open and takes
            ' its check from the parallel visibility list; Exit For ignores any later duplicate.
            For ktab = 0 To ListeOpen.Count - 1
                If ListeOpen(ktab) = DT.Table.Fichier.ToUpper Then
                    NT.IsOpen = True
                    NT.Checked = ListeVisible(ktab)
                    NT.SetImageIndex()
                    Exit For
                End If
            Next
            N_Tables.Nodes.Add(NT)
            RefreshTable(NT, DT)
        Next
        ' IsExpand is True only when one base is refreshed through RefreshBase(DB); full rebuilds
        ' leave both categories collapsed.
        If IsExpand Then N_Tables.Expand()

        arr = T.Vues.toArray
        Dim NV As MyTreeNode, DV As MyDatabaseVue
        For i As Int32 = 0 To arr.Count - 1
            DV = arr(i)
            NV = New MyTreeNode(DV.KeyName, DV.ID_OBJECT, MyTreeNode.DatabaseType.Vue, DV, Me, N_Vues)
            N_Vues.Nodes.Add(NV)
            RefreshVue(NV, DV)
        Next

        If IsExpand Then N_Vues.Expand()
    End Sub

    ''' <summary>
    ''' Resolves the name through the global collection first, then matches root children by ID, so
    ''' a name the collection does not know returns Nothing even if a node shows that text.
    ''' </summary>
    Public Function GetDBNode(ByVal Name As String) As MyTreeNode
        Dim DB As MyDatabase = Declarations.DataBases(Name)
        If DB IsNot Nothing Then
            Dim node As MyTreeNode
            For Each node In TreeView1.Nodes(0).Nodes
                If node.ID = DB.ID Then Return node
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds and expands each root child whose ID equals DB.ID; with no match nothing happens.
    ''' </summary>
    Public Sub RefreshBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.RefreshBase
        Dim node As MyTreeNode
        For Each node In TreeView1.Nodes(0).Nodes
            If node.ID = DB.ID Then
                RefreshBase(node, DB, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds a table node as seven category nodes in fixed order, then fills each category by
    ''' scanning the whole database-wide collection of that kind and keeping the items whose table
    ''' ID equals DT.ID. Category nodes carry ID -1 and no object.
    ''' </summary>
    Public Sub RefreshTable(ByVal N As MyTreeNode, ByVal DT As MyDatabaseTable) Implements IDatabaseExplo.RefreshTable

        N.Nodes.Clear()

        Dim N_TableColonnes As MyTreeNode = New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(N_TableColonnes)
        Dim N_TablePrimaryKey As MyTreeNode = New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, N)
        N.Nodes.Add(N_TablePrimaryKey)
        Dim N_TableIndex As MyTreeNode = New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, N)
        N.Nodes.Add(N_TableIndex)
        Dim N_TableForeignKey As MyTreeNode = New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, N)
        N.Nodes.Add(N_TableForeignKey)
        Dim N_TableConstrainte As MyTreeNode = New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, N)
        N.Nodes.Add(N_TableConstrainte)
        Dim N_TableDefault As MyTreeNode = New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, N)
        N.Nodes.Add(N_TableDefault)
        Dim N_TableRequete As MyTreeNode = New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, N)
        N.Nodes.Add(N_TableRequete)


        'Table Colonnes
        Dim ColumnsArray As ArrayList = DT.DataBase.Columns.toArray
        Dim N_Colonne As MyTreeNode, DBC As MyDatabaseColumn, var As MyVariable, ColName As String
        Dim ColType As MyTreeNode.DatabaseType
        For i As Integer = 0 To ColumnsArray.Count - 1
            DBC = ColumnsArray(i)
            ' Columns are matched to the table's variables by column name; a column without a
            ' matching variable gets no node. The type starts as character for C variables and
            ' numeric for all others, then a foreign-key match replaces it and a primary-key match
            ' replaces that, so a column in both keys shows as a primary key.
            If DBC.TableID = DT.ID Then
                var = DT.Table.mVariables.Variable(DBC.ColumnName)
                ColName = DBC.ColumnName
                If var IsNot Nothing Then
                    Select Case var.mType
                        Case MyVariable.TypeDeVariable.C
                            ColType = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else
                            ColType = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select
                    If DT.IsForeignKeyColumn(var.Nom) Then ColType = MyTreeNode.DatabaseType.ColumnForeignKey
                    If DT.IsPrimaryKeyColumn(var.Nom) Then ColType = MyTreeNode.DatabaseType.ColumnPrimaryKey
                    N_Colonne = New MyTreeNode(var.ToDatabaseString, DBC.ID, ColType, DBC, Me, N_TableColonnes)
                    N_TableColonnes.Nodes.Add(N_Colonne)
                End If
            End If
        Next

        Dim N_Primary As MyTreeNode, P As MyPrimaryKey
        For Each Key As DictionaryEntry In DT.DataBase.PrimaryKeys
            P = Key.Value
            If P.TableID = DT.ID Then
                ' Primary-key nodes take the table ID as their node ID, while the other kinds use
                ' the object's own ID_OBJECT.
                N_Primary = New MyTreeNode(P.KeyName, P.TableID, MyTreeNode.DatabaseType.PrimaryKey, P, Me, N_TablePrimaryKey)
                N_TablePrimaryKey.Nodes.Add(N_Primary)
            End If
        Next

        Dim IndexArray As ArrayList = DT.DataBase.Indexs.toArray
        Dim DBI As Selrazo.Data.Database.Index.MyDatabaseIndex, ni As MyTreeNode
        For i As Int32 = 0 To IndexArray.Count - 1
            DBI = IndexArray(i)
            If DBI.TABLE_ID = DT.ID Then
                ni = New MyTreeNode(DBI.KeyName, DBI.ID_OBJECT, MyTreeNode.DatabaseType.Index, DBI, Me, N_TableIndex)
                N_TableIndex.Nodes.Add(ni)
            End If
        Next

        Dim ArrayRequetes As ArrayList = DT.DataBase.Requetes.toArray
        Dim DBR As MyDatabaseRequete, nq As MyTreeNode
        For i As Int32 = 0 To ArrayRequetes.Count - 1
            DBR = ArrayRequetes(i)
            If DBR.TABLE_ID = DT.ID Then
                nq = New MyTreeNode(DBR.KeyName, DBR.ID_OBJECT, MyTreeNode.DatabaseType.Requete, DBR, Me, N_TableRequete)
                N_TableRequete.Nodes.Add(nq)
            End If
        Next

        Dim N_ForeignKey As MyTreeNode
        Dim ArrayFRK As ArrayList = DT.DataBase.ForeignKeys.toArray
        Dim FK As MyForeignKey
        For i As Int32 = 0 To ArrayFRK.Count - 1
            FK = ArrayFRK(i)
            If FK.TableID = DT.ID Then
                N_ForeignKey = New MyTreeNode(FK.KeyName, FK.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, FK, Me, N_TableForeignKey)
                N_TableForeignKey.Nodes.Add(N_ForeignKey)
            End If
        Next

        Dim ArrayDEF As ArrayList = DT.DataBase.DefaultValues.toArray
        Dim DEF As MyDefaultValue
        Dim N_DEF As MyTreeNode
        For i As Int32 = 0 To ArrayDEF.Count - 1
            DEF = ArrayDEF(i)
            If DEF.TableID = DT.ID Then
                N_DEF = New MyTreeNode(DEF.KeyName, DEF.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, DEF, Me, N_TableDefault)
                N_TableDefault.Nodes.Add(N_DEF)
            End If
        Next

        Dim ArrayCKT As ArrayList = DT.DataBase.CheckConstraints.toArray
        Dim ckt As MyCheckConstraint
        Dim N_ckt As MyTreeNode
        For i As Int32 = 0 To ArrayCKT.Count - 1
            ckt = ArrayCKT(i)
            If ckt.TableID = DT.ID Then
                N_ckt = New MyTreeNode(ckt.KeyName, ckt.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, ckt, Me, N_TableConstrainte)
                N_TableConstrainte.Nodes.Add(N_ckt)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finds the base node by database ID, then the table under its "Tables" child (index 0) by
    ''' table ID, and rebuilds that node with the same steps as the overload that takes a node; if
    ''' either lookup fails nothing changes. The two overloads build the same structure, so a change
    ''' to one belongs in both.
    ''' </summary>
    Friend Sub RefreshTable(ByVal DT As MyDatabaseTable) Implements IDatabaseExplo.RefreshTable

        For Each BNode As MyTreeNode In TreeView1.Nodes(0).Nodes
            If BNode.ID = DT.DataBase.ID Then
                For Each N As MyTreeNode In BNode.Nodes(0).Nodes
                    If N.ID = DT.ID Then
                        N.Nodes.Clear()

                        Dim N_TableColonnes As MyTreeNode = New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
                        N.Nodes.Add(N_TableColonnes)
                        Dim N_TablePrimaryKey As MyTreeNode = New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, N)
                        N.Nodes.Add(N_TablePrimaryKey)
                        Dim N_TableIndex As MyTreeNode = New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, N)
                        N.Nodes.Add(N_TableIndex)
                        Dim N_TableForeignKey As MyTreeNode = New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, N)
                        N.Nodes.Add(N_TableForeignKey)
                        Dim N_TableConstrainte As MyTreeNode = New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, N)
                        N.Nodes.Add(N_TableConstrainte)
                        Dim N_TableDefault As MyTreeNode = New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, N)
                        N.Nodes.Add(N_TableDefault)

                        Dim N_TableRequete As MyTreeNode = New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, N)
                        N.Nodes.Add(N_TableRequete)

                        'Table Colonnes
                        Dim ColumnsArray As ArrayList = DT.DataBase.Columns.toArray
                        Dim N_Colonne As MyTreeNode, DBC As MyDatabaseColumn, var As MyVariable, ColName As String
                        Dim ColType As MyTreeNode.DatabaseType
                        For i As Int32 = 0 To ColumnsArray.Count - 1
                            DBC = ColumnsArray(i)
                            If DBC.TableID = DT.ID Then
                                var = DT.Table.mVariables.Variable(DBC.ColumnName)
                                ColName = DBC.ColumnName
                                If var IsNot Nothing Then
                                    Select Case var.mType
                                        Case MyVariable.TypeDeVariable.C
                                            ColType = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            ColType = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select
                                    If DT.IsForeignKeyColumn(var.Nom) Then ColType = MyTreeNode.DatabaseType.ColumnForeignKey
                                    If DT.IsPrimaryKeyColumn(var.Nom) Then ColType = MyTreeNode.DatabaseType.ColumnPrimaryKey
                                    N_Colonne = New MyTreeNode(var.ToDatabaseString, DBC.ID, ColType, DBC, Me, N_TableColonnes)
                                    N_TableColonnes.Nodes.Add(N_Colonne)
                                End If
                            End If
                        Next

                        Dim P As MyPrimaryKey, N_Primary As MyTreeNode
                        For Each Key As DictionaryEntry In DT.DataBase.PrimaryKeys
                            P = Key.Value
                            If P.TableID = DT.ID Then
                                N_Primary = New MyTreeNode(P.KeyName, P.TableID, MyTreeNode.DatabaseType.PrimaryKey, P, Me, N_TablePrimaryKey)
                                N_TablePrimaryKey.Nodes.Add(N_Primary)
                            End If
                        Next

                        Dim IndexArray As ArrayList = DT.DataBase.Indexs.toArray
                        Dim DBI As Selrazo.Data.Database.Index.MyDatabaseIndex, ni As MyTreeNode
                        For i As Int32 = 0 To IndexArray.Count - 1
                            DBI = IndexArray(i)
                            If DBI.TABLE_ID = DT.ID Then
                                ni = New MyTreeNode(DBI.KeyName, DBI.ID_OBJECT, MyTreeNode.DatabaseType.Index, DBI, Me, N_TableIndex)
                                N_TableIndex.Nodes.Add(ni)
                            End If
                        Next

                        Dim ArrayRequetes As ArrayList = DT.DataBase.Requetes.toArray
                        Dim DBR As MyDatabaseRequete, nq As MyTreeNode
                        For i As Int32 = 0 To ArrayRequetes.Count - 1
                            DBR = ArrayRequetes(i)
                            If DBR.TABLE_ID = DT.ID Then
                                nq = New MyTreeNode(DBR.KeyName, DBR.ID_OBJECT, MyTreeNode.DatabaseType.Requete, DBR, Me, N_TableRequete)
                                N_TableRequete.Nodes.Add(nq)
                            End If
                        Next

                        Dim N_ForeignKey As MyTreeNode
                        Dim ArrayFRK As ArrayList = DT.DataBase.ForeignKeys.toArray
                        For i As Int32 = 0 To ArrayFRK.Count - 1
                            Dim FK As MyForeignKey
                            FK = ArrayFRK(i)
                            If FK.TableID = DT.ID Then
                                N_ForeignKey = New MyTreeNode(FK.KeyName, FK.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, FK, Me, N_TableForeignKey)
                                N_TableForeignKey.Nodes.Add(N_ForeignKey)
                            End If
                        Next

                        Dim ArrayDEF As ArrayList = DT.DataBase.DefaultValues.toArray
                        Dim DEF As MyDefaultValue
                        Dim N_DEF As MyTreeNode
                        For i As Int32 = 0 To ArrayDEF.Count - 1
                            DEF = ArrayDEF(i)
                            If DEF.TableID = DT.ID Then
                                N_DEF = New MyTreeNode(DEF.KeyName, DEF.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, DEF, Me, N_TableDefault)
                                N_TableDefault.Nodes.Add(N_DEF)
                            End If
                        Next

                        Dim ArrayCKT As ArrayList = DT.DataBase.CheckConstraints.toArray
                        Dim ckt As MyCheckConstraint
                        Dim N_ckt As MyTreeNode
                        For i As Int32 = 0 To ArrayCKT.Count - 1
                            ckt = ArrayCKT(i)
                            If ckt.TableID = DT.ID Then
                                N_ckt = New MyTreeNode(ckt.KeyName, ckt.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, ckt, Me, N_TableConstrainte)
                                N_TableConstrainte.Nodes.Add(N_ckt)
                            End If
                        Next

                    End If
                Next
            End If

        Next


    End Sub

    ''' <summary>
    ''' Views get only a "Colonnes" category; columns are matched by VueID and looked up in the
    ''' view's own Variables, and only the character/numeric split is shown, with no key types.
    ''' </summary>
    Friend Sub RefreshVue(ByVal N As MyTreeNode, ByVal V As MyDatabaseVue) Implements IDatabaseExplo.RefreshVue

        N.Nodes.Clear()
        Dim N_TableColonnes As MyTreeNode = New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(N_TableColonnes)

        'Table Colonnes
        Dim ColumnsArray As ArrayList = V.DataBase.Columns.toArray
        Dim N_Colonne As MyTreeNode, DBC As MyDatabaseColumn, var As MyVariable, ColName As String
        Dim ColType As MyTreeNode.DatabaseType
        For i As Integer = 0 To ColumnsArray.Count - 1
            DBC = ColumnsArray(i)
            If DBC.VueID = V.ID_OBJECT Then
                var = V.Variables.Variable(DBC.ColumnName)
                ColName = DBC.ColumnName
                If var IsNot Nothing Then
                    Select Case var.mType
                        Case MyVariable.TypeDeVariable.C
                            ColType = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else
                            ColType = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select
                    N_Colonne = New MyTreeNode(var.ToDatabaseString, DBC.ID, ColType, DBC, Me, N_TableColonnes)
                    N_TableColonnes.Nodes.Add(N_Colonne)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the base by ID and the view under its "Vues" child (index 1) by ID_OBJECT, then
    ''' rebuilds it like the overload above.
    ''' </summary>
    Friend Sub RefreshVue(ByVal V As MyDatabaseVue) Implements IDatabaseExplo.RefreshVue

        For Each BNode As MyTreeNode In TreeView1.Nodes(0).Nodes
            If BNode.ID = V.DataBase.ID Then
                For Each N As MyTreeNode In BNode.Nodes(1).Nodes
                    If N.ID = V.ID_OBJECT Then
                        N.Nodes.Clear()

                        Dim N_TableColonnes As MyTreeNode = New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
                        N.Nodes.Add(N_TableColonnes)

                        'Table Colonnes
                        Dim ColumnsArray As ArrayList = V.DataBase.Columns.toArray
                        Dim N_Colonne As MyTreeNode, DBC As MyDatabaseColumn, var As MyVariable, ColName As String
                        Dim ColType As MyTreeNode.DatabaseType
                        For i As Integer = 0 To ColumnsArray.Count - 1
                            DBC = ColumnsArray(i)
                            If DBC.VueID = V.ID_OBJECT Then
                                var = V.Variables.Variable(DBC.ColumnName)
                                ColName = DBC.ColumnName
                                If var IsNot Nothing Then
                                    Select Case var.mType
                                        Case MyVariable.TypeDeVariable.C
                                            ColType = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            ColType = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select
                                    N_Colonne = New MyTreeNode(var.ToDatabaseString, DBC.ID, ColType, DBC, Me, N_TableColonnes)
                                    N_TableColonnes.Nodes.Add(N_Colonne)
                                End If
                            End If
                        Next
                    End If
                Next
            End If

        Next


    End Sub

    ''' <summary>
    ''' The on* methods are how nodes report actions through the interface; each raises the matching
    ''' event, passing this control as sender where the event has one.
    ''' </summary>
    Public Sub onOuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean) Implements IDatabaseExplo.onOuvreDonnees
        RaiseEvent OuvreDonnees(DT, IsTemporaire)
    End Sub


    Public Sub onOuvreMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onOuvreMSH
        RaiseEvent OuvreMSH(Me, PathMSH)
    End Sub
    Public Sub onAjouteMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onAjouteMSH
        RaiseEvent AjouteMSH(Me, PathMSH)
    End Sub
    Public Sub onActiveMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onActiveMSH
        RaiseEvent ActiveMSH(Me, PathMSH)
    End Sub
    Public Sub onCloseMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onCloseMSH
        RaiseEvent CloseMSH(Me, PathMSH)
    End Sub
    Public Sub onChangeTable(ByVal PathMSH As String) Implements IDatabaseExplo.onChangeTable
        RaiseEvent ChangeTable(Me, PathMSH)
    End Sub
    Public Sub onRenameTable(ByVal oldPathMSH As String, ByVal NewPathMSH As String) Implements IDatabaseExplo.onRenameTable
        RaiseEvent RenameTable(Me, oldPathMSH, NewPathMSH)
    End Sub
    ''' <summary>
    ''' Returns silently while LockEvent is set, so check changes made inside RefreshCarte's locked
    ''' sections are not reported to the host.
    ''' </summary>
    Public Sub onCheck(ByVal PathSELRAZO As String) Implements IDatabaseExplo.onCheck
        If LockEvent Then Exit Sub
        RaiseEvent Check(Me, PathSELRAZO)
    End Sub
    Public Sub onUnCheck(ByVal PathSELRAZO As String) Implements IDatabaseExplo.onUnCheck
        If LockEvent Then Exit Sub
        RaiseEvent UnCheck(Me, PathSELRAZO)
    End Sub

    ''' <summary>
    ''' Appends a node for the new base at the end of the root and fills it collapsed; it does not
    ''' look for an existing node with the same ID.
    ''' </summary>
    Public Sub AddBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.AddBase

        Dim Node As MyTreeNode = New MyTreeNode(DB.DatabaseName, DB.ID, MyTreeNode.DatabaseType.Database, DB, Me, TreeView1.Nodes(0))
        TreeView1.Nodes(0).Nodes.Add(Node)
        RefreshBase(Node, DB, False)

    End Sub
    ''' <summary>
    ''' Returns right after Remove because changing Nodes inside For Each would break the
    ''' enumeration; only the first node with the ID is removed.
    ''' </summary>
    Public Sub RemoveBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.RemoveBase

        For Each Node As MyTreeNode In TreeView1.Nodes(0).Nodes
            If Node.ID = DB.ID Then
                TreeView1.Nodes(0).Nodes.Remove(Node)
                Return
            End If
        Next

    End Sub

    Public Function GetIL16() As ImageList
        Return IL16
    End Function
    Public Function GetImageListTree() As ImageList
        Return ImageList1
    End Function

#Region "OK"


    ''' <summary>
    ''' Builds the file-list context menu when the control loads.
    ''' </summary>
    Private Sub Explo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DefineMenu()
    End Sub


    ''' <summary>
    ''' When called from another thread, Init is queued on the UI thread through BeginInvoke, so
    ''' this returns before the tree is built.
    ''' </summary>
    Public Sub Init_Explorateur(ByVal Filter As String)
        If Not InvokeRequired Then
            Init(Filter)
        Else
            Dim d As MyInitSub = New MyInitSub(AddressOf Init)
            Me.BeginInvoke(d, Filter)
        End If
    End Sub

    Private Delegate Sub MyInitSub(ByVal Filter As String)

    ''' <summary>
    ''' Builds the layout chosen by TypeExplo. mFilterPattern is stored before the CONFIG check, so
    ''' the filter is kept even when the early exit skips everything else. Images appended here
    ''' follow the sixteen fixed ones in a set order that the ImageIndex values below rely on.
    ''' </summary>
    Public Sub Init(ByVal Filter As String)

        mFilterPattern = Filter

        If Selrazo.Config.Déclarations.CONFIG Is Nothing Then Exit Sub

        Dim disque As String
        ' Takes the first drive other than A:\ that has a Windows folder; if none does,
        ' mWindowsLecteur stays Nothing.
        For Each disque In System.Environment.GetLogicalDrives()
            If disque <> "A:\" Then
                If System.IO.Directory.Exists(disque & "Windows") Then
                    mWindowsLecteur = disque
                    Exit For
                End If
            End If
        Next

        'Bases de donnees
        If mExploType = ExploType.Complet Then
            ' The Complet layout appends six images: index 16 is the Bureau.scf icon, 17 the
            ' personal folder icon, 18 to 20 come from IL16, and 21 is the explorer.exe icon used
            ' for the drive branch as 5 + NImagesBases. Each shell icon falls back to IL16 image
            ' 18 on error, so the positions never shift.
            Try
                ImageList2.Images.Add(GetIcon(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
            End Try


            Try
                ImageList2.Images.Add(GetIcon(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)))
            Catch ex As Exception
                ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
            End Try

            ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(27)))
            ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(12)))
            ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(30)))

            'poste de travail
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur & "Windows\explorer.exe"))
            Catch ex As Exception
                ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
            End Try

            ' After the base nodes are built, Bureau and its library child take folder index 15
            ' and the drive branch takes index 21; both branches are cleared before being listed
            ' again, so a repeated Init does not duplicate their children.
            Dim racine As MyTreeNode = TreeView1.Nodes(0)
            RefreshBases()
            racine.Expand()
            TreeView1.Nodes(1).ImageIndex = 15
            TreeView1.Nodes(1).Nodes(0).Nodes.Clear()
            TreeView1.Nodes(1).Nodes(0).ImageIndex = 15
            TreeView1.Nodes(1).Nodes(1).Nodes.Clear()
            TreeView1.Nodes(1).Nodes(1).ImageIndex = 5 + NImagesBases
            RefreshLibrairies()
            AjoutLecteurs()

            'ListView1
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, System.Windows.Forms.HorizontalAlignment.Left)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, System.Windows.Forms.HorizontalAlignment.Right)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, System.Windows.Forms.HorizontalAlignment.Left)

            ' The drive branch is expanded, then selecting the first library fires AfterSelect,
            ' which lists its folders and files and starts the watcher; the Try covers an empty
            ' library list.
            TreeView1.Nodes(1).Nodes(1).Expand()
            Try
                TreeView1.SelectedNode = TreeView1.Nodes(1).Nodes(0).Nodes(0)
            Catch ex As Exception

            End Try
        ElseIf mExploType = ExploType.Librairies Then
            ' Dropping the database root makes "Bureau" node 0, so GetIndexBureau returns 0 from
            ' here on; the text check skips the removal when the root is already gone.
            If TreeView1.Nodes(0).Text = "Bases de données" Then
                TreeView1.Nodes.RemoveAt(0)
            End If

            ' This layout appends three images: 16 for the Bureau.scf icon, 17 from IL16 and 18
            ' for explorer.exe; no index set in this branch points at them.
            Try
                ImageList2.Images.Add(GetIcon(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
            End Try

            ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(27)))

            'poste de travail
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur & "Windows\explorer.exe"))
            Catch ex As Exception
                ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
            End Try

            TreeView1.Nodes(0).ImageIndex = 15
            TreeView1.Nodes(0).Nodes(0).Nodes.Clear()
            TreeView1.Nodes(0).Nodes(0).ImageIndex = 15
            TreeView1.Nodes(0).Nodes(0).Text = "Librairies"
            ' The drive branch, child 1 of Bureau, is removed, leaving the libraries as the only
            ' browsable source.
            TreeView1.Nodes(0).Nodes(1).Remove()
            RefreshLibrairies()

            'ListView1

            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, System.Windows.Forms.HorizontalAlignment.Left)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, System.Windows.Forms.HorizontalAlignment.Right)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, System.Windows.Forms.HorizontalAlignment.Left)
            TreeView1.Nodes(0).Expand()
            TreeView1.Nodes(0).Nodes(0).Expand()
        End If

    End Sub

    Public Sub Explorateur_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Splitter1.Invalidate()
    End Sub

    ''' <summary>
    ''' The splitter's orientation after the drag sets the layout: Haut shows the file list below a
    ''' top-docked tree; any other value hides the list and lets the tree fill the control.
    ''' </summary>
    Private Sub Splitter1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter1.MouseUp
        If Splitter1.Orientation = MySplitterHorizontal.Oriente.Haut Then
            ListView1.Visible = True

            TreeView1.Dock = DockStyle.Top
            ListView1.Dock = DockStyle.Fill
            Splitter1.Dock = DockStyle.Top
        Else
            ListView1.Visible = False
            TreeView1.Dock = DockStyle.Fill
            Splitter1.Dock = DockStyle.Bottom
        End If
        TreeView1.Invalidate()
        Splitter1.Invalidate()

    End Sub

    ''' <summary>
    ''' Adds one node per logical drive that exists, named without its trailing backslash: "C:\"
    ''' becomes "C:", and DeterminerCheminDossier adds the backslash back after stripping the
    ''' 24-character prefix.
    ''' </summary>
    Private Sub AjoutLecteurs()
        Dim disque As String
        For Each disque In System.Environment.GetLogicalDrives()
            If System.IO.Directory.Exists(disque) Then
                SousRepVerif(disque)
                addnode(disque.TrimEnd(New Char() {"\"c}), TreeView1.Nodes(GetIndexBureau).Nodes(1), disque)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the library branch from the configured name/path pairs, checking each
    ''' path for subfolders first so that addnode can give the node an expand placeholder.
    ''' </summary>
    Public Sub RefreshLibrairies()
        TreeView1.Nodes(GetIndexBureau).Nodes(0).Nodes.Clear()
        For Each [lib] As KeyValuePair(Of String, String) In Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs
            SousRepVerif([lib].Value)
            addnode([lib].Key, TreeView1.Nodes(GetIndexBureau).Nodes(0), [lib].Value)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first child whose FullPath ends with Text, ignoring case, or Nothing.
    ''' </summary>
    Public Function NodeExist(ByVal N As TreeNode, ByVal Text As String) As TreeNode
        For Each sousnode As TreeNode In N.Nodes
            If sousnode.FullPath.ToUpper.EndsWith(Text.ToUpper) Then
                Return sousnode
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' The library branch is rebuilt from the configuration only when no node matches Nom.
    ''' </summary>
    Public Sub AddLib(ByVal Chemin As String, ByVal Nom As String)
        Dim N As TreeNode = NodeExist(TreeView1.Nodes(GetIndexBureau()).Nodes(0), Nom)
        If N Is Nothing Then
            RefreshLibrairies()

        End If
    End Sub
    ''' <summary>
    ''' Removes the first library node whose text equals Nom ignoring case, then rebuilds the branch
    ''' from the configuration, so the node comes back if the configuration still lists it.
    ''' </summary>
    Public Sub DelLib(ByVal Nom As String)
        Dim N As TreeNode
        For Each N In TreeView1.Nodes(GetIndexBureau()).Nodes(0).Nodes
            If N.Text.ToUpper = Nom.ToUpper Then
                N.Remove()
                RefreshLibrairies()
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns 1 while the database root is first (Complet layout) and 0 once Init has removed it
    ''' (Librairies layout).
    ''' </summary>
    Public Function GetIndexBureau() As Int32
        If TreeView1.Nodes(0).Text = "Bases de données" Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The node still shows its old text here, so the name cut from FullPath after the 18-character
    ''' "Bureau\Librairies\" prefix is the old library name and e.Label the new one. A Nothing label
    ''' (edit cancelled by the user) compares equal to "" in VB and is cancelled. A new name must
    ''' pass IsValidNomVariableMMT and a confirmation; it is stored upper-cased and saved, the event
    ''' is raised, and the branch is rebuilt.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit


        If IsLibrairieNode(e.Node) Then
            Dim node As TreeNode = e.Node
            Dim NomLib As String = node.FullPath.Substring(18)
            If e.Label <> "" Then
                If IsValidNomVariableMMT(e.Label) Then
                    If LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Controls.7", "NEW", e.Label.ToUpper), "LIB", NomLib) = System.Windows.Forms.DialogResult.OK Then
                        Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.Rename(NomLib, e.Label.ToUpper)
                        Selrazo.Config.Configuration.MyCONFIG.Save()
                        RaiseEvent RenameLibrairie(NomLib, e.Label.ToUpper)
                        RefreshLibrairies()
                    Else
                        e.CancelEdit = True
                    End If
                Else
                    LANGMESSAGES.GetAvertissement("Controls.6", "LIB", e.Label.ToUpper)
                    e.CancelEdit = True
                End If
            Else
                e.CancelEdit = True
            End If
        ElseIf IsBDDNode(e.Node) Then
            ' Database nodes hand the new label and the event args to MyTreeNode.Rename.
            Dim N As MyTreeNode = e.Node
            If e.Label <> "" Then
                N.Rename(e.Label, e)
            Else
                e.CancelEdit = True
            End If
        Else
            e.CancelEdit = True
        End If


    End Sub

    ''' <summary>
    ''' Editing may start only on nodes IsLibrairieNode accepts, that is direct children of the
    ''' library branch naming a configured library; every other node is cancelled here, before
    ''' AfterLabelEdit can run.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If Not IsLibrairieNode(e.Node) Then
            e.CancelEdit = True
        Else
            If IsBDDNode(e.Node) Then

                Dim N As MyTreeNode = e.Node
                N.SetLabelEdit(e)

            End If
        End If

    End Sub

    ''' <summary>
    ''' The tree's own ValidateLabelEdit event refuses blank or whitespace-only labels.
    ''' </summary>
    Private Sub TreeView1_ValidateLabelEdit(ByVal sender As Object, ByVal e As Selrazo.Windows.Forms.ValidateLabelEditEventArgs) Handles TreeView1.ValidateLabelEdit
        If e.Label.Trim = "" Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Only nodes under the drive branch, the library branch or the database root list anything.
    ''' The ListView is cleared before the path check, so a node with no folder, such as the
    ''' database root or a table sub-node, leaves an empty list. A non-empty path then drives three
    ''' steps: subfolders are added under the node, files are shown, and the watcher moves to that
    ''' folder. Each DeterminerCheminDossier call raises AffichePanel again.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Not TreeView1.SelectedNode Is Nothing AndAlso TreeView1.SelectedNode.FullPath <> Nothing AndAlso _
            (TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Poste de travail\") Or _
             TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Librairies\") Or _
             TreeView1.SelectedNode.FullPath.StartsWith("Bases de données")) Then

            Dim C As String = DeterminerCheminDossier(e.Node)

            ListView1.Items.Clear()
            If C = "" Then Exit Sub
            TreeView1.SelectedImageIndex = e.Node.ImageIndex
            ListeRep(e.Node, DeterminerCheminDossier(e.Node))
            AfficherContenuDossier(DeterminerCheminDossier(e.Node))
            GestionFSW(DeterminerCheminDossier(e.Node))
        End If
    End Sub

    ''' <summary>
    ''' Mouse clicks on the expand glyph of database nodes are cancelled; Expand from code and
    ''' keyboard expansion still work, since only TreeViewAction.ByMouse is tested. The collapse
    ''' handler below applies the same rule.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If TypeOf e.Node Is MyTreeNode AndAlso e.Action = TreeViewAction.ByMouse Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If TypeOf e.Node Is MyTreeNode AndAlso e.Action = TreeViewAction.ByMouse Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' A double-click on a database node is handed to the node, and the node's bounds are repainted
    ''' afterwards so its new image or state is drawn.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MyDoubleClick
        If TreeView1.SelectedNode IsNot Nothing AndAlso TypeOf TreeView1.SelectedNode Is MyTreeNode Then
            DirectCast(TreeView1.SelectedNode, MyTreeNode).onDoubleClick(False)
            Me.Invalidate(TreeView1.SelectedNode.Bounds)

        End If
    End Sub



    ''' <summary>
    ''' A single left click inside the 16 × 16 pixel square at the top-left of an open table node's
    ''' bounds acts like a double-click: a click 10 px right and 5 px below the bounds origin
    ''' qualifies, one 20 px right does not. Closed tables ignore the click.
    ''' </summary>
    Private Sub TreeNode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim node As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
        If Not node Is Nothing AndAlso TypeOf node Is MyTreeNode Then
            Dim N As MyTreeNode = CType(node, MyTreeNode)
            If N.TypeObjet = MyTreeNode.DatabaseType.Table AndAlso e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then
                If e.X - N.Bounds.X < 16 And e.Y - N.Bounds.Y < 16 Then
                    If N.IsOpen Then
                        N.onDoubleClick(False)
                        Me.TreeView1.Invalidate(N.Bounds)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Expanding a node backed by a folder lists its subfolders, which also removes the placeholder
    ''' that made it expandable; errors are swallowed and leave the node as it was.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Try
            Dim P As String = DeterminerCheminDossier(e.Node)
            If P <> "" Then
                ListeRep(e.Node, P)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only for a direct child of "Bureau\Librairies" whose text is a configured library name:
    ''' "Bureau\Librairies\GEO" gives "GEO", which is then checked, while
    ''' "Bureau\Librairies\GEO\Cartes" still contains a backslash after the prefix and returns
    ''' False.
    ''' </summary>
    Function IsLibrairieNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bureau\Librairies\") Then
            Dim LibName As String = N.FullPath.Substring(18)
            If LibName.IndexOf("\") = -1 Then
                Return Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(LibName)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Every node strictly below the database root counts, including category and column nodes; the
    ''' root itself does not, because of the trailing backslash.
    ''' </summary>
    Function IsBDDNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bases de données\") Then Return True
        Return False
    End Function


    ''' <summary>
    ''' Maps a node's FullPath to a disk folder and shows it through AffichePanel (panel 0 gets the
    ''' path, panel 1 is cleared); "" means the node has no folder. Library and drive paths end with
    ''' a backslash, which callers need because they append file names directly.
    ''' </summary>
    Private Function DeterminerCheminDossier(ByVal Parent As TreeNode) As String
        Dim S As String
        ' "Bureau\Mes documents" is 20 characters long, so the rest of the path is appended to the
        ' documents folder: "Bureau\Mes documents\Cartes" gives the documents folder plus
        ' "\Cartes", with no trailing backslash.
        If Parent.FullPath.StartsWith("Bureau\Mes documents") Then
            S = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & Parent.FullPath.Substring(20)

        ElseIf Parent.FullPath.StartsWith("Bases de données") Then
            ' Only a direct child of the database root maps to a folder: "Bases de données\Ventes"
            ' gives the Path of the base named "Ventes" plus a backslash; anything deeper, or a
            ' name the collection does not know, gives "".
            If Parent.FullPath = "Bases de données" Then
                S = ""
            Else
                Dim DBName As String = Parent.FullPath.Substring(17)
                If DBName.IndexOf("\") > -1 Then
                    'Sous rep
                    S = ""
                Else
                    Dim D As MyDatabase = Declarations.DataBases(DBName)
                    If D IsNot Nothing Then
                        'c'est une database valide
                        S = D.Path & "\"
                    Else
                        'c'est un sous rep d'une database
                        S = ""
                    End If
                End If
            End If

        ElseIf Parent.FullPath.StartsWith("Bureau\Librairies") Then

            If Parent.FullPath = "Bureau\Librairies" Then
                S = ""
            Else
                ' The first segment is the library name and the rest is a subfolder inside it:
                ' "Bureau\Librairies\GEO\Cartes" gives the path of GEO followed by "\Cartes\".
                Dim LIBNAME As String = Parent.FullPath.Substring(18)
                If LIBNAME.IndexOf("\") > -1 Then
                    S = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item(LIBNAME.Substring(0, LIBNAME.IndexOf("\"))) & LIBNAME.Substring(LIBNAME.IndexOf("\")) & "\"
                Else
                    S = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item(LIBNAME) & "\"
                End If
            End If

        ElseIf Parent.FullPath.StartsWith("Bureau\Classes") Then
            S = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Graphiques") Then
            S = ""
        Else
            ' A drive-branch node's folder is its path after the 24-character prefix:
            ' "Bureau\Poste de travail\C:\Data" gives "C:\Data\", and the drive node "Bureau\Poste
            ' de travail\C:" gives "C:\".
            If Parent.FullPath = "Bureau\Poste de travail" Then
                S = ""
            Else
                If Parent.FullPath.StartsWith("Bureau\Poste de travail\") Then
                    S = Parent.FullPath.Substring(24) & "\"
                Else
                    ' Any other node maps to the desktop folder plus its path after the 6
                    ' characters of "Bureau": "Bureau\X" gives the desktop folder plus "\X".
                    S = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & Parent.FullPath.Substring(6)
                End If
            End If
        End If

        RaiseEvent AffichePanel(0, S)
        RaiseEvent AffichePanel(1, "")

        Return S

    End Function

    ''' <summary>
    ''' Adds a node for each subfolder of Chemin that is not already present, then removes the
    ''' placeholder if it is the first child. Any error, such as an unreadable folder or a parent
    ''' with no children left, is swallowed; in the unreadable case the placeholder stays.
    ''' </summary>
    Private Sub ListeRep(ByVal parent As TreeNode, ByVal Chemin As String)
        Dim Rep As New System.IO.DirectoryInfo(Chemin)
        Try
            For Each UnRepertoire As String In System.IO.Directory.GetDirectories(Chemin)
                Rep = New System.IO.DirectoryInfo(UnRepertoire)
                ' The attribute text must be exactly "Directory", so a folder that also has
                ' another flag, such as a hidden one ("Hidden, Directory"), is skipped.
                If Rep.Attributes.ToString = System.IO.FileAttributes.Directory.ToString Then
                    Dim name As String = UnRepertoire.Substring(UnRepertoire.LastIndexOf("\") + 1)
                    SousRepVerif(UnRepertoire)
                    If Not AlReadyAdd(parent, name) Then addnode(name, parent, UnRepertoire)
                End If
            Next

            If parent.Nodes(0).Text = "TmpNodeCrééParLeTreeView" Then
                parent.Nodes(0).Remove()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A child counts as present when its text ends with the given name, ignoring case.
    ''' </summary>
    Private Function AlReadyAdd(ByVal Parent As TreeNode, ByVal Chemin As String) As Boolean
        For Each child As TreeNode In Parent.Nodes
            If child.Text.ToUpper.EndsWith(Chemin.ToUpper) Then Return True
        Next
        Return False
    End Function


    ''' <summary>
    ''' Sets SousRepExiste to whether Chemin has at least one existing subfolder. "A:\" and "E:\"
    ''' are not probed and always count as having subfolders; a folder that cannot be read leaves
    ''' the flag False.
    ''' </summary>
    Private Sub SousRepVerif(ByVal Chemin As String)
        Try
            SousRepExiste = False
            If Chemin = "A:\" Or Chemin = "E:\" Then
                SousRepExiste = True
                Exit Sub
            End If
            Try
                For Each UnRepertoire As String In System.IO.Directory.GetDirectories(Chemin)
                    If System.IO.Directory.Exists(UnRepertoire) Then
                        SousRepExiste = True
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a node named nom under parent, then sets its icon and placeholder using SousRepExiste
    ''' from the SousRepVerif call just before. A library whose name is also an existing database
    ''' stays as a bare node with no icon or placeholder. Other library nodes use ImageList2 index
    ''' 0; folder nodes get their own shell icon appended to ImageList2 (IL16 image 18 on error), so
    ''' ImageList2 grows by one image for each folder node added.
    ''' </summary>
    Private Sub addnode(ByVal nom As String, ByVal parent As TreeNode, ByVal Chemin As String)
        Try
            Dim nodemp As TreeNode = parent.Nodes.Add(nom)
            Dim IsLibrairie As Boolean = False

            Dim IsLib As Boolean = False
            If IsLibrairieNode(nodemp) Then
                IsLib = True
                If Declarations.DataBases.DatabaseExiste(nom) Then
                    IsLibrairie = True
                End If
            End If

            If IsLibrairie Then Exit Sub
            If IsLib Then
                nodemp.ImageIndex = 0
                ' The placeholder child makes the tree draw an expand glyph; ListeRep removes it
                ' when the real subfolders are listed.
                If SousRepExiste Then nodemp.Nodes.Add("TmpNodeCrééParLeTreeView")
            Else
                If System.IO.Directory.Exists(Chemin) Then

                    Try

                        Try
                            ImageList2.Images.Add(GetIcon(Chemin))
                        Catch ex As Exception
                            ImageList2.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
                        End Try

                        nodemp.ImageIndex = ImageList2.Images.Count - 1
                    Catch ex As Exception

                    End Try

                End If
                If SousRepExiste Then nodemp.Nodes.Add("TmpNodeCrééParLeTreeView")
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "....ListView"

    ''' <summary>
    ''' Clearing mRepEnCours forces AfficherContenuDossier to rebuild the cache and icons instead of
    ''' only re-sorting.
    ''' </summary>
    Public Sub Rafraichir(ByVal Chemin As String)

        mRepEnCours = Nothing
        AfficherContenuDossier(Chemin)
    End Sub


    ''' <summary>
    ''' Chemin must end with a backslash because file names are appended to it for the icon lookup.
    ''' If the folder cannot be read, the cache is emptied and the ListView is left as it was.
    ''' </summary>
    Private Sub AfficherContenuDossier(ByVal Chemin As String)

        If Chemin = "" Then Exit Sub

        Dim FilesAT() As System.IO.FileInfo
        Dim Dossier As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Chemin)

        Try
            FilesAT = Dossier.GetFiles
        Catch ex As Exception
            FIs2.Clear()

            Exit Sub
        End Try

        ' Rebuilds when the folder changes or when the folder's total file count differs from the
        ' cached count of filtered files. A folder with 5 files of which 3 pass the filter gives 5
        ' ≠ 3 and rebuilds on every call; one where all pass is only re-sorted, so a rename that
        ' keeps the count is shown only once mRepEnCours is cleared.
        If Chemin <> mRepEnCours Or FilesAT.Length <> FIs2.Count Then
            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()

            FIs2.Clear()
            mRepEnCours = Chemin
            If FilesAT.Length = 0 Then
                FIs2.Clear()
                Exit Sub
            End If


            ' i counts the images added to ImageList1, so the value stored in HashIconeIndex is
            ' the image's position there; it advances once for each new extension, failed lookups
            ' included.
            Dim i As Int32 = 0
            For Each fi As System.IO.FileInfo In FilesAT
                ' One image is made per extension, from the first file with that extension:
                ' extensions known to IsMisBmpExtensionOK use a symbol bitmap, the others the
                ' shell icon of that file.
                If IsExtensionOK(fi.Extension) Then
                    Dim myfi As New Selrazo.Windows.Forms.MyFileInfo(fi)

                    If Not HashIco.ContainsKey(fi.Extension) Then
                        If IsMisBmpExtensionOK(fi.Extension) Then
                            'Un fichier ressource
                            Dim bmp As Bitmap = GetBitmapExtension(fi)
                            HashIconeIndex.Add(myfi.Extension, i)
                            HashIco.Add(myfi.Extension, bmp)
                            ImageList1.Images.Add(bmp)
                            i = i + 1
                        Else
                            Try
                                Dim I_ As Icon = GetIcon(Chemin & myfi.Name)
                                HashIconeIndex.Add(myfi.Extension, i)
                                HashIco.Add(myfi.Extension, I_)
                                ImageList1.Images.Add(I_)
                                i = i + 1
                            Catch ex As Exception
                                ' On a failed lookup the stock image still takes position i in
                                ' ImageList1, keeping later positions aligned, while HashIco
                                ' records Nothing for the extension.
                                HashIconeIndex.Add(myfi.Extension, i)
                                ImageList1.Images.Add(New System.Drawing.Bitmap(IL16.Images(18)))
                                i = i + 1
                                Dim I_ As Icon = Nothing
                                HashIco.Add(myfi.Extension, I_)
                            End Try
                        End If
                    End If
                    ' An extension whose icon lookup failed has a Nothing HashIco entry, so its files
                    ' get IconeIndex -1.
                    If HashIco(myfi.Extension) Is Nothing Then
                        myfi.IconeIndex = -1
                    Else
                        myfi.IconeIndex = CInt(HashIconeIndex(myfi.Extension))
                    End If
                    FIs2.Add(myfi)
                End If
            Next

        End If

        ' Rebuilt or not, the cache is sorted with the current column choice and fully redrawn;
        ' files whose extension has no icon are not added to the list at all.
        FIs2.Sort(mTri, mTriOrdre)
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        Dim j As Int16
        For j = 0 To FIs2.Count - 1
            Dim mfi As Selrazo.Windows.Forms.MyFileInfo = FIs2.Item(j)
            Dim EnHauteur As Boolean = True
            Dim item As ListViewItem = New ListViewItem(mfi.Name)
            item.SubItems.Add(mfi.GetChaineLength)
            item.SubItems.Add(mfi.LastWriteTime.ToString)
            If mfi.IconeIndex >= 0 Then ListView1.Items.Add(item).ImageIndex = mfi.IconeIndex
        Next
        ListView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Asterisks are removed and the list is split on ";", so "*.xml;*.log" becomes ".xml" and
    ''' ".log"; an extension matches when it equals one entry, ignoring case. A file with no
    ''' extension has Extension "" and matches only an empty entry.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        Dim Ext0() As String, filter As String = Me.mFilterPattern.Replace("*", "")
        Ext0 = filter.Split(New Char() {";"c})
        Dim i As Int32
        For i = 0 To Ext0.Length - 1
            If Ext0(i).ToUpper = Ext.ToUpper Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Fixed list of extensions drawn with a symbol bitmap instead of the shell icon; every
    ''' extension here has a case in GetBitmapExtension.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean

        Dim filter As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx"

        Dim Ext0() As String, filterr As String = filter.Replace("*", "")
        Ext0 = filterr.Split(New Char() {";"c})
        Dim i As Int32
        For i = 0 To Ext0.Length - 1
            If Ext0(i).ToUpper = Ext.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps the lower-cased extension to a symbol name and draws it at 16 × 16; all image
    ''' extensions share one symbol.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As System.IO.FileInfo) As Bitmap
        Dim nom As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx"
                nom = "PrimaryKey"
            Case ".sql"
                nom = "SQL"
            Case ".mis"
                nom = "Symboles"
            Case ".msh"
                nom = "FondCarte"
            Case ".msx"
                nom = "ForeignKey"
            Case ".selrazo"
                nom = "TableAttributs"
            Case ".mat"
                nom = "Mat"
            Case ".mmg"
                nom = "Barres3D"
            Case ".log"
                nom = "Journal"
            Case ".mic"
                nom = "Mic"
            Case ".xls", ".xlsx"
                nom = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif"
                nom = "Bitmap"
        End Select

        Return Config.Symboles.MySymbole.GetBitmap(nom, True, New RectangleF(0, 0, 16, 16))
    End Function
    ''' <summary>
    ''' Frees the native icon handle that SHGetFileInfo creates on each GetIcon call.
    ''' </summary>
    <DllImport("user32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Asks the shell for the file's icon and clones it into a managed Icon, so the copy survives
    ''' the native handle being destroyed in Finally. When the shell returns no icon, FromHandle
    ''' throws; every caller catches this and falls back to a stock IL16 image.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As System.Drawing.Icon
        Dim Result As IntPtr
        Dim myFileInfo As New SHFILEINFO
        Result = SHGetFileInfo(Filename, 0, myFileInfo, Marshal.SizeOf(myFileInfo), 257)
        Try
            Return CType(System.Drawing.Icon.FromHandle(myFileInfo.hIcon).Clone(), System.Drawing.Icon)
        Finally
            DestroyIcon(myFileInfo.hIcon)
        End Try

    End Function

    ''' <summary>
    ''' Uses the focused item's text and the selected node's folder. The first matching extension in
    ''' the chain wins, so ".MSX" goes to MSH_DblClick, and an extension not listed, ".TIF" for
    ''' example, since only ".TIFF" is tested, goes to Autre_DblClick. The panels are updated before
    ''' the event is raised.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        Dim CheminRep As String = DeterminerCheminDossier(TreeView1.SelectedNode)
        Dim NomFile As String = ListView1.FocusedItem.Text

        RaiseEvent AffichePanel(0, CheminRep)
        RaiseEvent AffichePanel(1, NomFile)

        If NomFile.ToUpper.EndsWith(".JPG") _
                Or NomFile.ToUpper.EndsWith(".BMP") _
                Or NomFile.ToUpper.EndsWith(".GIF") _
                Or NomFile.ToUpper.EndsWith(".ICO") _
                Or NomFile.ToUpper.EndsWith(".WMF") _
                Or NomFile.ToUpper.EndsWith(".EMF") _
                Or NomFile.ToUpper.EndsWith(".PNG") _
                Or NomFile.ToUpper.EndsWith(".TIFF") Then

            RaiseEvent IMG_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIGSCHEMA") Then
            RaiseEvent SCHEMA_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIC") Then
            RaiseEvent CARTE_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".SELRAZO") Then
            RaiseEvent SELRAZO_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MSH") Or NomFile.ToUpper.EndsWith(".MSX") Then
            RaiseEvent MSH_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIP") Then
            RaiseEvent MIP_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIV") Then
            RaiseEvent MIV_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".XLS") Or NomFile.ToUpper.EndsWith(".XLSX") Then
            RaiseEvent XLS_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIS") Then
            RaiseEvent MIS_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIR") Then
            RaiseEvent MIR_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MMG") Then
            RaiseEvent MMG_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MAT") Then
            RaiseEvent MAT_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".SQL") Then
            RaiseEvent SQL_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".LOG") Then
            RaiseEvent LOG_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".RAPP") Then
            RaiseEvent RAPP_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIGTITRE") Then
            RaiseEvent MIGTITRE_DblClick(CheminRep, NomFile)
        ElseIf NomFile.ToUpper.EndsWith(".MIGLGD") Then
            RaiseEvent MIGLGD_DblClick(CheminRep, NomFile)
        Else
            RaiseEvent Autre_DblClick(CheminRep, NomFile)

        End If
    End Sub

    ''' <summary>
    ''' The drag carries a single string, the folder path followed by the file name in upper case,
    ''' offered as a copy; an empty name or any error starts no drag.
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Dim LV As System.Windows.Forms.ListView = sender
        Try
            Dim NomFichier As String = CType(e.Item, System.Windows.Forms.ListViewItem).Text.ToUpper
            Dim Chemin As String = DeterminerCheminDossier(TreeView1.SelectedNode)
            If NomFichier <> "" Then

                LV.DoDragDrop(Chemin & NomFichier, DragDropEffects.Copy)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clicking the current sort column flips the order; clicking another column switches the key
    ''' and keeps the current order. Column 0 sorts by Noms, 1 by Tailles and 2 by Extensions. The
    ''' redraw goes through AfficherContenuDossier, which only re-sorts while the cache is still
    ''' valid.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Select Case e.Column
            Case 0
                If mTri = MyFileInfos.SortType.Noms Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = MyFileInfos.SortType.Noms
            Case 1
                If mTri = MyFileInfos.SortType.Tailles Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = MyFileInfos.SortType.Tailles
            Case 2
                If mTri = MyFileInfos.SortType.Extensions Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = MyFileInfos.SortType.Extensions
        End Select
        AfficherContenuDossier(DeterminerCheminDossier(TreeView1.SelectedNode))
    End Sub

#End Region

#Region "...ContextMenu"
    ''' <summary>
    ''' Builds a fresh six-item menu for plain tree nodes, disposing the previous one, and hides
    ''' items by branch: drive folders show positions 0, 3, 4 and 5 and library nodes show 1 and 2,
    ''' while nodes elsewhere keep all six visible. MenuTreeView_Click acts on these positions, so
    ''' the item order must match its Case values.
    ''' </summary>
    Private Sub InitContextMenu(ByVal N As TreeNode)
        Dim ev As New EventHandler(AddressOf MenuTreeView_Click)
        If mMenuTreeview IsNot Nothing Then mMenuTreeview.Dispose()
        Dim MenuTreeview As New ContextMenuStrip
        mMenuTreeview = MenuTreeview
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.1"), ev, Keys.None))
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.2"), ev, Keys.None))
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.3"), ev, Keys.None))
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.4"), ev, Keys.None))
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.5"), ev, Keys.None))
        MenuTreeview.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.6"), ev, Keys.None))

        TreeView1.ContextMenuStrip = MenuTreeview
        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            TreeView1.ContextMenuStrip.Items(0).Visible = True
            TreeView1.ContextMenuStrip.Items(1).Visible = False
            TreeView1.ContextMenuStrip.Items(2).Visible = False
            TreeView1.ContextMenuStrip.Items(3).Visible = True
            TreeView1.ContextMenuStrip.Items(4).Visible = True
            TreeView1.ContextMenuStrip.Items(5).Visible = True

        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            TreeView1.ContextMenuStrip.Items(0).Visible = False
            TreeView1.ContextMenuStrip.Items(1).Visible = True
            TreeView1.ContextMenuStrip.Items(2).Visible = True
            TreeView1.ContextMenuStrip.Items(3).Visible = False
            TreeView1.ContextMenuStrip.Items(4).Visible = False
            TreeView1.ContextMenuStrip.Items(5).Visible = False
        End If
    End Sub
    ''' <summary>
    ''' A right-click selects the node before the menu opens. Database nodes set up their own menu
    ''' through SetContextMenuStrip; other nodes get InitContextMenu, in the Complet layout only. A
    ''' left click does nothing here.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        Dim node As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
        If node Is Nothing Then Exit Sub
        If TypeOf node Is MyTreeNode Then
            Dim mnode As MyTreeNode = node
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                TreeView1.SelectedNode = mnode
                mnode.SetContextMenuStrip()
                TreeView1.ContextMenuStrip.Show(sender, New Point(e.X, e.Y))
            ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            End If

        Else
            Try
                If e.Button = System.Windows.Forms.MouseButtons.Right And TypeExplo = ExploType.Complet Then
                    TreeView1.SelectedNode = node
                    InitContextMenu(node)
                    TreeView1.ContextMenuStrip.Show(sender, New Point(e.X, e.Y))
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' A right-click shows the menu built by DefineMenu, in the Complet layout only.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right And TypeExplo = ExploType.Complet Then
            Me.ListView1.ContextMenuStrip.Show(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Acts on the clicked item's position in DefineMenu's menu: 0 opens the focused file like a
    ''' double-click, 1 deletes it after confirmation, 2 renames it, and 4 (the separator is at 3)
    ''' reloads the folder. If the selected node has no folder, it warns and stops.
    ''' </summary>
    Public Sub MenuListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NomFile As String, RepASSUP As String
        Try
            RepASSUP = DeterminerCheminDossier(TreeView1.SelectedNode)
            If String.IsNullOrEmpty(RepASSUP) Then LANGMESSAGES.GetAvertissement("Controls.20") : Exit Sub
        Catch ex As Exception

        End Try

        If ListView1.FocusedItem IsNot Nothing Then NomFile = ListView1.FocusedItem.Text
        Dim It As System.Windows.Forms.ToolStripMenuItem = sender
        Dim Index As Integer = It.GetCurrentParent.Items.IndexOf(It)
        Select Case Index
            Case 0
                If ListView1.FocusedItem IsNot Nothing Then ListView1_DoubleClick(sender, e)
            Case 1
                If ListView1.FocusedItem IsNot Nothing Then
                    If System.IO.File.Exists(RepASSUP & NomFile) Then
                        If LANGMESSAGES.GetOkCancel("Controls.4", "FICHIER", RepASSUP & NomFile) = System.Windows.Forms.DialogResult.OK Then
                            Try
                                ' The file is removed from disk, then from the list and the cache;
                                ' errors are swallowed and leave the list unchanged.
                                System.IO.File.Delete(RepASSUP & NomFile)
                                ListView1.FocusedItem.Remove()
                                FIs2.Remove(NomFile)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            Case 2

                If ListView1.FocusedItem IsNot Nothing Then
                    ' Only the base name is asked for and the extension is kept: "carte.msh"
                    ' renamed to "nord" becomes "nord.msh". The file is copied to the new name and
                    ' the old one deleted, then the item and the cache entry are renamed so the
                    ' list stays in step without a rebuild.
                    Dim temp As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.5"), "Renommer un fichier", NomFile.Substring(0, NomFile.LastIndexOf(".")))
                    If temp <> "" AndAlso System.IO.File.Exists(RepASSUP & NomFile) Then
                        System.IO.File.Copy(RepASSUP & NomFile, RepASSUP & temp & NomFile.Substring(NomFile.LastIndexOf(".")))
                        System.IO.File.Delete(RepASSUP & NomFile)
                        ListView1.FocusedItem.Text = temp & NomFile.Substring(NomFile.LastIndexOf("."))
                        FIs2.Rename(NomFile, temp & NomFile.Substring(NomFile.LastIndexOf(".")))
                    End If

                End If
            Case 4

                ' Reload forces a full rebuild through Rafraichir, provided the current folder
                ' still exists.
                If System.IO.Directory.Exists(mRepEnCours) Then
                    Rafraichir(mRepEnCours)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' For drive folders the disk path is the text after the 24-character prefix ("Bureau\Poste de
    ''' travail\C:\Data" gives "C:\Data"), and actions run only if that folder exists: 0 registers
    ''' it as a library, 3 creates a subfolder, 4 deletes it, 5 renames it. Library actions need a
    ''' direct library node: 1 removes the library, 2 renames it.
    ''' </summary>
    Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim RepASSUP As String
        Dim N As TreeNode = TreeView1.SelectedNode
        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            RepASSUP = N.FullPath.Substring(24)
            If System.IO.Directory.Exists(RepASSUP) Then
                Dim MenuTreeView As System.Windows.Forms.ToolStripMenuItem = sender
                Select Case MenuTreeView.GetCurrentParent.Items.IndexOf(MenuTreeView)
                    Case 0
                        Dim temp As String = InputBox("Entrez un nouveau nom de librairie", "Librairie")
                        ' A new library name must be non-empty and not already configured (the
                        ' check uses the upper-cased name); the path is the selected folder, and
                        ' the configuration is saved before the branch is rebuilt.
                        If Not Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(temp.ToUpper) And temp <> "" Then
                            Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Add(temp, RepASSUP)
                            Selrazo.Config.Configuration.MyCONFIG.Save()
                            RefreshLibrairies()
                            TreeView1.Refresh()
                        End If
                    Case 3
                        Dim temp As String = InputBox("Entrez un nouveau nom de dossier", "Créer un dossier")
                        If temp <> "" Then
                            If Not System.IO.Directory.Exists(RepASSUP & "\" & temp) Then
                                System.IO.Directory.CreateDirectory(RepASSUP & "\" & temp)
                                ' The new subfolder is added as a plain node with no icon or
                                ' placeholder; later listings by ListeRep treat it as already
                                ' present.
                                N.Nodes.Add(temp)
                            End If
                        End If

                    Case 4


                        ' Directory.Delete is not recursive, so a folder that still has content
                        ' fails; the error message is shown and the node is kept.
                        If LANGMESSAGES.GetOkCancel("Controls.8", "DOSSIER", RepASSUP) = System.Windows.Forms.DialogResult.OK Then
                            Try
                                System.IO.Directory.Delete(RepASSUP)
                                N.Remove()
                                TreeView1.Refresh()
                            Catch ex As Exception
                                LANGMESSAGES.GetAvertissement(ex.Message)

                            End Try
                        End If

                    Case 5
                        Dim temp As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.9"), "Renommer un dossier")
                        If temp <> "" Then
                            ' s keeps the parent folder with its trailing backslash: "C:\Data\Old"
                            ' gives "C:\Data\", so the folder moves to "C:\Data\" plus the new
                            ' name. The renamed node is added again at the end of the parent's
                            ' children, with no icon.
                            Dim s As String = RepASSUP.Substring(0, RepASSUP.LastIndexOf("\") + 1)
                            If Not System.IO.Directory.Exists(s & temp) Then
                                System.IO.Directory.Move(RepASSUP, s & temp)
                                N.Parent.Nodes.Add(temp)
                                N.Remove()
                            Else
                                LANGMESSAGES.GetAvertissement("Controls.10", "DOSSIER", s & temp)
                            End If
                        End If
                End Select
            End If
        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            RepASSUP = N.FullPath.Substring(18)
            ' Only top-level library nodes can be removed or renamed; a subfolder inside a library
            ' gets a warning.
            If RepASSUP.IndexOf("\") > -1 Then LANGMESSAGES.GetAvertissement("Controls.13") : Exit Sub
            Dim MenuTreeView As System.Windows.Forms.ToolStripMenuItem = sender
            Select Case MenuTreeView.GetCurrentParent.Items.IndexOf(MenuTreeView)
                Case 1
                    ' Removal takes the node out of the tree and the name out of the configured
                    ' library list.
                    If LANGMESSAGES.GetOkCancel("Controls.11", "DOSSIER", RepASSUP) = System.Windows.Forms.DialogResult.OK Then
                        N.Remove()
                        Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Remove(RepASSUP)
                    End If
                Case 2
                    ' The typed name goes to the configuration as entered and out through
                    ' RenameLibrairie upper-cased, then the branch is rebuilt.
                    Dim temp As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.12", "DOSSIER", RepASSUP), "Renommer une librairie")
                    If temp <> "" Then
                        N.Remove()
                        Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Rename(RepASSUP, temp)
                        Selrazo.Config.Configuration.MyCONFIG.Save()
                        RaiseEvent RenameLibrairie(RepASSUP, temp.ToUpper)
                        RefreshLibrairies()
                    End If


            End Select
        End If
    End Sub
    ''' <summary>
    ''' The separator sits at position 3, which is why MenuListView_Click has no case 3 and treats
    ''' the refresh item as 4.
    ''' </summary>
    Public Sub DefineMenu()
        Dim ev As New EventHandler(AddressOf MenuListView_Click)
        Dim Menu As New ContextMenuStrip
        Menu.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.1"), ev, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.2"), ev, Keys.None))
        Menu.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.3"), ev, Keys.None))
        Menu.Items.Add(New ToolStripSeparator)
        Menu.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.4"), ev, Keys.None))
        Me.ListView1.ContextMenuStrip = Menu
    End Sub

#End Region

#Region "...FSW"
    ''' <summary>
    ''' Only paths with a dot after the last backslash count as files and redraw their folder:
    ''' "C:\Data\a.txt" redraws "C:\Data", while a new folder "C:\Data\Docs" or a file with no
    ''' extension is ignored. The three handlers below apply the same test.
    ''' </summary>
    Private Sub FSW_Created(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Created

        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            ' c'est un fichier
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub
    Private Sub FSW_Deleted(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Deleted
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            ' c'est un fichier
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If

    End Sub
    Private Sub FSW_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Changed
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            ' c'est un fichier
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If

    End Sub
    Private Sub FSW_Renamed(ByVal sender As System.Object, ByVal e As System.IO.RenamedEventArgs) Handles FSW.Renamed

        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            ' c'est un fichier
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub

    ''' <summary>
    ''' Replaces the watcher with one on Path that reports file-name and last-write changes.
    ''' SynchronizingObject makes the handlers run on the UI thread, which they need because they
    ''' redraw the ListView. If Path does not exist, the previous watcher keeps running.
    ''' </summary>
    Private Sub GestionFSW(ByVal Path As String)
        If System.IO.Directory.Exists(Path) Then
            If FSW IsNot Nothing Then
                FSW.EnableRaisingEvents = False
                FSW.Dispose()
            End If
            FSW = New System.IO.FileSystemWatcher(Path, "*.*")
            FSW.SynchronizingObject = Me
            FSW.NotifyFilter = 0
            FSW.NotifyFilter = System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.FileName
            FSW.EnableRaisingEvents = True
        End If
    End Sub

    ''' <summary>
    ''' Events are paused during the redraw, so changes made meanwhile raise nothing, and
    ''' mRepEnCours is cleared so the list is rebuilt even when the file count is unchanged. The
    ''' backslash is added back because AfficherContenuDossier appends file names to the path.
    ''' </summary>
    Private Sub FSW_ListeFichiers(ByVal Path As String)
        FSW.EnableRaisingEvents = False
        If System.IO.Directory.Exists(Path) Then
            Try
                mRepEnCours = ""
                AfficherContenuDossier(Path & "\")
            Catch ex As Exception
            End Try
        End If
        FSW.EnableRaisingEvents = True
    End Sub
#End Region

    ''' <summary>
    ''' Undocks the control at full parent height, keeps its width as the slide-back target and
    ''' starts sliding left. Example: a width of 200 starting at Left 0 reaches Left -200 after 10
    ''' ticks, where Left + Width is 0; the next tick hides the control and parks it at -200.
    ''' </summary>
    Public Sub Reduit()
        Me.Top = 0
        Me.Height = Me.Parent.Height
        Me.Dock = DockStyle.None
        mMaxWidth = Me.Width
        mModeDeroulant = ModeDeroulant.Reduction
        mTimer.Start()

    End Sub

    ''' <summary>
    ''' Does nothing if the control is already visible; otherwise it shows it where Reduit parked it
    ''' and slides it right. From Left -200 with width and mMaxWidth both 200, 10 ticks bring Left
    ''' to 0, and the next tick fixes Left at 0 and docks the control left.
    ''' </summary>
    Public Sub Agrandit()
        If Me.Visible Then Exit Sub
        mModeDeroulant = ModeDeroulant.Agrandissement
        Me.Visible = True
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick

        Select Case mModeDeroulant
            Case ModeDeroulant.Agrandissement
                If Me.Left + Me.Width < mMaxWidth Then
                    Me.Left += 20
                Else
                    Me.Left = 0
                    Me.Dock = DockStyle.Left
                    mTimer.Stop()

                End If
            Case ModeDeroulant.Reduction
                If Me.Left + Me.Width > 0 Then
                    Me.Left -= 20
                Else
                    Me.Visible = False
                    Me.Left = -mMaxWidth
                    mTimer.Stop()

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Both MouseEnter handlers raise the event again with this control as sender, so the host sees
    ''' one MouseEnter for the whole explorer.
    ''' </summary>
    Private Sub TreeView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    Private Sub ListView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseEnter

        RaiseEvent MouseEnter(Me, e)
    End Sub

    ''' <summary>
    ''' Declared as 0, but VB runs field initializers before the constructor body, so the
    ''' constructor's value of 16 is what Init sees.
    ''' </summary>
    Public NImagesBases As Int32 = 0

End Class
End Namespace
