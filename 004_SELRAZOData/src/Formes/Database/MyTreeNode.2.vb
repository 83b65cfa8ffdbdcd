' Ties each tree node to one database object and drives label editing, context menus and map-layer
' state from it. The constructor picks the node's icon from its DatabaseType, and Clone repeats
' that choice. SetLabelEdit saves OldText and cancels edits on kinds that cannot be renamed, and
' Rename, which restores OldText for view columns, validates, confirms and applies the new name.
' SetContextMenu builds a menu for each node kind. MenuTreeView_Click, MenuFond_Click and
' MenuContraintes_Click dispatch on the clicked item's position, so menu order and handler cases
' must stay in step. Changes go back out through the IDatabaseExplo held in oT.
Imports SELRAZO.Config
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Parseur

Namespace Formes.Database
    ''' <summary>
    ''' Inherits TreeNode so instances sit directly in a WinForms TreeView. Every For Each over
    ''' Nodes in this class casts each child to MyTreeNode, so other node types must not be mixed
    ''' into a MyTreeNode's children.
    ''' </summary>
    Public Class MyTreeNode
        Inherits TreeNode

        ''' <summary>
        ''' Nodes created in this class receive the object's ID_OBJECT here; apart from the
        ''' constructor, only Clone reads it.
        ''' </summary>
        Public ID As Integer
        ''' <summary>
        ''' Label text captured by SetLabelEdit when an edit starts; Rename puts it back when a view
        ''' column's rename is refused.
        ''' </summary>
        Public OldText As String

        ''' <summary>
        ''' Kind of node. Every Select in the class branches on it to choose the icon, the menu and
        ''' the handler, and it decides which concrete type DB_Object is cast to. Defaults to
        ''' Database when the parameterless constructor is used.
        ''' </summary>
        Public TypeObjet As DatabaseType = DatabaseType.Database
        ''' <summary>
        ''' Object behind the node. Its runtime type must match TypeObjet (MyDatabases for Racine,
        ''' MyDatabase for Database, MyDatabaseTable for Table, MyDatabaseColumn for the column
        ''' kinds, and so on), because the handlers assign or cast it without checking.
        ''' </summary>
        Public DB_Object As IDatabaseObject
        ''' <summary>
        ''' Receives the outward notifications (table rename, map file open, add, activate, close,
        ''' check and uncheck, refreshes, data viewing) and supplies Tree, whose ContextMenu
        ''' SetContextMenu replaces.
        ''' </summary>
        Public oT As IDatabaseExplo
        ''' <summary>
        ''' Parent given at construction, kept apart from TreeNode.Parent. AddTable and Changed on a
        ''' table node pass it to RefreshBase as the node to rebuild.
        ''' </summary>
        Public mParentNode As MyTreeNode

        ''' <summary>
        ''' Whether the table's map file has been opened. It gates the checked and unchecked icons
        ''' in SetImageIndex and switches the map submenu between its open and closed layouts. Clone
        ''' does not copy it.
        ''' </summary>
        Public IsOpen As Boolean = False

        ''' <summary>
        ''' Leaves every field at its default, with TypeObjet Database and ImageIndex unset, so
        ''' Clone must assign everything itself.
        ''' </summary>
        Sub New() 'Utilisé pour créer un clone d'un noeud
        End Sub

        ''' <summary>
        ''' Stores the arguments and maps the type to an ImageIndex. Kinds absent from the Select,
        ''' such as DefaultValue and Aucun, keep TreeNode's default ImageIndex.
        ''' </summary>
        Sub New(ByVal [Text] As String, ByVal ID As Integer, ByVal T As DatabaseType, ByVal OB As IDatabaseObject, ByVal Tr As IDatabaseExplo, ByVal ParentNode As MyTreeNode)
            Me.Text = Text
            Me.ID = ID
            Me.TypeObjet = T
            Me.DB_Object = OB
            Me.oT = Tr
            Me.mParentNode = ParentNode
            Select Case T
                Case DatabaseType.Racine : Me.ImageIndex = 1
                Case DatabaseType.Database : Me.ImageIndex = 2
                ' RacineTables shares the table icon. The map-file override below applies only
                ' when OB is a MyDatabaseTable, so a RacineTables node whose object is not a table
                ' stays at 3.
                Case DatabaseType.Table, DatabaseType.RacineTables
                    Me.ImageIndex = 3

                    If TypeOf OB Is MyDatabaseTable Then
                        Dim DT As MyDatabaseTable = OB
                        If DT.HasMSH Then
                            ' on teste si la table à un fichier msh
                            Me.ImageIndex = 11
                        End If
                    End If
                Case DatabaseType.Column : Me.ImageIndex = 4
                Case DatabaseType.PrimaryKey, DatabaseType.Index, DatabaseType.ColumnPrimaryKey : Me.ImageIndex = 5
                Case DatabaseType.ForeignKey, DatabaseType.ColumnForeignKey : Me.ImageIndex = 6
                Case DatabaseType.ColumnNumeric : Me.ImageIndex = 7
                Case DatabaseType.ColumnCaractere : Me.ImageIndex = 8
                Case DatabaseType.Requete : Me.ImageIndex = 9
                Case DatabaseType.RacineColonnes : Me.ImageIndex = 4
                Case DatabaseType.RacinePrimaryKey, DatabaseType.RacineIndex : Me.ImageIndex = 5
                Case DatabaseType.RacineForeignKey : Me.ImageIndex = 6
                Case DatabaseType.RacineDefaultValue : Me.ImageIndex = 7
                Case DatabaseType.RacineRequete, DatabaseType.RacineVues : Me.ImageIndex = 9
                Case DatabaseType.CheckConstraint, DatabaseType.RacineCheckConstraint : Me.ImageIndex = 10
                Case DatabaseType.Vue : Me.ImageIndex = 12
            End Select
            ' The selected icon mirrors the normal one so selection does not swap the image;
            ' SetImageIndex keeps both in step for tables later on.
            Me.SelectedImageIndex = Me.ImageIndex
        End Sub

        ''' <summary>
        ''' Values are grouped: 0 is the root, 1 to 7 together with 17, 19 and 21 are object kinds,
        ''' 10 to 16 together with 18 and 20 are their folder nodes, 22 is none, and 31 to 34 are
        ''' column variants. SetLabelEdit and Rename recognise only 31 to 34 as columns, so a node
        ''' built with Column (3) cannot be renamed.
        ''' </summary>
        Enum DatabaseType As Integer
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

            Aucun = 22

            ColumnNumeric = 31
            ColumnCaractere = 32
            ColumnPrimaryKey = 33
            ColumnForeignKey = 34
        End Enum

        ''' <summary>
        ''' Prepares a label edit. OldText takes the current label, and column nodes switch to their
        ''' bare ColumnName so the user edits only the name. Database, Table and Vue keep their
        ''' label. Every other kind gets CancelEdit, so it cannot be edited at all. Rename later
        ''' rebuilds column labels from ToDatabaseString, whether the rename succeeds or fails.
        ''' </summary>
        Public Sub SetLabelEdit(ByRef e As System.Windows.Forms.NodeLabelEditEventArgs)
            OldText = Me.Text

            Select Case Me.TypeObjet
                Case DatabaseType.ColumnNumeric, DatabaseType.ColumnCaractere, DatabaseType.ColumnPrimaryKey, DatabaseType.ColumnForeignKey
                    With CType(Me.DB_Object, MyDatabaseColumn)
                        Me.Text = .ColumnName
                    End With

                ' Accepted as is; Rename handles these three kinds.
                Case DatabaseType.Database, DatabaseType.Table, DatabaseType.Vue

                Case Else
                    e.CancelEdit = True
            End Select
        End Sub
        ''' <summary>
        ''' Applies a finished label edit. Each renameable kind validates NewName with
        ''' IsValidNomFichier, asks for confirmation, then renames the object. CancelEdit False lets
        ''' the tree keep the new label, and True makes it keep the old one. An exception inside a
        ''' Try only cancels the edit, with no message. Kinds without a rename branch, including
        ''' every key, index and query node, are cancelled.
        ''' </summary>
        Public Sub Rename(ByVal NewName As String, ByRef e As System.Windows.Forms.NodeLabelEditEventArgs)
            ' Map file paths; only the table branch uses them.
            Dim oldFile, newFile As String

            Select Case Me.TypeObjet
                Case DatabaseType.Table 'Table
                    Dim DT As MyDatabaseTable = Me.DB_Object

                    ' The name is checked as a file name before anything changes, because the
                    ' table's map file below is named after it.
                    If Fonctions.IsValidNomFichier(NewName) = False Then
                        MsgBox("Le nom de table " & NewName & " est invalide.", MsgBoxStyle.Information, "Table")
                        e.CancelEdit = True
                        Exit Sub
                    End If

                    Try
                        If MsgBox("Etes-vous sûr de vouloir renommer la table " & DT.TableName & " en " & NewName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' Both paths are built before DT.Rename runs, so oldFile carries the
                            ' table name in effect before the rename. For base path P, TableName T
                            ' and NewName U, they are P\T.msh and P\U.msh.
                            oldFile = DT.DataBase.Path & "\" & DT.TableName & ".msh"
                            newFile = DT.DataBase.Path & "\" & NewName & ".msh"
                            DT.Rename(NewName)
                            ' The explorer hears of the move only after DT.Rename returns. If
                            ' Rename throws, the Catch cancels the edit and onRenameTable is not
                            ' called.
                            Me.oT.onRenameTable(oldFile, newFile)

                            e.CancelEdit = False
                        Else
                            e.CancelEdit = True
                        End If
                    Catch ex As Exception
                        e.CancelEdit = True
                    End Try

                Case DatabaseType.Vue 'Vue
                    Dim RQ As MyDatabaseVue = Me.DB_Object

                    If Fonctions.IsValidNomFichier(NewName) = False Then
                        MsgBox("Le nom de vue " & NewName & " est invalide.", MsgBoxStyle.Information, "Vues")
                        e.CancelEdit = True
                        Exit Sub
                    End If

                    Try
                        If MsgBox("Etes-vous sûr de vouloir renommer la vue " & RQ.KeyName & " en " & NewName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' For a view only the object is renamed; no file path is passed to oT.
                            RQ.Rename(NewName)
                            e.CancelEdit = False
                        Else
                            e.CancelEdit = True
                        End If
                    Catch ex As Exception
                        e.CancelEdit = True
                    End Try

                Case DatabaseType.Database 'Base de données
                    Dim DB As MyDatabase = Me.DB_Object

                    If Fonctions.IsValidNomFichier(NewName) = False Then
                        MsgBox("Le nom de base de données " & NewName & " est invalide.", MsgBoxStyle.Information, "Base de données")
                        e.CancelEdit = True
                        Exit Sub
                    End If

                    Try
                        If MsgBox("Etes-vous sûr de vouloir renommer la base " & DB.DatabaseName & " en " & NewName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                            ' Same validate, confirm and rename sequence as for tables, but
                            ' nothing is sent through oT.
                            DB.Rename(NewName)
                            e.CancelEdit = False
                        Else
                            e.CancelEdit = True
                        End If
                    Catch ex As Exception
                        e.CancelEdit = True
                    End Try

                    'Cas des clés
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

                Case DatabaseType.ColumnNumeric, DatabaseType.ColumnCaractere, DatabaseType.ColumnPrimaryKey, DatabaseType.ColumnForeignKey 'Colonne
                    ' Column rename: the table variable is altered through AlterColumn, and the
                    ' result is then checked by looking the name up again rather than by trusting
                    ' the call.
                    Dim C As MyDatabaseColumn = Me.DB_Object
                    Dim A, B As MyVariable

                    ' on cas le cas d'une variable de vue
                    If C.IsTableColumn = False Then
                        ' A view column is not a table variable, so it is refused here and the
                        ' label returns to the OldText that SetLabelEdit captured.
                        MsgBox("Imposible de changer le nom d'une variable de vue de cette façon.", MsgBoxStyle.Information, "Vues")
                        Me.Text = Me.OldText
                        e.CancelEdit = True
                        Exit Sub
                    End If

                    Dim DT As MyDatabaseTable = C.DatabaseTable
                    ' A is the Clone of the current variable, found by ColumnName, and B is a
                    ' Clone of A. Only B gets the new name, so AlterColumn receives the old
                    ' definition and the new one side by side. A also supplies the label restored
                    ' on every failure path.
                    A = DT.Table.mVariables.Variable(C.ColumnName).Clone
                    B = A.Clone

                    ' Validation comes after A is built so the invalid-name path can restore the
                    ' label from A.
                    If Fonctions.IsValidNomFichier(NewName) = False Then
                        MsgBox("Le nom de variable " & NewName & " est invalide.", MsgBoxStyle.Information, "Variable")
                        Me.Text = A.ToDatabaseString
                        e.CancelEdit = True
                        Exit Sub
                    End If

                    Try
                        ' A name already used in the table is refused before the user is asked to
                        ' confirm.
                        If DT.Table.mVariables.VariableExiste(NewName) = False Then
                            If MsgBox("Etes-vous sûr de vouloir renommer la variable " & C.ColumnName & " en " & NewName & " ?", MsgBoxStyle.OkCancel, "Table " & DT.DataBase.DatabaseName & "." & DT.TableName) = MsgBoxResult.Ok Then
                                B.Nom = NewName
                                ' LockChange is raised only around the AlterColumn call and
                                ' lowered right after it. The Catch lowers it too, so an exception
                                ' thrown by AlterColumn does not leave it raised.
                                DT.DataBase.LockChange = True
                                DT.AlterColumn(A, B, Nothing, False)
                                DT.DataBase.LockChange = False
                                ' Success is judged by looking NewName up again. If no variable by
                                ' that name exists afterwards, ColumnName and the label stay on
                                ' the old value and the user is told.
                                If DT.Table.mVariables.VariableExiste(NewName) Then
                                    ' ColumnName is updated only after the lookup confirms the
                                    ' rename. The label is rebuilt from B so it shows the full
                                    ' database string rather than the bare name that was typed.
                                    C.ColumnName = NewName
                                    Me.Text = B.ToDatabaseString
                                Else
                                    Me.Text = A.ToDatabaseString
                                    e.CancelEdit = True
                                    MsgBox("La variable " & C.ColumnName & " n'a pas été renommée.", MsgBoxStyle.Information, "Table " & DT.DataBase.DatabaseName & "." & DT.TableName)
                                End If
                            Else
                                Me.Text = A.ToDatabaseString
                                e.CancelEdit = True
                            End If
                        Else
                            Me.Text = A.ToDatabaseString
                            e.CancelEdit = True
                            MsgBox("La variable " & NewName & " existe déjà dans la table.", MsgBoxStyle.Information, "Table " & DT.DataBase.DatabaseName & "." & DT.TableName)
                        End If
                    Catch ex As Exception
                        ' Any failure lowers LockChange first, then restores the label from A and
                        ' cancels the edit.
                        DT.DataBase.LockChange = False
                        Me.Text = A.ToDatabaseString
                        e.CancelEdit = True
                    End Try
                Case Else
                    e.CancelEdit = True
            End Select
        End Sub
        ''' <summary>
        ''' Double-click on a table that has a map file. The first one marks the map open, every one
        ''' flips Checked, and SetImageIndex then applies the new state and notifies oT. Example: on
        ''' a closed table, IsOpen and Checked become True, onCheck runs and the icon becomes 13.
        ''' The next double-click sets Checked False, runs onUnCheck and shows 14. Other kinds, and
        ''' tables without a map file, are ignored. IsOpen is never reset here.
        ''' </summary>
        Public Sub onDoubleClick(ByVal IsCollapse As Boolean)
            'Table
            If Me.TypeObjet = DatabaseType.Table Then
                Dim TB As MyDatabaseTable = Me.DB_Object
                If TB.HasMSH = False Then Exit Sub
                ' on teste si la table à un fichier msh

                If Me.IsOpen = False Then
                    Me.IsOpen = True
                End If

                Me.Checked = Not Me.Checked

                ' MenuFond_Click passes False so the layer toggles without changing the tree's
                ' expansion.
                If IsCollapse = True Then
                    If Me.IsExpanded = True Then
                        Me.Collapse()
                    Else
                        Me.Expand()
                    End If
                End If

                'on Ouvre ou on Ferme le fond de carte
                SetImageIndex()
            End If
        End Sub
        ''' <summary>
        ''' Derives a table node's icon and Checked state from HasMSH, IsOpen and Checked. It is not
        ''' only visual: when the map is open, each call sends onCheck or onUnCheck. No map file
        ''' gives 3, unchecked; map file not open gives 11, unchecked; open and checked gives 13;
        ''' open and unchecked gives 14. Non-table nodes are left alone.
        ''' </summary>
        Public Sub SetImageIndex()
            'Table
            If Me.TypeObjet = DatabaseType.Table Then
                Dim DT As MyDatabaseTable = Me.DB_Object
                ' on teste si la table à un fichier msh
                If DT.HasMSH Then
                    'on Ouvre ou on Ferme le fond de carte
                    If Me.IsOpen = True Then
                        If Me.Checked = True Then
                            ' onCheck and onUnCheck receive DT.Table.Fichier, not the path built
                            ' from Path and TableName that the map menu uses.
                            Me.oT.onCheck(DT.Table.Fichier)
                            Me.ImageIndex = 13
                            Me.SelectedImageIndex = 13
                        Else
                            Me.oT.onUnCheck(DT.Table.Fichier)
                            Me.ImageIndex = 14
                            Me.SelectedImageIndex = 14
                        End If
                    Else
                        ' A closed map cannot stay checked, so Checked is forced off without
                        ' notifying oT.
                        Me.Checked = False
                        Me.ImageIndex = 11
                        Me.SelectedImageIndex = 11
                    End If
                Else
                    Me.Checked = False
                    Me.ImageIndex = 3
                    Me.SelectedImageIndex = 3
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a new ContextMenu for this node's kind and installs it on the whole tree through
        ''' oT.Tree. The three handlers are bound to this instance, so a click runs with Me as the
        ''' node that built the menu. Handlers identify the clicked item only by its Index, so
        ''' adding, removing or reordering items here means moving the matching Case numbers too.
        ''' Columns and most folder kinds get an empty menu.
        ''' </summary>
        Public Sub SetContextMenu()
            Dim CM As System.Windows.Forms.ContextMenu
            Dim myMenuClick As New EventHandler(AddressOf MenuTreeView_Click)
            Dim myMenuClickFond As New EventHandler(AddressOf MenuFond_Click)
            Dim myMenuClickContraintes As New EventHandler(AddressOf MenuContraintes_Click)

            CM = New System.Windows.Forms.ContextMenu()

            Select Case Me.TypeObjet
                ' Table positions read by MenuTreeView_Click: 0 properties, 1 open data, 2 map
                ' submenu, 3 constraints submenu, 4 queries, 5 delete, 6 exclude, 7 refresh, 8 new
                ' table.
                Case DatabaseType.Table
                    Dim DT As MyDatabaseTable = Me.DB_Object
                    'Propriétés
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la table", "DatabaseTableProprietes", myMenuClick, Shortcut.None))

                    'Attributs
                    CM.MenuItems.Add(New MyMenuItem("Ouvrir", "TableAttributs", myMenuClick, Shortcut.None))

                    'Fond de carte
                    If DT.HasMSH = True Then
                        ' The map item is a submenu whose children go to MenuFond_Click.
                        ' CM.MenuItems(2) relies on it being the third item added.
                        CM.MenuItems.Add(New MyMenuItem("Fond de carte", "CarteVierge", myMenuClick, Shortcut.None))
                        ' Closed map: 0 opens, 1 adds. Open map: 0 closes, 1 hides or shows
                        ' depending on Checked, 2 activates. MenuFond_Click reads the same
                        ' positions and uses IsOpen to tell the two layouts apart.
                        If Me.IsOpen = False Then
                            CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Ouvrir le fond de carte", "CarteVierge", myMenuClickFond, Shortcut.None))
                            CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Ajouter le fond de carte", "Add", myMenuClickFond, Shortcut.None))
                        Else
                            CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Fermer le fond de carte", "DatabaseCarteUnCheck", myMenuClickFond, Shortcut.None))
                            If Me.Checked Then
                                CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Masquer la couche", "ValiderRouge", myMenuClickFond, Shortcut.None))
                            Else
                                CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Afficher la couche", "ValiderVert", myMenuClickFond, Shortcut.None))
                            End If
                            CM.MenuItems(2).MenuItems.Add(New MyMenuItem("Activer la couche", "ValiderVert", myMenuClickFond, Shortcut.None))
                        End If
                    Else
                        ' Without a map file the item is still added, but disabled, so Contraintes
                        ' stays at index 3 and every later item keeps its position.
                        CM.MenuItems.Add(New MyMenuItem("Fond de carte", "CarteVierge", myMenuClick, Shortcut.None))
                        CM.MenuItems(CM.MenuItems.Count - 1).Enabled = False
                    End If

                    'Contraintes d'intégrité
                    CM.MenuItems.Add(New MyMenuItem("Contraintes", "PrimaryKey", myMenuClick, Shortcut.None))
                    ' Constraint submenu positions are 0 primary key, 1 indexes, 2 foreign key, 3
                    ' default values and 4 check constraints, matching the Cases of
                    ' MenuContraintes_Click.
                    CM.MenuItems(3).MenuItems.Add(New MyMenuItem("Clé primaire", "PrimaryKey", myMenuClickContraintes, Shortcut.None))
                    CM.MenuItems(3).MenuItems.Add(New MyMenuItem("Indexes", "PrimaryKey", myMenuClickContraintes, Shortcut.None))
                    CM.MenuItems(3).MenuItems.Add(New MyMenuItem("Clé étrangère", "ForeignKey", myMenuClickContraintes, Shortcut.None))
                    CM.MenuItems(3).MenuItems.Add(New MyMenuItem("Valeurs par défaut", "ForeignKey", myMenuClickContraintes, Shortcut.None))
                    CM.MenuItems(3).MenuItems.Add(New MyMenuItem("Contraintes d'intégrité", "ForeignKey", myMenuClickContraintes, Shortcut.None))

                    'Requêtes
                    CM.MenuItems.Add(New MyMenuItem("Requêtes", "SQL", myMenuClick, Shortcut.None))

                    ' Both items go to the same handler, which tells them apart by index 5 and 6.
                    ' They differ in the first flag passed to DeleteTABLE, and only deletion
                    ' closes the map file first.
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la table", "DatabaseTableSupprimer", myMenuClick, Shortcut.None))
                    CM.MenuItems.Add(New MyMenuItem("Exclure de la base", "DatabaseTableSupprimer", myMenuClick, Shortcut.None))

                    CM.MenuItems.Add(New MyMenuItem("rafraîchir", "DatabasesRafraichir", myMenuClick, Shortcut.None))

                    CM.MenuItems.Add(New MyMenuItem("Nouvelle table", "DatabaseTableAdd", myMenuClick, Shortcut.None))

                ' Folder menus use 0 for the base properties and 1 for creation. The handler reads
                ' the database from the parent node.
                Case DatabaseType.RacineTables
                    'Propriétés de la base de données
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la base", "DatabaseProprietes", myMenuClick, Shortcut.None))

                    'Nouvelle table
                    CM.MenuItems.Add(New MyMenuItem("Nouvelle table", "DatabaseTableAdd", myMenuClick, Shortcut.None))

                Case DatabaseType.RacineVues
                    'Propriétés de la base de données
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la base", "DatabaseProprietes", myMenuClick, Shortcut.None))

                    'Nouvelle vue
                    CM.MenuItems.Add(New MyMenuItem("Nouvelle vue", "SQL", myMenuClick, Shortcut.None))

                ' View positions: 0 properties, 1 execute, 2 delete.
                Case DatabaseType.Vue
                    'Propriétés de la vue
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la vue", "SQL", myMenuClick, Shortcut.None))

                    'Lecture des données avec le Requeteur
                    CM.MenuItems.Add(New MyMenuItem("Exécuter la vue", "Lecture", myMenuClick, Shortcut.None))

                    'Supprimer la vue
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la vue", "Supprimer", myMenuClick, Shortcut.None))

                ' Only index 0 exists, so no delete is offered for a primary key.
                Case DatabaseType.PrimaryKey
                    'Propriétés de la clé primaire
                    CM.MenuItems.Add(New MyMenuItem("Clé primaire", "PrimaryKey", myMenuClick, Shortcut.None))

                Case DatabaseType.Index
                    'Propriétés d'un index
                    CM.MenuItems.Add(New MyMenuItem("Index", "PrimaryKey", myMenuClick, Shortcut.None))

                    'Supprimer l'index
                    CM.MenuItems.Add(New MyMenuItem("Supprimer l'index", "Supprimer", myMenuClick, Shortcut.None))

                Case DatabaseType.Requete
                    'Propriétés de la requete
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la requête", "SQL", myMenuClick, Shortcut.None))

                    'Lecture des données avec le Requeteur
                    CM.MenuItems.Add(New MyMenuItem("Exécuter la requête", "Lecture", myMenuClick, Shortcut.None))

                    'Supprimer la requête
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la requête", "Supprimer", myMenuClick, Shortcut.None))

                Case DatabaseType.ForeignKey
                    'Propriétés de la clé étrangère
                    CM.MenuItems.Add(New MyMenuItem("Clé étrangère", "ForeignKey", myMenuClick, Shortcut.None))

                    'Supprimer la clé étrangère
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la clé", "Supprimer", myMenuClick, Shortcut.None))

                Case DatabaseType.CheckConstraint
                    'Propriétés de la contrainte d'intégrité
                    CM.MenuItems.Add(New MyMenuItem("Contrainte d'intégrité", "", myMenuClick, Shortcut.None))

                    'Supprimer la contrainte d'intégrité
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la Contrainte", "Supprimer", myMenuClick, Shortcut.None))

                Case DatabaseType.DefaultValue
                    'Propriétés de la valeur par défaut
                    CM.MenuItems.Add(New MyMenuItem("Valeur par défaut", "", myMenuClick, Shortcut.None))

                    'Supprimer la valeur par défaut
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la valeur par défaut", "Supprimer", myMenuClick, Shortcut.None))

                ' Database positions: 0 properties, 1 new table, 2 save, 3 exclude, 4 delete, 5
                ' refresh.
                Case DatabaseType.Database
                    'Propriétés de la base de données
                    CM.MenuItems.Add(New MyMenuItem("Propriétés de la base", "DatabaseProprietes", myMenuClick, Shortcut.None))

                    'Nouvelle table
                    CM.MenuItems.Add(New MyMenuItem("Nouvelle table", "DatabaseTableAdd", myMenuClick, Shortcut.None))

                    'Sauvegarder
                    CM.MenuItems.Add(New MyMenuItem("Sauvegarder", "DatabaseSave", myMenuClick, Shortcut.None))

                    CM.MenuItems.Add(New MyMenuItem("Exclure la base de données", "DatabaseSupprimer", myMenuClick, Shortcut.None))
                    CM.MenuItems.Add(New MyMenuItem("Supprimer la base de données", "DatabaseSupprimer", myMenuClick, Shortcut.None))

                    'Rafraîchir
                    CM.MenuItems.Add(New MyMenuItem("Rafraîchir", "DatabasesRafraichir", myMenuClick, Shortcut.None))

                ' Root positions 0 to 2. MenuTreeView_Click sends item 0 to SetProprietes on the
                ' MyDatabases object, item 1 to RestoreBase and item 2 to RefreshBases.
                Case DatabaseType.Racine
                    'Nouvelle base de données
                    CM.MenuItems.Add(New MyMenuItem("Nouvelle base de données", "DatabaseAdd", myMenuClick, Shortcut.None))

                    'Restaurer une base
                    CM.MenuItems.Add(New MyMenuItem("Restaurer une base", "DatabaseRestore", myMenuClick, Shortcut.None))

                    'Rafraîchir
                    CM.MenuItems.Add(New MyMenuItem("Rafraîchir", "Rafraichir", myMenuClick, Shortcut.None))

            End Select
            ' Assigning replaces the previous menu. The menu belongs to the tree, not the node, so
            ' its clicks run against whichever node built it last.
            Me.oT.Tree.ContextMenu = CM
        End Sub
        ''' <summary>
        ''' Handles the map submenu of a table node, where a position means different actions
        ''' depending on IsOpen. Each action first checks that the table still exists, then notifies
        ''' oT with the table's .msh path, sets IsOpen and Checked, and lets SetImageIndex refresh
        ''' the icon and send onCheck or onUnCheck.
        ''' </summary>
        Public Sub MenuFond_Click(ByVal sender As Object, ByVal e As EventArgs)
            Select Case Me.TypeObjet
                Case DatabaseType.Table 'Table de données
                    Dim TB As MyDatabaseTable = Me.DB_Object

                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Ouvrir ou fermer le fond de carte
                            ' Open layout, item 0 closes the map, and this is the only place
                            ' IsOpen returns to False. SetImageIndex then gives icon 11 and sends
                            ' no uncheck.
                            If Me.IsOpen Then
                                ' If the table is no longer in its database, the click does
                                ' nothing.
                                If TB.DataBase.TableExiste(TB.TableName) = False Then Exit Sub
                                Me.oT.onCloseMSH(TB.DataBase.Path & "\" & TB.TableName & ".msh")
                                Me.IsOpen = False
                                Me.Checked = False
                                'on Ouvre ou on Ferme le fond de carte
                                SetImageIndex()
                            Else
                                ' Closed layout, item 0 opens the map. With IsOpen and Checked
                                ' True, SetImageIndex shows 13 and calls onCheck.
                                If TB.DataBase.TableExiste(TB.TableName) = False Then Exit Sub
                                Me.oT.onOuvreMSH(TB.DataBase.Path & "\" & TB.TableName & ".msh")
                                Me.IsOpen = True
                                Me.Checked = True
                                'on Ouvre ou on Ferme le fond de carte
                                SetImageIndex()
                            End If
                        Case 1 'Ajouter le fond de carte ou afficher/masquer la couche
                            ' Open layout, item 1 is hide or show. It is handled as a double-click
                            ' without expand or collapse, which flips Checked.
                            If Me.IsOpen = True Then
                                Me.onDoubleClick(False)
                            Else
                                ' Closed layout, item 1 adds the map through onAjouteMSH instead
                                ' of opening it. The node ends in the same open, checked state.
                                If TB.DataBase.TableExiste(TB.TableName) = False Then Exit Sub
                                Me.oT.onAjouteMSH(TB.DataBase.Path & "\" & TB.TableName & ".msh")
                                Me.IsOpen = True
                                Me.Checked = True
                                'on Ouvre ou on Ferme le fond de carte
                                SetImageIndex()
                            End If
                        Case 2 'Active la couche
                            ' Index 2 exists only in the open layout, and the IsOpen test ignores
                            ' it otherwise. IsOpen is already True here, so setting it again
                            ' changes nothing.
                            If Me.IsOpen = True Then
                                If TB.DataBase.TableExiste(TB.TableName) = False Then Exit Sub
                                Me.oT.onActiveMSH(TB.DataBase.Path & "\" & TB.TableName & ".msh")
                                Me.IsOpen = True
                                Me.Checked = True
                                'on Ouvre ou on Ferme le fond de carte
                                SetImageIndex()
                            End If
                    End Select
            End Select

        End Sub
        ''' <summary>
        ''' Handles the constraints submenu of a table node. Each item opens the matching editor
        ''' dialog for this table. When the dialog returns OK with an object, a node is added under
        ''' the child folder of the matching kind, found by scanning Me.Nodes. If no such folder
        ''' child exists, nothing is added to the tree.
        ''' </summary>
        Public Sub MenuContraintes_Click(ByVal sender As Object, ByVal e As EventArgs)
            Select Case Me.TypeObjet
                Case DatabaseType.Table
                    Dim DT As MyDatabaseTable = Me.DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Clé primaire
                            Dim OldPK As MyPrimaryKey
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub

                            ' The existing key is read before the dialog so that creation can be
                            ' told from editing afterwards. With no previous key, a new PrimaryKey
                            ' node is added. Otherwise the first child of the RacinePrimaryKey
                            ' folder is relabelled.
                            OldPK = DT.GetPrimaryKey
                            Dim F As New DatabasePrimary(DT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If OldPK Is Nothing Then
                                    If F.PK Is Nothing = False Then
                                        For Each N As MyTreeNode In Me.Nodes
                                            If N.TypeObjet = DatabaseType.RacinePrimaryKey Then
                                                Dim NN As New MyTreeNode(F.PK.KeyName, F.PK.ID_OBJECT, DatabaseType.PrimaryKey, F.PK, Me.oT, N)
                                                N.Nodes.Add(NN)
                                            End If
                                        Next
                                    End If
                                Else
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacinePrimaryKey Then
                                            ' Relies on the key node being the folder's first
                                            ' child.
                                            Dim NN As MyTreeNode = N.Nodes(0)
                                            If NN Is Nothing = False Then
                                                NN.Text = F.PK.KeyName
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Case 1 'Index
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseIndex(DT.DataBase, DT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.IX Is Nothing = False Then
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacineIndex Then
                                            ' Indexes, foreign keys, defaults and checks are only
                                            ' appended here. Editing an existing one goes through
                                            ' that object's own node menu.
                                            Dim NN As New MyTreeNode(F.IX.KeyName, F.IX.ID_OBJECT, DatabaseType.Index, F.IX, Me.oT, N)
                                            N.Nodes.Add(NN)
                                        End If
                                    Next
                                End If
                            End If
                        Case 2 'Clé étrangère
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseForeign(DT.DataBase, DT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.FK Is Nothing = False Then
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacineForeignKey Then
                                            Dim NN As New MyTreeNode(F.FK.KeyName, F.FK.ID_OBJECT, DatabaseType.ForeignKey, F.FK, Me.oT, N)
                                            N.Nodes.Add(NN)
                                        End If
                                    Next
                                End If
                            End If
                        Case 3 'Valeur par défaut
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseDefault(DT.DataBase, DT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.DF Is Nothing = False Then
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacineDefaultValue Then
                                            Dim NN As New MyTreeNode(F.DF.KeyName, F.DF.ID_OBJECT, DatabaseType.DefaultValue, F.DF, Me.oT, N)
                                            N.Nodes.Add(NN)
                                        End If
                                    Next
                                End If
                            End If
                        Case 4 'Contrainte d'intégrité
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseCheck(DT.DataBase, DT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.CK Is Nothing = False Then
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacineCheckConstraint Then
                                            Dim NN As New MyTreeNode(F.CK.KeyName, F.CK.ID_OBJECT, DatabaseType.CheckConstraint, F.CK, Me.oT, N)
                                            N.Nodes.Add(NN)
                                        End If
                                    Next
                                End If
                            End If
                    End Select
            End Select
        End Sub
        ''' <summary>
        ''' Main menu handler. The node kind picks the branch, then the clicked item's Index picks
        ''' the action, using the positions SetContextMenu assigned. Dialogs are modal. Afterwards
        ''' the tree is updated in one of four ways: this node's Text is edited, child nodes are
        ''' added, this node is removed, or oT is asked to refresh.
        ''' </summary>
        Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As EventArgs)
            Select Case Me.TypeObjet
                Case DatabaseType.Racine 'Databases
                    Dim DBS As MyDatabases = Me.DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0
                            DBS.SetProprietes()
                        Case 1
                            Dim DF As New RestoreBase(DBS)
                            DF.ShowDialog()
                        Case 2
                            Me.oT.RefreshBases()
                    End Select

                Case DatabaseType.Database 'Base de données
                    Dim DB As MyDatabase = Me.DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés
                            DB.SetProprietes()
                        Case 1 'Nouvelle table
                            With New ListeTables(DB)
                                ' AjouteTable and DeleteTable are routed to AddTable and Changed,
                                ' which refresh this database node through oT.
                                AddHandler .AjouteTable, AddressOf Me.AddTable
                                AddHandler .DeleteTable, AddressOf Me.Changed
                                .ShowDialog()
                            End With
                        Case 2 'Sauvegarder
                            With New DumpBase(DB)
                                .ShowDialog()
                            End With
                        ' Exclude and delete both go through DeleteDB and differ in the second
                        ' argument. Only delete raises LockChange around the call and then
                        ' refreshes this node with False, while the refresh item passes True.
                        Case 3 'Exclure de la base de données
                            If MsgBox("Etes-vous sûr de vouloir exclure la base de données " & DB.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                Me.oT.Databases.DeleteDB(DB.DatabaseName, True, False)
                            End If
                        Case 4 'Supprimer la base de données
                            If MsgBox("Etes-vous sûr de vouloir supprimer la base de données " & DB.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                DB.LockChange = True
                                Me.oT.Databases.DeleteDB(DB.DatabaseName, False, False)
                                DB.LockChange = False
                                Me.oT.RefreshBase(Me, DB, False)
                            End If
                        Case 5 'Rafraichir
                            Me.oT.RefreshBase(Me, DB, True)
                    End Select
                Case DatabaseType.RacineTables
                    ' A folder node carries no database itself, so it is taken from the parent's
                    ' DB_Object. A RacineTables or RacineVues node must therefore sit directly
                    ' under a database node.
                    Dim DB As MyDatabase = CType(Me.Parent, MyTreeNode).DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés
                            DB.SetProprietes()
                        Case 1 'Nouvelle table
                            With New ListeTables(DB)
                                AddHandler .AjouteTable, AddressOf Me.AddTable
                                AddHandler .DeleteTable, AddressOf Me.Changed
                                .ShowDialog()
                            End With
                    End Select

                Case DatabaseType.RacineVues
                    Dim DB As MyDatabase = CType(Me.Parent, MyTreeNode).DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés de la base de données
                            DB.SetProprietes()
                        Case 1 'Nouvelle vue
                            Dim F As New DatabaseVue(DB)
                            If F.ShowDialog() = DialogResult.OK Then
                                If F.RQ Is Nothing = False Then
                                    ' The new view node is added directly under this RacineVues
                                    ' folder, with the folder as its mParentNode.
                                    Dim NN As New MyTreeNode(F.RQ.KeyName, F.RQ.ID_OBJECT, DatabaseType.Vue, F.RQ, Me.oT, Me)
                                    Me.Nodes.Add(NN)
                                End If
                            End If
                    End Select

                Case DatabaseType.Vue
                    Dim DV As MyDatabaseVue = Me.DB_Object
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés de la vue
                            Dim F As New DatabaseVue(DV.DataBase, DV.ID_OBJECT)
                            If F.ShowDialog() = DialogResult.OK Then
                                If F.RQ Is Nothing = False Then
                                    ' Editing a view only updates the label; DB_Object is left
                                    ' unchanged.
                                    Me.Text = F.RQ.KeyName
                                End If
                            End If

                        Case 1 'Lecture des données
                            Dim DT As MyDatabaseTable
                            ' A view result is opened with True, whereas table data in the Table
                            ' branch is opened with False.
                            DT = DV.ExecuteQueury(DV.DataBase)
                            If DT Is Nothing = False Then
                                'Ouverture du requeteur
                                Me.oT.onOuvreDonnees(DT, True)
                            End If

                        Case 2 'Supprimer la vue
                            If MsgBox("Etes-vous sûr de vouloir supprimer la vue " & DV.KeyName & " de la base " & DV.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                ' The object is removed from the database's collection first, then
                                ' the node from the tree.
                                DV.DataBase.Vues.Remove(DV.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select

                Case DatabaseType.Table
                    Dim DT As MyDatabaseTable = Me.DB_Object
                    Select Case CType(sender, MenuItem).Index
                        ' Index 0, labelled as table properties in the menu, opens CreateTable.
                        ' Its Changed event refreshes the base and tells oT that the table's map
                        ' file changed.
                        Case 0 'Modifier Table
                            Dim F As New CreateTable(DT)
                            AddHandler F.Changed, AddressOf Me.Changed
                            F.ShowDialog()

                        Case 1 'Lecture des données
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            'Ouverture du requeteur
                            Me.oT.onOuvreDonnees(DT, False)

                        ' Index 4 is the Requêtes item. A new query node is appended under the
                        ' RacineRequete folder child.
                        Case 4 'Créer une requête
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub

                            Dim F As New DatabaseRequete(DT.DataBase, DT)
                            If F.ShowDialog() = DialogResult.OK Then
                                If F.RQ Is Nothing = False Then
                                    For Each N As MyTreeNode In Me.Nodes
                                        If N.TypeObjet = DatabaseType.RacineRequete Then
                                            Dim NN As New MyTreeNode(F.RQ.KeyName, F.RQ.ID_OBJECT, DatabaseType.Requete, F.RQ, Me.oT, N)
                                            N.Nodes.Add(NN)
                                        End If
                                    Next
                                End If
                            End If

                        Case 5 'Supprimer la table
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub

                            If MsgBox("Etes-vous sûr de vouloir supprimer la table " & DT.TableName & " de la base " & DT.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                ' The map is closed through oT before DeleteTABLE runs. Exclusion
                                ' at index 6 skips this step.
                                Me.oT.onCloseMSH(DT.DataBase.Path & "\" & DT.TableName & ".msh")
                                DT.DataBase.DeleteTABLE(DT.TableName, False, True)
                            End If

                        Case 6 'Exclure de la base de données
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub

                            If MsgBox("Etes-vous sûr de vouloir supprimer la table " & DT.TableName & " de la base " & DT.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                DT.DataBase.DeleteTABLE(DT.TableName, True, True)
                            End If

                        Case 7 'Rafraichir
                            Me.oT.RefreshTable(Me, DT)

                        ' Empty on purpose: item 8 is handled after the Select.
                        Case 8 'Nouvelle table

                        ' Index 2 is the parent of the map submenu, whose children go to
                        ' MenuFond_Click, so nothing happens here. Index 3, the constraints
                        ' parent, has no Case at all.
                        Case 2 'Gestion du fond de carte
                    End Select
                    ' New table from a table node. Only AjouteTable is wired here, and AddTable
                    ' then refreshes mParentNode.
                    If CType(sender, MenuItem).Index = 8 Then

                        Dim F As New ListeTables(DT.DataBase)
                        AddHandler F.AjouteTable, AddressOf Me.AddTable
                        F.ShowDialog()

                    End If
                Case DatabaseType.PrimaryKey 'Clé primaire
                    Dim PK As MyPrimaryKey = Me.DB_Object
                    ' The owning table is found by indexing the key's database with TableID. The
                    ' other kinds below do the same with their own table field.
                    Dim DT As MyDatabaseTable = PK.DataBase(PK.TableID)

                    ' The primary key menu has a single item, so only index 0 is handled.
                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propiétés
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabasePrimary(DT)
                            If F.ShowDialog() = DialogResult.OK Then
                                If F.PK Is Nothing = False Then
                                    Me.Text = F.PK.KeyName
                                End If
                            End If

                    End Select

                Case DatabaseType.ForeignKey 'Foreign key
                    Dim FK As MyForeignKey = Me.DB_Object
                    Dim DT As MyDatabaseTable = FK.DataBase(FK.TableID)

                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés de la clé étrangère
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseForeign(DT.DataBase, DT, FK.ID_OBJECT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.FK Is Nothing = False Then
                                    Me.Text = F.FK.KeyName
                                End If
                            End If

                        Case 1 'Supprimer la clé étrangère
                            If MsgBox("Etes-vous sûr de vouloir supprimer la clé " & FK.KeyName & " de la base " & FK.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                ' Same order as for views: the collection entry goes first, then
                                ' the node.
                                FK.DataBase.ForeignKeys.Remove(FK.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select
                Case DatabaseType.Index 'Index
                    Dim IX As MyDatabaseIndex = Me.DB_Object
                    Dim DT As MyDatabaseTable = IX.DataBase(IX.TABLE_ID)

                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Propriétés de l'index
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseIndex(DT.DataBase, DT, IX.ID_OBJECT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.IX Is Nothing = False Then
                                    Me.Text = F.IX.KeyName
                                End If
                            End If

                        Case 1 'Supprimer l'index
                            If MsgBox("Etes-vous sûr de vouloir supprimer l'index " & IX.KeyName & " de la base " & IX.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                IX.DataBase.Indexs.Remove(IX.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select

                Case DatabaseType.Requete
                    Dim RQ As MyDatabaseRequete = Me.DB_Object
                    Dim DT As MyDatabaseTable = RQ.DataBase(RQ.TABLE_ID)

                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Attributs
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub

                            Dim F As New DatabaseRequete(DT.DataBase, DT, RQ.ID_OBJECT)
                            If F.ShowDialog() = DialogResult.OK Then
                                If F.RQ Is Nothing = False Then
                                    Me.Text = F.RQ.KeyName
                                End If
                            End If
                        Case 1 'Lecture des données
                            Dim DF As MyDatabaseTable
                            ' A stored query runs against the owning table's variables, and its
                            ' result opens like a view result, with True.
                            DF = RQ.ExecuteQueury(DT.DataBase, DT.Table.mVariables)
                            If DF Is Nothing = False Then
                                'Ouverture du requeteur
                                Me.oT.onOuvreDonnees(DF, True)
                            End If
                        Case 2 'Supprimer la requête
                            ' Each delete asks for confirmation before anything changes. Cancel
                            ' leaves both the object and the node in place.
                            If MsgBox("Etes-vous sûr de vouloir supprimer la requête " & RQ.KeyName & " de la base " & RQ.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                RQ.DataBase.Requetes.Remove(RQ.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select

                Case DatabaseType.DefaultValue 'Valeur par défaut
                    Dim DF As MyDefaultValue = Me.DB_Object
                    Dim DT As MyDatabaseTable = DF.DataBase(DF.TableID)

                    Select Case CType(sender, MenuItem).Index
                        Case 0 'Attributs de la valeur par défaut
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseDefault(DT.DataBase, DT, DF.ID_OBJECT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.DF Is Nothing = False Then
                                    Me.Text = F.DF.KeyName
                                End If
                            End If

                        Case 1 'Supprimer la valeur par défaut
                            If MsgBox("Etes-vous sûr de vouloir supprimer la valeur par défaut " & DF.KeyName & " de la base " & DF.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                DF.DataBase.DefaultValues.Remove(DF.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select

                Case DatabaseType.CheckConstraint 'Contrainte d'intégrité
                    Dim CK As MyCheckConstraint = Me.DB_Object
                    Dim DT As MyDatabaseTable = CK.DataBase(CK.TableID)

                    Select Case CType(sender, MenuItem).Index
                        Case 0 ' Attributs de la contrainte d'intégrité
                            If DT.DataBase.TableExiste(DT.TableName) = False Then Exit Sub
                            Dim F As New DatabaseCheck(DT.DataBase, DT, CK.ID_OBJECT)

                            If F.ShowDialog() = DialogResult.OK Then
                                If F.CK Is Nothing = False Then
                                    Me.Text = F.CK.KeyName
                                End If
                            End If

                        Case 1 'Supprimer la contrainte d'intégrité
                            If MsgBox("Etes-vous sûr de vouloir supprimer la contrainte d'intégrité " & CK.KeyName & " de la base " & CK.DataBase.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                                CK.DataBase.CheckConstraints.Remove(CK.ID_OBJECT)
                                CType(Me.oT.Tree, TreeView).Nodes.Remove(Me)
                            End If
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Handler for ListeTables.AjouteTable. On a database node it refreshes that node itself.
        ''' On a table node it refreshes mParentNode with the new table's database, and only that
        ''' case reads DT.
        ''' </summary>
        Private Sub AddTable(ByVal DT As MyDatabaseTable)
            If Me.TypeObjet = DatabaseType.Database Then
                Me.oT.RefreshBase(Me, CType(Me.DB_Object, MyDatabase), True)
            ElseIf Me.TypeObjet = DatabaseType.Table Then
                Me.oT.RefreshBase(Me.mParentNode, DT.DataBase, True)
            End If
        End Sub
        ''' <summary>
        ''' Handler for ListeTables.DeleteTable and CreateTable.Changed. It refreshes the same way
        ''' as AddTable, and for a table node it also tells oT that the .msh file under the table's
        ''' current name changed.
        ''' </summary>
        Private Sub Changed()
            If Me.TypeObjet = DatabaseType.Database Then
                Me.oT.RefreshBase(Me, CType(Me.DB_Object, MyDatabase), True)
            ElseIf Me.TypeObjet = DatabaseType.Table Then
                With CType(Me.DB_Object, MyDatabaseTable)
                    Me.oT.RefreshBase(Me.mParentNode, .DataBase, True)
                    Me.oT.onChangeTable(.DataBase.Path & "\" & .TableName & ".msh")
                End With
            End If
        End Sub

        ''' <summary>
        ''' Shadows, rather than Overrides, TreeNode.Clone, so it runs only when called through a
        ''' MyTreeNode reference; a call through a TreeNode or Object reference gets the base clone.
        ''' Children are cloned recursively. The field assignments copy references, so the clone
        ''' shares DB_Object and oT with the original, and mParentNode still points at the
        ''' original's parent.
        ''' </summary>
        Public Shadows Function Clone() As Object
            Dim N As New MyTreeNode

            ' Each child must be a MyTreeNode, because both the loop variable and the recursive
            ' result are cast to it.
            For Each NN As MyTreeNode In Me.Nodes
                N.Nodes.Add(CType(NN.Clone, MyTreeNode))
            Next
            N.Text = Me.Text
            N.ID = Me.ID

            N.TypeObjet = Me.TypeObjet
            N.DB_Object = Me.DB_Object
            N.oT = Me.oT
            N.mParentNode = Me.mParentNode

            ' IsOpen and Checked are not copied, so a cloned table starts closed and unchecked.
            ' The icon is recomputed with the constructor's mapping, giving 11 rather than 13 or
            ' 14 for a table with a map file.
            Select Case Me.TypeObjet
                Case DatabaseType.Racine : N.ImageIndex = 1
                Case DatabaseType.Database : N.ImageIndex = 2
                Case DatabaseType.Table, DatabaseType.RacineTables
                    N.ImageIndex = 3

                    If TypeOf Me.DB_Object Is MyDatabaseTable Then
                        Dim DT As MyDatabaseTable = Me.DB_Object
                        If DT.HasMSH Then
                            ' on teste si la table à un fichier msh
                            N.ImageIndex = 11
                        End If
                    End If
                Case DatabaseType.Column : N.ImageIndex = 4
                Case DatabaseType.PrimaryKey, DatabaseType.Index, DatabaseType.ColumnPrimaryKey : N.ImageIndex = 5
                Case DatabaseType.ForeignKey, DatabaseType.ColumnForeignKey : N.ImageIndex = 6
                Case DatabaseType.ColumnNumeric : N.ImageIndex = 7
                Case DatabaseType.ColumnCaractere : N.ImageIndex = 8
                Case DatabaseType.Requete : N.ImageIndex = 9
                Case DatabaseType.RacineColonnes : N.ImageIndex = 4
                Case DatabaseType.RacinePrimaryKey, DatabaseType.RacineIndex : N.ImageIndex = 5
                Case DatabaseType.RacineForeignKey : N.ImageIndex = 6
                Case DatabaseType.RacineDefaultValue : N.ImageIndex = 7
                Case DatabaseType.RacineRequete, DatabaseType.RacineVues : N.ImageIndex = 9
                Case DatabaseType.CheckConstraint, DatabaseType.RacineCheckConstraint : N.ImageIndex = 10
                Case DatabaseType.Vue : N.ImageIndex = 12
            End Select
            ' The selected icon mirrors the chosen one, as in the constructor.
            N.SelectedImageIndex = N.ImageIndex

            Return N
        End Function
    End Class
End Namespace
