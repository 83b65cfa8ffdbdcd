' Builds and keeps up a tree of databases on a form. The tree has a single root, one node per
' database, and under each database a "Tables" root at child index 0 and a "Vues" root at child
' index 1. Each table gets seven category roots, filled by scanning collections that span the
' whole database and keeping the entries whose table ID matches. The refresh methods clear a
' subtree and rebuild it. The single-object overloads find their node by walking the same fixed
' child positions and comparing IDs, so the layout built by RefreshBase is a precondition for
' them. Open and visible state for tables comes from two events that host handlers fill with
' parallel lists. The remaining public events relay node actions to the host, and Check and
' UnCheck are muted while LockEvent is set.
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index


Namespace Formes.Database
Public Class DatabaseExplo
    Implements IDatabaseExplo

    ''' <summary>
    ''' Loads the icons into ImageList1 after InitializeComponent has created it. They are appended
    ''' in a fixed order, so "Librairies" sits at index 0 and "DatabaseCarteUnCheck" at index 14;
    ''' inserting or reordering a line shifts every later index that node code may use.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ImageList1.Images.Add(MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("Database", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("DatabaseTable", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("VariableAnalyse", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("PrimaryKey", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("ForeignKey", True, New RectangleF(0, 0, 16, 16)))
        ' This bitmap is requested with a 12-pixel-wide rectangle, while every other entry uses 16
        ' by 16.
        ImageList1.Images.Add(MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 12, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("SQL", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("ValiderVert", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("DatabaseCarte", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("DatabaseVue", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("DatabaseCarteCheck", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(MySymbole.GetBitmap("DatabaseCarteUnCheck", True, New RectangleF(0, 0, 16, 16)))

    End Sub

#Region " Accesseurs des propriétés "
    ''' <summary>
    ''' Exposes the designer's tree control through the interface. Setting it replaces the reference
    ''' that every refresh and mouse handler below works on.
    ''' </summary>
    Public Property Tree() As MyTreeViewDoubleBuffer Implements IDatabaseExplo.Tree
        Get
            Return TreeView1
        End Get
        Set(ByVal Value As MyTreeViewDoubleBuffer)
            TreeView1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning this public field directly skips the Databases setter, so Tree1 is not linked back
    ''' and the tree is not rebuilt.
    ''' </summary>
    Public mDBs As MyDatabases
    ''' <summary>
    ''' Setting this property links the collection back to this control through Tree1, then rebuilds
    ''' the whole tree. The value must not be Nothing, because Tree1 is set on it before any check.
    ''' </summary>
    Public Property Databases() As MyDatabases Implements IDatabaseExplo.Databases
        Get
            Databases = mDBs
        End Get
        Set(ByVal Value As MyDatabases)
            mDBs = Value
            mDBs.Tree1 = Me
            Init_Explorateur()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' While True, onCheck and onUnCheck return without raising Check or UnCheck. RefreshCarte sets
    ''' it around each programmatic change to a node's open or checked state.
    ''' </summary>
    Private LockEvent As Boolean = False

    Private Sub Explo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' When called from a thread other than the control's, the rebuild is queued on the UI thread
    ''' with BeginInvoke and this method returns before the tree is rebuilt.
    ''' </summary>
    Public Sub Init_Explorateur() Implements IDatabaseExplo.Init_Explorateur
        If Me.InvokeRequired Then
            Dim MyInitEx1 As New MyInitSub(AddressOf Init)
            Me.BeginInvoke(MyInitEx1)
        Else
            Init()
        End If
    End Sub
    ''' <summary>
    ''' Its signature has no parameters, to match Init, so Init can be passed to BeginInvoke.
    ''' </summary>
    Private Delegate Sub MyInitSub()
    ''' <summary>
    ''' Replaces every node with a fresh root (ID -1, type Racine, holding mDBs). The root must
    ''' exist before RefreshBases runs, because RefreshBases and every lookup below read
    ''' TreeView1.Nodes(0).
    ''' </summary>
    Private Sub Init()
        'Initialise la racine de l'arbre
        TreeView1.Nodes.Clear()
        Dim RootInitEx As New MyTreeNode("Bases de données", -1, MyTreeNode.DatabaseType.Racine, mDBs, Me, Nothing)
        TreeView1.Nodes.Add(RootInitEx)
        RefreshBases()

        ' The root is expanded only after its database children are added, so the first level
        ' shows fully populated.
        RootInitEx.Expand()
    End Sub
    ''' <summary>
    ''' Rebuilds the database level under the root. When mDBs is Nothing the root is left with no
    ''' children. Each database node takes ProvDB.ID, and that ID is what GetDBNode,
    ''' RefreshBase(DB), RefreshTable(DT), RefreshVue(V) and RemoveBase later match on.
    ''' </summary>
    Friend Sub RefreshBases() Implements IDatabaseExplo.RefreshBases

        'Efface toutes les bases de données
        TreeView1.Nodes(0).Nodes.Clear()
        If mDBs Is Nothing Then Exit Sub

        Dim Bases As ArrayList = mDBs.toArray
        Dim i As Integer
        Dim ProvDB As MyDatabase
        Dim ProvDBnode As MyTreeNode

        For i = 0 To Bases.Count - 1

            ProvDB = Bases(i)
            ' The parent is given to the node constructor and the node is also added to the
            ' parent's collection. AddBase builds database nodes the same way.
            ProvDBnode = New MyTreeNode(ProvDB.DatabaseName, ProvDB.ID, MyTreeNode.DatabaseType.Database, ProvDB, Me, TreeView1.Nodes(0))
            TreeView1.Nodes(0).Nodes.Add(ProvDBnode)

            'Initialise une base
            RefreshBase(ProvDBnode, ProvDB, False)

        Next i

    End Sub
    ''' <summary>
    ''' Raises EventGetListePathSELRAZOToUpperOpened so handlers fill the list. The result is empty
    ''' when nothing is subscribed.
    ''' </summary>
    Public Function GetListePathSELRAZOToUpperOpened() As MyStringArray Implements IDatabaseExplo.GetListePathSELRAZOToUpperOpened
        Dim MyListe As New MyStringArray
        RaiseEvent EventGetListePathSELRAZOToUpperOpened(MyListe)
        GetListePathSELRAZOToUpperOpened = MyListe
    End Function
    Public Function GetListeIAVisible() As MyBooleanArray Implements IDatabaseExplo.GetListeIAVisible
        Dim MyListe As New MyBooleanArray
        RaiseEvent EventGetListeIAVisible(MyListe)
        GetListeIAVisible = MyListe
    End Function
    ''' <summary>
    ''' Rebuilds one database node. "Tables" must be added first and "Vues" second, because
    ''' RefreshTable(DT) reaches the tables through Nodes(0) and RefreshVue(V) reaches the views
    ''' through Nodes(1). Both host lists are fetched once here and reused for every table of this
    ''' database.
    ''' </summary>
    Friend Sub RefreshBase(ByVal N As MyTreeNode, ByVal T As MyDatabase, ByVal IsExpand As Boolean) Implements IDatabaseExplo.RefreshBase

        'Efface tous les nodes
        N.Nodes.Clear()

        ' Récupère la liste des documents ouverts dans l'éditeur 
        Dim ListeOpen As MyStringArray = GetListePathSELRAZOToUpperOpened()
        Dim ListeVisible As MyBooleanArray = GetListeIAVisible()

        'Rename la database
        N.Text = T.DatabaseName

        'Ajoute la racine des tables
        Dim RTables As New MyTreeNode("Tables", -1, MyTreeNode.DatabaseType.RacineTables, T, Me, N)
        N.Nodes.Add(RTables)

        'Ajoute la racine des vues
        Dim NVues As New MyTreeNode("Vues", -1, MyTreeNode.DatabaseType.RacineVues, T, Me, N)
        N.Nodes.Add(NVues)

        Dim Tables As ArrayList = T.toArray
        Dim Vues As ArrayList

        Dim D, I As Integer

        'Ajoute les nodes de tables
        Dim ProvDT As MyDatabaseTable
        Dim ProvDTnode As MyTreeNode

        For D = 0 To Tables.Count - 1

            ProvDT = Tables(D)
            ProvDTnode = New MyTreeNode(ProvDT.TableName, ProvDT.ID, MyTreeNode.DatabaseType.Table, ProvDT, Me, RTables)

            'Ecrit la table est Ouverte ou Ouverte et Visible
            For I = 0 To ListeOpen.Count - 1
                ' Only the table side is upper-cased, so list entries must already be upper case.
                ' For example, Fichier "Data\Clients" becomes "DATA\CLIENTS" and matches only an
                ' entry written exactly that way.
                If ListeOpen(I) = ProvDT.Table.Fichier.ToUpper Then
                    'La table est ouverte
                    ProvDTnode.IsOpen = True
                    ' Checked takes the visible flag at the same position as the matching path.
                    ' SetImageIndex runs after both properties are set, so the icon reflects the
                    ' final state.
                    ProvDTnode.Checked = ListeVisible(I)
                    ProvDTnode.SetImageIndex()
                    ' Only the first matching path is used.
                    Exit For
                End If
            Next

            RTables.Nodes.Add(ProvDTnode)

            'Initialise la table
            RefreshTable(ProvDTnode, ProvDT)
        Next D

        ' IsExpand is True only when called from RefreshBase(DB). RefreshBases and AddBase pass
        ' False.
        If IsExpand Then RTables.Expand()

        'Ajoute les nodes de vues
        Dim ProvDV As MyDatabaseVue
        Dim ProvDVnode As MyTreeNode
        ' View nodes take ID_OBJECT as their ID, and RefreshVue(V) uses that same field to find
        ' them again.
        Vues = T.Vues.toArray

        For I = 0 To Vues.Count - 1
            ProvDV = Vues(I)
            ProvDVnode = New MyTreeNode(ProvDV.KeyName, ProvDV.ID_OBJECT, MyTreeNode.DatabaseType.Vue, ProvDV, Me, NVues)
            NVues.Nodes.Add(ProvDVnode)

            'Initialise la vue
            RefreshVue(ProvDVnode, ProvDV)
        Next I

        If IsExpand Then NVues.Expand()

    End Sub

    ''' <summary>
    ''' Resolves the name through Declarations.DataBases, not through mDBs, then returns the first
    ''' database node under the root with the same ID. Returns Nothing when the name is unknown
    ''' there or when no node carries that ID.
    ''' </summary>
    Public Function GetDBNode(ByVal Name As String) As MyTreeNode

        Dim DB As MyDatabase = Declarations.DataBases(Name)

        If Not DB Is Nothing Then
            For Each MyNode As MyTreeNode In TreeView1.Nodes(0).Nodes
                If MyNode.ID = DB.ID Then
                    Return MyNode
                End If
            Next
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Every database node whose ID matches is rebuilt, since the loop does not stop at the first
    ''' match. Its Tables and Vues roots are expanded afterwards.
    ''' </summary>
    Public Sub RefreshBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.RefreshBase
        For Each N As MyTreeNode In TreeView1.Nodes(0).Nodes
            If N.ID = DB.ID Then
                RefreshBase(N, DB, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds a table node's children. Each category root has ID -1 and no attached object. Every
    ''' category is then filled by scanning a collection that covers the whole database and keeping
    ''' the entries that belong to DT. The cost therefore grows with the size of the database for
    ''' each table, and with tables times objects for a full RefreshBase. RefreshTable(DT) below
    ''' repeats these steps inline, so a change here must be made there too.
    ''' </summary>
    Public Sub RefreshTable(ByVal N As MyTreeNode, ByVal DT As MyDatabaseTable) Implements IDatabaseExplo.RefreshTable
        'Efface tous les nodes
        N.Nodes.Clear()

        'Ajoute les nodes

        'Ajoute la racine des Colonnes
        Dim RColonnes As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(RColonnes)

        'Ajoute la racine des Clés primaires
        Dim RPKeys As New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, N)
        N.Nodes.Add(RPKeys)

        'Ajoute la racine des indexes
        Dim RIndexes As New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, N)
        N.Nodes.Add(RIndexes)

        'Ajoute la racine des ForeignKeys
        Dim RFKeys As New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, N)
        N.Nodes.Add(RFKeys)

        'ajoute la racine des Check
        Dim RChecks As New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, N)
        N.Nodes.Add(RChecks)

        'ajoute la racine des DefaultValues
        Dim RDV As New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, N)
        N.Nodes.Add(RDV)

        'Ajoute la racine des requetes
        Dim RRequetes As New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, N)
        N.Nodes.Add(RRequetes)

        ' The columns come from the database, not the table, so columns of other tables and of
        ' views are included; the TableID test keeps only DT's.
        Dim Colonnes As ArrayList = DT.DataBase.Columns.toArray
        Dim Indxs As ArrayList
        Dim FKeys As ArrayList
        Dim Defs As ArrayList
        Dim Chks As ArrayList
        Dim Reqs As ArrayList
        Dim C, I, F, DF, RQ, CC As Integer

        'Ajoute les nodes de colonnes
        Dim ProvC As MyDatabaseColumn
        Dim ProvNomV As String
        Dim ProvType As MyTreeNode.DatabaseType
        Dim ProvV As MyVariable
        Dim ProvNode As MyTreeNode

        Dim ProvPK As MyPrimaryKey
        Dim ProvPKCouple As DictionaryEntry
        Dim ProvPKNode As MyTreeNode

        Dim ProvI As MyDatabaseIndex
        Dim ProvINode As MyTreeNode

        Dim ProvRQ As MyDatabaseRequete
        Dim ProvRQNode As MyTreeNode

        Dim ProvFK As MyForeignKey
        Dim ProvFKNode As MyTreeNode

        Dim ProvDV As MyDefaultValue
        Dim ProvDVNode As MyTreeNode

        Dim ProvCC As MyCheckConstraint
        Dim ProvCCNode As MyTreeNode

        For C = 0 To Colonnes.Count - 1

            'Ajoute la colonne à la racine des colonnes
            ProvC = Colonnes(C)
            If ProvC.TableID = DT.ID Then

                'Lecture de la variable dans la table
                ProvV = DT.Table.mVariables.Variable(ProvC.ColumnName)
                ProvNomV = ProvC.ColumnName

                If Not ProvV Is Nothing Then
                    'Lecture du type
                    Select Case ProvV.mType
                        ' Character variables give a ColumnCaractere node. Every other variable
                        ' type is shown as numeric.
                        Case MyVariable.TypeDeVariable.C
                            ProvType = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else
                            ProvType = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select

                    'Forcer le type si pk ou fk
                    If DT.IsForeignKeyColumn(ProvV.Nom) Then ProvType = MyTreeNode.DatabaseType.ColumnForeignKey
                    If DT.IsPrimaryKeyColumn(ProvV.Nom) Then ProvType = MyTreeNode.DatabaseType.ColumnPrimaryKey


                    'Ajoute le node
                    ProvNode = New MyTreeNode(ProvV.ToDatabaseString, ProvC.ID, ProvType, ProvC, Me, RColonnes)
                    RColonnes.Nodes.Add(ProvNode)
                Else
                    'la variable n'existe plus
                End If
            End If
        Next C

        ' The primary keys are enumerated as DictionaryEntry pairs, and the key object is read
        ' from Value. Unlike the other categories, the node ID is the table's ID, so all
        ' primary-key nodes of one table share that ID.
        For Each ProvPKCouple In DT.DataBase.PrimaryKeys
            ProvPK = ProvPKCouple.Value
            If ProvPK.TableID = DT.ID Then
                'Ajoute
                ProvPKNode = New MyTreeNode(ProvPK.KeyName, ProvPK.TableID, MyTreeNode.DatabaseType.PrimaryKey, ProvPK, Me, RPKeys)
                RPKeys.Nodes.Add(ProvPKNode)
            End If
        Next

        'Ajoute les indexes de la table
        Indxs = DT.DataBase.Indexs.toArray
        For I = 0 To Indxs.Count - 1
            ProvI = Indxs(I)
            ' Indexes and queries use the field TABLE_ID, while keys, default values and checks
            ' use TableID. All of them take ID_OBJECT as the node ID.
            If ProvI.TABLE_ID = DT.ID Then
                'Ajoute
                ProvINode = New MyTreeNode(ProvI.KeyName, ProvI.ID_OBJECT, MyTreeNode.DatabaseType.Index, ProvI, Me, RIndexes)
                RIndexes.Nodes.Add(ProvINode)
            End If

        Next I

        'Ajoute les requetes de la table
        Reqs = DT.DataBase.Requetes.toArray
        For RQ = 0 To Reqs.Count - 1
            ProvRQ = Reqs(RQ)
            If ProvRQ.TABLE_ID = DT.ID Then

                'Ajoute
                ProvRQNode = New MyTreeNode(ProvRQ.KeyName, ProvRQ.ID_OBJECT, MyTreeNode.DatabaseType.Requete, ProvRQ, Me, RRequetes)
                RRequetes.Nodes.Add(ProvRQNode)
            End If

        Next RQ

        'Ajoute les FK de la table
        FKeys = DT.DataBase.ForeignKeys.toArray
        For F = 0 To FKeys.Count - 1
            ProvFK = FKeys(F)
            If ProvFK.TableID = DT.ID Then
                'Ajoute
                ProvFKNode = New MyTreeNode(ProvFK.KeyName, ProvFK.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, ProvFK, Me, RFKeys)
                RFKeys.Nodes.Add(ProvFKNode)
            End If
        Next F

        'Ajoute les DV de la table
        Defs = DT.DataBase.DefaultValues.toArray
        For DF = 0 To Defs.Count - 1
            ProvDV = Defs(DF)
            If ProvDV.TableID = DT.ID Then
                'Ajoute
                ProvDVNode = New MyTreeNode(ProvDV.KeyName, ProvDV.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, ProvDV, Me, RDV)
                RDV.Nodes.Add(ProvDVNode)
            End If
        Next DF

        'Ajoute les Check de la table
        Chks = DT.DataBase.CheckConstraints.toArray
        For CC = 0 To Chks.Count - 1
            ProvCC = Chks(CC)
            If ProvCC.TableID = DT.ID Then
                'Ajoute
                ProvCCNode = New MyTreeNode(ProvCC.KeyName, ProvCC.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, ProvCC, Me, RChecks)
                RChecks.Nodes.Add(ProvCCNode)
            End If
        Next CC

    End Sub

    ''' <summary>
    ''' Finds the table node by walking root, then the database with DT.DataBase.ID, then that
    ''' database's child 0 (the Tables root), then the node with DT.ID. Only the matched node's
    ''' children are rebuilt; its text and open or checked state are left as they are. Nothing
    ''' happens when no node matches.
    ''' </summary>
    Friend Sub RefreshTable(ByVal DT As MyDatabaseTable) Implements IDatabaseExplo.RefreshTable
        'Lit la table
        Dim ProvNb As MyTreeNode

        For Each ProvNb In TreeView1.Nodes(0).Nodes
            If ProvNb.ID = DT.DataBase.ID Then

                'Lit les nodes
                Dim ProvNt As MyTreeNode

                ' This relies on the Tables root being child 0, as RefreshBase adds it.
                For Each ProvNt In ProvNb.Nodes(0).Nodes
                    If ProvNt.ID = DT.ID Then

                        'Efface tous les nodes
                        ProvNt.Nodes.Clear()


                        'Ajoute les nodes

                        'Ajoute la racine des Colonnes
                        Dim RColonnes As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RColonnes)

                        'Ajoute la racine des Clés primaires
                        Dim RPKeys As New MyTreeNode("Clés primaires", -1, MyTreeNode.DatabaseType.RacinePrimaryKey, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RPKeys)

                        'Ajoute la racine des indexes
                        Dim RIndexes As New MyTreeNode("Indexes", -1, MyTreeNode.DatabaseType.RacineIndex, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RIndexes)

                        'Ajoute la racine des ForeignKeys
                        Dim RFKeys As New MyTreeNode("Clés étrangères", -1, MyTreeNode.DatabaseType.RacineForeignKey, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RFKeys)

                        'ajoute la racine des Check
                        Dim RChecks As New MyTreeNode("Contraintes", -1, MyTreeNode.DatabaseType.RacineCheckConstraint, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RChecks)

                        'ajoute la racine des DefaultValues
                        Dim RDV As New MyTreeNode("Valeurs par défaut", -1, MyTreeNode.DatabaseType.RacineDefaultValue, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RDV)

                        'Ajoute la racine des requetes
                        Dim RRequetes As New MyTreeNode("Requêtes", -1, MyTreeNode.DatabaseType.RacineRequete, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RRequetes)


                        ' From here the body repeats RefreshTable(N, DT) step by step, with the
                        ' matched node in place of N.
                        Dim Colonnes As ArrayList = DT.DataBase.Columns.toArray
                        Dim Indxs As ArrayList
                        Dim FKeys As ArrayList
                        Dim Defs As ArrayList
                        Dim Chks As ArrayList
                        Dim Reqs As ArrayList
                        Dim C, I, F, DF, RQ, CC As Integer

                        'Ajoute les nodes de colonnes
                        Dim ProvC As MyDatabaseColumn
                        Dim ProvNomV As String
                        Dim ProvType As MyTreeNode.DatabaseType
                        Dim ProvV As MyVariable
                        Dim ProvNode As MyTreeNode

                        Dim ProvPK As MyPrimaryKey
                        Dim ProvPKCouple As DictionaryEntry
                        Dim ProvPKNode As MyTreeNode

                        Dim ProvI As MyDatabaseIndex
                        Dim ProvINode As MyTreeNode

                        Dim ProvRQ As MyDatabaseRequete
                        Dim ProvRQNode As MyTreeNode

                        Dim ProvFK As MyForeignKey
                        Dim ProvFKNode As MyTreeNode

                        Dim ProvDV As MyDefaultValue
                        Dim ProvDVNode As MyTreeNode

                        Dim ProvCC As MyCheckConstraint
                        Dim ProvCCNode As MyTreeNode

                        For C = 0 To Colonnes.Count - 1

                            'Ajoute la colonne à la racine des colonnes
                            ProvC = Colonnes(C)
                            If ProvC.TableID = DT.ID Then

                                'Lecture de la variable dans la table
                                ProvV = DT.Table.mVariables.Variable(ProvC.ColumnName)
                                ProvNomV = ProvC.ColumnName

                                If Not ProvV Is Nothing Then
                                    'Lecture du type
                                    Select Case ProvV.mType
                                        Case MyVariable.TypeDeVariable.C
                                            ProvType = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            ProvType = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select

                                    'Forcer le type si pk ou fk
                                    If DT.IsForeignKeyColumn(ProvV.Nom) Then ProvType = MyTreeNode.DatabaseType.ColumnForeignKey
                                    If DT.IsPrimaryKeyColumn(ProvV.Nom) Then ProvType = MyTreeNode.DatabaseType.ColumnPrimaryKey

                                    'Ajoute le node
                                    ProvNode = New MyTreeNode(ProvV.ToDatabaseString, ProvC.ID, ProvType, ProvC, Me, RColonnes)
                                    RColonnes.Nodes.Add(ProvNode)

                                End If
                            End If
                        Next C

                        For Each ProvPKCouple In DT.DataBase.PrimaryKeys
                            ProvPK = ProvPKCouple.Value
                            If ProvPK.TableID = DT.ID Then
                                'Ajoute
                                ProvPKNode = New MyTreeNode(ProvPK.KeyName, ProvPK.TableID, MyTreeNode.DatabaseType.PrimaryKey, ProvPK, Me, RPKeys)
                                RPKeys.Nodes.Add(ProvPKNode)
                            End If
                        Next

                        'Ajoute les indexes de la table
                        Indxs = DT.DataBase.Indexs.toArray
                        For I = 0 To Indxs.Count - 1
                            ProvI = Indxs(I)
                            If ProvI.TABLE_ID = DT.ID Then
                                'Ajoute
                                ProvINode = New MyTreeNode(ProvI.KeyName, ProvI.ID_OBJECT, MyTreeNode.DatabaseType.Index, ProvI, Me, RIndexes)
                                RIndexes.Nodes.Add(ProvINode)
                            End If
                        Next I

                        'Ajoute les requetes de la table
                        Reqs = DT.DataBase.Requetes.toArray
                        For RQ = 0 To Reqs.Count - 1
                            ProvRQ = Reqs(RQ)
                            If ProvRQ.TABLE_ID = DT.ID Then
                                'Ajoute
                                ProvRQNode = New MyTreeNode(ProvRQ.KeyName, ProvRQ.ID_OBJECT, MyTreeNode.DatabaseType.Requete, ProvRQ, Me, RRequetes)
                                RRequetes.Nodes.Add(ProvRQNode)
                            End If
                        Next RQ

                        'Ajoute les FK de la table
                        FKeys = DT.DataBase.ForeignKeys.toArray
                        For F = 0 To FKeys.Count - 1
                            ProvFK = FKeys(F)
                            If ProvFK.TableID = DT.ID Then
                                'Ajoute
                                ProvFKNode = New MyTreeNode(ProvFK.KeyName, ProvFK.ID_OBJECT, MyTreeNode.DatabaseType.ForeignKey, ProvFK, Me, RFKeys)
                                RFKeys.Nodes.Add(ProvFKNode)
                            End If
                        Next F

                        'Ajoute les DV de la table
                        Defs = DT.DataBase.DefaultValues.toArray
                        For DF = 0 To Defs.Count - 1
                            ProvDV = Defs(DF)
                            If ProvDV.TableID = DT.ID Then
                                'Ajoute
                                ProvDVNode = New MyTreeNode(ProvDV.KeyName, ProvDV.ID_OBJECT, MyTreeNode.DatabaseType.DefaultValue, ProvDV, Me, RDV)
                                RDV.Nodes.Add(ProvDVNode)
                            End If
                        Next DF

                        'Ajoute les Check de la table
                        Chks = DT.DataBase.CheckConstraints.toArray
                        For CC = 0 To Chks.Count - 1
                            ProvCC = Chks(CC)
                            If ProvCC.TableID = DT.ID Then
                                'Ajoute
                                ProvCCNode = New MyTreeNode(ProvCC.KeyName, ProvCC.ID_OBJECT, MyTreeNode.DatabaseType.CheckConstraint, ProvCC, Me, RChecks)
                                RChecks.Nodes.Add(ProvCCNode)
                            End If
                        Next CC

                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds a view node with a single Colonnes root. Columns are selected by VueID =
    ''' V.ID_OBJECT and matched by name to the view's own variables. There is no primary-key or
    ''' foreign-key override, so only character versus numeric is shown.
    ''' </summary>
    Friend Sub RefreshVue(ByVal N As MyTreeNode, ByVal V As MyDatabaseVue) Implements IDatabaseExplo.RefreshVue
        'Efface tout
        N.Nodes.Clear()

        'Refresh
        'Ajoute la racine des Colonnes
        Dim RColonnes As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, N)
        N.Nodes.Add(RColonnes)

        ' This is the same database-wide column list the tables use; VueID is what separates view
        ' columns from table columns.
        Dim Colonnes As ArrayList = V.DataBase.Columns.toArray
        Dim C As Integer

        'Ajoute les nodes de colonnes
        Dim ProvC As MyDatabaseColumn
        Dim ProvNomV As String
        Dim ProvType As MyTreeNode.DatabaseType
        Dim ProvV As MyVariable
        Dim ProvNode As MyTreeNode

        For C = 0 To Colonnes.Count - 1

            'Ajoute la colonne à la racine des colonnes
            ProvC = Colonnes(C)
            If ProvC.VueID = V.ID_OBJECT Then

                'Lecture de la variable dans la table
                ProvV = V.Variables.Variable(ProvC.ColumnName)
                ProvNomV = ProvC.ColumnName

                If Not ProvV Is Nothing Then
                    'Lecture du type
                    Select Case ProvV.mType
                        Case MyVariable.TypeDeVariable.C
                            ProvType = MyTreeNode.DatabaseType.ColumnCaractere
                        Case Else
                            ProvType = MyTreeNode.DatabaseType.ColumnNumeric
                    End Select

                    'Ajoute le node
                    ProvNode = New MyTreeNode(ProvV.ToDatabaseString, ProvC.ID, ProvType, ProvC, Me, RColonnes)
                    RColonnes.Nodes.Add(ProvNode)

                End If
            End If
        Next C

    End Sub

    ''' <summary>
    ''' Finds the view node under the database's child 1 (the Vues root) by ID_OBJECT and rebuilds
    ''' its columns the same way as RefreshVue(N, V).
    ''' </summary>
    Friend Sub RefreshVue(ByVal V As MyDatabaseVue) Implements IDatabaseExplo.RefreshVue
        For Each ProvNb As MyTreeNode In TreeView1.Nodes(0).Nodes
            If ProvNb.ID = V.DataBase.ID Then

                For Each ProvNt As MyTreeNode In ProvNb.Nodes(1).Nodes
                    If ProvNt.ID = V.ID_OBJECT Then

                        'Efface tous les nodes
                        ProvNt.Nodes.Clear()


                        'Ajoute les nodes

                        'Ajoute la racine des Colonnes
                        Dim RColonnes As New MyTreeNode("Colonnes", -1, MyTreeNode.DatabaseType.RacineColonnes, Nothing, Me, ProvNt)
                        ProvNt.Nodes.Add(RColonnes)

                        Dim Colonnes As ArrayList = V.DataBase.Columns.toArray
                        Dim C As Integer

                        'Ajoute les nodes de colonnes
                        Dim ProvC As MyDatabaseColumn
                        Dim ProvNomV As String
                        Dim ProvType As MyTreeNode.DatabaseType
                        Dim ProvV As MyVariable
                        Dim ProvNode As MyTreeNode

                        For C = 0 To Colonnes.Count - 1

                            'Ajoute la colonne à la racine des colonnes
                            ProvC = Colonnes(C)
                            If ProvC.VueID = V.ID_OBJECT Then

                                'Lecture de la variable dans la table
                                ProvV = V.Variables.Variable(ProvC.ColumnName)
                                ProvNomV = ProvC.ColumnName

                                If Not ProvV Is Nothing Then
                                    'Lecture du type
                                    Select Case ProvV.mType
                                        Case MyVariable.TypeDeVariable.C
                                            ProvType = MyTreeNode.DatabaseType.ColumnCaractere
                                        Case Else
                                            ProvType = MyTreeNode.DatabaseType.ColumnNumeric
                                    End Select

                                    'Ajoute le node
                                    ProvNode = New MyTreeNode(ProvV.ToDatabaseString, ProvC.ID, ProvType, ProvC, Me, RColonnes)
                                    RColonnes.Nodes.Add(ProvNode)

                                End If
                            End If
                        Next C

                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts the open and visible state update from the root, so every database is covered.
    ''' </summary>
    Public Sub RefreshCarte(ByVal ListeOpen As MyStringArray, ByVal ListeVisible As MyBooleanArray) Implements IDatabaseExplo.RefreshCarte
        RefreshCarte(TreeView1.Nodes(0), ListeOpen, ListeVisible)
    End Sub

    ''' <summary>
    ''' Descends recursively until it reaches a RacineTables node, and only then touches the table
    ''' nodes directly below it. Other branches, such as Vues and its views, are walked but contain
    ''' no RacineTables node, so nothing changes there.
    ''' </summary>
    Public Sub RefreshCarte(ByVal N As MyTreeNode, ByVal ListeOpen As MyStringArray, ByVal ListeVisible As MyBooleanArray) Implements IDatabaseExplo.RefreshCarte
        If N.TypeObjet = MyTreeNode.DatabaseType.RacineTables Then
            Dim DT As MyDatabaseTable
            Dim I As Integer
            Dim IsOpen As Boolean
            For Each ProvN As MyTreeNode In N.Nodes
                ' Every child of a Tables root is built in RefreshBase with a MyDatabaseTable
                ' object, which this cast depends on.
                DT = CType(ProvN.DB_Object, MyDatabaseTable)
                IsOpen = False
                For I = 0 To ListeOpen.Count - 1
                    If ListeOpen(I) = DT.Table.Fichier.ToUpper Then
                        ' LockEvent is held while the state changes, so any onCheck or onUnCheck
                        ' call made meanwhile raises nothing back to the host. This avoids echoing
                        ' the host's own update back to it.
                        LockEvent = True
                        ProvN.IsOpen = True
                        ProvN.Checked = ListeVisible(I)
                        ProvN.SetImageIndex()
                        Me.Invalidate(ProvN.Bounds)
                        LockEvent = False
                        IsOpen = True
                        Exit For
                    End If
                Next I
                ' A table with no matching path is forced to closed and unchecked. Tables that
                ' leave the open list are reset, not left showing a stale state.
                If Not IsOpen Then
                    LockEvent = True
                    ProvN.IsOpen = False
                    ProvN.Checked = False
                    ProvN.SetImageIndex()
                    Me.Invalidate(ProvN.Bounds)
                    LockEvent = False
                End If
            Next
        Else
            For Each ProvN As MyTreeNode In N.Nodes
                RefreshCarte(ProvN, ListeOpen, ListeVisible)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The new database node is appended last under the root, with its Tables and Vues roots
    ''' collapsed. The root must already exist, so Init must have run.
    ''' </summary>
    Friend Sub AddBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.AddBase
        Dim MyNode As New MyTreeNode(DB.DatabaseName, DB.ID, MyTreeNode.DatabaseType.Database, DB, Me, TreeView1.Nodes(0))
        TreeView1.Nodes(0).Nodes.Add(MyNode)
        RefreshBase(MyNode, DB, False)
    End Sub

    ''' <summary>
    ''' Only the first node with the database's ID is removed; Exit For ends the walk right after
    ''' the collection changes.
    ''' </summary>
    Friend Sub RemoveBase(ByVal DB As MyDatabase) Implements IDatabaseExplo.RemoveBase
        'Remove de la liste
        For Each MyNode As MyTreeNode In TreeView1.Nodes(0).Nodes
            If MyNode.ID = DB.ID Then
                TreeView1.Nodes(0).Nodes.Remove(MyNode)
                Exit For
            End If
        Next
    End Sub

    Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect

    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand

    End Sub

    ''' <summary>
    ''' Handles the tree's MyDoubleClick event rather than the standard DoubleClick. The action is
    ''' passed to the selected node's onDoubleClick with False. A selection that is not a
    ''' MyTreeNode, or no selection at all, does nothing.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TreeView1.MyDoubleClick
        If TreeView1.SelectedNode Is Nothing Then
        Else
            If TypeOf (TreeView1.SelectedNode) Is MyTreeNode Then
                DirectCast(TreeView1.SelectedNode, MyTreeNode).onDoubleClick(False)
                Me.Invalidate(TreeView1.SelectedNode.Bounds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click first selects the node under the pointer, so the menu acts on that node. The
    ''' node then sets up the tree's ContextMenuStrip, which is shown at the click point. A right
    ''' click on empty space shows no menu.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim ProvN As MyTreeNode = TreeView1.GetNodeAt(e.X, e.Y)
            If ProvN Is Nothing Then Exit Sub

            TreeView1.SelectedNode = ProvN

            ProvN.SetContextMenuStrip()
            TreeView1.ContextMenuStrip.Show(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' A single left click on an open table node acts like a double click, but only when it falls
    ''' within 16 pixels of the node bounds' top-left corner. For example, with Bounds.X = 40, a
    ''' click at X = 50 gives 10 and passes, while X = 60 gives 20 and does not. Points left of or
    ''' above the bounds give negative differences and also pass.
    ''' </summary>
    Private Sub TreeNode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim ProvN As MyTreeNode = TreeView1.GetNodeAt(e.X, e.Y)

        If ProvN Is Nothing Then Exit Sub
        If ProvN.TypeObjet = MyTreeNode.DatabaseType.Table _
            AndAlso e.Button = System.Windows.Forms.MouseButtons.Left _
            AndAlso e.Clicks = 1 Then

            If e.X - ProvN.Bounds.X < 16 And e.Y - ProvN.Bounds.Y < 16 Then
                If ProvN.IsOpen Then
                    'Ouvre la table et focus
                    ProvN.onDoubleClick(False)
                    TreeView1.Invalidate(ProvN.Bounds)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Raises this class's own MouseEnter event, declared below, with this control as the sender
    ''' rather than the tree.
    ''' </summary>
    Private Sub TreeView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub


    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event OuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean)
    ''' <summary>
    ''' These onX methods are reachable through IDatabaseExplo. Code that holds only the interface
    ''' can make this control raise each matching event to the host.
    ''' </summary>
    Public Sub onOuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean) Implements IDatabaseExplo.onOuvreDonnees
        RaiseEvent OuvreDonnees(DT, IsTemporaire)
    End Sub

    Public Event OuvreMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Sub onOuvreMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onOuvreMSH
        RaiseEvent OuvreMSH(Me, PathMSH)
    End Sub
    Public Event AjouteMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Sub onAjouteMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onAjouteMSH
        RaiseEvent AjouteMSH(Me, PathMSH)
    End Sub

    Public Event CloseMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Sub onCloseMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onCloseMSH
        RaiseEvent CloseMSH(Me, PathMSH)
    End Sub

    Public Event ActiveMSH(ByVal Sender As Object, ByVal PathMSH As String)
    Public Sub onActiveMSH(ByVal PathMSH As String) Implements IDatabaseExplo.onActiveMSH
        RaiseEvent ActiveMSH(Me, PathMSH)
    End Sub

    Public Event ChangeTable(ByVal Sender As Object, ByVal PathMSH As String)
    Public Sub onChangeTable(ByVal PathMSH As String) Implements IDatabaseExplo.onChangeTable
        RaiseEvent ChangeTable(Me, PathMSH)
    End Sub

    Public Event RenameTable(ByVal Sender As Object, ByVal oldPathMSH As String, ByVal NewPathMSH As String)
    Public Sub onRenameTable(ByVal oldPathMSH As String, ByVal NewPathMSH As String) Implements IDatabaseExplo.onRenameTable
        RaiseEvent RenameTable(Me, oldPathMSH, NewPathMSH)
    End Sub

    Public Event Check(ByVal Sender As Object, ByVal PathSELRAZO As String)
    ''' <summary>
    ''' Returns silently while RefreshCarte holds LockEvent, so programmatic state changes are not
    ''' reported as user checks.
    ''' </summary>
    Public Sub onCheck(ByVal PathSELRAZO As String) Implements IDatabaseExplo.onCheck
        If LockEvent = True Then Exit Sub
        RaiseEvent Check(Me, PathSELRAZO)
    End Sub

    Public Event UnCheck(ByVal Sender As Object, ByVal PathSELRAZO As String)
    Public Sub onUnCheck(ByVal PathSELRAZO As String) Implements IDatabaseExplo.onUnCheck
        If LockEvent Then Exit Sub
        RaiseEvent UnCheck(Me, PathSELRAZO)
    End Sub

    ''' <summary>
    ''' The list is passed ByRef, and handlers add to the instance created in the Get methods above.
    ''' With no handler, the caller receives an empty list.
    ''' </summary>
    Public Event EventGetListePathSELRAZOToUpperOpened(ByRef Liste As MyStringArray)
    Public Event EventGetListeIAVisible(ByRef Liste As MyBooleanArray)

    ''' <summary>
    ''' The node decides, through the event arguments, whether its label may be edited.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        Dim N As MyTreeNode = e.Node
        N.SetLabelEdit(e)
    End Sub

    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Dim N As MyTreeNode = e.Node
        ' In Visual Basic, comparing Nothing with "" gives True. An edit that ends with no new
        ' label is therefore cancelled as well as an empty one. A label of only spaces passes this
        ' test and reaches Rename.
        If e.Label = "" Then
            e.CancelEdit = True
        Else
            N.Rename(e.Label, e)
        End If
    End Sub

    Private Sub TreeView1_ValidateLabelEdit(ByVal sender As Object, ByVal e As Selrazo.Windows.Forms.ValidateLabelEditEventArgs) Handles TreeView1.ValidateLabelEdit
        ' Trimming rejects labels made only of spaces, which the empty-string test in
        ' AfterLabelEdit lets through.
        If e.Label.Trim = "" Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

End Class
End Namespace
