' Provides a slide-in explorer panel with two parts: a tree of the registered databases (tables,
' views and their columns, keys, indexes, queries, defaults and constraints) and a file browser
' over configured libraries and local drives, with the selected folder's files listed in
' ListView1. Selecting or expanding a node maps it to a folder through DeterminerCheminDossier.
' ListeRep then adds subfolder nodes on demand, and AfficherContenuDossier fills the list from a
' cached, filtered and sorted file set. Double-clicks, drags and context-menu actions become
' events that let the host decide what to open or change. The database subtree is rebuilt through
' the IDatabaseExplo members, and the open and visible state of tables is pulled from the host
' through two ByRef events. Init must run, directly or through the Databases setter, before the
' tree is usable, and a timer animates the panel in and out.
Imports Selrazo.Config
Imports System.IO
Imports Selrazo.Windows.Forms
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Formes.Database
Namespace Formes
''' <summary>
''' Implements IDatabaseExplo so the database layer can rebuild parts of the tree and forward node
''' actions; TreeView1, ListView1, Splitter1, ImageList1, ImageList2 and IL16 are designer controls
''' used throughout.
''' </summary>
Public Class Explo
    Inherits System.Windows.Forms.UserControl
    Implements Selrazo.Data.Database.IDatabaseExplo
    ''' <summary>
    ''' Drives the slide animation: each tick moves the panel 20 pixels until mTimer_Tick decides
    ''' the move is complete and stops it.
    ''' </summary>
    Private WithEvents mTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Raised with a status text for the host; nothing in this class raises it.
    ''' </summary>
    Public Event Infolog(ByVal Message As String)
    ''' <summary>
    ''' Raised with index 0 for the folder path and index 1 for the file name, which is empty
    ''' whenever only a folder was resolved.
    ''' </summary>
    Public Event AffichePanel(ByVal Index As Short, ByVal Message As String)
    ''' <summary>
    ''' Each *_DblClick event receives the folder path, ending with a separator, and the bare file
    ''' name; ListV1ew1_DoubleClick picks exactly one of them from the file's extension, and
    ''' Autre_DblClick takes whatever no other test matched.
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
    Public Event CSV_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event LOG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event DBF_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event RAPP_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event GPX_DblClick(ByVal Path As String, ByVal Fichier As String)
    Public Event Autre_DblClick(ByVal Path As String, ByVal Fichier As String)
    ''' <summary>
    ''' Raised after a library has been renamed in the configuration, with the new name upper-cased.
    ''' </summary>
    Public Event RenameLibrairie(ByVal OldName As String, ByVal NewName As String)
    Public Event GetIsDatabase(ByVal Name As String, ByRef IsDatabase As Boolean)
    ''' <summary>
    ''' Raised for mouse entry into either the tree or the list, always with this control as sender,
    ''' so the host sees one source.
    ''' </summary>
    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' These events are raised only by the matching on... forwarders further down, which pass this
    ''' control as sender where the event takes one.
    ''' </summary>
    Public Event OuvreDonnees(ByVal DT As Selrazo.Data.Database.MyDatabaseTable, ByVal IsTemporaire As Boolean)
    Public Event ActiveMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event OuvreMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event AjouteMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event CloseMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event ChangeTable(ByVal Sender As Object, ByVal PathMSH As String)
    Public Event RenameTable(ByVal Sender As Object, ByVal oldPathSelrazo As String, ByVal NewPathSelrazo As String)
    ''' <summary>
    ''' Check and UnCheck are suppressed while LockEvent is True, so check states set by
    ''' RefreshCarte are not reported as user actions.
    ''' </summary>
    Public Event Check(ByVal Sender As Object, ByVal PathSELRAZO As String)
    Public Event UnCheck(ByVal Sender As Object, ByVal PathSELRAZO As String)


    ''' <summary>
    ''' Pull events: a handler fills the ByRef list, and with no handler the caller gets the empty
    ''' list it created. RefreshBase and RefreshCarte read the two lists in parallel by index and
    ''' compare the string entries against upper-cased file paths.
    ''' </summary>
    Public Event EventGetListePathSELRAZOToUpperOpened(ByRef Liste As Selrazo.Config.MyStringArray)
    Public Event EventGetListeIAVisible(ByRef Liste As Selrazo.Config.MyBooleanArray)

    ''' <summary>
    ''' Direction the timer applies on its next ticks; Reduit and Agrandit set it before starting
    ''' the timer.
    ''' </summary>
    Private mModeDeroulant As ModeDeroulant = ModeDeroulant.Reduction
    ''' <summary>
    ''' SousRepExiste is a hand-off between two calls: SousRepVerif writes it and the next addnode
    ''' reads it to decide whether the new node gets a placeholder child.
    ''' </summary>
    Private NodeExiste, SousRepExiste, ExtOk As Boolean
    Private Numicone As Integer
    ''' <summary>
    ''' Filtered files of mRepEnCours, kept between calls so a re-sort or a revisit of the same
    ''' folder redraws the list without rebuilding icons.
    ''' </summary>
    Private FIs2 As New MyFileInfoArray
    ''' <summary>
    ''' Folder whose files FIs2 currently holds; Rafraichir clears it to force a rebuild.
    ''' </summary>
    Private mRepEnCours As String
    Private mLNom() As String
    Private mLTaille() As Integer
    Private mLDate() As DateTime
    Private mOrdre() As Integer
    ''' <summary>
    ''' Root such as "C:\" of the first drive other than A: that contains a Windows folder; Init
    ''' sets it and uses it to locate explorer.exe for an icon.
    ''' </summary>
    Private mWindowsLecteur As String
    ''' <summary>
    ''' Extensions with their leading dot, such as ".xml", as built by Init; IsExtensionOK compares
    ''' against them without regard to case.
    ''' </summary>
    Private mFilterPattern() As String
    ''' <summary>
    ''' Sort key and order applied to FIs2 on every listing; only ListView1_ColumnClick changes
    ''' them.
    ''' </summary>
    Private mTri As MyFileInfos.SortType = 0
    Private mTriOrdre As MyFileInfos.SortOrdre = 0
    ''' <summary>
    ''' Width the panel slides out to; stays 200 until Reduit records the panel's actual width.
    ''' </summary>
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Both tables are keyed by file extension for the folder on display: HashIco holds the Bitmap
    ''' or Icon, or Nothing when extraction failed, and HashIconeIndex holds its position in
    ''' ImageList1. They are cleared together with ImageList1 so those positions stay valid.
    ''' </summary>
    Private HashIco As New System.Collections.Hashtable
    Private HashIconeIndex As New System.Collections.Hashtable
    ''' <summary>
    ''' True only while RefreshCarte sets node state itself; onCheck and onUnCheck test it.
    ''' </summary>
    Private LockEvent As Boolean = False
    ''' <summary>
    ''' Number of database symbols the constructor puts in ImageList2; every image added later by
    ''' Init and addnode is placed after them.
    ''' </summary>
    Public NImagesBases As Integer = 0

    ''' <summary>
    ''' Complet shows databases, libraries and drives; Librairies keeps only the library branch and
    ''' drops both the database root and the drive list.
    ''' </summary>
    Public Enum ExploType
        Complet = 0
        Librairies = 1
    End Enum
    Private mExploType As ExploType
    ''' <summary>
    ''' Reduction slides the panel out to the left, Agrandissement slides it back in.
    ''' </summary>
    Private Enum ModeDeroulant
        Reduction = 0
        Agrandissement = 1
    End Enum

    ''' <summary>
    ''' Loads the database symbols into ImageList2 in a fixed order, so their positions act as
    ''' indexes elsewhere: 0 is "Librairies" and 15 is "Dossier". Then builds the fixed roots: the
    ''' database root as a MyTreeNode, and "Bureau" with "Librairies" and "Poste de travail" as
    ''' plain nodes.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mTimer = New System.Windows.Forms.Timer
        ' Created stopped; only Reduit and Agrandit start it.
        mTimer.Interval = 1
        mTimer.Enabled = False

        ' The order of these Add calls fixes each symbol's index, so inserting or reordering one
        ' shifts every index after it, including the 15 used for folder nodes; "Numerique" is the
        ' only one requested 12 pixels wide.
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Librairies", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Databases", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Database", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("DatabaseTable", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("PrimaryKey", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("ForeignKey", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Numerique", True, New Rectangle(0, 0, 12, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Caractere", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("SQL", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("ValiderVert", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("DatabaseCarte", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("DatabaseVue", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("DatabaseCarteCheck", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("DatabaseCarteUnCheck", True, New Rectangle(0, 0, 16, 16)))
        ImageList2.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Dossier", True, New Rectangle(0, 0, 16, 16)))

        ' With the sixteen calls above this is 16, so the first image Init appends sits at index
        ' 16.
        NImagesBases = ImageList2.Images.Count

        ' The root text "Bases de données" acts as a marker: GetIndexBureau and Init test it, and
        ' path parsing cuts 17 characters from it, so it cannot be renamed without adjusting those
        ' offsets.
        Dim N1 As New MyTreeNode("Bases de données", -1, 0, Selrazo.Data.Declarations.DataBases, Me, Nothing)
        TreeView1.Nodes.Add(N1)
        ' These are plain TreeNodes, so the MyTreeNode-only handlers (mouse expand lock, per-node
        ' menus) do not apply to them; their texts are the path prefixes tested across the class.
        TreeView1.Nodes.Add("Bureau")
        TreeView1.Nodes(1).Nodes.Add("Librairies")
        TreeView1.Nodes(1).Nodes.Add("Poste de travail")

    End Sub

#Region "Gestion Explorateur"

    ''' <summary>
    ''' Read once by Init to choose the tree layout and again by the mouse handlers to decide
    ''' whether menus appear, so set it before Init runs.
    ''' </summary>
    Public Property TypeExplo() As ExploType
        Get
            Return mExploType
        End Get
        Set(value As ExploType)
            mExploType = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the tree to the database layer through IDatabaseExplo.
    ''' </summary>
    Public Property Tree() As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer Implements Selrazo.Data.Database.IDatabaseExplo.Tree
        Get
            Return TreeView1
        End Get
        Set(ByVal Value As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer)
            TreeView1 = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter always returns the global Declarations.DataBases; the setter keeps nothing
    ''' itself, so it only makes sense when assigned that same instance.
    ''' </summary>
    Public Property Databases() As Selrazo.Data.Database.MyDatabases Implements Selrazo.Data.Database.IDatabaseExplo.Databases
        Get
            Return Selrazo.Data.Declarations.DataBases
        End Get
        Set(ByVal Value As Selrazo.Data.Database.MyDatabases)

            ' Links the collection back to this control before the tree is built, then initialises
            ' with the default filter.
            Value.Tree2 = Me
            Init_Explorateur()
        End Set
    End Property
    ''' <summary>
    ''' Supplies the standard extension list; entries such as ".gpx" that lack the leading star come
    ''' out the same once Init strips the stars.
    ''' </summary>
    Public Sub Init_Explorateur() Implements Selrazo.Data.Database.IDatabaseExplo.Init_Explorateur
        Init_Explorateur("*.xml;*.log;*.inx;*.sql;*.miv;*.mis;*.mir;*.mip;*.msh;*.selrazo;*.mmg;*.mat;*.msx;*.mic;*.rapp;*.xls;*.xlsx;*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.mdb;*.txt;*.dat;*.csv;*.shp;*.dbf;*.shx;*.mid;*.mif;.mgp;.gpx;.tcx")
    End Sub
    ''' <summary>
    ''' Rebuilds the whole database branch: one node per database, each with its "Tables" and "Vues"
    ''' subtrees expanded.
    ''' </summary>
    Friend Sub RefreshBases() Implements Selrazo.Data.Database.IDatabaseExplo.RefreshBases
        ' Children are cleared first so databases removed since the last call disappear.
        TreeView1.Nodes.Item(0).Nodes.Clear()
        If Databases Is Nothing = False Then
            Dim Liste As ArrayList = Databases.toArray
            Dim i As Integer
            For i = 0 To Liste.Count - 1
                Dim db As MyDatabase = CType(Liste.Item(i), MyDatabase)
                Dim N As New MyTreeNode(db.DatabaseName, db.ID, MyTreeNode.DatabaseType.Database, db, Me, TreeView1.Nodes.Item(0))
                TreeView1.Nodes.Item(0).Nodes.Add(N)

                ' IsExpand True opens "Tables" and "Vues" under each rebuilt database.
                RefreshBase(N, db, True)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns whatever the handler put in the list, or an empty list when nobody handles the
    ''' event.
    ''' </summary>
    Public Function GetListePathSELRAZOToUpperOpened() As Selrazo.Config.MyStringArray Implements Selrazo.Data.Database.IDatabaseExplo.GetListePathSELRAZOToUpperOpened
        Dim L As New Selrazo.Config.MyStringArray
        RaiseEvent EventGetListePathSELRAZOToUpperOpened(L)
        Return L
    End Function
    Public Function GetListeIAVisible() As Selrazo.Config.MyBooleanArray Implements Selrazo.Data.Database.IDatabaseExplo.GetListeIAVisible
        Dim L As New Selrazo.Config.MyBooleanArray
        RaiseEvent EventGetListeIAVisible(L)
        Return L
    End Function
    ''' <summary>
    ''' Entry point that starts the recursive walk at the database root.
    ''' </summary>
    Public Sub RefreshCarte(ByVal ListeOpen As Selrazo.Config.MyStringArray, ByVal ListeVisible As Selrazo.Config.MyBooleanArray) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshCarte
        RefreshCarte(TreeView1.Nodes.Item(0), ListeOpen, ListeVisible)
    End Sub
    ''' <summary>
    ''' Walks down to each "Tables" category node and updates only its table nodes; other nodes are
    ''' just traversed. A table counts as open when its upper-cased file path is in ListeOpen, and
    ''' ListeVisible at the same index gives its check state. Example: ListeOpen {"C:\A.SELRAZO"}
    ''' and ListeVisible {False} make the table whose file is "c:\a.selrazo" open and unchecked, and
    ''' every other table closed and unchecked.
    ''' </summary>
    Public Sub RefreshCarte(N As Selrazo.Data.Formes.Database.MyTreeNode, ByVal ListeOpen As Selrazo.Config.MyStringArray, ByVal ListeVisible As Selrazo.Config.MyBooleanArray) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshCarte
        If N.TypeObjet = MyTreeNode.DatabaseType.RacineTables Then
            For Each Node As Selrazo.Data.Formes.Database.MyTreeNode In N.Nodes

                Dim T As MyDatabaseTable = CType(Node.DB_Object, MyDatabaseTable)
                Dim isfound As Boolean = False
                For I As Integer = 0 To ListeOpen.Count - 1
                    If ListeOpen(I) = T.Table.Fichier.ToUpper Then
                        ' Setting Checked here must not be reported back to the host as a user
                        ' action, so events are held off until the node is updated.
                        LockEvent = True
                        Node.IsOpen = True
                        Node.Checked = ListeVisible(I)
                        Node.SetImageIndex()
                        Invalidate(Node.Bounds)
                        LockEvent = False
                        isfound = True
                        Exit For
                    End If
                Next
                ' Tables absent from the list are reset, so a table closed elsewhere loses both
                ' its open flag and its check mark.
                If isfound = False Then
                    LockEvent = True
                    Node.IsOpen = False
                    Node.Checked = False
                    Node.SetImageIndex()
                    Invalidate(Node.Bounds)
                    LockEvent = False
                End If
            Next
        Else

            ' Any node other than a "Tables" category is only a path to one; the recursion reaches
            ' each database's "Tables" node through it.
            For Each Nn As Selrazo.Data.Formes.Database.MyTreeNode In N.Nodes
                RefreshCarte(Nn, ListeOpen, ListeVisible)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds one database node from scratch with two category children, "Tables" at index 0 and
    ''' "Vues" at index 1; RefreshTable(DT) and RefreshVue(V) locate tables and views by those
    ''' positions. The host's open and visible lists are fetched once here and applied to each table
    ''' node before it is added.
    ''' </summary>
    Friend Sub RefreshBase(N As Selrazo.Data.Formes.Database.MyTreeNode, T As MyDatabase, IsExpand As Boolean) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshBase
        N.Nodes.Clear()
        Dim ListeOpen As Selrazo.Config.MyStringArray = GetListePathSELRAZOToUpperOpened()
        Dim ListeVisible As Selrazo.Config.MyBooleanArray = GetListeIAVisible()

        N.Text = T.DatabaseName

        ' The category node for tables carries the database object and ID -1.
        Dim NT As New MyTreeNode("Tables", -1, MyTreeNode.DatabaseType.RacineTables, T, Me, N)
        N.Nodes.Add(NT)
        Dim Nv As New MyTreeNode("Vues", -1, MyTreeNode.DatabaseType.RacineVues, T, Me, N)
        N.Nodes.Add(Nv)

        Dim Liste As ArrayList = T.toArray
        Dim i As Integer

        For i = 0 To Liste.Count - 1
            Dim DT As MyDatabaseTable = CType(Liste.Item(i), MyDatabaseTable)
            Dim N2 As New MyTreeNode(DT.TableName, DT.ID, MyTreeNode.DatabaseType.Table, DT, Me, NT)
            Dim j As Integer
            ' The first entry whose path equals the table's upper-cased file wins; tables with no
            ' entry keep the default state MyTreeNode gives them.
            For j = 0 To ListeOpen.Count - 1
                If ListeOpen(j) = DT.Table.Fichier.ToUpper Then
                    N2.IsOpen = True
                    N2.Checked = ListeVisible(j)
                    N2.SetImageIndex()
                    Exit For
                End If
            Next
            NT.Nodes.Add(N2)
            ' The table node is attached before its own children are built, so RefreshTable works
            ' on a node that already has its parent.
            RefreshTable(N2, DT)
        Next
        ' AddBase passes False, so a newly added database appears collapsed, while RefreshBases
        ' opens both categories.
        If IsExpand Then NT.Expand()

        ' Views come from the database's Vues collection and are built by RefreshVue, which shows
        ' only their columns.
        Dim ListeDV As ArrayList = T.Vues.toArray
        For i = 0 To ListeDV.Count - 1
            Dim DV As MyDatabaseVue = CType(ListeDV.Item(i), MyDatabaseVue)
            Dim N2 As New MyTreeNode(DV.KeyName, DV.ID_OBJECT, MyTreeNode.DatabaseType.Vue, DV, Me, Nv)
            Nv.Nodes.Add(N2)
            RefreshVue(N2, DV)
        Next
        If IsExpand Then Nv.Expand()
    End Sub
    ''' <summary>
    ''' Looks the name up in Declarations.DataBases and returns the first root child with the same
    ''' ID, or Nothing when the lookup gives Nothing or no node has that ID.
    ''' </summary>
    Public Function GetDBNode(ByVal Name As String) As Selrazo.Data.Formes.Database.MyTreeNode
        Dim db As Selrazo.Data.Database.MyDatabase = Selrazo.Data.Declarations.DataBases(Name)
        If db Is Nothing = False Then
            For Each N As Selrazo.Data.Formes.Database.MyTreeNode In TreeView1.Nodes.Item(0).Nodes
                If N.ID = db.ID Then
                    Return N
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds, with both categories expanded, every database node whose ID matches.
    ''' </summary>
    Public Sub RefreshBase(DB As MyDatabase) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshBase
        For Each N As Selrazo.Data.Formes.Database.MyTreeNode In TreeView1.Nodes.Item(0).Nodes
            If N.ID = DB.ID Then
                RefreshBase(N, DB, True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds a table node with seven category children in a fixed order: columns, primary keys,
    ''' indexes, foreign keys, constraints, default values and queries. Each category is filled by
    ''' scanning the database-wide collection for objects whose table ID equals DT.ID, so the cost
    ''' grows with the size of the whole database rather than the table.
    ''' </summary>
    Public Sub RefreshTable(ByVal N As Selrazo.Data.Formes.Database.MyTreeNode, ByVal DT As MyDatabaseTable) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshTable
        N.Nodes.Clear()
        ' Category nodes carry no object and ID -1; only the leaves below them carry database
        ' objects.
        Dim N1 As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(N1)
        Dim N2 As New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, N)
        N.Nodes.Add(N2)
        Dim N3 As New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, N)
        N.Nodes.Add(N3)

        Dim N4 As New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, N)
        N.Nodes.Add(N4)
        Dim N5 As New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, N)
        N.Nodes.Add(N5)
        Dim N6 As New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, N)
        N.Nodes.Add(N6)
        Dim N7 As New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, N)
        N.Nodes.Add(N7)

        ' Columns are stored for the whole database, so the TableID test below keeps only this
        ' table's columns.
        Dim Liste As ArrayList = DT.DataBase.Columns.toArray
        Dim i As Integer

        For i = 0 To Liste.Count - 1
            Dim DC As MyDatabaseColumn = CType(Liste.Item(i), MyDatabaseColumn)
            If DC.TableID = DT.ID Then
                ' A column is shown only when the table's variable list knows its name; columns
                ' without a matching variable are skipped entirely.
                Dim V As Selrazo.Parseur.MyVariable = DT.Table.mVariables.Variable(DC.ColumnName)
                Dim ChaineVariable As String = DC.ColumnName
                If V Is Nothing = False Then
                    Dim TypeNode As Selrazo.Data.Formes.Database.MyTreeNode.DatabaseType
                    ' Type C gives a character column; any other variable type is shown as
                    ' numeric.
                    Select Case V.mType
                        Case Selrazo.Parseur.MyVariable.TypeDeVariable.C
                            TypeNode = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else

                            TypeNode = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select

                    ' The primary-key test runs last, so it wins: a column that is both a foreign
                    ' key and a primary key appears as a primary-key column.
                    If DT.IsForeignKeyColumn(V.Nom) Then TypeNode = MyTreeNode.DatabaseType.ColumnForeignKey
                    If DT.IsPrimaryKeyColumn(V.Nom) Then TypeNode = MyTreeNode.DatabaseType.ColumnPrimaryKey
                    Dim N8 As New MyTreeNode(V.ToDatabaseString, DC.ID, TypeNode, DC, Me, N1)

                    N1.Nodes.Add(N8)

                End If
            End If
        Next

        ' Primary keys are kept in a dictionary, so they are read through its enumerator rather
        ' than toArray.
        Dim Enumerator As IDictionaryEnumerator = DT.DataBase.PrimaryKeys.GetEnumerator
        Dim KeyPair1 As DictionaryEntry
        Do While Enumerator.MoveNext

            KeyPair1 = CType(Enumerator.Current, DictionaryEntry)
            Dim PK As MyPrimaryKey = CType(KeyPair1.Value, MyPrimaryKey)
            If PK.TableID = DT.ID Then
                ' A primary-key leaf takes the table's ID as its node ID, unlike the other leaves,
                ' which use the object's own ID.
                Dim N8 As New MyTreeNode(PK.KeyName, PK.TableID, MyTreeNode.DatabaseType.PrimaryKey, PK, Me, N2)
                N2.Nodes.Add(N8)

            End If
        Loop

        ' Indexes, queries, foreign keys, default values and check constraints are each filtered
        ' by table ID and placed under their own category, in the same way as columns.
        Dim ListeINX As ArrayList = DT.DataBase.Indexs.toArray
        For i = 0 To ListeINX.Count - 1
            Dim INX As MyDatabaseIndex = CType(ListeINX.Item(i), MyDatabaseIndex)
            If INX.TABLE_ID = DT.ID Then
                Dim N8 As New MyTreeNode(INX.KeyName, INX.ID_OBJECT, MyTreeNode.DatabaseType.Index, INX, Me, N3)
                N3.Nodes.Add(N8)
            End If
        Next

        Dim ListeREQ As ArrayList = DT.DataBase.Requetes.toArray
        For i = 0 To ListeREQ.Count - 1
            Dim REQ As MyDatabaseRequete = CType(ListeREQ.Item(i), MyDatabaseRequete)
            If REQ.TABLE_ID = DT.ID Then
                Dim N8 As New MyTreeNode(REQ.KeyName, REQ.ID_OBJECT, MyTreeNode.DatabaseType.Requete, REQ, Me, N7)
                N7.Nodes.Add(N8)
            End If
        Next

        Dim ListeReferences As ArrayList = DT.DataBase.ForeignKeys.toArray
        For i = 0 To ListeReferences.Count - 1
            Dim R As MyForeignKey = CType(ListeReferences.Item(i), MyForeignKey)
            If R.TableID = DT.ID Then
                Dim N8 As New MyTreeNode(R.KeyName, R.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, R, Me, N4)
                N4.Nodes.Add(N8)
            End If
        Next

        Dim ListeDV As ArrayList = DT.DataBase.DefaultValues.toArray
        For i = 0 To ListeDV.Count - 1
            Dim DV As MyDefaultValue = CType(ListeDV.Item(i), MyDefaultValue)
            If DV.TableID = DT.ID Then
                Dim N8 As New MyTreeNode(DV.KeyName, DV.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, DV, Me, N6)
                N6.Nodes.Add(N8)
            End If
        Next

        Dim ListeCC As ArrayList = DT.DataBase.CheckConstraints.toArray
        For i = 0 To ListeCC.Count - 1
            Dim CC As MyCheckConstraint = CType(ListeCC.Item(i), MyCheckConstraint)
            If CC.TableID = DT.ID Then
                Dim N8 As New MyTreeNode(CC.KeyName, CC.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, CC, Me, N5)
                N5.Nodes.Add(N8)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the node by IDs and rebuilds it exactly as RefreshTable(N, DT) does; both bodies build
    ''' the same seven categories in the same order, so a change to one has to be made in the other.
    ''' </summary>
    Friend Sub RefreshTable(ByVal DT As MyDatabaseTable) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshTable
        For Each N As Selrazo.Data.Formes.Database.MyTreeNode In TreeView1.Nodes.Item(0).Nodes
            If N.ID = DT.DataBase.ID Then
                ' Index 0 under a database node is the "Tables" category created by RefreshBase.
                For Each N1 As Selrazo.Data.Formes.Database.MyTreeNode In N.Nodes.Item(0).Nodes
                    If N1.ID = DT.ID Then
                        ' The table node is reused and only its children are rebuilt, so its text
                        ' and open state survive.
                        N1.Nodes.Clear()
                        Dim N2 As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N1)
                        N1.Nodes.Add(N2)
                        Dim N3 As New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, N1)
                        N1.Nodes.Add(N3)
                        Dim N7 As New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, N1)
                        N1.Nodes.Add(N7)

                        Dim N4 As New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, N1)
                        N1.Nodes.Add(N4)
                        Dim N5 As New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, N1)
                        N1.Nodes.Add(N5)
                        Dim N6 As New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, N1)
                        N1.Nodes.Add(N6)
                        Dim N8 As New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, N1)
                        N1.Nodes.Add(N8)

                        Dim Liste As ArrayList = DT.DataBase.Columns.toArray
                        Dim i As Integer
                        For i = 0 To Liste.Count - 1
                            Dim DC As MyDatabaseColumn = CType(Liste.Item(i), MyDatabaseColumn)
                            If DC.TableID = DT.ID Then
                                Dim V As Selrazo.Parseur.MyVariable = DT.Table.mVariables.Variable(DC.ColumnName)
                                Dim ChaineVariable As String = DC.ColumnName
                                If V Is Nothing = False Then
                                    Dim TypeNode As Selrazo.Data.Formes.Database.MyTreeNode.DatabaseType
                                    Select Case V.mType
                                        Case Selrazo.Parseur.MyVariable.TypeDeVariable.C
                                            TypeNode = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            TypeNode = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select

                                    If DT.IsForeignKeyColumn(V.Nom) Then TypeNode = MyTreeNode.DatabaseType.ColumnForeignKey
                                    If DT.IsPrimaryKeyColumn(V.Nom) Then TypeNode = MyTreeNode.DatabaseType.ColumnPrimaryKey
                                    Dim N9 As New MyTreeNode(V.ToDatabaseString, DC.ID, TypeNode, DC, Me, N2)
                                    N2.Nodes.Add(N9)
                                End If
                            End If
                        Next

                        Dim Enumerator As IDictionaryEnumerator = DT.DataBase.PrimaryKeys.GetEnumerator
                        Dim KeyPair1 As DictionaryEntry
                        Do While Enumerator.MoveNext

                            KeyPair1 = CType(Enumerator.Current, DictionaryEntry)
                            Dim PK As MyPrimaryKey = CType(KeyPair1.Value, MyPrimaryKey)
                            If PK.TableID = DT.ID Then
                                Dim N9 As New MyTreeNode(PK.KeyName, PK.TableID, MyTreeNode.DatabaseType.PrimaryKey, PK, Me, N3)
                                N3.Nodes.Add(N9)

                            End If
                        Loop

                        Dim ListeINX As ArrayList = DT.DataBase.Indexs.toArray
                        For i = 0 To ListeINX.Count - 1
                            Dim INX As MyDatabaseIndex = CType(ListeINX.Item(i), MyDatabaseIndex)
                            If INX.TABLE_ID = DT.ID Then
                                Dim N9 As New MyTreeNode(INX.KeyName, INX.ID_OBJECT, MyTreeNode.DatabaseType.Index, INX, Me, N7)
                                N7.Nodes.Add(N9)
                            End If
                        Next

                        Dim ListeREQ As ArrayList = DT.DataBase.Requetes.toArray
                        For i = 0 To ListeREQ.Count - 1
                            Dim REQ As MyDatabaseRequete = CType(ListeREQ.Item(i), MyDatabaseRequete)
                            If REQ.TABLE_ID = DT.ID Then
                                Dim N9 As New MyTreeNode(REQ.KeyName, REQ.ID_OBJECT, MyTreeNode.DatabaseType.Requete, REQ, Me, N8)
                                N8.Nodes.Add(N9)
                            End If
                        Next

                        Dim ListeReferences As ArrayList = DT.DataBase.ForeignKeys.toArray
                        For i = 0 To ListeReferences.Count - 1
                            Dim R As MyForeignKey = CType(ListeReferences.Item(i), MyForeignKey)
                            If R.TableID = DT.ID Then
                                Dim N9 As New MyTreeNode(R.KeyName, R.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, R, Me, N4)
                                N4.Nodes.Add(N9)
                            End If
                        Next

                        Dim ListeDV As ArrayList = DT.DataBase.DefaultValues.toArray
                        For i = 0 To ListeDV.Count - 1
                            Dim DV As MyDefaultValue = CType(ListeDV.Item(i), MyDefaultValue)
                            If DV.TableID = DT.ID Then
                                Dim N9 As New MyTreeNode(DV.KeyName, DV.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, DV, Me, N6)
                                N6.Nodes.Add(N9)
                            End If
                        Next

                        Dim ListeCC As ArrayList = DT.DataBase.CheckConstraints.toArray
                        For i = 0 To ListeCC.Count - 1
                            Dim CC As MyCheckConstraint = CType(ListeCC.Item(i), MyCheckConstraint)
                            If CC.TableID = DT.ID Then
                                Dim N9 As New MyTreeNode(CC.KeyName, CC.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, CC, Me, N5)
                                N5.Nodes.Add(N9)
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds a view node with a single "Colonnes" category. Columns are matched on VueID instead
    ''' of TableID and typed from the view's own variables. Key overrides are not applied to view
    ''' columns.
    ''' </summary>
    Friend Sub RefreshVue(ByVal N As Selrazo.Data.Formes.Database.MyTreeNode, ByVal V As MyDatabaseVue) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshVue
        N.Nodes.Clear()
        Dim N1 As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(N1)

        Dim Liste As ArrayList = V.DataBase.Columns.toArray
        Dim i As Integer

        For i = 0 To Liste.Count - 1
            Dim DC As MyDatabaseColumn = CType(Liste.Item(i), MyDatabaseColumn)
            ' Database-wide column list again; only columns belonging to this view pass.
            If DC.VueID = V.ID_OBJECT Then
                Dim Var As Selrazo.Parseur.MyVariable = V.Variables.Variable(DC.ColumnName)
                Dim ChaineVariable As String = DC.ColumnName
                If Var Is Nothing = False Then
                    Dim TypeNode As Selrazo.Data.Formes.Database.MyTreeNode.DatabaseType
                    Select Case Var.mType
                        Case Selrazo.Parseur.MyVariable.TypeDeVariable.C
                            TypeNode = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else
                            TypeNode = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select

                    Dim N8 As New MyTreeNode(Var.ToDatabaseString, DC.ID, TypeNode, DC, Me, N1)
                    N1.Nodes.Add(N8)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Finds the view through its database node, under category index 1 ("Vues") as built by
    ''' RefreshBase, and rebuilds it the same way as RefreshVue(N, V).
    ''' </summary>
    Friend Sub RefreshVue(ByVal V As MyDatabaseVue) Implements Selrazo.Data.Database.IDatabaseExplo.RefreshVue
        For Each N As Selrazo.Data.Formes.Database.MyTreeNode In TreeView1.Nodes.Item(0).Nodes
            If N.ID = V.DataBase.ID Then
                For Each N1 As Selrazo.Data.Formes.Database.MyTreeNode In N.Nodes.Item(1).Nodes
                    If N1.ID = V.ID_OBJECT Then
                        N1.Nodes.Clear()
                        Dim N2 As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N1)
                        N1.Nodes.Add(N2)

                        Dim Liste As ArrayList = V.DataBase.Columns.toArray
                        Dim i As Integer
                        For i = 0 To Liste.Count - 1
                            Dim DC As MyDatabaseColumn = CType(Liste.Item(i), MyDatabaseColumn)
                            If DC.VueID = V.ID_OBJECT Then
                                Dim Var As Selrazo.Parseur.MyVariable = V.Variables.Variable(DC.ColumnName)
                                Dim ChaineVariable As String = DC.ColumnName

                                If Var Is Nothing = False Then

                                    Dim TypeNode As Selrazo.Data.Formes.Database.MyTreeNode.DatabaseType
                                    Select Case Var.mType
                                        Case Selrazo.Parseur.MyVariable.TypeDeVariable.C
                                            TypeNode = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            TypeNode = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select

                                    Dim N3 As New MyTreeNode(Var.ToDatabaseString, DC.ID, TypeNode, DC, Me, N2)
                                    N2.Nodes.Add(N3)

                                End If
                            End If
                        Next

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The on... members relay calls made through IDatabaseExplo to this control's events, adding
    ''' this control as sender where the event takes one.
    ''' </summary>
    Public Sub onOuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean) Implements Selrazo.Data.Database.IDatabaseExplo.onOuvreDonnees
        RaiseEvent OuvreDonnees(DT, IsTemporaire)
    End Sub


    Public Sub onOuvreMSH(ByVal PathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onOuvreMSH
        RaiseEvent OuvreMSH(Me, PathMSH)
    End Sub

    Public Sub onAjouteMSH(ByVal PathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onAjouteMSH
        RaiseEvent AjouteMSH(Me, PathMSH)
    End Sub

    Public Sub onActiveMSH(ByVal PathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onActiveMSH
        RaiseEvent ActiveMSH(Me, PathMSH)
    End Sub

    Public Sub onCloseMSH(ByVal PathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onCloseMSH
        RaiseEvent CloseMSH(Me, PathMSH)
    End Sub


    Public Sub onChangeTable(ByVal PathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onChangeTable
        RaiseEvent ChangeTable(Me, PathMSH)
    End Sub
    Public Sub onRenameTable(oldPathMSH As String, NewPathMSH As String) Implements Selrazo.Data.Database.IDatabaseExplo.onRenameTable
        RaiseEvent RenameTable(Me, oldPathMSH, NewPathMSH)
    End Sub

    ''' <summary>
    ''' Dropped while LockEvent is True, so only check changes made outside RefreshCarte reach the
    ''' host.
    ''' </summary>
    Public Sub onCheck(ByVal PathSELRAZO As String) Implements Selrazo.Data.Database.IDatabaseExplo.onCheck
        If LockEvent = False Then RaiseEvent Check(Me, PathSELRAZO)
    End Sub
    Public Sub onUnCheck(ByVal PathSELRAZO As String) Implements Selrazo.Data.Database.IDatabaseExplo.onUnCheck
        If LockEvent = False Then RaiseEvent UnCheck(Me, PathSELRAZO)
    End Sub

    'ajoute une base de donnees
    Public Sub AddBase(ByVal DB As MyDatabase) Implements Selrazo.Data.Database.IDatabaseExplo.AddBase
        ' Appends one database node under the root and builds it collapsed.
        Dim N As New MyTreeNode(DB.DatabaseName, DB.ID, MyTreeNode.DatabaseType.Database, DB, Me, TreeView1.Nodes.Item(0))
        TreeView1.Nodes.Item(0).Nodes.Add(N)
        RefreshBase(N, DB, False)
    End Sub
    'retire une base de donnees
    Public Sub RemoveBase(ByVal DB As MyDatabase) Implements Selrazo.Data.Database.IDatabaseExplo.RemoveBase
        ' Removes only the first node whose ID matches, then stops iterating over the collection
        ' it has just changed.
        For Each N As Selrazo.Data.Formes.Database.MyTreeNode In TreeView1.Nodes.Item(0).Nodes
            If N.ID = DB.ID Then
                TreeView1.Nodes.Item(0).Nodes.Remove(N)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Exposes the designer image lists to other classes.
    ''' </summary>
    Public Function GetIL16() As ImageList
        Return IL16
    End Function
    Public Function GetImageListTree() As ImageList
        Return ImageList1
    End Function
    ''' <summary>
    ''' The list menu is created on Load, so ListView1.ContextMenuStrip is Nothing until the control
    ''' has loaded.
    ''' </summary>
    Private Sub Explo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DefineMenu()
    End Sub
    ''' <summary>
    ''' Lets Init run on the UI thread when Init_Explorateur is called from another thread.
    ''' </summary>
    Private Delegate Sub MyInitSub(ByVal Filter As String)
    ''' <summary>
    ''' Runs Init directly on the UI thread; from any other thread it queues Init with BeginInvoke
    ''' and returns before the tree is built.
    ''' </summary>
    Public Sub Init_Explorateur(ByVal Filter As String)
        If Me.InvokeRequired = False Then
            Init(Filter)
        Else
            Dim Si As MyInitSub = AddressOf Init
            Dim args() As Object = {Filter}
            BeginInvoke(Si, args)
        End If
    End Sub
    ''' <summary>
    ''' Builds the tree for the chosen TypeExplo, appends its icons to ImageList2 and adds the
    ''' list's three columns; the column-adding steps run on every call.
    ''' </summary>
    Public Sub Init(ByVal Filter As String)
        ' Example: "*.xml;*.log" gives {".xml", ".log"}.
        mFilterPattern = Filter.Replace("*", "").Split(";"c)

        ' Without configuration no libraries can be read, so nothing else is built, although the
        ' filter is already set.
        If Selrazo.Config.Déclarations.CONFIG Is Nothing Then Exit Sub

        ' A: is skipped so the floppy drive is not touched; the first drive with a Windows folder
        ' wins.
        For Each Row As String In System.Environment.GetLogicalDrives
            If Row = "A:\" Then Continue For
            If Directory.Exists(Row & "Windows") Then
                mWindowsLecteur = Row
                Exit For
            End If
        Next
        ' Appends six images after the database symbols: indexes 16 and 17 for the desktop and
        ' documents icons, 18 to 20 from IL16, 21 for the explorer icon. When an icon cannot be
        ' had, IL16 image 18 takes its slot so the later positions do not shift.
        If mExploType = ExploType.Complet Then
            Try

                ' Reads the icon of a Bureau.scf shortcut under the roaming application data
                ' folder; a missing file gives Nothing and the fallback image is used.
                Dim Ic As Icon = GetIcon(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf")

                If Ic Is Nothing = False Then

                    ImageList2.Images.Add(Ic)
                Else

                    ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                End If

            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
            End Try


            Try
                ' GetIcon gives Nothing for a folder path, so this slot normally receives the
                ' fallback image.
                Dim Ic As Icon = GetIcon(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal))
                If Ic Is Nothing = False Then

                    ImageList2.Images.Add(Ic)
                Else

                    ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                End If
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
            End Try

            ImageList2.Images.Add(New Bitmap(Me.IL16.Images(27)))
            ImageList2.Images.Add(New Bitmap(Me.IL16.Images(12)))
            ImageList2.Images.Add(New Bitmap(Me.IL16.Images(30)))


            Try
                Dim Ic As Icon = GetIcon(mWindowsLecteur & "Windows\explorer.exe")

                If Ic Is Nothing = False Then

                    ImageList2.Images.Add(Ic)
                Else

                    ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                End If
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
            End Try


            Dim N As MyTreeNode = CType(TreeView1.Nodes.Item(0), MyTreeNode)
            ' The database branch is rebuilt and its root opened before the library and drive
            ' branches are filled.
            RefreshBases()
            N.Expand()

            ' 15 is the position of the "Dossier" symbol in ImageList2.
            TreeView1.Nodes.Item(1).ImageIndex = 15
            ' Old library children are dropped before RefreshLibrairies adds current ones.
            TreeView1.Nodes.Item(1).Nodes.Item(0).Nodes.Clear()
            TreeView1.Nodes.Item(1).Nodes.Item(0).ImageIndex = 15
            RefreshLibrairies()
            AjoutLecteurs()

            ' Column order matters: ListView1_ColumnClick treats 0 as name, 1 as size and 2 as
            ' date.
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Nom")), 150, HorizontalAlignment.Left)
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Taille")), 80, HorizontalAlignment.Right)
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Date")), 150, HorizontalAlignment.Left)
            Try

                ' Selects the second library under "Librairies", which lists its folder through
                ' AfterSelect; with fewer than two libraries the index throws and the selection is
                ' skipped.
                TreeView1.SelectedNode = TreeView1.Nodes.Item(1).Nodes.Item(0).Nodes.Item(1)
            Catch ex As Exception

            End Try

        ElseIf mExploType = ExploType.Librairies Then
            ' Removing the database root makes "Bureau" node 0, which GetIndexBureau then reports.
            If TreeView1.Nodes.Item(0).Text = "Bases de données" Then TreeView1.Nodes.RemoveAt(0)

            Try

                Dim Ic As Icon = GetIcon(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf")

                If Ic Is Nothing = False Then

                    ImageList2.Images.Add(Ic)
                Else

                    ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                End If

            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
            End Try


            ' Only three images are appended in this mode (desktop, one from IL16, explorer), at
            ' indexes 16 to 18.
            ImageList2.Images.Add(New Bitmap(Me.IL16.Images(27)))

            Try
                Dim Ic As Icon = GetIcon(mWindowsLecteur & "Windows\explorer.exe")

                If Ic Is Nothing = False Then

                    ImageList2.Images.Add(Ic)
                Else
                    ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                End If
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
            End Try

            ' Same folder symbol as in Complet mode, now addressed at node 0.
            TreeView1.Nodes.Item(0).ImageIndex = 15
            TreeView1.Nodes.Item(0).Nodes.Item(0).Nodes.Clear()
            TreeView1.Nodes.Item(0).Nodes.Item(0).ImageIndex = 15
            TreeView1.Nodes.Item(0).Nodes.Item(0).Text = "Librairies"
            ' Node 1 under "Bureau" is "Poste de travail", so drives never appear in this mode and
            ' the drive menu actions cannot be reached.
            TreeView1.Nodes.Item(0).Nodes.Item(1).Remove()

            RefreshLibrairies()
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Nom")), 150, HorizontalAlignment.Left)
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Taille")), 80, HorizontalAlignment.Right)
            ListView1.Columns.Add((LANGMESSAGES.GetStringByNumber("Colonne.Date")), 150, HorizontalAlignment.Left)
            TreeView1.Nodes.Item(0).Expand()
            TreeView1.Nodes.Item(0).Nodes.Item(0).Expand()
        End If
    End Sub
    ''' <summary>
    ''' Repaints the splitter so it follows the new size.
    ''' </summary>
    Public Sub Explorateur_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Splitter1.Invalidate()
    End Sub
    ''' <summary>
    ''' The splitter's Orientation after the drag chooses the layout: Haut shows the file list under
    ''' the tree, any other value hides the list and lets the tree fill the panel.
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
    ''' Example: drive "C:\" becomes a node "C:" whose FullPath ends "Poste de travail\C:", which
    ''' DeterminerCheminDossier turns back into "C:\". SousRepVerif runs first because addnode reads
    ''' its result.
    ''' </summary>
    Private Sub AjoutLecteurs()
        For Each driv As String In System.Environment.GetLogicalDrives
            If Directory.Exists(driv) Then
                SousRepVerif(driv)
                addnode(driv.TrimEnd("\"c), TreeView1.Nodes.Item(GetIndexBureau).Nodes.Item(1), driv)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the library nodes from CONFIG.GENERAL.Libs: each key becomes a node text and each
    ''' value its folder. addnode uses whatever SousRepExiste was last left at, since no subfolder
    ''' check runs here.
    ''' </summary>
    Public Sub RefreshLibrairies()
        TreeView1.Nodes.Item(GetIndexBureau).Nodes.Item(0).Nodes.Clear()
        For Each Kvp As KeyValuePair(Of String, String) In CONFIG.GENERAL.Libs
            addnode(Kvp.Key, TreeView1.Nodes.Item(GetIndexBureau).Nodes.Item(0), Kvp.Value)
        Next
    End Sub
    ''' <summary>
    ''' Suffix match on the full path, ignoring case: looking for "GEO" also accepts a node
    ''' "NEOGEO".
    ''' </summary>
    Public Function NodeExist(ByVal N As TreeNode, ByVal Text As String) As TreeNode
        For Each node As TreeNode In N.Nodes
            If node.FullPath.ToUpper.EndsWith(Text.ToUpper) Then Return node
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the library branch only when no node already ends with the name.
    ''' </summary>
    Public Sub AddLib(ByVal Chemin As String, ByVal Nom As String)
        Dim N As TreeNode = NodeExist(TreeView1.Nodes.Item(GetIndexBureau).Nodes.Item(0), Nom)
        If N Is Nothing = True Then RefreshLibrairies()
    End Sub
    ''' <summary>
    ''' Removes the node whose text equals the name (case ignored) and rebuilds from CONFIG; the
    ''' name stays gone only if it was already removed from the configuration.
    ''' </summary>
    Public Sub DelLib(ByVal Nom As String)
        For Each N As TreeNode In TreeView1.Nodes.Item(GetIndexBureau).Nodes.Item(0).Nodes
            If N.Text.ToUpper = Nom.ToUpper Then
                N.Remove()
                RefreshLibrairies()
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the index of "Bureau": 1 in Complet mode, 0 once the database root has been removed.
    ''' </summary>
    Public Function GetIndexBureau() As Integer
        If TreeView1.Nodes.Item(0).Text = "Bases de données" Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Library nodes are renamed in the configuration after a valid name and confirmation; database
    ''' nodes let MyTreeNode.Rename decide and receive e so it can cancel; edits on any other node
    ''' are cancelled.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        If IsLibrairieNode(e.Node) Then
            Dim d As TreeNode = e.Node
            ' 18 is the length of "Bureau\Librairies\", so this leaves the library name, e.g.
            ' "GEO".
            Dim AncienNom As String = d.FullPath.Substring(18)
            If e.Label <> "" Then

                ' The new name is validated and then stored upper-cased, so "geo2" becomes "GEO2"
                ' in the configuration and in the event.
                If Selrazo.Config.Fonctions.IsValidNomVariableMMT(e.Label) Then
                    'renomme la librairie
                    If LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Controls.7", "NEW", e.Label.ToUpper), "LIB", AncienNom) = DialogResult.OK Then
                        ' The configuration is saved before the event, so handlers already see the
                        ' new name.
                        CONFIG.GENERAL.mLibs.Rename(AncienNom, e.Label.ToUpper)
                        Selrazo.Config.Configuration.MyCONFIG.Save()
                        RaiseEvent RenameLibrairie(AncienNom, e.Label.ToUpper)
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
            Dim N As Selrazo.Data.Formes.Database.MyTreeNode = CType(e.Node, Selrazo.Data.Formes.Database.MyTreeNode)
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
    ''' Editing is allowed only for nodes IsLibrairieNode accepts; every other node's edit,
    ''' including database nodes, is cancelled here.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If IsLibrairieNode(e.Node) = False Then
            e.CancelEdit = True
        ElseIf IsBDDNode(e.Node) Then
            Dim N As Selrazo.Data.Formes.Database.MyTreeNode = CType(e.Node, Selrazo.Data.Formes.Database.MyTreeNode)
            N.SetLabelEdit(e)
        End If
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only labels are refused before AfterLabelEdit sees them.
    ''' </summary>
    Private Sub TreeView1_ValidateLabelEdit(ByVal sender As Object, ByVal e As ValidateLabelEditEventArgs) Handles TreeView1.ValidateLabelEdit
        If e.Label.Trim = "" Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Only the drive, library and database branches are browsable. The list is cleared before the
    ''' path test, so a node that maps to no folder leaves the list empty.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode Is Nothing = True Then Exit Sub
        If TreeView1.SelectedNode.FullPath = Nothing Then Exit Sub
        If TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Poste de travail\") Or _
            TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Librairies") Or
            TreeView1.SelectedNode.FullPath.StartsWith("Bases de données") Then


            Try
                Dim Chemin As String = DeterminerCheminDossier(e.Node)
                ListView1.Items.Clear()
                If String.IsNullOrEmpty(Chemin) Then Exit Sub
                ' Keeps the node's own icon when it is selected.
                TreeView1.SelectedImageIndex = e.Node.ImageIndex
                ListeRep(e.Node, Chemin)
                AfficherContenuDossier(Chemin)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Expanding or collapsing a database node by mouse is cancelled, so those nodes open only
    ''' through code or the keyboard; plain folder nodes are unaffected.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If TypeOf e.Node Is Selrazo.Data.Formes.Database.MyTreeNode Then
            If e.Action = TreeViewAction.ByMouse Then e.Cancel = True
        End If

    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        If TypeOf e.Node Is Selrazo.Data.Formes.Database.MyTreeNode Then
            If e.Action = TreeViewAction.ByMouse Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the tree's MyDoubleClick event and lets the database node act, for example opening a
    ''' table.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MyDoubleClick
        If Me.TreeView1.SelectedNode Is Nothing = False Then
            If TypeOf (Me.TreeView1.SelectedNode) Is Selrazo.Data.Formes.Database.MyTreeNode Then
                CType(Me.TreeView1.SelectedNode, Selrazo.Data.Formes.Database.MyTreeNode).onDoubleClick(False)
                Invalidate(Me.TreeView1.SelectedNode.Bounds)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A single left click near the start of an open table node acts like a double-click on it. The
    ''' offsets test against the label's bounds and are negative for clicks left of the label, so
    ''' clicks on the node image also count.
    ''' </summary>
    Private Sub TreeNode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim TN As TreeNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
        If TN Is Nothing = False Then
            If TypeOf TN Is Selrazo.Data.Formes.Database.MyTreeNode Then
                Dim MTN As Selrazo.Data.Formes.Database.MyTreeNode = CType(TN, Selrazo.Data.Formes.Database.MyTreeNode)
                If MTN.TypeObjet = MyTreeNode.DatabaseType.Table Then
                    If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                        If (e.X - MTN.Bounds.X) < 16 And (e.Y - MTN.Bounds.Y) < 16 Then
                            If MTN.IsOpen = True Then
                                MTN.onDoubleClick(False)
                                Me.TreeView1.Invalidate(MTN.Bounds)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the real subfolders when a folder node opens, replacing its placeholder child.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Try

            Dim Chemin As String = DeterminerCheminDossier(e.Node)
            If String.IsNullOrEmpty(Chemin) Then Exit Sub

            ListeRep(e.Node, Chemin)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' True only for nodes directly under "Bureau\Librairies" whose name is a configured library:
    ''' "Bureau\Librairies\GEO" can pass, "Bureau\Librairies\GEO\Sub" cannot.
    ''' </summary>
    Public Function IsLibrairieNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bureau\Librairies\") = True Then
            Dim Diff As String = N.FullPath.Substring(18)
            If Diff.IndexOf("\") = -1 Then
                Return CONFIG.GENERAL.Libs.NomExist(Diff)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Any node below the database root counts, including category nodes and leaves.
    ''' </summary>
    Public Function IsBDDNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bases de données\") = True Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Maps a tree node to the folder it shows, with a trailing separator, or returns "" when the
    ''' node is not a browsable folder. Every call also raises AffichePanel(0, path) and
    ''' AffichePanel(1, ""), so the drag and menu handlers reset the panels too. The offsets 20, 17,
    ''' 18 and 24 are the lengths of the root prefixes and break if any of those node texts change.
    ''' </summary>
    Private Function DeterminerCheminDossier(ByVal Parent As TreeNode) As String
        Dim Chemin As String
        If Parent.FullPath.StartsWith("Bureau\Mes documents") Then
            Chemin = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & Parent.FullPath.Substring(20)
        ElseIf Parent.FullPath.StartsWith("Bases de données") Then
            If Parent.FullPath = "Bases de données" Then
                Chemin = ""
            Else
                ' Example: "Bases de données\Cadastre" gives "Cadastre"; a deeper node such as a
                ' table contains "\" and maps to no folder.
                Dim NomBase As String = Parent.FullPath.Substring(17)
                If NomBase.IndexOf("\") > -1 Then

                    Chemin = ""

                Else
                    Dim DB As MyDatabase = Selrazo.Data.Declarations.DataBases(NomBase)
                    If DB Is Nothing = False Then
                        Chemin = DB.Path & IO.Path.DirectorySeparatorChar
                    Else
                        Chemin = ""
                    End If
                End If
            End If
        ElseIf Parent.FullPath.StartsWith("Bureau\Librairies") Then
            If Parent.FullPath = "Bureau\Librairies" Then
                Chemin = ""
            Else
                Dim Diff As String = Parent.FullPath.Substring(18)
                If Diff.IndexOf("\") > -1 Then
                    ' Example: "Bureau\Librairies\GEO\Sub" with GEO configured as "D:\Carto" gives
                    ' "D:\Carto\Sub\"; the library root itself gives "D:\Carto\".
                    Chemin = (CONFIG.GENERAL.Libs(Diff.Substring(0, Diff.IndexOf("\"))) & Diff.Substring(Diff.IndexOf("\")) & "\").Replace("\"c, IO.Path.DirectorySeparatorChar)
                Else
                    Chemin = CONFIG.GENERAL.Libs(Diff) & IO.Path.DirectorySeparatorChar
                End If

            End If
        ElseIf Parent.FullPath.StartsWith("Bureau\Classes") Then
            Chemin = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Graphiques") Then
            Chemin = ""
        ElseIf Parent.FullPath = "Bureau\Poste de travail" Then
            Chemin = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Poste de travail\") Then
            ' Example: "Bureau\Poste de travail\C:\Data" gives "C:\Data\".
            Chemin = (Parent.FullPath.Substring(24) & "\").Replace("\"c, IO.Path.DirectorySeparatorChar)
            ' The root "/" of a Linux drive list would double the separator.
            If Chemin.StartsWith(IO.Path.DirectorySeparatorChar & IO.Path.DirectorySeparatorChar) Then Chemin = Chemin.Substring(1)
        Else
            Chemin = ""
        End If
        RaiseEvent AffichePanel(0, Chemin)
        RaiseEvent AffichePanel(1, "")
        Return Chemin
    End Function
    ''' <summary>
    ''' Adds one node per accessible subfolder of Chemin under parent, skipping names already
    ''' present, then drops the placeholder child. Any exception, such as access denied, silently
    ''' ends the listing and leaves the placeholder in place.
    ''' </summary>
    Private Sub ListeRep(ByVal parent As System.Windows.Forms.TreeNode, ByVal Chemin As String)
        Dim Dirinfo As New DirectoryInfo(Chemin)

        Try
            For Each sDir As String In Directory.GetDirectories(Chemin)
                Dirinfo = New DirectoryInfo(sDir)
                ' The attribute string must be exactly "Directory", so folders marked hidden,
                ' system, read-only or with any other flag are not shown.
                If Dirinfo.Attributes.ToString = System.IO.FileAttributes.Directory.ToString Then
                    Dim nom As String = IO.Path.GetFileName(sDir)

                    ' Sets SousRepExiste for this folder just before addnode reads it.
                    SousRepVerif(sDir)

                    If AlReadyAdd(parent, nom) = False Then addnode(nom, parent, sDir)

                End If
            Next

            If parent Is Nothing = False Then
                If parent.Nodes.Count > 0 Then
                    ' The placeholder is removed only after real children exist, so the expand
                    ' glyph stays visible during the listing.
                    If parent.Nodes(0).Text = "TmpNodeCrééParLeTreeView" Then
                        parent.Nodes(0).Remove()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Matches node text by case-insensitive suffix, so an existing "OldData" makes "Data" count as
    ''' already added.
    ''' </summary>
    Private Function AlReadyAdd(ByVal Parent As TreeNode, ByVal Chemin As String) As Boolean
        For Each N As TreeNode In Parent.Nodes
            If N.Text.ToUpper.EndsWith(Chemin.ToUpper) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Records in SousRepExiste whether the folder has at least one subfolder, reading only until
    ''' the first one is found; any error leaves it False.
    ''' </summary>
    Private Sub SousRepVerif(ByVal Chemin As String)
        Try
            SousRepExiste = False

            'verif si il existe des sous repertoire
            If Chemin = "A:\" Or Chemin = "E:\" Then
                ' A:\ and E:\ are assumed to have subfolders without reading them, so those drives
                ' get an expand glyph and are not accessed until expanded.
                SousRepExiste = True
                Exit Sub
            End If
            Try
                For Each sDir As String In Directory.GetDirectories(Chemin)
                    If Directory.Exists(sDir) Then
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
    ''' Adds a node for a library or folder. A library that shares its name with a registered
    ''' database is removed again, libraries get image 0, and folders get a freshly appended icon. A
    ''' node whose folder has subfolders gets a placeholder child so it shows an expand glyph.
    ''' </summary>
    Private Sub addnode(ByVal nom As String, ByVal parent As TreeNode, ByVal Chemin As String)
        Try

            ' The node is added before the tests because FullPath, which IsLibrairieNode reads,
            ' needs the node to be in the tree.
            Dim Node As TreeNode = parent.Nodes.Add(nom)

            Dim Added As Boolean = False
            Dim IsLibrairie As Boolean = False
            If IsLibrairieNode(Node) Then
                IsLibrairie = True
                ' A library named like a registered database is not shown.
                If Selrazo.Data.Declarations.DataBases.DatabaseExiste(nom) Then
                    Added = True

                End If
            End If

            If Added = False Then
                If IsLibrairie Then
                    ' Index 0 is the "Librairies" symbol.
                    Node.ImageIndex = 0
                    If SousRepExiste Then
                        Node.Nodes.Add("TmpNodeCrééParLeTreeView")
                    End If
                Else


                    If Directory.Exists(Chemin) Then
                        Try

                            Try


                                ' Each folder node appends its own image, so ImageList2 grows with
                                ' every folder added; on failure IL16 image 18 is used instead.
                                ImageList2.Images.Add(GetIcon(Chemin))
                            Catch ex As Exception

                                ImageList2.Images.Add(New Bitmap(Me.IL16.Images(18)))
                            End Try
                            ' The image just appended is the last one in ImageList2.
                            Node.ImageIndex = ImageList2.Images.Count - 1
                        Catch ex As Exception

                        End Try
                    End If

                    If SousRepExiste Then
                        Node.Nodes.Add("TmpNodeCrééParLeTreeView")
                    End If
                End If
            Else
                parent.Nodes.Remove(Node)

            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Clearing mRepEnCours makes the next listing count as a new folder, so icons and files are
    ''' read again.
    ''' </summary>
    Public Sub Rafraichir(ByVal Chemin As String)
        mRepEnCours = Nothing
        AfficherContenuDossier(Chemin)
    End Sub
    ''' <summary>
    ''' Lists the files of Chemin that pass the filter. Icons are built once per extension and kept
    ''' with FIs2 for the folder shown, and the list is redrawn from FIs2 with the current sort.
    ''' </summary>
    Private Sub AfficherContenuDossier(ByVal Chemin As String)

        '   Récupérer la liste des fichiers du répertoire
        If String.IsNullOrEmpty(Chemin) Then Exit Sub

        Dim dirInfo As New DirectoryInfo(Chemin)
        Dim FIs() As FileInfo
        Try
            ' An unreadable folder empties the cache and leaves the list as it was before this
            ' call.
            FIs = dirInfo.GetFiles()
        Catch ex As Exception
            ' Aucune authorisation d'accès au folder
            FIs2.Clear()
            Exit Sub
        End Try

        '   Le contenu du dossier est-il le même que le contenu courant de la listview ?
        If Chemin <> mRepEnCours Or FIs.Length <> FIs2.Count Then
            '   Non : il faut vider l'affichage de la listview
            HashIco.Clear()
            ' Rebuilt when the folder changed or its file count differs from FIs2.Count. FIs2
            ' holds only files that pass the filter, so a folder with any other file is rebuilt on
            ' every call. The icon tables and ImageList1 are cleared with FIs2, so icon indexes
            ' restart at 0.
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()
            FIs2.Clear()

            ' Recorded before the empty-folder exit, so an empty folder is also treated as
            ' current.
            mRepEnCours = Chemin
            '   Si le dossier est vide ...
            If FIs.Length = 0 Then
                ' The list was cleared by the caller's path, so an empty folder shows nothing.
                FIs2.Clear()
                Exit Sub
            End If

            Dim curFI As FileInfo
            Dim curMyFI As MyFileInfo
            Dim BM As Bitmap
            Dim IC As Icon
            Dim Numicone As Integer
            ' Tracks the next free index in ImageList1, which was just cleared.
            Numicone = 0

            For Each curFI In FIs
                ' Files whose extension is not in mFilterPattern are not listed at all.
                If IsExtensionOK(curFI.Extension) Then
                    curMyFI = New MyFileInfo(curFI)

                    ' Only the first file of each extension makes an icon; later files reuse its
                    ' index. Example: ".selrazo" first gets 0, ".jpg" next gets 1, and a second
                    ' ".selrazo" reuses 0.
                    If HashIco.ContainsKey(curFI.Extension) = False Then
                        ' Extensions with a program symbol use it; all others take the system icon
                        ' associated with this first file.
                        If IsMisBmpExtensionOK(curFI.Extension) Then
                            BM = GetBitmapExtension(curFI)
                            HashIconeIndex.Add(curMyFI.Extension, Numicone)
                            HashIco.Add(curMyFI.Extension, BM)

                            ImageList1.Images.Add(BM)
                            Numicone += 1
                        Else
                            Try

                                IC = GetIcon(Chemin & curMyFI.Name)
                                HashIconeIndex.Add(curMyFI.Extension, Numicone)
                                HashIco.Add(curMyFI.Extension, IC)
                                ImageList1.Images.Add(IC)
                                Numicone += 1
                            Catch ex As Exception
                                ' The fallback image still takes a slot in ImageList1, but HashIco
                                ' records Nothing, so files of this extension get index -1 below.
                                HashIconeIndex.Add(curMyFI.Extension, Numicone)
                                ImageList1.Images.Add(New Bitmap(Me.IL16.Images(18)))
                                Numicone += 1
                                IC = Nothing
                                HashIco.Add(curMyFI.Extension, IC)
                            End Try
                        End If
                    End If

                    ' An extension whose icon could not be obtained gets -1, and such files are
                    ' left out of the list below.
                    If HashIco(curMyFI.Extension) Is Nothing = True Then
                        curMyFI.IconeIndex = -1
                    Else
                        curMyFI.IconeIndex = CType(HashIconeIndex(curMyFI.Extension), Integer)
                    End If
                    FIs2.Add(curMyFI)
                End If
            Next

        End If

        ' Sorting runs on every call, so a column click re-sorts the cached files without
        ' re-reading the folder.
        FIs2.Sort(mTri, mTriOrdre)

        Dim i As Short
        Dim curItem As ListViewItem
        Dim CurMFI As MyFileInfo
        Dim Added As Boolean
        ' Suspends painting while all items are replaced.
        ListView1.BeginUpdate()
        ListView1.Items.Clear()

        For i = 0 To FIs2.Count - 1
            CurMFI = CType(FIs2(i), MyFileInfo)
            '   Ajouter l'item seulement si ses attributes sont compatibles avec la config
            Added = True
            If Added Then

                curItem = New ListViewItem(CurMFI.Name)
                curItem.SubItems.Add(CurMFI.GetChaineLength)
                curItem.SubItems.Add(CurMFI.LastWriteTime.ToString)
                ' Only files with an icon are added; each row shows name, formatted size and last
                ' write time.
                If CurMFI.IconeIndex >= 0 Then ListView1.Items.Add(curItem).ImageIndex = CurMFI.IconeIndex

            End If
        Next
        ListView1.EndUpdate()

    End Sub
    ''' <summary>
    ''' Files without an extension never pass. Example: ".XML" matches ".xml", but "notes" with no
    ''' extension is rejected.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean

        If Ext = Nothing Or Ext = "" Then Return False
        For i As Integer = 0 To mFilterPattern.Length - 1
            If mFilterPattern(i).ToUpper = Ext.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Extensions drawn with a program symbol instead of the system icon; the list is rebuilt on
    ''' each call.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean
        Dim FILTER As String = "*.dbf;*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx"
        Dim mFilterPatternMisBmp() As String = FILTER.Replace("*", "").Split(";"c)
        For i As Integer = 0 To mFilterPatternMisBmp.Length - 1
            If mFilterPatternMisBmp(i).ToUpper = Ext.ToUpper Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Every extension IsMisBmpExtensionOK accepts has a case here, so the symbol name is never
    ''' left empty on that path; ".dbf" and ".selrazo" share a symbol.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As FileInfo) As Bitmap
        Dim NomIcone As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx"
                NomIcone = "PrimaryKey"
            Case ".sql"
                NomIcone = "SQL"
            Case ".mis"
                NomIcone = "Symboles"
            Case ".msh"
                NomIcone = "FondCarte"
            Case ".msx"
                NomIcone = "ForeignKey"
            Case ".selrazo"
                NomIcone = "TableAttributs"
            Case ".mat"
                NomIcone = "Mat"
            Case ".mmg"
                NomIcone = "Barres3D"
            Case ".log"
                NomIcone = "Journal"
            Case ".mic"
                NomIcone = "Mic"
            Case ".xls", ".xlsx"
                NomIcone = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif"
                NomIcone = "Bitmap"
            Case ".dbf"
                NomIcone = "TableAttributs"

        End Select

        Return Selrazo.Config.Symboles.MySymbole.GetBitmap(NomIcone, True, New Rectangle(0, 0, 16, 16))

    End Function
    ''' <summary>
    ''' Returns the icon associated with a file, or Nothing for a folder or a path that does not exist.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As Drawing.Icon
        If Not IO.File.Exists(Filename) Then Return Nothing
        Return System.Drawing.Icon.ExtractAssociatedIcon(Filename)

    End Function
    ''' <summary>
    ''' Resolves the folder from the selected tree node and the file from the focused list item,
    ''' updates both panel slots, then raises exactly one event chosen by extension.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        Dim CheminDossier As String, Fichier As String
        Try


            CheminDossier = DeterminerCheminDossier(TreeView1.SelectedNode())
            If String.IsNullOrEmpty(CheminDossier) Then
                LANGMESSAGES.GetAvertissement("Controls.20")
                Exit Sub
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub

        End Try
        '   Récupérer le nom du fichier sélectionné

        Fichier = ListView1.FocusedItem.Text
        ' Unlike DeterminerCheminDossier, this call sets slot 1 to the file name.
        RaiseEvent AffichePanel(0, CheminDossier)
        RaiseEvent AffichePanel(1, Fichier)

        ' Tests run in order and stop at the first match. Example: "plan.tiff" raises
        ' IMG_DblClick, while "plan.tif" matches no test and raises Autre_DblClick.
        If Fichier.ToUpper.EndsWith(".JPG") Or Fichier.ToUpper.EndsWith(".BMP") Or _
                    Fichier.ToUpper.EndsWith(".GIF") Or Fichier.ToUpper.EndsWith(".ICO") Or _
                    Fichier.ToUpper.EndsWith(".WMF") Or Fichier.ToUpper.EndsWith(".EMF") Or _
                    Fichier.ToUpper.EndsWith(".PNG") Or Fichier.ToUpper.EndsWith(".TIFF") Then
            RaiseEvent IMG_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIGSCHEMA") Then
            RaiseEvent SCHEMA_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIC") Then
            RaiseEvent CARTE_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".SELRAZO") Then
            RaiseEvent SELRAZO_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MSH") Or Fichier.ToUpper.EndsWith(".MSX") Then
            RaiseEvent MSH_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".GPX") Or Fichier.ToUpper.EndsWith(".TCX") Or Fichier.ToUpper.EndsWith(".MGP") Then
            RaiseEvent GPX_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIP") Then
            RaiseEvent MIP_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIV") Then
            RaiseEvent MIV_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".XLS") Or Fichier.ToUpper.EndsWith(".XLSX") Then
            RaiseEvent XLS_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".CSV") Then
            RaiseEvent CSV_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIS") Then
            RaiseEvent MIS_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MIR") Then
            RaiseEvent MIR_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MMG") Then
            RaiseEvent MMG_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".MAT") Then
            RaiseEvent MAT_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".SQL") Then
            RaiseEvent SQL_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".LOG") Then
            RaiseEvent LOG_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".DBF") Then
            RaiseEvent DBF_DblClick(CheminDossier, Fichier)
        ElseIf Fichier.ToUpper.EndsWith(".RAPP") Then
            RaiseEvent RAPP_DblClick(CheminDossier, Fichier)
        Else
            RaiseEvent Autre_DblClick(CheminDossier, Fichier)
        End If

    End Sub


    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Dim LV As System.Windows.Forms.ListView = CType(sender, System.Windows.Forms.ListView)
        Try
            ' The drag carries the full path as text: "C:\Data\" and "routes.selrazo" give
            ' "C:\Data\routes.selrazo".
            Dim TexteSelectionne As String = CType(e.Item, ListViewItem).Text
            Dim CheminDossier As String
            ' The folder comes from the selected tree node, which is the folder whose files the
            ' list shows.
            CheminDossier = DeterminerCheminDossier(TreeView1.SelectedNode())
            If String.IsNullOrEmpty(CheminDossier) Then
                LANGMESSAGES.GetAvertissement("Controls.20")
                Exit Sub
            End If

            If TexteSelectionne <> "" Then
                LV.DoDragDrop(CheminDossier & TexteSelectionne, DragDropEffects.Copy)
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try

    End Sub
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Clicking the column already sorted on flips the order; clicking another column switches
        ' the key and keeps the current order. Assigning 0, 1 and 2 to mTri only matches the
        ' comparisons while SortType.Noms, Tailles and Dates equal 0, 1 and 2.
        Select Case e.Column
            Case 0

                If mTri = MyFileInfos.SortType.Noms Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = 0

            Case 1
                If mTri = MyFileInfos.SortType.Tailles Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = 1

            Case 2
                If mTri = MyFileInfos.SortType.Dates Then
                    If mTriOrdre = MyFileInfos.SortOrdre.Ascending Then
                        mTriOrdre = MyFileInfos.SortOrdre.Descending
                    Else
                        mTriOrdre = MyFileInfos.SortOrdre.Ascending
                    End If
                End If
                mTri = 2

        End Select

        ' Re-lists the selected folder so the new order shows at once.
        Try
            AfficherContenuDossier(DeterminerCheminDossier(TreeView1.SelectedNode))
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new six-item menu on each right-click; the visible items depend on the branch of
    ''' the node. Their positions are what MenuTreeView_Click dispatches on: 0 add library, 1 delete
    ''' library, 2 rename library, 3 new subfolder, 4 delete folder, 5 rename folder.
    ''' </summary>
    Private Sub InitContextMenuStrip(N As TreeNode)
        Dim MyEventHandlerTreeView As New EventHandler(AddressOf MenuTreeView_Click)
        Dim MyContextMenuTreeView As New ContextMenuStrip


        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.1"), MyEventHandlerTreeView, Windows.Forms.Keys.None))
        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.2"), MyEventHandlerTreeView, Windows.Forms.Keys.None))
        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.3"), MyEventHandlerTreeView, Windows.Forms.Keys.None))
        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.4"), MyEventHandlerTreeView, Windows.Forms.Keys.None))
        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.5"), MyEventHandlerTreeView, Windows.Forms.Keys.None))
        MyContextMenuTreeView.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.2.6"), MyEventHandlerTreeView, Windows.Forms.Keys.None))


        Me.TreeView1.ContextMenuStrip = MyContextMenuTreeView


        ' Drive and folder nodes offer adding a library and the folder actions.
        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            Me.TreeView1.ContextMenuStrip.Items.Item(0).Visible = True
            Me.TreeView1.ContextMenuStrip.Items.Item(1).Visible = False
            Me.TreeView1.ContextMenuStrip.Items.Item(2).Visible = False
            Me.TreeView1.ContextMenuStrip.Items.Item(3).Visible = True
            Me.TreeView1.ContextMenuStrip.Items.Item(4).Visible = True
            Me.TreeView1.ContextMenuStrip.Items.Item(5).Visible = True
        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            ' Library nodes offer only deleting and renaming the library. For any other node all
            ' six items stay visible, and MenuTreeView_Click acts on none of them.
            Me.TreeView1.ContextMenuStrip.Items.Item(0).Visible = False
            Me.TreeView1.ContextMenuStrip.Items.Item(1).Visible = True
            Me.TreeView1.ContextMenuStrip.Items.Item(2).Visible = True
            Me.TreeView1.ContextMenuStrip.Items.Item(3).Visible = False
            Me.TreeView1.ContextMenuStrip.Items.Item(4).Visible = False
            Me.TreeView1.ContextMenuStrip.Items.Item(5).Visible = False

        End If

    End Sub
    ''' <summary>
    ''' A right-click on a database node selects it and shows the menu the node builds itself; on
    ''' other nodes a menu appears only in Complet mode. Selecting first makes the menu handlers act
    ''' on the clicked node.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        '   Vérifier que le clic est effectué sur un node
        Dim TN As TreeNode
        TN = TreeView1.GetNodeAt(e.X, e.Y)
        If TN Is Nothing Then Exit Sub
        If TypeOf TN Is Selrazo.Data.Formes.Database.MyTreeNode Then

            If e.Button = Windows.Forms.MouseButtons.Right Then
                TreeView1.SelectedNode = TN
                CType(TN, Selrazo.Data.Formes.Database.MyTreeNode).SetContextMenuStrip()
                Me.TreeView1.ContextMenuStrip.Show(sender, New System.Drawing.Point(e.X, e.Y))
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            End If
        Else
            Try
                If e.Button = Windows.Forms.MouseButtons.Right And TypeExplo = ExploType.Complet Then
                    TreeView1.SelectedNode = TN
                    Me.InitContextMenuStrip(TN)
                    Me.TreeView1.ContextMenuStrip.Show(sender, New System.Drawing.Point(e.X, e.Y))
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows the list menu built by DefineMenu, only in Complet mode.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Right And TypeExplo = ExploType.Complet Then
            Me.ListView1.ContextMenuStrip.Show(sender, New System.Drawing.Point(e.X, e.Y))
        End If

    End Sub
    ''' <summary>
    ''' Dispatches a list menu click by the item's position in its menu, as built by DefineMenu: 0
    ''' open, 1 delete, 2 rename, 4 refresh; 3 is the separator.
    ''' </summary>
    Public Sub MenuListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CheminDossier As String, Fichier As String
        Try
            CheminDossier = DeterminerCheminDossier(TreeView1.SelectedNode())
            If String.IsNullOrEmpty(CheminDossier) Then
                LANGMESSAGES.GetAvertissement("Controls.20")
                Exit Sub
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub

        End Try

        If Not ListView1.FocusedItem Is Nothing Then
            Fichier = ListView1.FocusedItem.Text
        End If
        Dim MyToolStripMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        Select Case MyToolStripMenuItem.GetCurrentParent.Items.IndexOf(MyToolStripMenuItem)

            Case 0
                ' ouvrir le fichier
                If Not ListView1.FocusedItem Is Nothing Then

                    ' Opening reuses the double-click path, so it raises the same events.
                    Me.ListView1_DoubleClick(sender, e)
                End If

            Case 1 'Supprimer fichier
                If Not ListView1.FocusedItem Is Nothing Then


                    ' The file is deleted only after confirmation; the item and the FIs2 entry are
                    ' then removed so the cache still matches the folder without a rescan.
                    If File.Exists(CheminDossier & Fichier) Then
                        If LANGMESSAGES.GetOkCancel("Controls.4", "FICHIER", CheminDossier & Fichier) = DialogResult.OK Then
                            Try
                                File.Delete(CheminDossier & Fichier)
                                ListView1.FocusedItem.Remove()
                                FIs2.Remove(Fichier)
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If
            Case 2 ' RENOMMER

                If Not ListView1.FocusedItem Is Nothing Then

                    ' The dialog is pre-filled with the name minus its extension, and the
                    ' extension is kept. Example: "route.selrazo" with reply "chemin" becomes
                    ' "chemin.selrazo", copied first, then the original deleted.
                    Dim reponse As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.5"), "Renommer un fichier", Fichier.Substring(0, Fichier.LastIndexOf(".")))
                    If reponse <> "" AndAlso File.Exists(CheminDossier & Fichier) Then
                        File.Copy(CheminDossier & Fichier, CheminDossier & reponse & Fichier.Substring(Fichier.LastIndexOf(".")))
                        File.Delete(CheminDossier & Fichier)
                        ListView1.FocusedItem.Text = reponse & Fichier.Substring(Fichier.LastIndexOf("."))
                        FIs2.Rename(Fichier, reponse & Fichier.Substring(Fichier.LastIndexOf(".")))
                    End If
                End If

            ' Forces a full re-read of the folder currently listed.
            Case 4 'refresh
                If Directory.Exists(mRepEnCours) Then
                    Rafraichir(mRepEnCours)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Acts on the selected tree node: for drive and folder nodes it uses the folder path, for a
    ''' library node the library name. Which action runs depends on the clicked item's position, as
    ''' set up in InitContextMenuStrip.
    ''' </summary>
    Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Chemin As String

        Dim MyTreeNode As TreeNode = TreeView1.SelectedNode()


        If MyTreeNode.FullPath.StartsWith("Bureau\Poste de travail\") Then
            ' This path has no trailing separator. Example: "Bureau\Poste de travail\C:\Data\Old"
            ' gives "C:\Data\Old".
            Chemin = MyTreeNode.FullPath.Substring(24).Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Chemin.StartsWith(IO.Path.DirectorySeparatorChar & IO.Path.DirectorySeparatorChar) Then Chemin = Chemin.Substring(1)

            If Directory.Exists(Chemin) Then
                Dim MyToolStripMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

                Select Case MyToolStripMenuItem.GetCurrentParent.Items.IndexOf(MyToolStripMenuItem)

                    Case 0 'ADD LIBRAIRIE

                        Dim reponse As String = InputBox("Entrez un nouveau nom de librairie", "Librairie", "")

                        ' The upper-cased name is checked for duplicates, but the name is stored
                        ' as typed.
                        If CONFIG.GENERAL.Libs.NomExist(reponse.ToUpper) = False And reponse <> "" Then
                            CONFIG.GENERAL.Libs.Add(reponse, Chemin)
                            Selrazo.Config.Configuration.MyCONFIG.Save()
                            ' Refresh only repaints the tree; the new library node shows after the
                            ' library branch is rebuilt, for example by RefreshLibrairies.
                            TreeView1.Refresh()
                        End If


                    Case 3 ' add SOUS REPERTOIRE
                        Dim reponse As String ' nom du repertoire

                        reponse = InputBox("Entrez un nouveau nom de dossier", "Créer un dossier", "")

                        If reponse <> "" Then

                            If Directory.Exists(IO.Path.Combine(Chemin, reponse)) = False Then
                                ' The new folder gets a plain child node, with no icon or
                                ' placeholder.
                                Directory.CreateDirectory(IO.Path.Combine(Chemin, reponse))
                                MyTreeNode.Nodes.Add(reponse)
                            End If
                        End If

                    Case 4 'SUPPRIMER DOSSIER
                        If LANGMESSAGES.GetOkCancel("Controls.8", "DOSSIER", Chemin) = DialogResult.OK Then
                            Try
                                ' Directory.Delete without the recursive flag refuses a non-empty
                                ' folder; the exception is shown as a warning and the node stays.
                                Directory.Delete(Chemin)
                                MyTreeNode.Remove()
                                TreeView1.Refresh()
                            Catch ex As Exception
                                LANGMESSAGES.GetAvertissement(ex.Message)
                            End Try
                        End If

                    Case 5 ' RENOMMER DOSSIER
                        Dim reponse As String
                        reponse = InputBox(LANGMESSAGES.GetStringByNumber("Controls.9"), "Renommer un dossier", "")

                        If reponse <> "" Then
                            Dim Cd As String
                            ' Cd keeps everything up to and including the last separator. Example:
                            ' "C:\Data\Old" gives "C:\Data\", and the folder moves to
                            ' "C:\Data\New".
                            Cd = Chemin.Substring(0, Chemin.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                            If Directory.Exists(Cd & reponse) = False Then
                                Directory.Move(Chemin, Cd & reponse)
                                ' The renamed folder is re-added at the end of its parent's
                                ' children, without icon or placeholder.
                                MyTreeNode.Parent.Nodes.Add(reponse)
                                MyTreeNode.Remove()
                            Else
                                LANGMESSAGES.GetAvertissement("Controls.10", "DOSSIER", Cd & reponse)
                            End If
                        End If


                End Select
            End If

        ElseIf MyTreeNode.FullPath.StartsWith("Bureau\Librairies\") Then
            ' 18 is the length of "Bureau\Librairies\"; only direct library nodes are accepted,
            ' and a subfolder name still containing "\" gets a warning.
            Chemin = MyTreeNode.FullPath.Substring(18)
            If Chemin.IndexOf("\") > -1 Then
                LANGMESSAGES.GetAvertissement("Controls.13")
                Exit Sub
            End If
            Dim MyToolStripMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            Select Case MyToolStripMenuItem.GetCurrentParent.Items.IndexOf(MyToolStripMenuItem)

                Case 1 ' SUPPRIMER LIBRAIRIE
                    If LANGMESSAGES.GetOkCancel("Controls.11", "DOSSIER", Chemin) = Windows.Forms.DialogResult.OK Then
                        MyTreeNode.Remove()
                        ' The library leaves the tree and the in-memory configuration; the
                        ' configuration is not saved here.
                        CONFIG.GENERAL.Libs.Remove(Chemin)
                    End If

                Case 2
                    Dim reponse As String
                    reponse = InputBox(LANGMESSAGES.GetStringByNumber("Controls.12", "DOSSIER", Chemin), "Renommer une librairie", "")

                    If reponse <> "" Then
                        MyTreeNode.Remove()
                        ' The node is removed, the configuration renamed and saved, and listeners
                        ' get the new name upper-cased.
                        CONFIG.GENERAL.Libs.Rename(Chemin, reponse)
                        Selrazo.Config.Configuration.MyCONFIG.Save()
                        RaiseEvent RenameLibrairie(Chemin, reponse.ToUpper)
                    End If
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Builds the list menu in the order MenuListView_Click relies on: open, delete, rename,
    ''' separator, refresh.
    ''' </summary>
    Public Sub DefineMenu()
        Dim MyEventHandler As New EventHandler(AddressOf MenuListView_Click)
        Dim MyContextMenu As New ContextMenuStrip


        MyContextMenu.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.1"), MyEventHandler, Windows.Forms.Keys.None))
        MyContextMenu.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.2"), MyEventHandler, Windows.Forms.Keys.None))
        MyContextMenu.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.3"), MyEventHandler, Windows.Forms.Keys.None))
        ' The separator holds index 3, which is why refresh is dispatched as 4.
        MyContextMenu.Items.Add(New ToolStripSeparator)
        MyContextMenu.Items.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Explo.Context.1.4"), MyEventHandler, Windows.Forms.Keys.None))


        Me.ListView1.ContextMenuStrip = MyContextMenu

    End Sub
    ''' <summary>
    ''' Undocks the panel so its Left can move, keeps the full parent height, remembers the current
    ''' width for the way back, then starts sliding out. Requires a parent.
    ''' </summary>
    Public Sub Reduit()
        Me.Top = 0
        Me.Height = Me.Parent.Height
        Me.Dock = Windows.Forms.DockStyle.None
        mMaxWidth = Me.Width

        mModeDeroulant = ModeDeroulant.Reduction
        mTimer.Start()

    End Sub
    ''' <summary>
    ''' Runs only when the panel is hidden; it becomes visible at its off-screen position and then
    ''' slides in.
    ''' </summary>
    Public Sub Agrandit()
        If Me.Visible = False Then
            mModeDeroulant = ModeDeroulant.Agrandissement
            Me.Visible = True
            mTimer.Start()
        End If
    End Sub
    ''' <summary>
    ''' Moves 20 pixels per tick. Example with width 200: sliding out from Left 0 takes 10 ticks to
    ''' reach -200, where the right edge is at 0 and the panel is hidden; sliding in from -200 takes
    ''' 10 ticks back to 0, where it is docked left again.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
        Select Case mModeDeroulant
            Case ModeDeroulant.Agrandissement
                If Me.Left + Me.Width < mMaxWidth Then
                    Me.Left += 20
                Else
                    Me.Left = 0
                    Me.Dock = Windows.Forms.DockStyle.Left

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
    ''' Both child controls forward mouse entry as one event from this control.
    ''' </summary>
    Private Sub TreeView1_MouseEnter(sender As Object, e As EventArgs) Handles TreeView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    Private Sub ListView1_MouseEnter(sender As Object, e As EventArgs) Handles ListView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub
#End Region


End Class
End Namespace
