' Shared helpers that inspect table files and build a left join between two of them. The Is…
' checks open a file as a MyTable and test whether given columns are present, or whether a column
' has no repeated value. GetIDVar calls IsIDVar column by column, and each call reopens the file.
' JointureGaucheID copies both files to temporary tables and writes a script as text. It passes
' that script to whatever handles the Compile event, then deletes the temporary files. None of
' these methods runs the script itself.
Imports Selrazo.Config

Public Class MyFichier

    Public Shared Function IsFichierFondDeCarte(ByVal Path As String) As Boolean

        Dim Ta As MyTable
        Dim VarAbs As String
        'Définition des variables
        Ta = New MyTable

        VarAbs = ""

        Ta.Fichier = Path
        ' IsVarInTab puts into VarAbs the required names it does not find, so an empty VarAbs
        ' means all four columns are present.
        Ta.IsVarInTab("ID X Y IDZONE", VarAbs)
        If VarAbs <> "" Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Shared Function IsFichierDePoint(ByVal Path As String) As Boolean

        Dim Ta As MyTable
        Dim VarAbs As String
        'Définition des variables
        Ta = New MyTable

        VarAbs = ""

        Ta.Fichier = Path
        Ta.IsVarInTab("ID X Y", VarAbs)
        If VarAbs <> "" Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Shared Function IsFichierValeur(ByVal Path As String) As Boolean

        Dim Ta As MyTable
        Dim VarAbs As String
        'Définition des variables
        Ta = New MyTable

        VarAbs = ""

        Ta.Fichier = Path
        Ta.IsVarInTab("ID VALEUR", VarAbs)
        If VarAbs <> "" Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Indice is a zero-based column index. An empty table or an index outside 0..P-1 reaches End
    ''' Function without a Return, so the result is False.
    ''' </summary>
    Public Shared Function IsIDVar(ByVal Fichier As String, ByVal Indice As Integer) As Boolean

        Dim Ta As New MyTable
        Dim Variables As Selrazo.Parseur.MyVariables
        Dim ID As ArrayList
        Ta.Fichier = Fichier
        If Ta.N > 0 Then
            If Indice >= 0 And Indice < Ta.P Then
                Variables = Ta.VariablesAttributs
                ID = New ArrayList
                For i As Integer = 1 To Ta.N
                    Dim Ligne As String()
                    Ligne = Ta.RecupLigneTexte(i)
                    ' The first repeated value ends the scan. For example, column values A, B, A
                    ' return False at row 3. Contains is a linear search, so the cost grows with
                    ' the square of the row count.
                    If ID.Contains(Ligne(Indice)) Then
                        ID.Clear()
                        Return False
                    Else
                        ID.Add(Ligne(Indice))
                    End If
                Next
                ID.Clear()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same duplicate test, but the column is given by name. An unknown name or an empty table
    ''' returns False.
    ''' </summary>
    Public Shared Function IsIDVar(ByVal Fichier As String, ByVal Nom As String) As Boolean

        Dim Ta As New MyTable
        Dim Variables As Selrazo.Parseur.MyVariables
        Dim ID As ArrayList
        Ta.Fichier = Fichier
        If Ta.N > 0 Then
            Variables = Ta.VariablesAttributs
            If Variables.VariableExiste(Nom) Then
                Dim IndiceVariable As Integer
                IndiceVariable = Variables.IndiceVariable(Nom)
                ID = New ArrayList
                For i As Integer = 1 To Ta.N
                    Dim Ligne As String()
                    Ligne = Ta.RecupLigneTexte(i)
                    If ID.Contains(Ligne(IndiceVariable)) Then
                        ID.Clear()
                        Return False
                    Else
                        ID.Add(Ligne(IndiceVariable))
                    End If
                Next
                ID.Clear()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first column whose values are all distinct, or -1 when there is
    ''' none or the table is empty.
    ''' </summary>
    Public Shared Function GetIDVar(ByVal Fichier As String) As Integer
        Dim Resultat As Integer
        Dim Ta As MyTable
        Resultat = -1
        Ta = New MyTable
        Ta.Fichier = Fichier
        If Ta.N > 0 Then
            With Ta.mVariables
                For i As Integer = 0 To .Count - 1
                    If IsIDVar(Fichier, i) Then
                        Resultat = i
                        Exit For
                    End If
                Next
            End With
            Ta.CloseTable()
        End If
        Return Resultat
    End Function

    ''' <summary>
    ''' Adds the columns of Fic2 to Fic1 with a left join, matching IDFic1 in Fic1 against IDFic2 in
    ''' Fic2. The output is written under the library _TEMP1, which points at Fic1's directory,
    ''' using Fic1's file name.
    ''' </summary>
    Public Shared Sub JointureGaucheID(ByVal Fic1 As String, ByVal Fic2 As String, ByVal IDFic1 As String, ByVal IDFic2 As String)

        Dim Code As String

        Dim FicCopieFic1 As System.IO.FileInfo = New System.IO.FileInfo(Fic1)
        ' The copy overwrites any earlier TEMP._TEMPID file, so calls that run one after another
        ' do not collide on a stale copy.
        System.IO.File.Copy(FicCopieFic1.FullName, Config.Fonctions.RenvoiFichier("TEMP._TEMPID", ".selrazo", False), True)

        Code = Code & "Proc LIB ;" & vbCrLf
        Code = Code & "  Nom _TEMP1 ;" & vbCrLf
        Code = Code & "  Chem " & FicCopieFic1.DirectoryName & " ;" & vbCrLf
        Code = Code & "Finproc ;" & vbCrLf
        Code = Code & vbCrLf

        Dim FicCopieFic2 As System.IO.FileInfo = New System.IO.FileInfo(Fic2)
        System.IO.File.Copy(FicCopieFic2.FullName, Config.Fonctions.RenvoiFichier("TEMP._TEMPCOPIEVALEURS", ".selrazo", False), True)

        Dim TaFic2 As MyTable
        Dim VariablesFic2 As String
        Dim IDVariable As Integer
        Dim Nom As String
        TaFic2 = New MyTable
        TaFic2.Fichier = Fic2

        VariablesFic2 = ""

        With TaFic2.mVariables
            For IDVariable = 0 To .Count - 1
                Nom = .Item(IDVariable).Nom
                ' The comparison ignores case. The Fic2 columns collected here, other than the two
                ' keys, are dropped from the Fic1 copy, so in the joined result those columns come
                ' from Fic2 only.
                If Nom.ToUpper <> IDFic2.ToUpper And Nom.ToUpper <> IDFic1.ToUpper Then
                    VariablesFic2 = VariablesFic2 & " " & Nom
                End If
            Next
        End With
        Code = Code & "Tab TEMP._TempID ;" & vbCrLf
        Code = Code & "  Ouvre TEMP._TempID ;" & vbCrLf
        ' This constant column is added before the join and dropped again from the result further
        ' down.
        Code = Code & "  _VARTEMP = 1 ;" & vbCrLf
        If VariablesFic2 <> "" Then
            Code = Code & "Drop " & VariablesFic2 & " ;" & vbCrLf
        End If
        Code = Code & "Fintab ;" & vbCrLf
        Code = Code & vbCrLf

        Code = Code & "Tab TEMP._TEMPVALEURS ;" & vbCrLf
        Code = Code & "  Ouvre TEMP._TEMPCOPIEVALEURS ;" & vbCrLf
        ' Copies Fic2's key into a column named after Fic1's key, then drops the original when the
        ' names differ, so the join can use a single By variable.
        Code = Code & "  " & IDFic1 & " = " & IDFic2 & " ;" & vbCrLf
        If IDFic1.ToUpper <> IDFic2.ToUpper Then
            Code = Code & "  Drop " & IDFic2 & " ;" & vbCrLf
        End If
        Code = Code & "Fintab ;" & vbCrLf
        Code = Code & vbCrLf

        ' TEMP._TempID, built from Fic1, is the first table. With LEFTMERGE and KeepOrder, the
        ' join is driven by Fic1's rows.
        Code = Code & "Proc JOINTURE ;" & vbCrLf
        Code = Code & "  Table1 TEMP._TempID ;" & vbCrLf
        Code = Code & "  Table2 TEMP._TEMPVALEURS ;" & vbCrLf
        Code = Code & "  TabOut _TEMP1." & FicCopieFic1.Name & " ;" & vbCrLf
        Code = Code & "  By " & IDFic1 & " ;" & vbCrLf
        Code = Code & "  KeepOrder ;" & vbCrLf
        Code = Code & "  Type LEFTMERGE ;" & vbCrLf
        Code = Code & "Finproc ;" & vbCrLf
        Code = Code & vbCrLf

        Code = Code & "Tab _TEMP1." & FicCopieFic1.Name & " ;" & vbCrLf
        Code = Code & "  Ouvre _TEMP1." & FicCopieFic1.Name & " ;" & vbCrLf
        Code = Code & "  Drop _VARTEMP ;" & vbCrLf
        Code = Code & "Fintab ;" & vbCrLf
        Code = Code & vbCrLf

        ' Removes the _TEMP1 library declaration once the result has been written.
        Code = Code & "Proc LIB ;" & vbCrLf
        Code = Code & "  Nom _TEMP1 ;" & vbCrLf
        Code = Code & "  Efface ;" & vbCrLf
        Code = Code & "Finproc ;" & vbCrLf
        Code = Code & vbCrLf

        ' RaiseEvent calls the handlers synchronously, so the temporary files still exist while
        ' the script is handled. If no handler is attached, nothing runs and only the deletions
        ' below take place.
        onCompile(Code, True, False)

        System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPCOPIEVALEURS", ".selrazo", False))
        System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPVALEUR", ".selrazo", False))
        System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPID", ".selrazo", False))

    End Sub

    ''' <summary>
    ''' A shared event, so a single subscriber receives the scripts from every caller. Silent and
    ''' Forced are passed through unchanged.
    ''' </summary>
    Public Shared Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Shared Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
End Class
