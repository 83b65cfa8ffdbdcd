' A dialog that creates or edits a foreign key from one database table to another table in the
' same database. Load looks up the key by mID and fills in the key name, the other tables and the
' checked columns. Checkbox events then keep mVars and the displayed column list in step. Picking
' a reference table shows that table's primary-key columns. On confirm, CheckKey validates the
' input and creates the key object if needed, and Button1_Click writes the columns and saves the
' foreign-key set.
Imports Selrazo.Data.Database
Imports Selrazo.Parseur
Namespace Formes.Database
Public Class DatabaseForeign
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle


    Public FK As MyForeignKey
    Public mDB As MyDatabase
    Public mDBTable As MyDatabaseTable
    Public mDBTableRef As MyDatabaseTable
    ''' <summary>
    ''' Stays -1 when the two-argument constructor is used; Load passes it to ForeignKeys, and a
    ''' Nothing result is handled as a new key.
    ''' </summary>
    Public mID As Integer = -1
    ''' <summary>
    ''' While True, MyListe_CheckChanged ignores events, so the columns Load checks itself do not
    ''' pass through the add/remove logic; Load clears it at the end.
    ''' </summary>
    Dim Lock As Boolean = True
    ''' <summary>
    ''' Working set of columns chosen for the key: Load replaces it, checkbox events edit it, and
    ''' Button1_Click copies it into FK.ColumnIDs.
    ''' </summary>
    Dim mVars As New MyVariables

#Region "Constructeur"
    Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable)
        MyBase.New()
        'Cet appel est requis par le Windows Form Designer.
        InitializeComponent()
        mDB = DB
        mDBTable = DBTable
    End Sub
    Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable, ByVal ID As Integer)
        MyBase.New()
        'Cet appel est requis par le Windows Form Designer.
        InitializeComponent()
        mDB = DB
        mDBTable = DBTable
        mID = ID
    End Sub

#End Region

#Region "Load"
    Private Sub DatabasePrimary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Init Nom clé
        FK = mDB.ForeignKeys(mID)
        ' A new key gets a suggested free name for this table. An existing key shows its name and
        ' remembers its reference table, so InitListeTables can preselect it.
        If FK Is Nothing Then
            Dim s = mDB.ForeignKeys.GetFreeKeyName(mDBTable.TableName)
            NomCle.Text = s
        Else
            NomCle.Text = FK.KeyName
            mDBTableRef = mDB(FK.TableID_REF)
        End If
        ' Init liste des tables
        InitListeTables()
        ' Init liste variables
        If mDBTable.Table IsNot Nothing Then
            ' Lists this table's columns, then ticks those already in the key; Lock is still True
            ' here.
            MyListe.Open(mDBTable.Table.mVariables)
            ' Init liste variables clé étrangère
            mVars = mDBTable.GetForeignKeyVariables(FK)
            For i = 0 To mVars.Count - 1
                Dim Var = mDBTable.Table.mVariables.Variable(mVars(i).Nom)
                MyListe.SetCheckedVariable(Var)
            Next
            SetListeCleText()
        End If
        ' From here on, user clicks on the column checkboxes update mVars.
        Lock = False
    End Sub
#End Region

#Region "Tables"

    Private Sub InitListeTables()
        Liste.Items.Clear()
        For Each c As DictionaryEntry In mDB
            Dim DBTable As MyDatabaseTable = c.Value
            ' The table being edited is left out, so it cannot be chosen as its own reference
            ' table.
            If DBTable.ID_OBJECT <> mDBTable.ID_OBJECT Then
                Liste.Items.Add(DBTable.TableName)
            End If
        Next
        ' Preselects the reference table of an existing key by name.
        If mDBTableRef IsNot Nothing Then Liste.Text = mDBTableRef.TableName
    End Sub

#End Region

    Private Sub MyListe_CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock Then Exit Sub
        ' The existence checks keep mVars free of duplicates and ignore removal of a column that
        ' is not present.
        If Sender.Checked Then
            ' Ajout
            If Not mVars.VariableExiste(Sender.mVar.Nom) Then
                mVars.Add(Sender.mVar)
            End If
        Else
            ' Suppression
            If mVars.VariableExiste(Sender.mVar.Nom) Then
                mVars.Remove(Sender.mVar.Nom)
            End If
        End If
        SetListeCleText()
    End Sub

    Private Sub SetListeCleText()
        Dim s As String = ""
        ' Joins the column names with ", " and puts no separator after the last one; for example,
        ' columns A, B and C give "A, B, C", and an empty set gives an empty text.
        For i = 0 To mVars.Count - 1
            If i < mVars.Count - 1 Then
                s &= mVars(i).Nom & ", "
            Else
                s &= mVars(i).Nom
            End If
        Next
        ListeCle.Text = s
    End Sub

    Private Sub ListeBases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Dim s As String = Liste.Items(Liste.SelectedIndex)
        ' Only a name known to the database replaces mDBTableRef and refills the reference column
        ' list.
        If mDB.TableExiste(s) Then
            mDBTableRef = mDB(s)
            ' Liste Variables
            Me.MyListeRef.Open(mDBTableRef.Table.mVariables)
            ' Liste variables de la clé primaire
            Dim PK As MyPrimaryKey
            ' Ticks the reference table's primary-key columns, showing which columns the foreign
            ' key must match.
            Dim V As MyVariables = mDBTableRef.GetPrimaryKeyVariables
            For i = 0 To V.Count - 1
                Dim VP = V(i)
                Dim Var = mDBTableRef.Table.mVariables.Variable(V(i).Nom)
                MyListeRef.SetCheckedVariable(Var)
            Next
            ' Init clé
            PK = mDBTableRef.GetPrimaryKey
            If PK IsNot Nothing Then
                ' Shows the primary key's text only if the table has one; otherwise the previous
                ' text is left as it was.
                ListeCleRef.Text = PK.ToString
            End If

        End If
    End Sub

    Private Function CheckKey() As Boolean
        If Me.NomCle.Text = "" Then
            MsgBox("Vous devez indiquer un nom de clé", MsgBoxStyle.Information, "Clé étrangère")
            Return False
        Else
            ' The name is checked for duplicates when the key is new or the name differs from the
            ' key's own name, so keeping the name is not rejected.
            If FK Is Nothing OrElse FK.KeyName <> Me.NomCle.Text Then
                If mDBTable.DataBase.ForeignKeys.KeyNameExiste(Me.NomCle.Text) Then
                    MsgBox("La clé " & Me.NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Clé étrangère")
                    Return False
                End If
            End If
        End If
        ' Checks run in order: at least one column, then a reference table, then a primary key on
        ' it, then equal column counts. For example, a two-column primary key needs exactly two
        ' checked columns.
        If mVars.Count > 0 Then
            If mDBTableRef IsNot Nothing Then
                Dim PK As MyPrimaryKey = mDBTableRef.GetPrimaryKey
                If PK IsNot Nothing Then
                    If PK.ColumnIDs.Count = mVars.Count Then
                        ' A new key is built only after every check passes, with an empty column
                        ' list that Button1_Click fills.
                        If FK Is Nothing Then FK = New MyForeignKey(mDBTable.DataBase, mDB.ForeignKeys.GetFreeID, Me.NomCle.Text, mDBTable.ID_OBJECT, New ArrayList, mDBTableRef.ID_OBJECT)
                        Return True
                    Else
                        MsgBox("Le nombre de colonnes de la clé étrangère et de la clé primaire doivent être identiques", MsgBoxStyle.Information, "Clé étrangère")
                        Return False
                    End If
                Else
                    MsgBox("Vous devez définir la table de référence avec une clé primaire", MsgBoxStyle.Information, "Clé étrangère")
                    Return False
                End If
            Else
                MsgBox("Vous devez définir la table de référence", MsgBoxStyle.Information, "Clé étrangère")
                Return False
            End If
        Else
            MsgBox("Aucune variable n'est définie comme clé étrangère.", MsgBoxStyle.Information, "Clé étrangère")
            Return False
        End If
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CheckKey() Then
            FK.KeyName = Me.NomCle.Text
            ' ModifyKey receives the old column list before it is cleared and rebuilt below.
            FK.ModifyKey(FK.ColumnIDs, mDBTableRef.ID_OBJECT)
            FK.ColumnIDs.Clear()
            For i = 0 To mVars.Count - 1
                ' Stores the column's index plus one, so the index 0 is saved as 1.
                FK.ColumnIDs.Add(mDBTable.Table.mVariables.IndiceVariable(mVars(i).Nom) + 1)
            Next
            ' A new key is added to the collection once, and the whole foreign-key set is saved in
            ' both cases.
            If Not mDBTable.DataBase.ForeignKeys.KeyExiste(FK.ID_OBJECT) Then mDBTable.DataBase.ForeignKeys.Add(FK.ID_OBJECT, FK)
            mDBTable.DataBase.ForeignKeys.SaveSystemFile()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Closes without saving; the selections are discarded.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
