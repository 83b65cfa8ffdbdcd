' Tree node for a database explorer: each node records what kind of object it shows (TypeObjet),
' the object itself (DB_Object) and the explorer it reports to (oT), and gets an icon chosen from
' its kind. Label editing is split in two: SetLabelEdit saves the label and decides whether
' editing is allowed, then Rename checks, confirms and applies the new name or cancels the edit.
' SetContextMenuStrip builds a menu for each kind whose items call back into this node, and the
' click handlers choose the action by item position, so menu order and dispatch must change
' together. Table nodes keep an IsOpen/Checked pair, toggled by double clicks and menu entries,
' that SetImageIndex turns into an icon and into onCheck/onUnCheck calls, while dialogs that add
' or change objects end by adding child nodes or calling oT.RefreshBase.
Imports Selrazo.Data.Database
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports System.IO

Namespace Formes.Database
''' <summary>
''' Inherits TreeNode so instances go straight into TreeView node collections; every child must also
''' be a MyTreeNode, since the loops over Nodes here and in Clone cast each child to this type.
''' </summary>
Public Class MyTreeNode
    Inherits TreeNode
    ''' <summary>
    ''' Kind of object a node shows; the constructor and Clone map it to an image index and every
    ''' handler switches on it. The Racine values mark grouping nodes whose children are objects of
    ''' the matching kind, and the Column values from 31 up are the only column kinds that
    ''' SetLabelEdit and Rename let the user rename.
    ''' </summary>
    Enum DatabaseType
        Racine = 0
        Database = 1
        Table = 2
        Column = 3
        PrimaryKey = 4
        ForeignKey = 5
        DefaultValue = 6
        CheckConstraint = 7
        RacineColonnes = 10
        RacineTables = 11
        RacinePrimaryKey = 12
        RacineForeignKey = 13
        RacineDefaultValue = 14
        RacineCheckConstraint = 15
        RacineIndex = 16
        Index = 17
        RacineRequete = 18
        Requete = 19
        RacineVues = 20
        Vue = 21
        ''' <summary>
        ''' Has no image case in the constructor or Clone, so such a node keeps TreeNode's default
        ''' image index of -1.
        ''' </summary>
        Aucun = 22

        ColumnNumeric = 31
        ColumnCaractere = 32
        ColumnPrimaryKey = 33
        ColumnForeignKey = 34
    End Enum
    ''' <summary>
    ''' Set from the constructor's ID argument, which the handlers in this class fill with the
    ''' object's ID_OBJECT.
    ''' </summary>
    Public ID As Integer
    ''' <summary>
    ''' Label saved by SetLabelEdit at the start of an edit; Rename puts it back when a view column
    ''' is refused.
    ''' </summary>
    Public OldText As String
    ''' <summary>
    ''' Defaults to Database, so a node built with the parameterless constructor acts as a database
    ''' node until the field is assigned, as Clone does.
    ''' </summary>
    Public TypeObjet As DatabaseType = DatabaseType.Database
    ''' <summary>
    ''' Object behind the node; its class must match TypeObjet (MyDatabases for Racine, MyDatabase
    ''' for Database, MyDatabaseTable for Table, MyDatabaseColumn for the Column kinds, and so on),
    ''' because the handlers convert it to that class without checking.
    ''' </summary>
    Public DB_Object As IDatabaseObject
    ''' <summary>
    ''' Explorer that owns the tree: it receives the rename, check, open, close and refresh
    ''' callbacks, and its Tree is where SetContextMenuStrip installs menus and where deleted nodes
    ''' are removed.
    ''' </summary>
    Public oT As IDatabaseExplo
    ''' <summary>
    ''' Parent given at construction, kept apart from TreeNode.Parent; AddTable and Changed use it
    ''' on table nodes to refresh the database node above.
    ''' </summary>
    Public mParentNode As MyTreeNode
    ''' <summary>
    ''' Used only for tables with HasMSH: set once the table's .msh file is opened through this
    ''' node, and together with Checked it selects image 11, 13 or 14 in SetImageIndex.
    ''' </summary>
    Public IsOpen As Boolean = False
    ''' <summary>
    ''' Leaves every field at its default; Clone uses this and fills the fields afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Stores the node's data and picks an icon from its kind. A Table or RacineTables node whose
    ''' object is a MyDatabaseTable with HasMSH gets image 11 instead of 3; kinds with no case, such
    ''' as DefaultValue and Aucun, keep TreeNode's default image index.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal ID As Integer, ByVal T As DatabaseType, ByVal OB As IDatabaseObject, ByVal Tr As IDatabaseExplo, ByVal ParentNode As MyTreeNode)
        MyBase.New()
        Me.Text = Text
        Me.ID = ID
        TypeObjet = T
        Me.DB_Object = OB
        Me.oT = Tr
        Me.mParentNode = ParentNode
        Select Case T
            Case DatabaseType.Racine
                ImageIndex = 1
            Case DatabaseType.Database
                ImageIndex = 2
            Case DatabaseType.Table, DatabaseType.RacineTables
                ImageIndex = 3
                ' RacineTables nodes share this case but their object need not be a table, so
                ' HasMSH is read only after the type test passes.
                If TypeOf DB_Object Is MyDatabaseTable Then
                    Dim DT As MyDatabaseTable = DB_Object
                    If DT.HasMSH Then ImageIndex = 11
                End If
            Case DatabaseType.Column
                ImageIndex = 4
            Case DatabaseType.PrimaryKey, DatabaseType.Index, DatabaseType.ColumnPrimaryKey
                ImageIndex = 5
            Case DatabaseType.ForeignKey, DatabaseType.ColumnForeignKey
                ImageIndex = 6
            Case DatabaseType.ColumnNumeric
                ImageIndex = 7
            Case DatabaseType.ColumnCaractere
                ImageIndex = 8
            Case DatabaseType.Requete
                ImageIndex = 9
            Case DatabaseType.RacineColonnes
                ImageIndex = 4
            Case DatabaseType.RacinePrimaryKey, DatabaseType.RacineIndex
                ImageIndex = 5
            Case DatabaseType.RacineForeignKey
                ImageIndex = 6
            Case DatabaseType.RacineDefaultValue
                ImageIndex = 7
            Case DatabaseType.RacineRequete, DatabaseType.RacineVues
                ImageIndex = 9
            Case DatabaseType.CheckConstraint, DatabaseType.RacineCheckConstraint
                ImageIndex = 10
            Case DatabaseType.Vue
                ImageIndex = 12
        End Select
        ' Mirrors the image so the icon stays the same when the node is selected.
        Me.SelectedImageIndex = Me.ImageIndex
    End Sub


    ''' <summary>
    ''' Prepares an in-place label edit: saves the current label in OldText, and for the column
    ''' kinds swaps the label for the bare ColumnName so only the name is edited; Rename later
    ''' restores the full label with ToDatabaseString. Database, Table and Vue nodes are edited as
    ''' they are, and every other kind, including plain Column, has the edit cancelled.
    ''' </summary>
    Public Sub SetLabelEdit(ByRef e As NodeLabelEditEventArgs)
        OldText = Text
        Select Case TypeObjet
            Case DatabaseType.ColumnNumeric, DatabaseType.ColumnCaractere, DatabaseType.ColumnPrimaryKey, DatabaseType.ColumnForeignKey
                Dim DC As MyDatabaseColumn = DB_Object
                Text = DC.ColumnName
            ' No action: the edit goes ahead on the current label.
            Case DatabaseType.Database, DatabaseType.Table, DatabaseType.Vue
            Case Else
                e.CancelEdit = True
        End Select
    End Sub
    ''' <summary>
    ''' Applies NewName to the object behind the node after asking for confirmation. Leaving
    ''' e.CancelEdit True makes the TreeView discard the edited text; for columns the label is also
    ''' reset to the variable's ToDatabaseString, because SetLabelEdit had shortened it. Any
    ''' exception in a rename path is caught and turns into a cancelled edit.
    ''' </summary>
    Public Sub Rename(ByVal NewName As String, ByRef e As NodeLabelEditEventArgs)
        Select Case TypeObjet
            Case DatabaseType.Table
                Dim DT As MyDatabaseTable = DB_Object
                ' IsValidNomFichier vets the name before anything is asked or changed; an invalid
                ' name shows a message and cancels the edit at once.
                If Not IsValidNomFichier(NewName) Then MsgBox("Le nom de table" & " " & NewName & " " & "est invalide.", MsgBoxStyle.Information, "Table") : e.CancelEdit = True : Exit Sub
                Try
                    If MsgBox("Etes-vous sûr de vouloir renommer la table" & " " & DT.TableName & " " & "en" & " " & NewName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                        ' Both .msh paths are built before DT.Rename, while TableName still holds
                        ' the old name; for example, Path "base" with table Clients renamed to
                        ' Ventes gives base\Clients.msh and base\Ventes.msh with a backslash
                        ' separator, and both go to oT.onRenameTable.
                        Dim NomOld As String = DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh"
                        Dim NomNew As String = DT.DataBase.Path & IO.Path.DirectorySeparatorChar & NewName & ".msh"
                        ' The explorer is told only after DT.Rename returns; if it throws,
                        ' onRenameTable is skipped and the Catch cancels the edit.
                        DT.Rename(NewName)
                        oT.onRenameTable(NomOld, NomNew)
                        e.CancelEdit = False
                    Else
                        e.CancelEdit = True
                    End If
                Catch ex As Exception
                    e.CancelEdit = True
                End Try
            ' Views follow the same confirm-then-rename flow through DT.Rename, with no file paths
            ' or explorer callback involved.
            Case DatabaseType.Vue
                Dim DT As MyDatabaseVue = DB_Object
                If Not IsValidNomFichier(NewName) Then MsgBox("Le nom de vue" & " " & NewName & " " & "est invalide.", MsgBoxStyle.Information, "Vues") : e.CancelEdit = True : Exit Sub
                Try
                    If MsgBox("Etes-vous sûr de vouloir renommer la vue" & " " & DT.KeyName & " " & "en" & " " & NewName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                        DT.Rename(NewName)
                        e.CancelEdit = False
                    Else
                        e.CancelEdit = True
                    End If
                Catch ex As Exception
                    e.CancelEdit = True
                End Try
            ' Same flow for a database: the label keeps NewName only when DT.Rename returns
            ' without an exception.
            Case DatabaseType.Database
                Dim DT As MyDatabase = DB_Object
                If Not IsValidNomFichier(NewName) Then MsgBox("Le nom de base de données" & " " & NewName & " " & "est invalide.", MsgBoxStyle.Information, "Base de données") : e.CancelEdit = True : Exit Sub
                Try
                    If MsgBox("Etes-vous sûr de vouloir renommer la base" & " " & DT.DatabaseName & " " & "en" & " " & NewName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                        DT.Rename(NewName)
                        e.CancelEdit = False
                    Else
                        e.CancelEdit = True
                    End If
                Catch ex As Exception
                    e.CancelEdit = True
                End Try
            ' Default values, keys, indexes and queries are never renamed here; each of these
            ' cases only cancels the edit.
            Case DatabaseType.DefaultValue
                e.CancelEdit = True
            Case DatabaseType.ForeignKey
                e.CancelEdit = True
            Case DatabaseType.PrimaryKey
                e.CancelEdit = True
            Case DatabaseType.Index
                e.CancelEdit = True
            Case DatabaseType.Requete
                e.CancelEdit = True
            ' Column renames go through the table's variable list: OldVar keeps the current
            ' definition, NewVar gets the new name, and AlterColumn moves the table from one to
            ' the other. Columns whose IsTableColumn is False are refused and the label saved in
            ' OldText is put back.
            Case DatabaseType.ColumnNumeric, DatabaseType.ColumnCaractere, DatabaseType.ColumnPrimaryKey, DatabaseType.ColumnForeignKey
                Dim DC As MyDatabaseColumn = DB_Object
                If Not DC.IsTableColumn Then MsgBox("Imposible de changer le nom d'une variable de vue de cette façon.", MsgBoxStyle.Information, "Vues") : Text = OldText : e.CancelEdit = True : Exit Sub
                Dim DT As MyDatabaseTable = DC.DatabaseTable
                ' The variable is looked up by the column's current name; OldVar and NewVar are
                ' separate Clone results, and only NewVar receives the new name below.
                Dim OldVar As MyVariable = CType(DT.Table.mVariables.Variable(DC.ColumnName).Clone, MyVariable)
                Dim NewVar As MyVariable = OldVar.Clone
                ' Invalid names reset the label to OldVar.ToDatabaseString, the form a successful
                ' rename also writes back, since SetLabelEdit left only the bare name in it.
                If Not IsValidNomFichier(NewName) Then MsgBox("Le nom de variable" & " " & NewName & " " & "est invalide.", MsgBoxStyle.Information, "Variable") : Text = OldVar.ToDatabaseString : e.CancelEdit = True : Exit Sub
                Try
                    ' A name already present in the table is refused before any confirmation, so
                    ' AlterColumn is never asked to create a duplicate variable.
                    If DT.Table.mVariables.VariableExiste(NewName) = False Then
                        If MsgBox("Etes-vous sûr de vouloir renommer la variable" & " " & DC.ColumnName & " " & "en" & " " & NewName & " " & "?", MsgBoxStyle.OkCancel, "Table" & " " & DT.DataBase.DatabaseName & "." & DT.TableName) = MsgBoxResult.Ok Then
                            NewVar.Nom = NewName
                            ' LockChange is raised only for the duration of AlterColumn; the
                            ' Finally clears it even when AlterColumn throws, after which the
                            ' outer Catch resets the label and cancels the edit.
                            DT.DataBase.LockChange = True
                            Try
                                DT.AlterColumn(OldVar, NewVar, Nothing, False)
                            Finally
                                DT.DataBase.LockChange = False
                            End Try
                            ' Success is judged afterwards by whether a variable with the new name
                            ' now exists; only then are ColumnName and the label updated.
                            If DT.Table.mVariables.VariableExiste(NewName) Then
                                DC.ColumnName = NewName
                                Text = NewVar.ToDatabaseString
                            Else
                                Text = OldVar.ToDatabaseString
                                e.CancelEdit = True
                                ' DC.ColumnName still holds the old name here, so the message
                                ' names the column that kept it.
                                MsgBox("La variable" & " " & DC.ColumnName & " " & "n'a pas été renommée.", MsgBoxStyle.Information, "Table" & " " & DT.DataBase.DatabaseName & "." & DT.TableName)
                            End If
                        Else
                            Text = OldVar.ToDatabaseString
                            e.CancelEdit = True
                        End If
                    Else
                        Text = OldVar.ToDatabaseString
                        e.CancelEdit = True
                        MsgBox("La variable" & " " & NewName & " " & "existe déjà dans la table.", MsgBoxStyle.Information, "Table" & " " & DT.DataBase.DatabaseName & "." & DT.TableName)
                    End If
                Catch ex As Exception
                    Text = OldVar.ToDatabaseString
                    e.CancelEdit = True
                End Try
            Case Else
                e.CancelEdit = True
        End Select
    End Sub

    ''' <summary>
    ''' Handles a double click on a table node with HasMSH: the first one marks the table open, and
    ''' each one flips Checked, then SetImageIndex reports the new state to the explorer. With
    ''' IsCollapse True the expanded state is toggled too; MenuFond_Click passes False to flip
    ''' Checked alone. For example, a first double click on an unopened, unchecked table gives
    ''' IsOpen True, Checked True, an onCheck call and image 13. Other nodes ignore the call.
    ''' </summary>
    Public Sub onDoubleClick(ByVal IsCollapse As Boolean)
        If TypeObjet = DatabaseType.Table Then
            Dim DT As MyDatabaseTable = DB_Object
            If DT.HasMSH Then
                ' IsOpen only goes from False to True here; it is set back to False only by the
                ' close entry in MenuFond_Click.
                If IsOpen = False Then IsOpen = True
                Checked = Not Checked
                If IsCollapse Then
                    If IsExpanded Then
                        Collapse()
                    Else
                        Expand()
                    End If
                End If
                SetImageIndex()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns a table node's IsOpen and Checked flags into its icon and, while open, also calls
    ''' oT.onCheck or oT.onUnCheck with DT.Table.Fichier on every call, so calling it has effects
    ''' beyond the icon. A table that is not open, or has no HasMSH, is forced unchecked: IsOpen
    ''' False gives image 11, and IsOpen True with Checked False gives image 14 and an onUnCheck
    ''' call. Non-table nodes are left alone.
    ''' </summary>
    Public Sub SetImageIndex()
        If TypeObjet = DatabaseType.Table Then
            Dim DT As MyDatabaseTable = DB_Object
            If DT.HasMSH Then
                If IsOpen Then
                    If Checked Then
                        'ajoute
                        oT.onCheck(DT.Table.Fichier)
                        ImageIndex = 13
                        SelectedImageIndex = 13
                    Else
                        'retire
                        oT.onUnCheck(DT.Table.Fichier)
                        ImageIndex = 14
                        SelectedImageIndex = 14
                    End If
                Else
                    Checked = False
                    ImageIndex = 11
                    SelectedImageIndex = 11
                End If
            Else
                ' Without HasMSH the table falls back to image 3, the constructor's plain table
                ' image.
                Checked = False
                ImageIndex = 3
                SelectedImageIndex = 3
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new context menu for this node's kind and installs it on the whole tree, so the
    ''' tree's menu belongs to whichever node called this last. Each item's handler is bound to this
    ''' instance, and the click handlers pick the action by the item's position in its parent menu,
    ''' so the order of the Add calls below must match the Case numbers in MenuTreeView_Click,
    ''' MenuFond_Click and MenuContraintes_Click. Labels come from NEWLANG by key; kinds with no
    ''' case get an empty menu.
    ''' </summary>
    Public Sub SetContextMenuStrip()
        ' Top-level items use TreeViewHandler; FondHandler serves the submenu under item 2 of a
        ' table menu, and ContraintesHandler the submenu under item 3.
        Dim TreeViewHandler As EventHandler = New EventHandler(AddressOf MenuTreeView_Click)
        Dim FondHandler As EventHandler = New EventHandler(AddressOf MenuFond_Click)
        Dim ContraintesHandler As EventHandler = New EventHandler(AddressOf MenuContraintes_Click)
        Dim NewCMS As New ContextMenuStrip
        Select Case TypeObjet
            Case DatabaseType.Table
                Dim DT As MyDatabaseTable = DB_Object
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.1"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.2"), TreeViewHandler, Keys.None))
                ' Item 2 is always added so later positions stay fixed: with HasMSH it gets a
                ' submenu whose entries depend on IsOpen and Checked, and without it a disabled
                ' item takes the slot. That keeps the constraint menu at index 3 and the entries
                ' for keys DB.Explo.5 to DB.Explo.9 at positions 4 to 8 in both cases.
                If DT.HasMSH Then
                    NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3"), TreeViewHandler, Keys.None))
                    ' Not open: two entries, positions 0 and 1, which MenuFond_Click sends to
                    ' onOuvreMSH and onAjouteMSH. Open: three entries, where position 0 closes the
                    ' file, the middle label depends on Checked, and position 2 reaches
                    ' onActiveMSH.
                    If IsOpen = False Then
                        CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.1"), FondHandler, Keys.None))
                        CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.2"), FondHandler, Keys.None))
                    Else
                        CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.3"), FondHandler, Keys.None))
                        If Checked Then
                            CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.4"), FondHandler, Keys.None))
                        Else
                            CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.5"), FondHandler, Keys.None))
                        End If
                        CType(NewCMS.Items(2), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3.6"), FondHandler, Keys.None))
                    End If
                Else
                    NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.3"), TreeViewHandler, Keys.None))
                    NewCMS.Items(NewCMS.Items.Count - 1).Enabled = False
                End If
                ' Its five submenu entries map, by position, to the primary key, index, foreign
                ' key, default value and check constraint dialogs in MenuContraintes_Click.
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4"), TreeViewHandler, Keys.None))
                CType(NewCMS.Items(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.1"), ContraintesHandler, Keys.None))
                CType(NewCMS.Items(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.2"), ContraintesHandler, Keys.None))
                CType(NewCMS.Items(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.3"), ContraintesHandler, Keys.None))
                CType(NewCMS.Items(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.4"), ContraintesHandler, Keys.None))
                CType(NewCMS.Items(3), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.5"), ContraintesHandler, Keys.None))
                ' Positions 4 to 8 are handled in MenuTreeView_Click as new query, delete, delete
                ' all, refresh and table list.
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.5"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.6"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.7"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.8"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.9"), TreeViewHandler, Keys.None))
            ' The same two positions as the first two of a database menu, properties and table
            ' list, both acting on the parent node's database.
            Case DatabaseType.RacineTables
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.10"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.9"), TreeViewHandler, Keys.None))
            ' Position 1 here creates a view instead of listing tables.
            Case DatabaseType.RacineVues
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.10"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.11"), TreeViewHandler, Keys.None))
            ' Positions 0, 1 and 2 are edit, execute and delete; key DB.Explo.13 sits at the
            ' delete position in every menu that offers one.
            Case DatabaseType.Vue
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.14"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.15"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            ' Only an edit entry; primary key nodes have no delete position.
            Case DatabaseType.PrimaryKey
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.1"), TreeViewHandler, Keys.None))
            Case DatabaseType.Index
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.2"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            Case DatabaseType.Requete
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.16"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.17"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            Case DatabaseType.ForeignKey
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.3"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            Case DatabaseType.CheckConstraint
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.5"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            Case DatabaseType.DefaultValue
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.4.4"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.13"), TreeViewHandler, Keys.None))
            ' Six positions: properties, table list, dump, exclude, delete and refresh, matching
            ' Cases 0 to 5 for Database nodes.
            Case DatabaseType.Database
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.10"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.9"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.18"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.19"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.20"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.8"), TreeViewHandler, Keys.None))
            ' Properties, restore and a refresh of every base.
            Case DatabaseType.Racine
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.21"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.22"), TreeViewHandler, Keys.None))
                NewCMS.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Explo.8"), TreeViewHandler, Keys.None))
        End Select
        oT.Tree.ContextMenuStrip = NewCMS
    End Sub
    ''' <summary>
    ''' Handles the submenu under a table's item 2. The meaning of a position depends on IsOpen when
    ''' SetContextMenuStrip built the menu: when not open, 0 opens the .msh file and 1 adds it; when
    ''' open, 0 closes it, 1 flips Checked through onDoubleClick(False), and 2 calls onActiveMSH.
    ''' Each file action first checks that the table still exists in its database.
    ''' </summary>
    Public Sub MenuFond_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeObjet = DatabaseType.Table Then
            Dim DT As MyDatabaseTable = DB_Object
            Dim mni As ToolStripMenuItem = sender
            Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                Case 0
                    If IsOpen Then
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            oT.onCloseMSH(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
                            ' Closing clears both flags, so SetImageIndex shows image 11 and makes
                            ' no onCheck or onUnCheck call.
                            IsOpen = False : Checked = False
                            SetImageIndex()
                        End If
                    Else
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            oT.onOuvreMSH(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
                            ' Opening sets both flags, so SetImageIndex shows image 13 and calls
                            ' oT.onCheck for the table's file.
                            IsOpen = True : Checked = True
                            SetImageIndex()
                        End If
                    End If
                Case 1
                    If IsOpen Then
                        ' Already open: only flips Checked and reports it, without expanding or
                        ' collapsing the node.
                        onDoubleClick(False)
                    Else
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            oT.onAjouteMSH(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
                            IsOpen = True : Checked = True
                            SetImageIndex()
                        End If
                    End If
                Case 2
                    If IsOpen Then
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            oT.onActiveMSH(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
                            IsOpen = True : Checked = True
                            SetImageIndex()
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Handles the five constraint entries under a table's item 3, positions 0 to 4 opening the
    ''' primary key, index, foreign key, default value and check constraint dialogs. After OK with a
    ''' result object, a node for it is added under each child of this table node whose kind is the
    ''' matching Racine grouping; with no such child the result gets no node. Nothing happens if the
    ''' table no longer exists in its database.
    ''' </summary>
    Public Sub MenuContraintes_Click(ByVal sender As Object, ByVal e As EventArgs)

        If TypeObjet = DatabaseType.Table Then
            Dim DT As MyDatabaseTable = DB_Object
            Dim mni As ToolStripMenuItem = sender
            Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                Case 0
                    If DT.DataBase.TableExiste(DT.TableName) Then
                        ' The key is read before the dialog opens, so a new primary key (none
                        ' before) can be told apart from an edit of the existing one.
                        Dim tmp As MyPrimaryKey = DT.GetPrimaryKey
                        Dim frmPrimary As New DatabasePrimary(DT)
                        If frmPrimary.ShowDialog = DialogResult.OK Then
                            If tmp Is Nothing Then
                                If Not frmPrimary.PK Is Nothing Then
                                    'on ajoute la clé primaire au noeud
                                    For Each No As MyTreeNode In Nodes
                                        If No.TypeObjet = DatabaseType.RacinePrimaryKey Then
                                            Dim NP As New MyTreeNode(frmPrimary.PK.KeyName, frmPrimary.PK.ID_OBJECT, DatabaseType.PrimaryKey, frmPrimary.PK, oT, No)
                                            No.Nodes.Add(NP)
                                        End If
                                    Next
                                End If
                            Else
                                'on renomme la clé primaire
                                For Each No As MyTreeNode In Nodes
                                    If No.TypeObjet = DatabaseType.RacinePrimaryKey Then
                                        ' With a key already present, the first child of the
                                        ' RacinePrimaryKey grouping is taken as its node and only
                                        ' its label follows the key's new name.
                                        Dim NoI As MyTreeNode = No.Nodes(0)
                                        If NoI IsNot Nothing AndAlso frmPrimary.PK IsNot Nothing Then NoI.Text = frmPrimary.PK.KeyName
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case 1
                    If DT.DataBase.TableExiste(DT.TableName) Then
                        Dim FrmIndex As New DatabaseIndex(DT.DataBase, DT)
                        If FrmIndex.ShowDialog = DialogResult.OK Then
                            If Not FrmIndex.IX Is Nothing Then
                                'on ajoute l'index
                                For Each No As MyTreeNode In Nodes
                                    If No.TypeObjet = DatabaseType.RacineIndex Then
                                        Dim NP As New MyTreeNode(FrmIndex.IX.KeyName, FrmIndex.IX.ID_OBJECT, DatabaseType.Index, FrmIndex.IX, oT, No)
                                        No.Nodes.Add(NP)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case 2
                    If DT.DataBase.TableExiste(DT.TableName) Then
                        Dim frmForeign As New DatabaseForeign(DT.DataBase, DT)
                        If frmForeign.ShowDialog = DialogResult.OK Then
                            If Not frmForeign.FK Is Nothing Then
                                For Each No As MyTreeNode In Nodes
                                    If No.TypeObjet = DatabaseType.RacineForeignKey Then
                                        Dim NP As New MyTreeNode(frmForeign.FK.KeyName, frmForeign.FK.ID_OBJECT, DatabaseType.ForeignKey, frmForeign.FK, oT, No)
                                        No.Nodes.Add(NP)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case 3
                    If DT.DataBase.TableExiste(DT.TableName) Then
                        Dim frmDefault As New DatabaseDefault(DT.DataBase, DT)
                        If frmDefault.ShowDialog = DialogResult.OK Then
                            If Not frmDefault.DF Is Nothing Then
                                For Each No As MyTreeNode In Nodes
                                    If No.TypeObjet = DatabaseType.RacineDefaultValue Then
                                        Dim NP As New MyTreeNode(frmDefault.DF.KeyName, frmDefault.DF.ID_OBJECT, DatabaseType.DefaultValue, frmDefault.DF, oT, No)
                                        No.Nodes.Add(NP)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case 4
                    If DT.DataBase.TableExiste(DT.TableName) Then
                        Dim frmCheck As New DatabaseCheck(DT.DataBase, DT)
                        If frmCheck.ShowDialog = DialogResult.OK Then
                            If Not frmCheck.CK Is Nothing Then
                                For Each No As MyTreeNode In Nodes
                                    If No.TypeObjet = DatabaseType.RacineCheckConstraint Then
                                        Dim NP As New MyTreeNode(frmCheck.CK.KeyName, frmCheck.CK.ID_OBJECT, DatabaseType.CheckConstraint, frmCheck.CK, oT, No)
                                        No.Nodes.Add(NP)
                                    End If
                                Next
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Top-level menu handler: converts DB_Object to the class matching TypeObjet and runs the
    ''' action at the clicked item's position, as laid out by SetContextMenuStrip. Positions with no
    ''' case, such as a table's items 2 and 3 that carry submenus, do nothing. Edit dialogs update
    ''' only this node's label on OK, and deletions ask for confirmation and remove the object from
    ''' its database collection before the node is removed.
    ''' </summary>
    Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case TypeObjet
            Case DatabaseType.Racine
                Dim DT As MyDatabases = DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        ' Position 0 of the root menu opens the properties of the whole
                        ' MyDatabases set.
                        DT.SetProprietes()
                    Case 1
                        Dim RB As New RestoreBase(DT)
                        RB.ShowDialog()
                    Case 2
                        ' Reloads every base, unlike the refresh at position 5 of a database menu,
                        ' which reloads only that database's node.
                        oT.RefreshBases()
                End Select
            Case DatabaseType.Database
                Dim DT As MyDatabase = DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        DT.SetProprietes()
                    Case 1
                        Dim FRM As New ListeTables(DT)
                        ' AjouteTable and DeleteTable from the dialog come back to this node's
                        ' AddTable and Changed, which refresh this database node.
                        AddHandler FRM.AjouteTable, AddressOf AddTable
                        AddHandler FRM.DeleteTable, AddressOf Changed
                        FRM.ShowDialog()
                    Case 2
                        Dim FRM As New DumpBase(DT)
                        FRM.ShowDialog()
                    Case 3
                        If MsgBox("Etes-vous sûr de vouloir exclure la base de données" & " " & DT.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' Exclude and delete both go through DeleteDB and differ in the second
                            ' argument, True here and False in the delete branch; only the delete
                            ' branch refreshes the node afterwards.
                            oT.Databases.DeleteDB(DT.DatabaseName, True, False)
                        End If
                    Case 4
                        If MsgBox("Etes-vous sûr de vouloir supprimer la base de données" & " " & DT.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' The database's LockChange is held only around DeleteDB, and
                            ' RefreshBase runs after it has been cleared.
                            DT.LockChange = True

                            oT.Databases.DeleteDB(DT.DatabaseName, False, False)
                            DT.LockChange = False
                            oT.RefreshBase(Me, DT, False)
                        End If
                    Case 5
                        oT.RefreshBase(Me, DT, True)
                End Select
            Case DatabaseType.RacineTables
                ' Grouping nodes hold no database of their own; it is read from the parent
                ' TreeNode, which must be a node whose DB_Object is a MyDatabase.
                Dim DT As MyDatabase = CType(Parent, MyTreeNode).DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        DT.SetProprietes()
                    Case 1
                        Dim FRM As New ListeTables(DT)
                        AddHandler FRM.AjouteTable, AddressOf AddTable
                        AddHandler FRM.DeleteTable, AddressOf Changed
                        FRM.ShowDialog()
                End Select
            Case DatabaseType.RacineVues
                Dim DT As MyDatabase = CType(Parent, MyTreeNode).DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        DT.SetProprietes()
                    Case 1
                        Dim frmVUE As New DatabaseVue(DT)
                        If frmVUE.ShowDialog = DialogResult.OK Then
                            If Not frmVUE.RQ Is Nothing Then
                                ' New views are added directly under this grouping node, with it
                                ' as mParentNode.
                                Dim NP As New MyTreeNode(frmVUE.RQ.KeyName, frmVUE.RQ.ID_OBJECT, DatabaseType.Vue, frmVUE.RQ, oT, Me)
                                Nodes.Add(NP)
                            End If
                        End If
                End Select
            Case DatabaseType.Vue
                Dim DT As MyDatabaseVue = DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0  'menu modifier
                        ' The view form is reopened on the view's ID; on OK only the label follows
                        ' the possibly new name.
                        Dim frmVUE As New DatabaseVue(DT.DataBase, DT.ID_OBJECT)
                        If frmVUE.ShowDialog = DialogResult.OK Then
                            If Not frmVUE.RQ Is Nothing Then Text = frmVUE.RQ.KeyName
                        End If
                    Case 1  'executer la vue
                        ' The view's query runs against its database, and a result table that is
                        ' not Nothing is shown through onOuvreDonnees with True, whereas a table's
                        ' own open entry passes False.
                        Dim NewDT As MyDatabaseTable = DT.ExecuteQueury(DT.DataBase)
                        If NewDT IsNot Nothing Then oT.onOuvreDonnees(NewDT, True)
                    Case 2  'supprimer la vue
                        If MsgBox("Etes-vous sûr de vouloir supprimer la vue" & " " & DT.KeyName & " " & "de la base" & " " & DT.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' The view is removed from the database's Vues by its ID before the
                            ' node is taken out.
                            DT.DataBase.Vues.Remove(DT.ID_OBJECT)
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
            Case DatabaseType.Table
                Dim DT As MyDatabaseTable = DB_Object
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0 'menu creer table
                        ' CreateTable's Changed event leads to this node's Changed, which
                        ' refreshes the database node above and reports the table's .msh path
                        ' through onChangeTable.
                        Dim frmCreate As New CreateTable(DT)
                        AddHandler frmCreate.Changed, AddressOf Changed
                        frmCreate.ShowDialog()
                    Case 1 ' menu ouvrir
                        ' Most table actions check TableExiste first, so a node whose table is
                        ' gone from its database does nothing.
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            oT.onOuvreDonnees(DT, False)
                        End If
                    Case 4
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim FrmRequete As New DatabaseRequete(DT.DataBase, DT)
                            If FrmRequete.ShowDialog = DialogResult.OK Then
                                If Not FrmRequete.RQ Is Nothing Then
                                    ' The new query gets a node under each RacineRequete child of
                                    ' this table node.
                                    For Each No As MyTreeNode In Nodes
                                        If No.TypeObjet = DatabaseType.RacineRequete Then
                                            Dim NP As New MyTreeNode(FrmRequete.RQ.KeyName, FrmRequete.RQ.ID_OBJECT, DatabaseType.Requete, FrmRequete.RQ, oT, No)
                                            No.Nodes.Add(NP)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Case 5 'menu table>Supprimer
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            If MsgBox("Etes-vous sûr de vouloir supprimer la table" & " " & DT.TableName & " " & "de la base" & " " & DT.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                ' The .msh file is closed through the explorer before the table is
                                ' deleted; the delete-all branch below passes True as
                                ' DeleteTABLE's first flag and makes no onCloseMSH call.
                                oT.onCloseMSH(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
                                DT.DataBase.DeleteTABLE(DT.TableName, False, True)
                            End If
                        End If
                    Case 6 'menu table>Tout supprimer
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            If MsgBox("Etes-vous sûr de vouloir supprimer la table" & " " & DT.TableName & " " & "de la base" & " " & DT.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                DT.DataBase.DeleteTABLE(DT.TableName, True, True)
                            End If
                        End If
                    Case 7 'menu table>Actualiser
                        ' Refreshes just this table node; the table list at position 8 refreshes
                        ' the whole database through AddTable.
                        oT.RefreshTable(Me, DT)
                    Case 8 'menu table>ajouter table
                        Dim FRM As New ListeTables(DT.DataBase)
                        AddHandler FRM.AjouteTable, AddressOf AddTable
                        FRM.ShowDialog()
                End Select
            Case DatabaseType.PrimaryKey
                Dim DC As MyPrimaryKey = DB_Object
                ' Key objects hold their table's ID, and the owning table is looked up through
                ' their database by that ID.
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TableID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim frmPrimary As New DatabasePrimary(DT)
                            If frmPrimary.ShowDialog = DialogResult.OK Then
                                If Not frmPrimary.PK Is Nothing Then Text = frmPrimary.PK.KeyName
                            End If
                        End If
                End Select
            Case DatabaseType.ForeignKey
                Dim DC As MyForeignKey = DB_Object
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TableID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0 'menu modifie
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim frmForeign As New DatabaseForeign(DT.DataBase, DT, DC.ID_OBJECT)
                            If frmForeign.ShowDialog = DialogResult.OK Then
                                If Not frmForeign.FK Is Nothing Then Text = frmForeign.FK.KeyName
                            End If
                        End If
                    Case 1 'menu supprimer
                        If MsgBox("Etes-vous sûr de vouloir supprimer la clé" & " " & DC.KeyName & " " & "de la base" & " " & DC.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' The removal is saved with SaveSystemFile before the node is removed;
                            ' the query, default value and check constraint branches follow the
                            ' same order.
                            DC.DataBase.ForeignKeys.Remove(DC.ID_OBJECT)
                            DC.DataBase.ForeignKeys.SaveSystemFile()
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
            Case DatabaseType.Index
                Dim DC As MyDatabaseIndex = DB_Object
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TABLE_ID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim frmIndex As New DatabaseIndex(DT.DataBase, DT, DC.ID_OBJECT)
                            If frmIndex.ShowDialog = DialogResult.OK Then
                                If Not frmIndex.IX Is Nothing Then Text = frmIndex.IX.KeyName
                            End If
                        End If
                    Case 1
                        If MsgBox("Etes-vous sûr de vouloir supprimer l'index" & " " & DC.KeyName & " " & "de la base" & " " & DC.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            DC.DataBase.Indexs.Remove(DC.ID_OBJECT)
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
            Case DatabaseType.Requete
                Dim DC As MyDatabaseRequete = DB_Object
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TABLE_ID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0 'menu modifier
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim FrmRequete As New DatabaseRequete(DT.DataBase, DT, DC.ID_OBJECT)
                            If FrmRequete.ShowDialog = DialogResult.OK Then
                                If Not FrmRequete.RQ Is Nothing Then Text = FrmRequete.RQ.KeyName
                            End If
                        End If
                    Case 1
                        ' Queries run with the table's variable list, and a result that is not
                        ' Nothing opens as a data view, as for an executed view.
                        Dim DTR As MyDatabaseTable = DC.ExecuteQueury(DT.DataBase, DT.Table.mVariables)
                        If DTR IsNot Nothing Then oT.onOuvreDonnees(DTR, True)
                    Case 2 'menu supprimer
                        If MsgBox("Etes-vous sûr de vouloir supprimer la requête" & " " & DC.KeyName & " " & "de la base" & " " & DC.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            DC.DataBase.Requetes.Remove(DC.ID_OBJECT)
                            DC.DataBase.Requetes.SaveSystemFile()
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
            Case DatabaseType.DefaultValue
                Dim DC As MyDefaultValue = DB_Object
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TableID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0 'menu modifier
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim FrmDefault As New DatabaseDefault(DT.DataBase, DT, DC.ID_OBJECT)
                            If FrmDefault.ShowDialog = DialogResult.OK Then
                                If Not FrmDefault.DF Is Nothing Then Text = FrmDefault.DF.KeyName
                            End If
                        End If
                    Case 1 'menu supprimer
                        If MsgBox("Etes-vous sûr de vouloir supprimer la valeur par défaut" & " " & DC.KeyName & " " & "de la base" & " " & DC.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            DC.DataBase.DefaultValues.Remove(DC.ID_OBJECT)
                            DC.DataBase.DefaultValues.SaveSystemFile()
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
            Case DatabaseType.CheckConstraint
                Dim DC As MyCheckConstraint = DB_Object
                Dim DT As MyDatabaseTable = DC.DataBase(DC.TableID)
                Dim mni As ToolStripMenuItem = sender
                Select Case mni.GetCurrentParent.Items.IndexOf(mni)
                    Case 0
                        If DT.DataBase.TableExiste(DT.TableName) Then
                            Dim frmCheck As New DatabaseCheck(DT.DataBase, DT, DC.ID_OBJECT)
                            If frmCheck.ShowDialog = DialogResult.OK Then
                                If Not frmCheck.CK Is Nothing Then Text = frmCheck.CK.KeyName
                            End If
                        End If
                    Case 1
                        If MsgBox("Etes-vous sûr de vouloir supprimer la contrainte d'intégrité" & " " & DC.KeyName & " " & "de la base" & " " & DC.DataBase.DatabaseName & " " & "?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            DC.DataBase.CheckConstraints.Remove(DC.ID_OBJECT)
                            DC.DataBase.CheckConstraints.SaveSystemFile()
                            oT.Tree.Nodes.Remove(Me)
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Callback for ListeTables.AjouteTable. A Database node refreshes itself; a Table node
    ''' refreshes its mParentNode with the added table's database, so mParentNode must be that
    ''' database's node. Other kinds do nothing.
    ''' </summary>
    Private Sub AddTable(ByVal DT As MyDatabaseTable)
        If TypeObjet = DatabaseType.Database Then
            oT.RefreshBase(Me, DB_Object, True)
        ElseIf TypeObjet = DatabaseType.Table Then
            oT.RefreshBase(mParentNode, DT.DataBase, True)
        End If
    End Sub
    ''' <summary>
    ''' Callback for ListeTables.DeleteTable and CreateTable.Changed. It refreshes the same way as
    ''' AddTable, and a Table node then reports its own .msh path through onChangeTable after the
    ''' refresh.
    ''' </summary>
    Private Sub Changed()
        If TypeObjet = DatabaseType.Database Then
            oT.RefreshBase(Me, DB_Object, True)
        ElseIf TypeObjet = DatabaseType.Table Then
            Dim DT As MyDatabaseTable = DB_Object
            oT.RefreshBase(mParentNode, DT.DataBase, True)
            oT.onChangeTable(DT.DataBase.Path & IO.Path.DirectorySeparatorChar & DT.TableName & ".msh")
        End If
    End Sub
    ''' <summary>
    ''' Copies the node and, recursively, every child; DB_Object, oT and mParentNode are shared by
    ''' assignment, so each cloned child still points at its original parent node rather than the
    ''' new copy. IsOpen, OldText and the checked state are not copied and keep their defaults. The
    ''' image mapping repeats the constructor's and must be changed along with it.
    ''' </summary>
    Public Function Clone() As Object
        Dim newNode As New MyTreeNode
        ' Children are cloned before the node's own fields are set, and each must be a MyTreeNode,
        ' as the loop casts every one.
        For Each No As MyTreeNode In Nodes
            newNode.Nodes.Add(CType(No.Clone, MyTreeNode))
        Next
        newNode.Text = Text
        newNode.ID = ID
        newNode.TypeObjet = TypeObjet
        newNode.DB_Object = DB_Object
        newNode.oT = oT
        newNode.mParentNode = mParentNode
        Select Case TypeObjet
            Case DatabaseType.Racine
                newNode.ImageIndex = 1
            Case DatabaseType.Database
                newNode.ImageIndex = 2
            Case DatabaseType.Table, DatabaseType.RacineTables
                newNode.ImageIndex = 3
                If TypeOf DB_Object Is MyDatabaseTable Then
                    Dim DT As MyDatabaseTable = DB_Object
                    If DT.HasMSH Then newNode.ImageIndex = 11
                End If
            Case DatabaseType.Column
                newNode.ImageIndex = 4
            Case DatabaseType.PrimaryKey, DatabaseType.Index, DatabaseType.ColumnPrimaryKey
                newNode.ImageIndex = 5
            Case DatabaseType.ForeignKey, DatabaseType.ColumnForeignKey
                newNode.ImageIndex = 6
            Case DatabaseType.ColumnNumeric
                newNode.ImageIndex = 7
            Case DatabaseType.ColumnCaractere
                newNode.ImageIndex = 8
            Case DatabaseType.Requete
                newNode.ImageIndex = 9
            Case DatabaseType.RacineColonnes
                newNode.ImageIndex = 4
            Case DatabaseType.RacinePrimaryKey, DatabaseType.RacineIndex
                newNode.ImageIndex = 5
            Case DatabaseType.RacineForeignKey
                newNode.ImageIndex = 6
            Case DatabaseType.RacineDefaultValue
                newNode.ImageIndex = 7
            Case DatabaseType.RacineRequete, DatabaseType.RacineVues
                newNode.ImageIndex = 9
            Case DatabaseType.CheckConstraint, DatabaseType.RacineCheckConstraint
                newNode.ImageIndex = 10
            Case DatabaseType.Vue
                newNode.ImageIndex = 12
        End Select
        ' As in the constructor, the selected image follows the normal one.
        newNode.SelectedImageIndex = newNode.ImageIndex
        Return newNode
    End Function
End Class
End Namespace
