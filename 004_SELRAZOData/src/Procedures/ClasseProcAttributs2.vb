' Applies the ATTRIBUTS proc to one table. It copies the column descriptions of the TABLE file
' into Vars, and each option then adds, deletes, renames, relabels, reformats or resizes columns
' in that copy, in execution order. The rebuild raises CopieFicSansDecomp with the source columns
' to keep and reads the temporary table its handler leaves at TEMP._TempLabel. It then writes a
' new table whose header comes from Vars, passing the bytes from GetByteToAdd when columns were
' added, and copies it over TABOUT or over the source file. NomsSource, NomsActuels, ArraySUPPR
' and ArrayADD carry the name bookkeeping from the option handlers to the rebuild.
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Data.Declarations
Imports System.IO

Namespace Procedures
    Public Class ClasseProcAttributs2

        ''' <summary>
        ''' Aborts the proc: SetProcOptions rethrows its message as an InvalidCastException. The
        ''' MyOption form puts a line naming the option before the message, each line prefixed with
        ''' ERREUR and a tab.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf &
                           "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' A warning: SetProcOptions logs its message and goes on with the next option. The
        ''' MyOption form adds a line naming the option, as MyErreurException does.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf &
                           "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        Public Event Infolog(ByVal Info As String)
        ''' <summary>
        ''' SetProcOptions opens the TabOut file right after raising this. KeepVars is a
        ''' space-separated list of source column names, and it is empty when nothing was deleted.
        ''' </summary>
        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

        Private Tab1 As MyTable
        Private FicOut As String
        ''' <summary>
        ''' Working copy of the columns that the options edit. Its order is the surviving source
        ''' columns in file order, followed by the added columns in the order they were added.
        ''' </summary>
        Private Vars As MyVariables
        ''' <summary>
        ''' Old name to new name, one entry for each RENOMMER applied.
        ''' </summary>
        Private HashRename As New Hashtable
        ''' <summary>
        ''' Current names of the added columns, in the same order as they sit at the end of Vars.
        ''' </summary>
        Private ArrayADD As New ArrayList
        ''' <summary>
        ''' Upper-cased source names of deleted source columns, matched against Tab1's column names
        ''' when KeepVars is built.
        ''' </summary>
        Private ArraySUPPR As New ArrayList
        ''' <summary>
        ''' NomsSource and NomsActuels are parallel, one entry per surviving source column at the
        ''' same index: its name in the file, and its current upper-cased name after renames.
        ''' </summary>
        Private NomsSource As New ArrayList
        ''' <summary>
        ''' Searching this by current name tells a source column (found) from an added one (not
        ''' found).
        ''' </summary>
        Private NomsActuels As New ArrayList
        Private IsRedessine As Boolean = True

        ''' <summary>
        ''' Entry point for one ATTRIBUTS proc: it reads TABLE, runs every option, then rebuilds and
        ''' writes the table. Errors reach the caller as InvalidCastException, while warnings only
        ''' reach the log.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim TempsDeb As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc ATTRIBUTS, " & TempsDeb.ToLongDateString & " " & TempsDeb.ToLongTimeString)
            onInfoLog("")

            ' TABLE is required, and a table with no rows (N = 0) is reported as not existing.
            If P.OptionExistAndInit("TABLE", 1) Then
                Tab1 = New MyTable
                Tab1.Fichier = Config.Fonctions.RenvoiFichier(P.Item("TABLE", 1).GetString(""))
                If Tab1.N = 0 Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE", 1).GetString("") & " n'existe pas")
                End If
                ' Cloned so the options change only the copy, while Tab1 still lists the source
                ' columns for the KeepVars pass.
                Vars = CType(Tab1.VariablesAttributs.Clone, MyVariables)
                For I As Integer = 0 To Vars.Count - 1
                    NomsSource.Add(Vars.Item(I).Nom)
                    NomsActuels.Add(Vars.Item(I).Nom.ToUpper)
                Next
                Tab1.CloseTable()
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "L'option table est requise pour la Proc ATTRIBUTS")
            End If

            ' Without TABOUT the result overwrites the source file.
            If P.OptionExistAndInit("TABOUT", 1) Then
                FicOut = Config.Fonctions.RenvoiFichier(P.Item("TABOUT", 1).GetString(""))
            Else
                FicOut = Tab1.Fichier
            End If

            'On boucle pour chaque valeur
            For I As Integer = 1 To P.GetNbLignesMultipleExecution
                Try
                    ExecuteOption(P.GetItemByExecutionOrder(I))
                Catch ex As MyErreurException
                    Throw (New InvalidCastException(ex.Message))
                Catch exat As MyAttentionException
                    onInfoLog(exat.Message)
                Catch ex As Exception
                    Throw (New InvalidCastException(ex.Message))
                End Try
            Next

            Tab1.CloseTable()

            '*******************************
            'ON ENLEVE LES VARS DU FICHIER TEMP Temp.selrazo
            '*******************************
            If ArraySUPPR.Count > 0 Then
                ' Example: with source columns A B C and B deleted, even after a rename to X,
                ' KeepVars is "A C".
                Dim KeepVars As String = ""
                Dim MyVars As MyVariables = Tab1.VariablesAttributs
                For I As Integer = 0 To MyVars.Count - 1
                    ' A variable is dropped if it was deleted, under its source name or under a
                    ' name given by RENOMMER. ArraySUPPR holds the source name of each deleted
                    ' column, because the copy reads the source file.
                    If ArraySUPPR.Contains(MyVars.Item(I).Nom.ToUpper) Then
                    Else
                        KeepVars &= MyVars.Item(I).Nom & " "
                    End If
                Next
                KeepVars = KeepVars.TrimEnd()
                RaiseEvent CopieFicSansDecomp(Config.Fonctions.RenvoiFichier(Tab1.Fichier), Config.Fonctions.RenvoiFichier("TEMP._TempLabel"), KeepVars)
            Else
                RaiseEvent CopieFicSansDecomp(Config.Fonctions.RenvoiFichier(Tab1.Fichier), Config.Fonctions.RenvoiFichier("TEMP._TempLabel"), "")
            End If

            Tab1.CloseTable()
            Dim Tabi As New MyTable
            Tabi.Fichier = Config.Fonctions.RenvoiFichier("TEMP._TempLabel")
            ' The rows are copied byte for byte below, so a text column given a new LONGUEUR is
            ' first rewritten through its values.
            For I As Integer = 0 To Tabi.P - 1
                If Tabi.mVariables.Item(I).Longueur <> Vars.Item(I).Longueur Then
                    Dim VNew As MyVariable = CType(Tabi.mVariables.Item(I).Clone, MyVariable)
                    VNew.Longueur = Vars.Item(I).Longueur
                    Tabi.AlterVariable(Tabi.mVariables.Item(I), VNew, Nothing, False)
                End If
            Next
            onInfoLog("")

            Dim Tab2 As New MyTable
            ' The rebuilt table goes to a fresh temporary file under TEMP; FicOut is touched only
            ' by the final copy.
            Tab2.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Attributs", "selrazo")


            If ArrayADD.Count = 0 Then
                ' The new header comes from Vars, so it carries the names, labels, formats and
                ' lengths set by the options.
                Tab2.InitTab(Vars)
                Tab2.RempliBrutFromTable(Tabi, False)
                Tabi.EffaceFichier()
            Else
                ' OtherBuffer is the encoded row of the added columns, given to the row copy along
                ' with the bytes read from Tabi.
                Dim OtherBuffer() As Byte = GetByteToAdd()
                Tab2.InitTab(Vars)
                Tab2.RempliBrutFromTable(Tabi, False, OtherBuffer)
                Tabi.EffaceFichier()
            End If

            Tab2.CloseTable()
            Try
                ' Overwrite is allowed, which is what lets FicOut be the source file itself.
                File.Copy(Tab2.Fichier, Config.Fonctions.RenvoiFichier(FicOut), True)
            Catch ex As Exception
                ' Tab2 is not deleted on this path, so the result stays at the path named in the
                ' message.
                Throw New InvalidCastException("ERREUR:" & vbTab & "La copie du fichier temporaire dans le fichier " & FicOut & " a échouée" & vbCrLf &
                                               "ERREUR:" & vbTab & "Vous pouvez récupérer le résultat sous " & Tab2.Fichier)
            End Try
            onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & FicOut)
            ' In "# ##0" the space is a literal before the last three digits, e.g. 12345 is logged
            ' as 12 345.
            onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Tab2.N, "# ##0") & "   ; NB VAR : " & Tab2.P)

            ' The temporary table is removed only after the copy to FicOut has succeeded.
            Tab2.EffaceFichier()
            onInfoLog("")
            Dim Ts As TimeSpan = Date.Now.Subtract(TempsDeb)
            onInfoLog("NOTE:" & vbTab & "Fin de la procédure ATTRIBUTS, le traitement a pris : " & FormatIntervalTemps(Ts))
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Encodes one row holding only the added columns. It builds a throwaway table from the
        ''' variables named in ArrayADD, in that order, fills it from those variables, whose Valeur
        ''' carries any VALEURDEFAUT, and returns the bytes of its first row.
        ''' </summary>
        Private Function GetByteToAdd() As Byte()
            Dim tabOther As New MyTable
            tabOther.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Attributs", "selrazo")
            ' Shadows the field: Me.Vars is the working list, while this local holds only the
            ' added columns.
            Dim Vars As New MyVariables
            For i As Integer = 0 To ArrayADD.Count - 1
                Vars.Add(Me.Vars.Variable(CStr(ArrayADD(i))))
            Next

            tabOther.InitTab(Vars)
            tabOther.RempliTab(Vars, False)
            tabOther.RempliFin()
            tabOther.CloseTable()
            ' Row 1 is read back after the table is closed, and its bytes are what the rebuild
            ' passes to RempliBrutFromTable.
            Dim Buf() As Byte = tabOther.RecupLigne(1)
            tabOther.CloseTable()
            tabOther.EffaceFichier()
            Return Buf
        End Function

        ''' <summary>
        ''' Dispatches on the start of the option name, so a name with text after the keyword
        ''' reaches the same handler. A name matching none of the six keywords is ignored without a
        ''' message, while an option that is present but not initialised aborts the proc.
        ''' </summary>
        Private Sub ExecuteOption(ByVal Op As MyOption)
            If Not Op.IsInit Then
                Throw (New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée."))
            ElseIf Op.Nom.StartsWith("AJOUTER") Then
                GestionAJOUTER(Op)
            ElseIf Op.Nom.StartsWith("SUPPRIMER") Then
                GestionSUPPRIMER(Op)
            ElseIf Op.Nom.StartsWith("LABEL") Then
                GestionLABEL(Op)
            ElseIf Op.Nom.StartsWith("FORMAT") Then
                GestionFORMAT(Op)
            ElseIf Op.Nom.StartsWith("LONGUEUR") Then
                GestionLONGUEUR(Op)
            ElseIf Op.Nom.StartsWith("RENOMMER") Then
                GestionRENOMMER(Op)
            End If
        End Sub

        ''' <summary>
        ''' Appends a new column to Vars; it has no data in the source, and its bytes come from
        ''' GetByteToAdd at rebuild time. A missing NOM aborts, while an existing name only warns
        ''' and skips the option.
        ''' </summary>
        Private Sub GestionAJOUTER(ByVal Op As MyOption)
            Dim V As New MyVariable
            V.mType = MyVariable.TypeDeVariable.Numeric
            If Op.Args("NOM").IsInit Then
                If Vars.VariableExiste(Op.Args("NOM").GetString("")) Then
                    onInfoLog("ATTENTION:" & vbTab & "le nom " & Op.Args("NOM").GetString("").ToUpper & " existe déjà dans la table.")
                    onInfoLog("ATTENTION:" & vbTab & "la variable ne sera pas ajoutée.")
                    Exit Sub
                Else
                    ' GetValideVarName may return another name when the requested one is invalid;
                    ' the column is then added under that name with a warning.
                    V.Nom = Vars.GetValideVarName(Op.Args("NOM").GetString("").ToUpper)
                    If V.Nom.ToUpper <> Op.Args("NOM").GetString("").ToUpper Then
                        onInfoLog("ATTENTION:" & vbTab & "le nom " & Op.Args("NOM").GetString("").ToUpper & " existe déjà ou n'est pas valide.")
                        onInfoLog("ATTENTION:" & vbTab & "Le nom " & V.Nom & " est utilisé.")
                    End If
                End If
            Else
                Throw (New MyErreurException("L'argument NOM est requis pour l'option AJOUTER.", Op))
            End If

            If Op.Args("TYPE").IsInit Then
                Dim tType As String = Op.Args("TYPE").GetString("Numeric").ToUpper
                Try
                    ' Enum.Parse is case-sensitive here and receives upper-cased text, and any
                    ' failure falls back to Numeric. TYPE=c gives "C" and parses to C;
                    ' TYPE=numeric gives "NUMERIC", which fails and falls back to Numeric.
                    V.mType = [Enum].Parse(GetType(MyVariable.TypeDeVariable), tType)
                Catch ex As Exception
                    V.mType = MyVariable.TypeDeVariable.Numeric
                End Try
            End If

            ' LONGUEUR is kept only for type C and FORMAT only for numeric types; otherwise they
            ' are dropped without a message.
            If Op.Args("LONGUEUR").IsInit And V.mType = MyVariable.TypeDeVariable.C Then V.Longueur = Op.Args("LONGUEUR").GetInteger(64)
            If Op.Args("FORMAT").IsInit And MyVariable.IsTypeNumeric(V.mType) Then V.mFormat = Op.Args("FORMAT").GetString("")
            If Op.Args("LABEL").IsInit Then V.Label = Op.Args("LABEL").GetString("")
            If Op.Args("VALEURDEFAUT").IsInit Then V.Valeur = Op.Args("VALEURDEFAUT").GetString("")

            Vars.Add(V)
            ' ArrayADD keeps the name actually used, which GetByteToAdd looks up in Vars.
            ' RENOMMER and SUPPRIMER keep it up to date.
            ArrayADD.Add(V.Nom)
        End Sub

        ''' <summary>
        ''' Removes columns from Vars and sorts each by origin: a source column queues its source
        ''' name in ArraySUPPR and leaves the parallel name lists, while an added column only leaves
        ''' ArrayADD. Example: with source A B C, RENOMMER B to X, then SUPPRIMER X finds X at index
        ''' 1 of NomsActuels and queues B. That leaves NomsSource = A C and NomsActuels = A C.
        ''' </summary>
        Private Sub GestionSUPPRIMER(ByVal Op As MyOption)
            If Op.Args("VARS").IsInit Then
                ' Names are split on commas only. Names not found in Vars are skipped without a
                ' warning, and their source names are stored upper-cased for the removal pass.
                Dim TabVars() As String = Op.Args("VARS").GetString("").Split(","c)
                For i As Integer = 0 To TabVars.Length - 1
                    If Me.Vars.VariableExiste(TabVars(i)) Then
                        Dim Nom As String = Me.Vars.Variable(TabVars(i)).Nom
                        ' Looked up by the current name, so a renamed source column is still
                        ' found.
                        Dim Idx As Integer = NomsActuels.IndexOf(Nom.ToUpper)
                        Me.Vars.Remove(TabVars(i))
                        If Idx >= 0 Then
                            ArraySUPPR.Add(CStr(NomsSource(Idx)).ToUpper)
                            NomsActuels.RemoveAt(Idx)
                            NomsSource.RemoveAt(Idx)
                        Else
                            ArrayADD.Remove(Nom)
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sets the label of an existing column. A missing NOM aborts, an unknown column only
        ''' warns, and without a LABEL argument nothing changes.
        ''' </summary>
        Private Sub GestionLABEL(ByVal Op As MyOption)
            Dim V As MyVariable
            If Op.Args("NOM").IsInit Then
                If Not Vars.VariableExiste(Op.Args("NOM").GetString("")) Then
                    onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                    onInfoLog("ATTENTION:" & vbTab & "l'option LABEL ne sera pas traitée.")
                    Exit Sub
                Else
                    V = Vars.Variable(Op.Args("NOM").GetString(""))
                End If
            Else
                Throw (New MyErreurException("L'argument NOM est requis pour l'option LABEL.", Op))
            End If

            If Op.Args("LABEL").IsInit Then V.Label = Op.Args("LABEL").GetString("")
        End Sub

        ''' <summary>
        ''' Same checks as GestionLABEL. The format is set whatever the column type, whereas AJOUTER
        ''' keeps FORMAT only for numeric types.
        ''' </summary>
        Private Sub GestionFORMAT(ByVal Op As MyOption)
            Dim V As MyVariable
            If Op.Args("NOM").IsInit Then
                If Not Vars.VariableExiste(Op.Args("NOM").GetString("")) Then
                    onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                    onInfoLog("ATTENTION:" & vbTab & "l'option FORMAT ne sera pas traitée.")
                    Exit Sub
                Else
                    V = Vars.Variable(Op.Args("NOM").GetString(""))
                End If
            Else
                Throw (New MyErreurException("L'argument NOM est requis pour l'option FORMAT.", Op))
            End If

            If Op.Args("FORMAT").IsInit Then
                V.mFormat = Op.Args("FORMAT").GetString("")
            End If
        End Sub

        ''' <summary>
        ''' Only a type C column takes the new length, which the rebuild then applies to the
        ''' temporary table. A numeric column gets a warning, and any other type, or a missing
        ''' LONGUEUR argument, is left unchanged without a message.
        ''' </summary>
        Private Sub GestionLONGUEUR(ByVal Op As MyOption)
            Dim V As MyVariable
            If Op.Args("NOM").IsInit Then
                If Not Vars.VariableExiste(Op.Args("NOM").GetString("")) Then
                    onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                    onInfoLog("ATTENTION:" & vbTab & "l'option LONGUEUR ne sera pas traitée.")
                    Exit Sub
                Else
                    V = Vars.Variable(Op.Args("NOM").GetString(""))
                End If
            Else
                Throw (New MyErreurException("L'argument NOM est requis pour l'option LONGUEUR.", Op))
            End If

            If Op.Args("LONGUEUR").IsInit And V.mType = MyVariable.TypeDeVariable.C Then
                V.Longueur = Op.Args("LONGUEUR").GetInteger(64)
            ElseIf MyVariable.IsTypeNumeric(V.mType) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " est numérique, il n'est pas necessaire d'y affecter de longueur.")
            End If
        End Sub

        ''' <summary>
        ''' Renames a column in Vars and in the name lists. The new name must be unused and already
        ''' valid: if GetValideVarName would change it, the option only warns and is skipped, unlike
        ''' AJOUTER, which takes the changed name.
        ''' </summary>
        Private Sub GestionRENOMMER(ByVal Op As MyOption)
            Dim V As MyVariable

            If Op.Args("ANCIENNOM").IsInit And Op.Args("NOUVEAUNOM").IsInit Then
                If Not Vars.VariableExiste(Op.Args("ANCIENNOM").GetString("")) Then
                    onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("ANCIENNOM").GetString("").ToUpper & " n'existe pas dans la table.")
                    onInfoLog("ATTENTION:" & vbTab & "l'option RENOMMER ne sera pas traitée.")
                    Exit Sub
                Else
                    V = Vars.Variable(Op.Args("ANCIENNOM").GetString(""))
                    If Not Vars.VariableExiste(Op.Args("NOUVEAUNOM").GetString("")) Then
                        Dim NewName As String = Vars.GetValideVarName(Op.Args("NOUVEAUNOM").GetString("")).ToUpper
                        If NewName.ToUpper <> Op.Args("NOUVEAUNOM").GetString("").ToUpper Then
                            onInfoLog("ATTENTION:" & vbTab & "le nom de variable " & Op.Args("NOUVEAUNOM").GetString("").ToUpper & " n'est pas valide pour l'option RENOMMER.")
                            Exit Sub
                        Else
                            ' The old name is recorded before V.Nom changes.
                            ' Hashtable.Add throws on a name already recorded, which aborts
                            ' the whole proc through the generic catch.
                            HashRename.Add(V.Nom, NewName)
                            Dim Idx As Integer = NomsActuels.IndexOf(V.Nom.ToUpper)
                            ' A name found in NomsActuels belongs to a source column. Otherwise
                            ' the column was added, and its ArrayADD entry is renamed.
                            If Idx >= 0 Then NomsActuels(Idx) = NewName Else ArrayADD(ArrayADD.IndexOf(V.Nom)) = NewName
                            V.Nom = NewName
                        End If
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "le nom de variable " & Op.Args("NOUVEAUNOM").GetString("").ToUpper & " existe déjà dans la table pour l'option RENOMMER.")
                        Exit Sub
                    End If
                End If
            Else
                Throw (New MyErreurException("Les arguments ANCIENNOM et NOUVEAUNOM sont requis pour l'option RENOMMER.", Op))
            End If
        End Sub

        ''' <summary>
        ''' Every log line in this class, blank spacers included, goes out through the Infolog
        ''' event.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

    End Class
End Namespace
