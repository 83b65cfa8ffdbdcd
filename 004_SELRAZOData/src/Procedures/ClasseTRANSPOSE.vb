' Transposes a .selrazo table. Rows with the same run of class-variable values form a class. Each
' class yields one output row per transposed variable, with one column per distinct name, taken
' from the NomV column or built as Pref plus position. Execute runs a fixed sequence: resolve
' column indices, scan the source to build classes and the name list, declare the output columns,
' then copy the source pages into temporary files of four pages each. It then rebuilds each
' class's rows from those files and writes them, and finally deletes the temporaries. Gcl carries
' the state the steps share: the source table, the classes and the class-column indices.
Namespace Procedures
Public Class ClasseTRANSPOSE
    Private Gcl As New GereClasses
    Private TableSortie As MyTable
    Private Vars As New Parseur.MyVariables
    Private FS() As IO.FileStream
    Private Fil() As IO.BinaryWriter
    Private mTPages() As MyTable
    ''' <summary>
    ''' GetTableLigne hard-codes this same value of 4, so the two must change together or row
    ''' lookups will read the wrong temporary file.
    ''' </summary>
    Private Const NBPagesParFichier As Integer = 4
    Private FicOut As String
    Public Pref As String = "COL"
    Public NomV As String
    Private INomV As Integer
    Private LCopy() As String
    Private ICopy() As Integer
    Private LVar() As String
    Private IVar() As Integer
    Private ListeVariablesCLASSE() As String
    ''' <summary>
    ''' Distinct output column names in first-seen order, trimmed and upper-cased; their order sets
    ''' the name columns of the output.
    ''' </summary>
    Private mTabNom(0) As String
    Private NbObsPages As Integer
    ''' <summary>
    ''' Running count of output columns added by InitTable; Transpose sizes each output row from it.
    ''' </summary>
    Private NbVarOut As Integer
    Private Nbrempli As Integer
    Public Event AffichePanel(NumPanel As Short, Texte As String)

    Public Property Table As String
        Get
            Return Gcl.Ta.Fichier
        End Get
        Set(ByVal value As String)
            ' A fresh MyTable is made on every assignment, so setting Table again discards the
            ' previous source.
            Gcl.Ta = New MyTable
            Gcl.Ta.Fichier = Selrazo.Config.Fonctions.RenvoiFichier(value, ".selrazo", False)
            NbObsPages = Gcl.Ta.NbObsPage
        End Set
    End Property

    Public Property TableDeSortie As String
        Get
            Return FicOut
        End Get
        Set(ByVal value As String)
            FicOut = Selrazo.Config.Fonctions.RenvoiFichier(value, ".selrazo", False)
            ' Resets the count of written rows for the new output file.
            Nbrempli = 0
        End Set
    End Property

    Public WriteOnly Property Variables As String
        Set(ByVal value As String)
            ' Names are upper-cased and split on single spaces, so the source lookups later
            ' receive upper-case names.
            LVar = value.ToUpper.Trim.Split(" ")
        End Set
    End Property

    Public WriteOnly Property Classes As String
        Set(ByVal value As String)
            ListeVariablesCLASSE = value.ToUpper.Trim.Split(" ")
        End Set
    End Property

    Public WriteOnly Property CopyVars As String
        Set(ByVal value As String)
            LCopy = value.ToUpper.Trim.Split(" ")
        End Set
    End Property

    ''' <summary>
    ''' Declares the output columns in this order: class variables, then the names in mTabNom, then
    ''' the copied variables, then _NOM_. IndiceCopy and GetIndiceNomVar assume this layout. It
    ''' needs InitialisationDesIndices and CreationDesClasses to have run first, for TIndCL, IVar,
    ''' ICopy and mTabNom.
    ''' </summary>
    Private Sub InitTable()
        'En premier les classes
        If IsNothing(ListeVariablesCLASSE) = False Then
            'Je crée une liste de variable à partir des variables attributs
            Dim VarAttributs As Parseur.MyVariables
            VarAttributs = Gcl.Ta.VariablesAttributs
            For i As Integer = 0 To ListeVariablesCLASSE.Length - 1
                Dim varTemp As Parseur.MyVariable
                varTemp = VarAttributs.Variable(ListeVariablesCLASSE(i).ToUpper)
                If IsNothing(varTemp) = False Then
                    ' A class variable found among the attribute variables is cloned with its
                    ' definition; otherwise type and format come from its source column.
                    Vars.Add(varTemp.Clone)
                    NbVarOut += 1
                Else
                    Vars.Add(ListeVariablesCLASSE(i).ToUpper, Gcl.Ta.mVariables(Gcl.TIndCL(i)).mType, Gcl.Ta.mVariables(Gcl.TIndCL(i)).mFormat, "")
                    NbVarOut += 1
                End If
            Next
        End If
        'en second les noms de variables
        For i As Integer = 0 To mTabNom.Length - 1
            ' Every name column takes the type and format of the first transposed variable, since
            ' any of them may hold values of any transposed variable.
            Vars.Add(mTabNom(i), Gcl.Ta.mVariables(IVar(0)).mType, Gcl.Ta.mVariables(IVar(0)).mFormat, "")
            NbVarOut += 1
        Next
        'et enfin les variables à copier
        If IsNothing(LCopy) = False Then
            For i As Integer = 0 To LCopy.Length - 1
                Vars.Add(LCopy(i), Gcl.Ta.mVariables(ICopy(i)).mType, Gcl.Ta.mVariables(ICopy(i)).mFormat, "")
                NbVarOut += 1
            Next
        End If
        'la rajouter dans le numéro de variable
        Vars.Add("_NOM_", Parseur.MyVariable.TypeDeVariable.C, "", "Nom de la variable transposée", 256)
        NbVarOut += 1
        'ensuite on ouvre la table de sortie ! si le fichier existe je l'efface
        IO.File.Delete(FicOut)
        Me.TableSortie = New MyTable
        TableSortie.NouveauFichier = FicOut
    End Sub

    ''' <summary>
    ''' Scans every source row to assign it to a class and to register the column name it will fill.
    ''' A class is a run of consecutive rows sharing the same key, made of the class values joined
    ''' by "§". Without class variables, each row is its own class. The source table is closed once
    ''' the scan ends.
    ''' </summary>
    Private Sub CreationDesClasses()
        Dim IndexTemp As Integer = 0
        ReDim mTabNom(0)
        If IsNothing(ListeVariablesCLASSE) = False Then
            For i As Integer = 1 To Gcl.Ta.N
                IndexTemp += 1
                ''création des clés
                Dim Valeurs() As String = Gcl.Ta.RecupLigneTexte(i)
                Dim S As String = ""
                For j As Integer = 0 To ListeVariablesCLASSE.Length - 1
                    S = S & Valeurs(Gcl.TIndCL(j)) & "§"
                Next
                ' Drops the trailing separator, so for class values A and 3 the key is "A§3".
                S = S.Remove(S.Length - 1, 1)
                ''Test des versions pécédentes
                Dim Temp As String
                Dim IClPrec As Integer
                Dim IndexClasseTemp As Integer
                Dim ICl As Integer
                If S <> Temp Then
                    IndexClasseTemp = Gcl.MyCl.Count
                    ICl = Gcl.MyCl.Add(S)
                    Gcl.Fcl.Add(ICl, S)
                    IClPrec = ICl
                    Temp = S
                    ' IndexTemp restarts at 1 on each new key. With no NomV, rows 1 to 3 of a
                    ' class produce COL1, COL2 and COL3, and the next class reuses those names.
                    IndexTemp = 1
                Else
                    ICl = IClPrec
                End If
                If IsNothing(NomV) = False Then
                    If Parseur.MyVariable.IsTypeNumeric(Gcl.Ta.mVariables(INomV).mType) Then
                        ' A numeric name value is converted to an integer and prefixed, so 7 gives
                        ' COL7 with the default prefix.
                        RempliTabNom(Pref & CInt(Valeurs(INomV)).ToString)
                    Else
                        RempliTabNom(Valeurs(INomV))
                    End If
                Else
                    RempliTabNom(Pref & IndexTemp.ToString)
                End If
                Gcl.Fcl(ICl).AddLigne(i)
            Next
            Gcl.Ta.CloseTable()
            'Vérifie que cela contient pas plus de 1024 observations par classe
            Dim NbObsMax As Integer = GetMaxObsFS()
            ' Each row of a class becomes an output column, so a class larger than 1024 rows is
            ' refused.
            If NbObsMax > 1024 Then
                Throw New System.InvalidCastException("ERREUR:" & vbTab & "Les classes ne doivent pas contenir plus de 1024 observations à transposer.")
            End If
            Gcl.Fcl.FormatClasses(Gcl.TIndCL, Gcl.Ta)
            ' IsTableTriee runs after FormatClasses and compares consecutive classes; unsorted
            ' input stops the run.
            If Not Gcl.IsTableTriee Then
                Throw New System.InvalidCastException("ERREUR:" & vbTab & "La table " & Gcl.Ta.Fichier & " n'est pas triée." & vbCrLf & "ERREUR: Le traitement est interrompu.")
            End If
        Else
            'création des classes où chaque classe contient 1 ligne
            If Gcl.Ta.N > 1024 Then
                Throw New System.InvalidCastException("ERREUR:" & vbTab & "La table de sortie ne doit pas contenir plus de 1024 variables.")
            End If
            For i As Integer = 1 To Gcl.Ta.N
                Dim ClTemp As String = "1"
                Dim IClTemp As Integer
                Dim KTemp As String = i.ToString
                ' Every row is registered under class "1" with its row number as key and holds
                ' only that row.
                IClTemp = Gcl.MyCl.Add(ClTemp)
                Gcl.Fcl.Add(IClTemp, KTemp)
                Gcl.Fcl(IClTemp).AddLigne(i)
                Dim Valeurs() As String = Gcl.Ta.RecupLigneTexte(i)
                'ajout du nom
                If IsNothing(NomV) = False Then
                    If Parseur.MyVariable.IsTypeNumeric(Gcl.Ta.mVariables(INomV).mType) Then
                        RempliTabNom(Pref & CInt(Valeurs(INomV)).ToString)
                    Else
                        RempliTabNom(Valeurs(INomV))
                    End If
                Else
                    RempliTabNom(Pref & i.ToString)
                End If
            Next
            Gcl.Ta.CloseTable()
        End If
    End Sub

    ''' <summary>
    ''' Turns the class, transposed, copied and name variable names into zero-based source column
    ''' indices. IndiceVar on the table is treated as one-based, with 0 meaning absent, so -1 after
    ''' the subtraction signals a missing variable and raises an error.
    ''' </summary>
    Private Sub InitialisationDesIndices()
        If IsNothing(ListeVariablesCLASSE) = False Then
            ReDim Gcl.TIndCL(ListeVariablesCLASSE.Length - 1)
            For i As Integer = 0 To ListeVariablesCLASSE.Length - 1
                Gcl.TIndCL(i) = Gcl.Ta.IndiceVar(ListeVariablesCLASSE(i)) - 1
                'vérification que l'indice est bon
                If Gcl.TIndCL(i) = -1 Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & ListeVariablesCLASSE(i) & " n'est pas dans la table " & Gcl.Ta.Fichier & vbCrLf & "ERREUR:" & vbTab & "Le traitement est interrompu.")
                End If
            Next
        End If
        'si la liste de variable est vide ils les prend toutes
        If IsNothing(LVar) = False Then
            ReDim IVar(UBound(LVar, 1))
            For i As Integer = 0 To LVar.Length - 1
                IVar(i) = Gcl.Ta.IndiceVar(LVar(i)) - 1
                If IVar(i) = -1 Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable à transposer " & LVar(i).ToUpper & " n'existe pas.")
                End If
            Next
        End If
        'et celles à copier
        If IsNothing(LCopy) = False Then
            ReDim ICopy(UBound(LCopy, 1))
            For i As Integer = 0 To LCopy.Length - 1
                ICopy(i) = Gcl.Ta.IndiceVar(LCopy(i)) - 1
                If ICopy(i) = -1 Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable à copier " & LCopy(i).ToUpper & " n'existe pas.")
                End If
            Next
        End If
        ' INomV is computed even when NomV is not set; the error is raised only when a name
        ' variable was given and not found.
        INomV = Gcl.Ta.IndiceVar(NomV) - 1
        If IsNothing(NomV) = False And INomV = -1 Then
            Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable de nom " & NomV.ToUpper & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Adds the trimmed upper-case name unless it is already listed, so repeated names map to one
    ''' column.
    ''' </summary>
    Private Sub RempliTabNom(ByVal NewNom As String)
        'Ajoute à la tableau de noms s'il les existants, il ne renvoi pas d'erreur si le nom existe déjà
        If mTabNom(0) = "" Then
            mTabNom(0) = NewNom.Trim.ToUpper
        Else
            For i As Integer = 0 To UBound(mTabNom, 1)
                If NewNom.ToUpper.Trim = mTabNom(i) Then
                    Exit Sub
                End If
            Next
            'Je le rajoute
            ReDim Preserve mTabNom(UBound(mTabNom, 1) + 1)
            mTabNom(UBound(mTabNom, 1)) = NewNom.Trim.ToUpper
        End If
    End Sub

    ''' <summary>
    ''' Returns the row count of the largest class, or 0 when there are no classes.
    ''' </summary>
    Public Function GetMaxObsFS() As Integer
        Dim MaxObs As Integer = 0
        For i As Integer = 0 To Gcl.Fcl.Count - 1
            Dim FICL As MyFS = Gcl.Fcl(i)
            If MaxObs < FICL.Lignes.Count Then
                MaxObs = FICL.Lignes.Count
            End If
        Next
        Return MaxObs
    End Function

    ''' <summary>
    ''' Copies the source pages into temporary tables, starting a new file after every
    ''' NBPagesParFichier pages. Each file starts with the source's raw first line so it can be
    ''' opened as a table. For 9 pages, file 0 gets pages 1-4, file 1 pages 5-8 and file 2 page 9.
    ''' </summary>
    Private Sub ExploseFichier()
        'ouverture d'un fichier de sortie
        Dim P As Integer
        Dim Page As Integer
        Dim Fic As Integer
        Dim PremiereLigne() As Byte = Gcl.Ta.RecupPremiereLigneBrute
        Fic = 0
        P = 1
        InitFS(0, PremiereLigne)
        For Page = 1 To Gcl.Ta.NbPages
            Fil(Fic).Write(Gcl.Ta.GetPage(Page))
            P = P + 1
            ' The Page < NbPages test avoids opening an empty file when the page count is an exact
            ' multiple of four; with 8 pages only files 0 and 1 exist.
            If P > NBPagesParFichier And Page < Gcl.Ta.NbPages Then
                P = 1
                Fic = Fic + 1
                'On ferme le fichier
                Fil(Fil.Length - 1).Close()
                FS(FS.Length - 1).Close()
                InitFS(Fic, PremiereLigne)
            End If
        Next Page
        'Fermeture des fichiers de sauvegarde
        Fil(Fil.Length - 1).Close()
        FS(FS.Length - 1).Close()
        'ouverture des pages
        InitPages()
    End Sub

    ''' <summary>
    ''' Grows the stream and writer arrays to index k and opens temporary file k for writing. The
    ''' iso-8859-1 encoding is passed to the writer, and the header bytes are written first.
    ''' </summary>
    Private Sub InitFS(ByVal k As Integer, ByVal PremiereLigne() As Byte)
        ReDim Preserve FS(k)
        ReDim Preserve Fil(k)
        Dim NFic As String = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._TRANSPOSE" & k.ToString, ".selrazo", False)
        'si le fichier existe je l'efface
        If IO.File.Exists(NFic) Then
            IO.File.Delete(NFic)
        End If
        FS(k) = New System.IO.FileStream(NFic, IO.FileMode.CreateNew, IO.FileAccess.Write, IO.FileShare.None)
        Fil(k) = New System.IO.BinaryWriter(FS(UBound(FS, 1)), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Fil(k).Write(PremiereLigne)
    End Sub

    ''' <summary>
    ''' Reopens each temporary file as a MyTable for reading, one per FileStream created, with the
    ''' same names InitFS used.
    ''' </summary>
    Public Sub InitPages()
        ReDim mTPages(FS.Length - 1)
        For i As Integer = 0 To FS.Length - 1
            mTPages(i) = New MyTable
            mTPages(i).Fichier = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._TRANSPOSE" & i.ToString, ".selrazo", False)
        Next
    End Sub

    ''' <summary>
    ''' Closes and deletes the temporary tables from last to first, then clears the arrays so a
    ''' later Execute builds them afresh.
    ''' </summary>
    Private Sub CloseAndDeletePages()
        'Fermeture puis effacement des tables temporaires
        For i As Integer = mTPages.Length - 1 To 0 Step -1
            mTPages(i).CloseTable()
            mTPages(i).EffaceFichier()
        Next i
        mTPages = Nothing
        FS = Nothing
        Fil = Nothing
    End Sub

    ''' <summary>
    ''' Maps source row i, one-based, to the temporary table and row that hold it; each table holds
    ''' 4 pages. With NbObsPage = 100, i = 400 gives table 0, row 400, and i = 401 gives table 1,
    ''' row 1.
    ''' </summary>
    Private Sub GetTableLigne(i As Integer, ByRef ITable As Integer, ByRef ILigne As Integer)
        Dim NTemp As Integer
        NTemp = 4 * Gcl.Ta.NbObsPage
        'la page à analyser renvoi ILigne > 0
        ITable = (Math.Floor((i - 1) / NTemp))
        'Renvoie dans Ipage la ligne sur laquelle lire la ligne à écrire i
        ILigne = i - (ITable * NTemp)
    End Sub

    ''' <summary>
    ''' The order matters: indices feed class building, classes fill mTabNom for InitTable, and the
    ''' page files must exist before Transpose reads them. Only then is the output finished.
    ''' </summary>
    Public Sub Execute()
        'CREATION DES CLASSES ET VERIFICATION QUE LA TABLE EST TRIEE'
        InitialisationDesIndices()
        CreationDesClasses()
        InitTable()
        ExploseFichier()
        'TRANSPOSE DEPUIS LES PAGES
        Transpose()
        CloseAndDeletePages()
        RempliFinOut()
        ' The source is closed and its file, the one named by Table, is then deleted.
        Gcl.Ta.CloseTable()
        'J'efface les tables temporaires
        System.IO.File.Delete(Gcl.Ta.Fichier)
    End Sub

    ''' <summary>
    ''' Processes each class in order, writing LVar.Length output rows per class.
    ''' </summary>
    Private Sub Transpose()
        'Je balaye toutes les classes
        For i As Integer = 0 To Gcl.Fcl.Count - 1
            Transpose(i)
        Next
    End Sub

    ''' <summary>
    ''' Builds the output rows of one class. Class and copied values come from its first row. For
    ''' each transposed variable, every row of the class puts that variable's value into its name
    ''' column, and _NOM_ receives the variable name. Columns whose name no row of the class
    ''' produced keep the value left by the previous variable of this class, or stay empty.
    ''' </summary>
    Private Sub Transpose(ByVal Index As Integer)
        'je récupère le tableau de données
        Dim ITable As Integer
        Dim lignepage As Integer
        Dim TTemp(NbVarOut - 1) As String
        Dim Fic As MyFS = Gcl.Fcl.Item(Index)
        Dim numligne As Integer

        numligne = Fic.Lignes.Item(0)
        'calcule l'obsbservation sur laquelle il doit lire
        GetTableLigne(numligne, ITable, lignepage)
        'lit l'observation LignePAge dans la table ITable
        Dim tableau() As String = mTPages(ITable).RecupLigneTexte(lignepage)
        'supprime les colonnes de la table et les place en première position
        'Ajoute les classes
        If IsNothing(ListeVariablesCLASSE) = False Then
            For ICl As Integer = 0 To ListeVariablesCLASSE.Length - 1
                TTemp(ICl) = tableau(Gcl.TIndCL(ICl))
            Next
        End If
        'Ajoute les variables à copier
        If IsNothing(LCopy) = False Then
            For IVa As Integer = 0 To LCopy.Length - 1
                ' Copied values follow the class and name columns, as laid out by InitTable.
                TTemp(IndiceCopy() + IVa) = tableau(ICopy(IVa))
            Next
        End If

        For IVa As Integer = 0 To LVar.Length - 1
            For iObs As Integer = 0 To Fic.Lignes.Count - 1
                numligne = Fic.Lignes.Item(iObs)
                GetTableLigne(numligne, ITable, lignepage)
                tableau = mTPages(ITable).RecupLigneTexte(lignepage)
                'récupère l'indice de la variable dans le texte
                Dim IndiceV As Integer
                ' Chooses the output column for this row from its name value, or from its position
                ' in the class when there is no NomV.
                IndiceV = IndiceVar(tableau, iObs)
                TTemp(IndiceV) = tableau(IVar(IVa))
            Next
            ' The row is written once all rows of the class have filled their columns for this
            ' variable.
            TTemp(GetIndiceNomVar()) = LVar(IVa)
            RempliTabOut(TTemp)
        Next
    End Sub

    ''' <summary>
    ''' Position of _NOM_: the count of all columns before it. For example, 2 class variables, 3
    ''' names and 1 copied variable put _NOM_ at index 6.
    ''' </summary>
    Private Function GetIndiceNomVar() As Integer
        If IsNothing(ListeVariablesCLASSE) = False And IsNothing(LCopy) = False Then
            Return ListeVariablesCLASSE.Length + LCopy.Length + mTabNom.Length
        ElseIf IsNothing(ListeVariablesCLASSE) = False Then
            Return ListeVariablesCLASSE.Length + mTabNom.Length
        ElseIf IsNothing(LCopy) = False Then
            Return LCopy.Length + mTabNom.Length
        Else
            Return mTabNom.Length
        End If
    End Function

    ''' <summary>
    ''' First copied-value column, right after the class and name columns; for 2 class variables and
    ''' 3 names it is 5.
    ''' </summary>
    Private Function IndiceCopy() As Integer
        If IsNothing(ListeVariablesCLASSE) = False Then
            Return ListeVariablesCLASSE.Length + mTabNom.Length
        Else
            Return mTabNom.Length
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the name this row produced in CreationDesClasses (prefix plus integer, or
    ''' upper-case text) and returns the index of the matching mTabNom entry, shifted by the number
    ''' of class variables.
    ''' </summary>
    Private Function IndiceVar(ByVal Temp() As String, NumLigne As Integer) As Integer
        For i As Integer = 0 To mTabNom.Length - 1
            If IsNothing(ListeVariablesCLASSE) = False Then
                If INomV > -1 Then
                    Dim ValTemp As String = Temp(INomV)
                    If Parseur.MyVariable.IsTypeNumeric(Gcl.Ta.mVariables(INomV).mType) Then
                        If IsNumeric(ValTemp) Then
                            If Pref & CInt(ValTemp).ToString = mTabNom(i).ToUpper Then
                                Return ListeVariablesCLASSE.Length + i
                            End If
                        Else
                            ' A non-numeric value in a numeric name column is matched against the
                            ' bare prefix.
                            If Pref = mTabNom(i).ToUpper Then
                                Return ListeVariablesCLASSE.Length + i
                            End If
                        End If
                    Else
                        If ValTemp.ToUpper = mTabNom(i).ToUpper Then
                            Return ListeVariablesCLASSE.Length + i
                        End If
                    End If
                Else
                    ' Without a name variable, the zero-based position in the class is used
                    ' directly, matching the COL1, COL2… order of mTabNom.
                    Return ListeVariablesCLASSE.Length + NumLigne
                End If
            Else
                If INomV > -1 Then
                    Dim ValTemp As String = Temp(INomV)
                    If Parseur.MyVariable.IsTypeNumeric(Gcl.Ta.mVariables(INomV).mType) Then
                        If IsNumeric(ValTemp) Then
                            If Pref & CInt(ValTemp).ToString = mTabNom(i).ToUpper Then
                                Return i
                            End If
                        Else
                            If Pref = mTabNom(i).ToUpper Then
                                Return i
                            End If
                        End If
                    Else
                        If ValTemp.ToUpper = mTabNom(i).ToUpper Then
                            Return i
                        End If
                    End If
                Else
                    Return NumLigne
                End If
            End If
        Next i
    End Function

    ''' <summary>
    ''' Loads the row into Vars in output-column order, appends it to the output table and counts
    ''' it.
    ''' </summary>
    Private Sub RempliTabOut(ByVal Temp() As String)
        'remplissage pour initialisation
        Vars.SetValues(Temp)
        TableSortie.RempliTab(Vars, True)
        Nbrempli = Nbrempli + 1
    End Sub

    ''' <summary>
    ''' Finishes the output table once every class has been written.
    ''' </summary>
    Private Sub RempliFinOut()
        'ferme le fichier de sortie
        TableSortie.RempliFin()
    End Sub

End Class
End Namespace
