' Changes the variable layout of a .selrazo table: it adds, drops, renames and moves variables,
' and changes their type, length, format and label. SetProcOptions reads the TABLE and optional
' SORTIE options, makes a temporary working copy of the input, then runs each option in execution
' order through ExecuteOption. The Gestion handlers only record the requested changes in the
' shared fields AVars, AToAdd, AOri/ADest and AVarsToDrop. AppliquerChangements applies all of
' them at once, and SetProcOptions then copies the rebuilt working copy to the output file.
' Progress and warnings go out through the Infolog event, and errors abort with an
' InvalidCastException that carries the message.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Selrazo.Config
Imports Selrazo.FonctionsBase
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms


Namespace Procedures
Public Class ClasseProcAttributs
    ''' <summary>
    ''' Raised for every log line, blank separator lines included; this class writes no log itself.
    ''' </summary>
    Public Event Infolog(ByVal Info As String)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    ''' <summary>
    ''' Input table named by TABLE/FICHIER; it is opened only to read its variables and to make the
    ''' working copy.
    ''' </summary>
    Private Tab1 As MyTable
    ''' <summary>
    ''' Working copy that receives every change, so the input file is untouched until the final
    ''' copy; it is deleted at the end or when an option fails.
    ''' </summary>
    Private TabTemp As MyTable
    Private FicOut As String
    ''' <summary>
    ''' Planned variable list in its final order. Deletions and POSITION moves change it directly,
    ''' while renames and attribute changes are kept in AOri/ADest and applied only in
    ''' AppliquerChangements.
    ''' </summary>
    Private AVars As New MyVariables
    ''' <summary>
    ''' Variables created by AJOUTER. Each is the same object that was also put in AVars, and all
    ''' are added to TabTemp before the rebuild.
    ''' </summary>
    Private AToAdd As New MyVariablesArray
    ''' <summary>
    ''' Parallel to ADest: entry i holds a variable as it was first seen, and ADest(i) holds its
    ''' target name and attributes. Each name is recorded once; later options edit the ADest entry
    ''' in place.
    ''' </summary>
    Private AOri As New MyVariablesArray
    Private ADest As New MyVariablesArray
    ''' <summary>
    ''' Upper-cased names requested by SUPPRIMER; they are filtered against the real columns before
    ''' being dropped.
    ''' </summary>
    Private AVarsToDrop As New List(Of String)
    Private HashRename As New Hashtable
    Private ArrayADD As New List(Of String)
    ''' <summary>
    ''' Set by POSITION when a variable actually moves.
    ''' </summary>
    Private IsReorder As Boolean = False
    Private IsRedessine As Boolean = True

    Public Sub SetProcOptions(ByVal P As Config.MyProc)
        Dim Tps As Date = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc ATTRIBUTS, " & Tps.ToLongDateString & " " & Tps.ToLongTimeString)
        onInfoLog("")

        'ON ET REGARDE QUELLE EST LA TABLE EN SORTIE
        '-------------------------------------------
        Dim TableOK As Boolean = False
        ' TABLE is mandatory: whether it is absent or lacks FICHIER, the procedure stops before
        ' any file is touched.
        If P.OptionExistAndInit("TABLE", 1) Then
            If P.Item("TABLE", 1).Args("FICHIER").IsInit Then
                Tab1 = New MyTable
                Tab1.Fichier = Config.Fonctions.RenvoiFichier(P.Item("TABLE", 1).Args("FICHIER").GetString(""), ".selrazo", False)
                ' A row count of zero is reported as a missing table, so an existing but empty
                ' table is rejected the same way.
                If Tab1.N = 0 Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE", 1).Args("FICHIER").GetString("") & " n'existe pas")
                Else
                    'INITIALISATION DE AVARS
                    '-----------------------
                    AVars = Tab1.VariablesAttributs.Clone
                    'ON FERME LA TABLE
                    '-----------------
                    Tab1.CloseTable()
                    ' The copy is taken after the input is closed; every later write targets this
                    ' copy.
                    TabTemp = Tab1.GetCopieTable
                End If
                TableOK = True
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "L'argument FICHIER de l'option TABLE est requis pour la Proc ATTRIBUTS")
            End If
        End If
        If Not TableOK Then Throw New InvalidCastException("ERREUR:" & vbTab & "L'option TABLE est requise pour la Proc ATTRIBUTS")

        'ON REGARDE SI UNE SORTIE EST DEFINIE
        '------------------------------------
        Dim SortieOK As Boolean = False
        If P.OptionExistAndInit("SORTIE", 1) Then
            If P.Item("SORTIE", 1).Args("FICHIER").IsInit Then
                FicOut = Config.Fonctions.RenvoiFichierValide(P.Item("SORTIE", 1).Args("FICHIER").GetString(""), ".selrazo")
                SortieOK = True
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "L'argument FICHIER de l'option SORTIE est requis pour la Proc ATTRIBUTS")
            End If
        End If
        ' Without SORTIE, the result overwrites the input table's own file.
        If Not SortieOK Then FicOut = Tab1.Fichier

        'ON MET TOUTES LES OPTIONS SUR LA BASE DE DONNEE TEMP
        '----------------------------------------------------
        'ON FAIT LES OPERATIONS DE MODIF DE VARIABLES
        For c As Integer = 1 To P.GetNbLignesMultipleExecution
            Dim CurrentOp As MyOption = P.GetItemByExecutionOrder(c)
            Try
                Me.ExecuteOption(CurrentOp)
            Catch e As MyErreurException
                TabTemp.CloseTable()
                TabTemp.EffaceFichier()
                Throw New InvalidCastException(e.Message)
            Catch e As MyAttentionException
                onInfoLog(e.Message)
            Catch e As Exception
                TabTemp.CloseTable()
                TabTemp.EffaceFichier()
                Throw New InvalidCastException(e.Message)
            End Try
        Next
        Tab1.CloseTable()
        TabTemp.CloseTable()

        ' Must run after both tables are closed, because it rewrites the working copy's file on
        ' disk.
        Me.AppliquerChangements()

        'ON COPIE LE RESULTAT (TabTemp) DANS LE FICHIER DESIRE (FICOUT)
        '--------------------------------------------------------------
        Try
            ' Overwrites any existing output file. If the copy fails, the exception is thrown
            ' before EffaceFichier, so the working copy stays on disk at the path the message
            ' gives.
            File.Copy(TabTemp.Fichier, Config.Fonctions.RenvoiFichier(FicOut, ".selrazo", False), True)
        Catch E As Exception
            Throw New InvalidCastException("ERREUR:" & vbTab & "La copie du fichier temporaire dans le fichier " _
                                        & FicOut & " a échouée" & vbCrLf & "ERREUR:" & vbTab & _
                                        "Vous pouvez récupérer le résultat sous " & TabTemp.Fichier)
        End Try

        onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & FicOut)
        ' N and P are read from the working copy, which now has the final layout.
        onInfoLog(vbTab & vbTab & "NB OBS : " & Format(TabTemp.N, "# ##0") & "   ; NB VAR : " & TabTemp.P)
        TabTemp.EffaceFichier()

        onInfoLog("")
        Dim TpsTraitmt As TimeSpan = DateTime.Now.Subtract(Tps)
        onInfoLog("NOTE:" & vbTab & "Fin de la procédure ATTRIBUTS, le traitement a pris : " & Declarations.FormatIntervalTemps(TpsTraitmt))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Turns the recorded intent into the final file. Columns are dropped and added on TabTemp, and
    ''' the old and new variable lists are reconciled by name. Every row is then copied into a fresh
    ''' table built from AllVars, and that table replaces TabTemp's file.
    ''' </summary>
    Private Sub AppliquerChangements()
        If TabTemp Is Nothing Then
            Exit Sub
        End If

        'SUPPRESSION DES VARIABLES
        '-------------------------
        'ON REGARDE QUELLES VARS ONT ETE EFFECTIVEMENT AJOUTEE DANS LA BASE
        For i As Integer = Me.AVarsToDrop.Count - 1 To 0 Step -1
            If Not TabTemp.mVariables.VariableExiste(Me.AVarsToDrop(i)) Then Me.AVarsToDrop.RemoveAt(i)
        Next
        For i As Integer = 0 To Me.AVarsToDrop.Count - 1
            TabTemp.DropVariable(Me.AVarsToDrop(i))
        Next

        'AJOUT DES VARIABLES
        '-------------------
        For i As Integer = 0 To Me.AToAdd.Count - 1
            TabTemp.AddVariable(Me.AToAdd(i), False, "")
        Next
        'ON RECOMPARE DU COUP LES VARIABLES
        Dim AVars2 As MyVariables = TabTemp.mVariables.Clone
        ' An added variable with a default keeps it: it is left out of the copy by name below
        ' (added last, so the other columns keep their places).
        For i As Integer = 0 To Me.AToAdd.Count - 1
            If Me.AToAdd(i).Valeur IsNot Nothing Then AVars2.Remove(Me.AToAdd(i).Nom)
        Next
        'ON RENOMME LES VARIABLES
        Dim AllVars As New MyVariables
        ' AllVars follows AVars order, which already reflects deletions, additions and POSITION
        ' moves; it defines the layout of the rebuilt table.
        For i As Integer = 0 To Me.AVars.Count - 1
            AllVars.Add(Me.AVars.Item(i))
        Next
        ' AOri(i) and ADest(i) are paired by index. A variable is looked up by its original name,
        ' which AVars keeps because no handler renames inside AVars.
        For i As Integer = 0 To Me.AOri.Count - 1
            If AllVars.VariableExiste(Me.AOri(i).Nom) Then
                Dim v As MyVariable = AllVars.Variable(Me.AOri(i).Nom)
                ' The row read keeps the old layout; its variable takes the new name too, so the
                ' copy by name still finds it.
                If AVars2.VariableExiste(Me.AOri(i).Nom) Then AVars2.Variable(Me.AOri(i).Nom).Nom = Me.ADest(i).Nom
                v.Nom = Me.ADest(i).Nom
                v.mFormat = Me.ADest(i).mFormat
                v.mType = Me.ADest(i).mType
                v.Label = Me.ADest(i).Label
                v.Longueur = Me.ADest(i).Longueur
            End If
        Next

        'RECRéATION DE LA TABLE AVEC SES ATTRIBUTS CORRESPONDANTS
        '--------------------------------------------------------
        Dim TabIn2 As New MyTable
        ' The rebuilt table is written to a fresh file in TEMP, so TabTemp can still be read row
        ' by row while the new file is filled.
        TabIn2.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Attributs", "selrazo")
        ' Both branches do the same thing: the rows are always rewritten in AllVars order, whether
        ' or not a variable was moved.
        If Me.IsReorder Then
            TabIn2.InitTab(AllVars)

            Dim arrayVal() As String
            ' Rows are numbered from 1. For each row, the text values are loaded into AVars2 in
            ' the old column order and then moved into AllVars, matching by name, before the row
            ' is written in the new order.
            For i As Integer = 1 To TabTemp.N
                arrayVal = TabTemp.RecupLigneTexte(i)
                AVars2.SetValues(arrayVal)
                AllVars.SetValues(AVars2)
                TabIn2.RempliTab(AllVars, False)
            Next
        Else
            TabIn2.InitTab(AllVars)

            Dim arrayVal() As String
            For i As Integer = 1 To TabTemp.N
                arrayVal = TabTemp.RecupLigneTexte(i)
                AVars2.SetValues(arrayVal)
                AllVars.SetValues(AVars2)
                TabIn2.RempliTab(AllVars, False)
            Next
        End If

        ' RempliFin is called once after the last row and before CloseTable, so the new file is
        ' complete before it is copied.
        TabIn2.RempliFin()
        TabIn2.CloseTable()

        TabTemp.CloseTable()
        'ON COPIE CORRECTEMENT LE FICHIER DANS LA TABLE
        File.Copy(TabIn2.Fichier, TabTemp.Fichier, True)
        File.Delete(TabIn2.Fichier)
        TabTemp.Fichier = TabTemp.Fichier
    End Sub

    ''' <summary>
    ''' Routes an option by the start of its name, so any name that begins with one of these words
    ''' reaches that handler. A name matching none of them is ignored without a message.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If

        If Op.Nom.StartsWith("POSITION") Then
            Me.GestionPOSITION(Op)
        ElseIf Op.Nom.StartsWith("ATTRIBUTS") Then
            Me.GestionATTRIBUTS(Op)
        ElseIf Op.Nom.StartsWith("AJOUTER") Then
            Me.GestionAJOUTER(Op)
        ElseIf Op.Nom.StartsWith("SUPPRIMER") Then
            Me.GestionSUPPRIMER(Op)
        ElseIf Op.Nom.StartsWith("LABEL") Then
            Me.GestionLABEL(Op)
        ElseIf Op.Nom.StartsWith("FORMAT") Then
            Me.GestionFORMAT(Op)
        ElseIf Op.Nom.StartsWith("LONGUEUR") Then
            Me.GestionLONGUEUR(Op)
        ElseIf Op.Nom.StartsWith("RENOMMER") Then
            Me.GestionRENOMMER(Op)
        End If
    End Sub

    'GESTION DES CHANGEMENTS D'ATTRIBUTS
    Private Sub GestionATTRIBUTS(ByVal Op As MyOption)
        ' VARS accepts names separated by spaces and/or commas, e.g. "AGE, SEXE" becomes
        ' "AGE,,SEXE", and the empty middle item is skipped.
        If Op.Args("VARS").IsInit Then
            Dim archain As String = Op.Args("VARS").GetString("")
            archain = archain.Replace(" ", ",")
            Dim Ar() As String = archain.Split(",")
            Dim AL As New List(Of String)
            Dim d As Integer

            For d = 0 To Ar.Length - 1
                If Not Ar(d) = "" Then
                    If Me.AVars.VariableExiste(Ar(d).Trim) Then
                        AL.Add(Ar(d).Trim)
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "le nom " & Ar(d).Trim.ToUpper & " n'existe pas dans la table.")
                        onInfoLog("ATTENTION:" & vbTab & "les attributs de la variable ne seront pas changés.")
                    End If
                End If
            Next

            Dim v1 As MyVariable
            Dim v2 As MyVariable
            For i As Integer = 0 To AL.Count - 1
                v1 = Me.AVars.Variable(AL(i))
                ' If the variable already has a pending change, that ADest entry is edited in
                ' place, so attributes from earlier options add up; otherwise the changes go to a
                ' throwaway clone.
                If Me.AOri.ContainsName(v1.Nom) Then
                    Dim ind As Integer = Me.AOri.IndiceName(v1.Nom)
                    v2 = Me.ADest(ind)
                Else
                    v2 = v1.Clone
                End If

                Dim IsDifferent As Boolean = False
                If Op.Args("TYPE").IsInit Then
                    Dim vs As String = Op.Args("TYPE").GetString("Numeric").ToUpper
                    Try
                        ' Parsing ignores case. An unknown type falls back to Numeric without
                        ' marking the variable as changed, so the fallback alone records nothing.
                        v2.mType = [Enum].Parse(GetType(MyVariable.TypeDeVariable), vs, True)
                        If Not v1.mType = v2.mType Then IsDifferent = True
                    Catch e As Exception
                        v2.mType = MyVariable.TypeDeVariable.Numeric
                    End Try
                End If

                ' A length only applies when the target type is C; 64 is used if the value cannot
                ' be read as an integer.
                If Op.Args("LONGUEUR").IsInit And v2.mType = MyVariable.TypeDeVariable.C Then
                    v2.Longueur = Op.Args("LONGUEUR").GetInteger(64)
                    If Not v1.Longueur = v2.Longueur Then IsDifferent = True
                End If

                ' A format is only taken when the target type is numeric; for other types it is
                ' silently ignored.
                If Op.Args("FORMAT").IsInit And MyVariable.IsTypeNumeric(v2.mType) Then
                    v2.mFormat = Op.Args("FORMAT").GetString("")
                    If Not v1.mFormat = v2.mFormat Then IsDifferent = True
                End If

                'ON MET S'IL Y A EU DES CHANGEMENTS
                If IsDifferent AndAlso Not Me.AOri.ContainsName(v1.Nom) Then
                    Me.AOri.Add(v1.Clone)
                    Me.ADest.Add(v2.Clone)
                End If
            Next
        Else
            Throw New MyErreurException("L'argument VARS est requis pour l'option ATTRIBUTS.", Op)
        End If
    End Sub
    'GESTION DE L'AJOUT DE VARIABLES
    Private Sub GestionAJOUTER(ByVal Op As MyOption)
        ' New variables are Numeric unless TYPE says otherwise.
        Dim v1 As New MyVariable
        v1.mType = MyVariable.TypeDeVariable.Numeric

        If Op.Args("NOM").IsInit Then
            If Me.AVars.VariableExiste(Op.Args("NOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "le nom " & Op.Args("NOM").GetString("").ToUpper & " existe déjà dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "la variable ne sera pas ajoutée.")
                Exit Sub
            End If
            ' GetValideVarName may return a different name than requested. If it does, a warning
            ' is logged and the returned name is used.
            v1.Nom = Me.AVars.GetValideVarName(Op.Args("NOM").GetString("").ToUpper)
            If Not v1.Nom.ToUpper = Op.Args("NOM").GetString("").ToUpper Then
                onInfoLog("ATTENTION:" & vbTab & "le nom " & Op.Args("NOM").GetString("").ToUpper & " existe déjà ou n'est pas valide.")
                onInfoLog("ATTENTION:" & vbTab & "Le nom " & v1.Nom & " est utilisé.")
            End If
        Else
            Throw New MyErreurException("L'argument NOM est requis pour l'option AJOUTER.", Op)
        End If

        If Op.Args("TYPE").IsInit Then
            Dim vs As String = Op.Args("TYPE").GetString("Numeric").ToUpper
            Try
                v1.mType = [Enum].Parse(GetType(MyVariable.TypeDeVariable), vs, True)
            Catch e As Exception
                v1.mType = MyVariable.TypeDeVariable.Numeric
            End Try
        End If

        If Op.Args("LONGUEUR").IsInit And v1.mType = MyVariable.TypeDeVariable.C Then
            v1.Longueur = Op.Args("LONGUEUR").GetInteger(64)
        End If

        If Op.Args("FORMAT").IsInit And MyVariable.IsTypeNumeric(v1.mType) Then
            v1.mFormat = Op.Args("FORMAT").GetString("")
        End If

        If Op.Args("LABEL").IsInit Then
            v1.Label = Op.Args("LABEL").GetString("")
        End If

        ' A default value makes AppliquerChangements leave the variable out of the row copy, so
        ' every row keeps this value.
        If Op.Args("VALEURDEFAUT").IsInit Then
            v1.Valeur = Op.Args("VALEURDEFAUT").GetString("")
        End If

        ' Putting it in AVars lets later options in the same run find the new variable by name.
        Me.AVars.Add(v1)
        Me.AToAdd.Add(v1)
    End Sub
    'GESTION DE LA SUPPRESSION DE VARIABLES
    Private Sub GestionSUPPRIMER(ByVal Op As MyOption)
        ' Unlike most other options, a missing VARS argument is not an error here; the option
        ' simply does nothing.
        If Op.Args("VARS").IsInit Then
            Dim archain As String = Op.Args("VARS").GetString("")
            archain = archain.Replace(" ", ",")
            Dim Ar() As String = archain.Split(",")
            Dim d As Integer


            For d = 0 To Ar.Length - 1
                If Not Ar(d) = "" Then
                    If Me.AVars.VariableExiste(Ar(d).Trim) Then
                        ' Removing it from AVars right away means later options in the run treat
                        ' the variable as absent.
                        Me.AVars.Remove(Ar(d).Trim)
                        Me.AVarsToDrop.Add(Ar(d).Trim.ToUpper)
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "le nom " & Ar(d).Trim.ToUpper & " n'existe pas dans la table.")
                        onInfoLog("ATTENTION:" & vbTab & "la variable ne sera pas supprimée.")
                    End If
                End If
            Next
        End If
    End Sub
    'GESTION DES CHANGEMENT DE POSITIONS DE VARIABLES
    Private Sub GestionPOSITION(ByVal Op As MyOption)
        Dim v1 As MyVariable

        If Op.Args("NOM").IsInit Then
            If Not Me.AVars.VariableExiste(Op.Args("NOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "l'option POSITION ne sera pas traitée.")
                Exit Sub
            End If
            v1 = Me.AVars.Variable(Op.Args("NOM").GetString(""))
        Else
            Throw New MyErreurException("L'argument NOM est requis pour l'option POSITION.", Op)
        End If

        ' INDICE counts positions in the current AVars list from 0, and the moved variable is
        ' inserted before the variable that occupies that position.
        Dim indice As Integer = 0
        If Op.Args("INDICE").IsInit Then
            indice = Op.Args("INDICE").GetInteger(0)
            If Me.AVars.IndiceVariable(v1.Nom) <> indice Then
                Dim AVars2 As New MyVariables
                ' Example with A,B,C,D: moving D to 1 gives A,D,B,C, and moving A to 2 gives
                ' B,A,C,D because A is placed before C. A negative index or an index past the end
                ' leaves the variable unplaced in the loop.
                For i As Integer = 0 To Me.AVars.Count - 1
                    Dim v2 As MyVariable = Me.AVars.Item(i)
                    If Not i = indice And Not v2.Nom = v1.Nom Then
                        AVars2.Add(v2)
                    ElseIf i = indice And Not v2.Nom = v1.Nom Then
                        AVars2.Add(v1)
                        AVars2.Add(v2)
                    End If
                Next
                ' The variable is appended at the end when its target position was never reached.
                If Not AVars2.VariableExiste(v1.Nom) Then AVars2.Add(v1)
                Me.IsReorder = True
                Me.AVars = AVars2.Clone
            End If
        Else
            Throw New MyErreurException("L'argument INDICE est requis pour l'option POSITION.", Op)
        End If
    End Sub
    'GESTION DU CHANGEMENT DE LABEL DE VARIABLE
    Private Sub GestionLABEL(ByVal Op As MyOption)
        Dim v1 As MyVariable
        Dim v2 As MyVariable

        If Op.Args("NOM").IsInit Then
            If Not Me.AVars.VariableExiste(Op.Args("NOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "l'option LABEL ne sera pas traitée.")
                Exit Sub
            End If
            v1 = Me.AVars.Variable(Op.Args("NOM").GetString(""))
            ' A pending change is reused so the new label adds to earlier renames or attribute
            ' changes instead of replacing them.
            If Me.AOri.ContainsName(v1.Nom) Then
                Dim ind As Integer = Me.AOri.IndiceName(v1.Nom)
                v2 = Me.ADest(ind)
            Else
                v2 = Me.AVars.Variable(Op.Args("NOM").GetString("")).Clone
            End If
        Else
            Throw New MyErreurException("L'argument NOM est requis pour l'option LABEL.", Op)
        End If

        ' Without a LABEL argument the option has no effect, and no warning is logged.
        If Op.Args("LABEL").IsInit Then
            v2.Label = Op.Args("LABEL").GetString("")
            If Not Me.AOri.ContainsName(v1.Nom) Then
                Me.AOri.Add(v1.Clone)
                Me.ADest.Add(v2.Clone)
            End If
        End If
    End Sub
    'GESTION DU CHANGEMENT DE FORMAT DE VARIABLE
    Private Sub GestionFORMAT(ByVal Op As MyOption)
        Dim v1 As MyVariable
        Dim v2 As MyVariable

        If Op.Args("NOM").IsInit Then
            If Not Me.AVars.VariableExiste(Op.Args("NOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "l'option FORMAT ne sera pas traitée.")
                Exit Sub
            End If
            v1 = Me.AVars.Variable(Op.Args("NOM").GetString(""))
            If Me.AOri.ContainsName(v1.Nom) Then
                Dim ind As Integer = Me.AOri.IndiceName(v1.Nom)
                v2 = Me.ADest(ind)
            Else
                v2 = Me.AVars.Variable(Op.Args("NOM").GetString("")).Clone
            End If
        Else
            Throw New MyErreurException("L'argument NOM est requis pour l'option FORMAT.", Op)
        End If

        ' There is no type check here, unlike ATTRIBUTS, so a format is recorded for any variable
        ' type.
        If Op.Args("FORMAT").IsInit Then
            v2.mFormat = Op.Args("FORMAT").GetString("")
            If Not Me.AOri.ContainsName(v1.Nom) Then
                Me.AOri.Add(v1.Clone)
                Me.ADest.Add(v2.Clone)
            End If
        End If
    End Sub
    'GESTION DU CHANGEMENT DE LONGUEUR DE VARIABLE
    Private Sub GestionLONGUEUR(ByVal Op As MyOption)
        Dim v1 As MyVariable
        Dim v2 As MyVariable

        If Op.Args("NOM").IsInit Then
            If Not Me.AVars.VariableExiste(Op.Args("NOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " n'existe pas dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "l'option LONGUEUR ne sera pas traitée.")
                Exit Sub
            End If
            v1 = Me.AVars.Variable(Op.Args("NOM").GetString(""))
            If Me.AOri.ContainsName(v1.Nom) Then
                Dim ind As Integer = Me.AOri.IndiceName(v1.Nom)
                v2 = Me.ADest(ind)
            Else
                v2 = Me.AVars.Variable(Op.Args("NOM").GetString("")).Clone
            End If
        Else
            Throw New MyErreurException("L'argument NOM est requis pour l'option LONGUEUR.", Op)
        End If

        ' The type is read from AVars, which still holds the original type even after an ATTRIBUTS
        ' change is pending. A LONGUEUR given for a variable of another non-numeric type is
        ' dropped without a message.
        If Op.Args("LONGUEUR").IsInit And v1.mType = MyVariable.TypeDeVariable.C Then
            v2.Longueur = Op.Args("LONGUEUR").GetString("")
            If Not Me.AOri.ContainsName(v1.Nom) Then
                Me.AOri.Add(v1.Clone)
                Me.ADest.Add(v2.Clone)
            End If
        ElseIf MyVariable.IsTypeNumeric(v1.mType) Then
            onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("NOM").GetString("").ToUpper & " est numérique, il n'est pas necessaire d'y affecter de longueur.")
        End If
    End Sub
    'GESTION DU CHANGEMENT DE NOM DE VARIABLE
    Private Sub GestionRENOMMER(ByVal Op As MyOption)
        If Op.Args("ANCIENNOM").IsInit And Op.Args("NOUVEAUNOM").IsInit Then
            If Not Me.AVars.VariableExiste(Op.Args("ANCIENNOM").GetString("")) Then
                onInfoLog("ATTENTION:" & vbTab & "la variable " & Op.Args("ANCIENNOM").GetString("").ToUpper & " n'existe pas dans la table.")
                onInfoLog("ATTENTION:" & vbTab & "l'option RENOMMER ne sera pas traitée.")
                Exit Sub
            End If
            Dim v1 As MyVariable = Me.AVars.Variable(Op.Args("ANCIENNOM").GetString(""))
            Dim v2 As MyVariable
            If Me.AOri.ContainsName(v1.Nom) Then
                Dim ind As Integer = Me.AOri.IndiceName(v1.Nom)
                v2 = Me.ADest(ind)
            Else
                v2 = Me.AVars.Variable(Op.Args("ANCIENNOM").GetString("")).Clone
            End If

            ' The new name is checked against AVars, which still lists variables under their
            ' original names.
            If Not Me.AVars.VariableExiste(Op.Args("NOUVEAUNOM").GetString("")) Then
                ' The name must already be valid exactly as given, apart from case. Unlike
                ' AJOUTER, a corrected name is refused rather than used.
                Dim vs As String = Me.AVars.GetValideVarName(Op.Args("NOUVEAUNOM").GetString("")).ToUpper
                If Not vs.ToUpper = Op.Args("NOUVEAUNOM").GetString("").ToUpper Then
                    onInfoLog("ATTENTION:" & vbTab & "le nom de variable " & Op.Args("NOUVEAUNOM").GetString("").ToUpper & " n'est pas valide pour l'option RENOMMER.")
                    Exit Sub
                End If
                ' Hashtable.Add throws on a repeated key, so renaming the same variable twice in
                ' one run aborts the whole procedure through the general handler.
                Me.HashRename.Add(v1.Nom, vs)
                v2.Nom = vs
                If Not Me.AOri.ContainsName(v1.Nom) Then
                    Me.AOri.Add(v1.Clone)
                    Me.ADest.Add(v2.Clone)
                End If
            Else
                onInfoLog("ATTENTION:" & vbTab & "le nom de variable " & Op.Args("NOUVEAUNOM").GetString("").ToUpper & " existe déjà dans la table pour l'option RENOMMER.")
            End If
        Else
            Throw New MyErreurException("Les arguments ANCIENNOM et NOUVEAUNOM sont requis pour l'option RENOMMER.", Op)
        End If
    End Sub

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so messages are lost unless the caller
    ''' subscribes to Infolog.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub

    ''' <summary>
    ''' Thrown by option handlers for misuse that must stop processing; SetProcOptions deletes the
    ''' working copy and rethrows its message.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
            ' The option name and the stop notice are prefixed to the message on an "ERREUR:" line
            ' of their own, which SetProcOptions passes on unchanged.
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Caught in SetProcOptions, where its message is logged and the next option runs.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
            ' Same layout as the error message, but the notice says processing continues.
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
End Class
End Namespace
