' Keeps the database's check constraints in memory, keyed by integer ID, and mirrors them in a
' system file in the database folder. The constructor loads that file, keeping only rows with
' numeric IDs, a name, an unused ID and an existing table, and then rewrites the file from what it
' kept. Constraints can be found by ID or by name without regard to case; new ones get the lowest
' free ID, and GetFreeKeyName offers an unused name. Add, Remove and ClearCheck change only
' memory; the file changes through SaveSystemFile, which writes a temporary copy first. Errors go
' to the parent database's message handler.
Imports Selrazo.Data.Database.Index
Imports Selrazo.Parseur

Namespace Database
    Public Class MyCheckConstraints
        Inherits System.Collections.DictionaryBase
        ''' <summary>
        ''' Parent database; it supplies the folder path, the table lookup used to validate
        ''' TABLE_ID, and the error and change notifications.
        ''' </summary>
        Private oDB As MyDatabase

        Public Sub New(ByVal Parent As MyDatabase)
            oDB = Parent
            Open()
        End Sub

        ''' <summary>
        ''' Returns Nothing for a missing ID or for a stored value that is not a MyCheckConstraint,
        ''' because any exception from the lookup is swallowed.
        ''' </summary>
        Default Public Shadows Property Item(ByVal ID As Integer) As MyCheckConstraint
            Get
                Try
                    Return CType(Dictionary.Item(ID), MyCheckConstraint)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get

            Set(value As MyCheckConstraint)
                Dictionary(ID) = value
            End Set
        End Property

        ''' <summary>
        ''' Linear search on upper-cased names, so "ck_a" finds "CK_A"; it returns Nothing when no
        ''' name matches.
        ''' </summary>
        Default Public Shadows Property Item(ByVal KeyName As String) As MyCheckConstraint
            Get
                Dim oCurrentDatabaseTable As MyCheckConstraint

                For Each oEnumDictionnary As DictionaryEntry In MyBase.Dictionary
                    oCurrentDatabaseTable = Item(oEnumDictionnary.Key)
                    If oCurrentDatabaseTable.KeyName.ToUpper = KeyName.ToUpper Then
                        Return oCurrentDatabaseTable
                    End If
                Next
                Return Nothing
            End Get

            Set(value As MyCheckConstraint)
                Dim oCurrentDatabaseTable As MyCheckConstraint

                ' Replaces the value under the first key whose name matches, then leaves at once,
                ' because continuing the For Each after changing the dictionary would invalidate
                ' its enumerator; an unknown name changes nothing.
                For Each oEnumDictionnary As DictionaryEntry In MyBase.Dictionary
                    oCurrentDatabaseTable = Item(oEnumDictionnary.Key)
                    If oCurrentDatabaseTable.KeyName.ToUpper = KeyName.ToUpper Then
                        Dictionary(oEnumDictionnary.Key) = value
                        Exit Property
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Adds under an ID the caller chooses; the underlying dictionary throws when that ID is
        ''' already present.
        ''' </summary>
        Public Shadows Sub Add(ByVal ID As Integer, ByVal P As MyCheckConstraint)
            MyBase.Dictionary.Add(ID, P)
        End Sub

        ''' <summary>
        ''' Does nothing, without reporting, when the name already exists (ignoring case) or the
        ''' table and text check fails. Otherwise the constraint gets the lowest free ID and is
        ''' stored under its ID_OBJECT.
        ''' </summary>
        Public Shadows Sub Add(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal CheckConstraint As String)
            If (Not KeyNameExiste(KeyName) AndAlso IsValideDefautValue(Table_ID, CheckConstraint)) Then
                Dim myTCheckConstraint As MyCheckConstraint = New MyCheckConstraint(Parent, GetFreeID(), KeyName, Table_ID, CheckConstraint)
                Dictionary.Add(myTCheckConstraint.ID_OBJECT, myTCheckConstraint)
            End If
        End Sub

        ''' <summary>
        ''' Accepts only when the parent database returns a table for Table_ID and the constraint
        ''' text is neither empty nor a lone comma.
        ''' </summary>
        Public Function IsValideDefautValue(ByVal Table_ID As Integer, ByVal CheckConstraint As String) As Boolean
            Dim oTable As MyDatabaseTable = oDB(Table_ID)
            If (oTable IsNot Nothing AndAlso (CheckConstraint <> "," And CheckConstraint <> "")) Then Return True
            Return False
        End Function

        ' Retourne un nom de clef libre pour la Table TableName
        Public Function GetFreeKeyName(ByVal TableName As String) As String
            ' Tries CK_<TABLE>_1, CK_<TABLE>_2 and so on, returning the first unused name: for
            ' table "Client" with CK_CLIENT_1 taken, it returns CK_CLIENT_2.
            Dim n As Integer = 1

            While (KeyNameExiste("CK_" + TableName.ToUpper + "_" + n.ToString))
                n += 1
            End While
            Return "CK_" + TableName.ToUpper + "_" + n.ToString
        End Function

        ''' <summary>
        ''' Scans every constraint and upper-cases both sides, so names that differ only by case
        ''' collide.
        ''' </summary>
        Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
            Dim oCurrentDatabaseTable As MyCheckConstraint

            For Each oEnumDictionnary As DictionaryEntry In MyBase.Dictionary
                oCurrentDatabaseTable = Item(oEnumDictionnary.Key)
                If oCurrentDatabaseTable.KeyName.ToUpper = KeyName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function KeyExiste(ByVal ID_OBJECT As Integer) As Boolean
            Return MyBase.Dictionary.Contains(ID_OBJECT)
        End Function

        ''' <summary>
        ''' Lowest positive integer not used as a key: with IDs {1,2,4} it returns 3.
        ''' </summary>
        Friend Function GetFreeID() As Integer
            Dim Bres As Boolean
            Dim i As Integer

            i = 1
            Bres = False
            While (Not Bres)
                If (Not MyBase.Dictionary.Contains(i)) Then
                    Return i
                End If
                i += 1
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Removing an unknown ID does nothing.
        ''' </summary>
        Public Sub Remove(ByVal ID As Integer)
            If (MyBase.Dictionary.Contains(ID)) Then
                MyBase.Dictionary.Remove(ID)
            End If
        End Sub

        ''' <summary>
        ''' Collects the constraint objects, sorts them with the given comparer and returns them in
        ''' a new ArrayList.
        ''' </summary>
        Public Function toArray(ByVal Comparer As System.Collections.IComparer) As System.Collections.ArrayList
            Dim emp As DictionaryEntry
            Dim myArray As ArrayList = New ArrayList
            Dim res As ArrayList

            For Each emp In Me
                myArray.Add(emp.Value)
            Next
            myArray.Sort(Comparer)
            res = New System.Collections.ArrayList
            For i = 0 To myArray.Count - 1
                res.Add(myArray(i))
            Next
            Return res
        End Function

        Public Function toArray() As System.Collections.ArrayList
            Return toArray(New MyDatabaseCheckConstraintComparer)
        End Function

        Public Sub Open()
            OpenDatabaseCheck()
        End Sub

        Private Sub OpenDatabaseCheck()
            ' Emptying first stops a reopen from mixing old entries with those read from the file.
            Me.Clear()

            Dim oDBCheck As MyTable = New MyTable
            oDBCheck.Fichier = FichierCHECK
            Dim KeyFieldContenu As String
            Dim KeyFieldKeyName As String
            Dim KeyFieldTableID As String
            Dim KeyFieldCHECK_ID As String
            Dim Str() As String
            Dim CheckConstraint As MyCheckConstraint

            Try
                ' Fields are read by position as ID, name, table ID and text, matching
                ' GetStructure. The inner Try reports a bad row and moves on, while the outer Try
                ' ends loading without any message on a failure outside a row, such as reading N.
                For i As Integer = 1 To oDBCheck.N
                    Try
                    Str = oDBCheck.RecupLigneTexte(i)
                    KeyFieldCHECK_ID = Str(0)
                    KeyFieldKeyName = Str(1)
                    KeyFieldTableID = Str(2)
                    KeyFieldContenu = Str(3)
                    ' A row is kept only when the ID and table ID are numeric, the name is not
                    ' empty, the ID is not already loaded (the first occurrence wins) and the
                    ' parent database contains the table.
                    If (IsNumeric(KeyFieldCHECK_ID) And IsNumeric(KeyFieldTableID) And KeyFieldKeyName <> "") Then
                        If (Not Me.Dictionary.Contains(CInt(KeyFieldCHECK_ID))) Then
                            If (oDB.Contains(CType(KeyFieldTableID, Integer))) Then
                                CheckConstraint = New MyCheckConstraint(oDB, CInt(KeyFieldCHECK_ID), KeyFieldKeyName, CType(KeyFieldTableID, Integer), KeyFieldContenu)
                                Dictionary.Add(CInt(KeyFieldCHECK_ID), CheckConstraint)
                            Else
                                Me.onMessageErreur("Problème dans la table système CHECK: Ligne " + i.ToString + ", TABLE_ID = " + KeyFieldTableID + " est introuvable.")
                            End If
                        Else
                            Me.onMessageErreur("Problème dans la table système CHECK: Ligne " + i.ToString + ", ID = " + KeyFieldTableID + " Key = " + KeyFieldCHECK_ID + " en doublon")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système CHECK: Ligne " + i.ToString + ", ID = " + KeyFieldCHECK_ID)
                    End If
                    Catch exLigne As Exception
                        onMessageErreur("Problème dans la table système CHECK: Ligne " + i.ToString + ", " + exLigne.Message)
                    End Try
                Next
            Catch ex As Exception
            End Try
            oDBCheck.CloseTable()
            ' Rewriting right after loading keeps only the rows accepted above, so rejected rows
            ' vanish from the file. A row that raises an exception is reported and skipped.
            SaveSystemFile()
        End Sub

        ''' <summary>
        ''' Keys are gathered first and removed in a second loop, because removing entries inside
        ''' the For Each would invalidate the enumeration.
        ''' </summary>
        Public Sub ClearCheck(ByVal TABLE_ID As Integer)
            Dim oDefaultValues As ArrayList = New ArrayList
            Dim MyDefaultValue As MyCheckConstraint
            For Each _Objet As DictionaryEntry In Me
                MyDefaultValue = _Objet.Value
                If MyDefaultValue.TableID = TABLE_ID Then
                    oDefaultValues.Add(_Objet.Key)
                End If
            Next
            For i As Integer = 0 To oDefaultValues.Count - 1
                Me.Dictionary.Remove(oDefaultValues(i))
            Next
        End Sub

        ''' <summary>
        ''' The file sits in the database folder, joined to the path with a backslash.
        ''' </summary>
        Public ReadOnly Property FichierCHECK() As String
            Get
                Return oDB.Path + "\SelrazoDB.Check.selrazo"
            End Get
        End Property

        ''' <summary>
        ''' Writes every constraint, in MyIDatabaseComparer order, to a new temporary table with
        ''' GetStructure's columns, then copies it over the system file and deletes the temporary
        ''' one. The real file is touched only by that final copy, so a failure before it leaves the
        ''' file as it was; the Catch closes and deletes the temporary file and reports the error.
        ''' The parent hears of the change only on success.
        ''' </summary>
        Public Sub SaveSystemFile()

            Dim oCheckConstraint As MyCheckConstraint
            Dim oSysCheck As MyTable = New MyTable
            oSysCheck.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_Check", ".selrazo")
            Dim myVariablesFree As MyVariables = GetStructure()

            oSysCheck.InitTab(myVariablesFree)
            Try
                Dim LigneTable(4) As String
                Dim Table As ArrayList = Me.toArray(New MyIDatabaseComparer)

                For i As Integer = 0 To Table.Count - 1
                    oCheckConstraint = Table(i)

                    ' These positions must match GetStructure's column order and the Str(0) to
                    ' Str(3) reads in OpenDatabaseCheck.
                    LigneTable(0) = oCheckConstraint.ID_OBJECT.ToString
                    LigneTable(1) = oCheckConstraint.KeyName
                    LigneTable(2) = oCheckConstraint.TableID.ToString
                    LigneTable(3) = oCheckConstraint.CheckConstraint

                    myVariablesFree.SetValues(LigneTable)
                    oSysCheck.RempliTab(myVariablesFree, False)
                Next
                oSysCheck.RempliFin()
                oSysCheck.CloseTable()
                System.IO.File.Copy(oSysCheck.Fichier, FichierCHECK, True)
                System.IO.File.Delete(oSysCheck.Fichier)
                oDB.onChange()
            Catch ex As Exception
                oSysCheck.RempliFin()
                oSysCheck.CloseTable()
                System.IO.File.Delete(oSysCheck.Fichier)
                onMessageErreur("Problème lors de l'enregistrement de la table système CHECK: " + ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Column layout of the system file: ID, KEY_NAME, TABLE_ID and CHECK_CONSTRAINT in that
        ''' order, shared by saving and by the positional reads on load.
        ''' </summary>
        Public Shared Function GetStructure() As MyVariables
            Dim Vs As MyVariables = New MyVariables

            Vs.Add("ID", MyVariable.TypeDeVariable.Int32, "0", "")
            Vs.Add("KEY_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
            Vs.Add("TABLE_ID", MyVariable.TypeDeVariable.Int32, "0", "")
            Vs.Add("CHECK_CONSTRAINT", MyVariable.TypeDeVariable.C, "", "", 512)

            Return Vs
        End Function

        ''' <summary>
        ''' Both helpers forward to the parent database, so errors and change notices from the
        ''' constraints go out through the parent.
        ''' </summary>
        Friend Sub onMessageErreur(ByVal msg As String)
            oDB.onMessageErreur(msg)
        End Sub

        Friend Sub onChange()
            oDB.onChange()
        End Sub
    End Class
End Namespace
