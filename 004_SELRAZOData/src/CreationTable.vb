' Builds an output table from delimited rows, either given inline in Tableau or read from
' FichierSource, then passes a generated script to the host through the Compile event. Column
' names and C/N types come from the caller or are inferred from the data, and each character
' column's width is the longest value seen in the first LongueurScan rows. Execute chooses the
' path: file rows are streamed one line at a time through RempliTableFichier, while inline rows
' are split all at once in RempliTable. Both paths run InitialisationDeLaTable before writing any
' row, and both finish with Ta.RempliFin then Ta.CloseTable. The FRead reader and the Tableau
' field are shared, and the helper methods overwrite them.
Imports Selrazo.Parseur
Imports Selrazo.Config

Public Class CreationTable

    ''' <summary>
    ''' Séparateur de colonnes
    ''' </summary>
    Public SepVar As String = " "
    ''' <summary>
    ''' Séparateur de lignes
    ''' </summary>
    Public SepLigne As String = vbLf

    ''' <summary>
    ''' Types aligned with the "0 "-prefixed variable list, so index 0 is the placeholder and data
    ''' columns start at 1.
    ''' </summary>
    Private mTyp() As String

    ''' <summary>
    ''' Liste des noms de colonnes
    ''' </summary>
    Public ListeVars As String = ""
    ''' <summary>
    ''' Liste des types (C ou N)
    ''' </summary>
    Public ListeTypes As String = ""
    ''' <summary>
    ''' List des masques de saisie (format Cynoreln)
    ''' </summary>
    Public ListeFormats As String = ""
    ''' <summary>
    ''' Tableau contenant la longueur des colonnes
    ''' </summary>
    Public Longueur(0) As Integer
    ''' <summary>
    ''' Tableau structuré en ligne/colonne
    ''' </summary>
    Public Tableau As String = ""
    ''' <summary>
    ''' Syntaxe à utilisé pour compiler la table
    ''' </summary>
    Public Syntaxe As String = ""
    ''' <summary>
    ''' Fichier Source (Csv ou tabulé, avec ou sans nom de colonne dans la première ligne).
    ''' </summary>
    Public FichierSource As String = "" 'Source
    ''' <summary>
    ''' True si les noms de colonnes sont dans le fichier source.
    ''' </summary>
    Public IsNameInFic As Boolean = False
    ''' <summary>
    ''' Maximum number of data rows that GetLongueurs reads when measuring column widths; later rows
    ''' can be longer than the width stored for them.
    ''' </summary>
    Public LongueurScan As Integer = 1000
    ''' <summary>
    ''' Fichier Cible, Dbf qui sera créer.
    ''' </summary>
    Public FichierSortie As String = "" 'Cible


    ''' <summary>
    ''' Raised only by TraiteSyntaxe, always with Silent False and Forced True.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Carries the validation errors from ValideProperties, each prefixed with "ERREUR:" and a tab.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)

    ''' <summary>
    ''' When this is False, Execute returns quietly; the only trace is the InfoLog message.
    ''' </summary>
    Private IsValide As Boolean = False     'True pour permet le traitement, valide les arguments.
    Private Ta As New MyTable          'Table cible
    Private Vars As New MyVariables    'Variables
    ''' <summary>
    ''' Shared by every reading method; each one opens it again and closes it in its own Finally
    ''' block.
    ''' </summary>
    Private FRead As System.IO.StreamReader 'Fichier lecture

    ''' <summary>
    ''' Lance la procedure pour créer le dbf.
    ''' </summary>
    Public Sub Execute()

        ' Runs before either branch, so the keyword separators are already real characters for
        ' every split that follows.
        InitSeparateurs()

        Try
            ' A non-empty inline Tableau takes priority; FichierSource is used only when no inline
            ' rows were given.
            If Tableau = "" And Not FichierSource = "" Then
                OuvreFichierSource()
                If Not IsValide Then Exit Sub
                TraiteSyntaxe()
            ElseIf Not Tableau = "" Then  'Remplissage du fichier cible
                IsValide = ValideProperties()
                If Not IsValide Then Exit Sub
                GetNomVarTab()
                GetTypeFromTab()
                InitialisationDeLaTable()
                RempliTable()
                TraiteSyntaxe()
            End If
        Catch ex As Exception
            ' Any failure, including one rethrown by OuvreFichierSource, reaches the caller as an
            ' InvalidCastException whose message is "ERREUR", a tab, then the original message.
            Throw New InvalidCastException("ERREUR" & Chr(9) & ex.Message)
        End Try

    End Sub
    Private Sub InitSeparateurs()
        'Gère les séparateurs d'entrée
        SepVar = SepVar.ToUpper.Replace("COMMA", ";")
        ' SepVar is upper-cased before each replacement, but SepLigne is not, so the keywords for
        ' SepLigne must already be in capitals.
        SepVar = SepVar.ToUpper.Replace("TAB", vbTab)
        SepVar = SepVar.ToUpper.Replace("SPACE", " ")
        SepLigne = SepLigne.Replace("COMMA", ";")
        SepLigne = SepLigne.Replace("TAB", vbTab)
        SepLigne = SepLigne.Replace("SPACE", " ")

    End Sub

    ''' <summary>
    ''' A column stays "N" only while every non-missing value passes IsNumeric, and one failure
    ''' makes it "C" for good. For example, the values "12", "3.5", "abc" give N, N, then C. A
    ''' column with no values at all ends up as "C".
    ''' </summary>
    Private Sub GetTypeFromTab()
        'Donne le type (C/N) en fonction du contenu

        Dim lines() = Tableau.Split(CChar(SepLigne))
        Dim Valeurs() As String
        ' Sized from ListeVars, so the column names must already be set; Execute calls
        ' GetNomVarTab first.
        Dim VTypes(ListeVars.Split(" ").Length - 1) As String

        For i As Integer = 0 To lines.Length - 1
            Valeurs = lines(i).Split(CChar(SepVar))
            If Valeurs.Length < VTypes.Length Then
                ' Short lines are padded with Nothing, and those cells leave the type they fall in
                ' unchanged.
                ReDim Preserve Valeurs(VTypes.Length - 1)
            End If
            For y As Integer = 0 To VTypes.Length - 1
                If Valeurs(y) Is Nothing Then Continue For
                ' A decimal point is turned into a comma before IsNumeric, so "3.5" is tested as
                ' "3,5".
                Valeurs(y) = Valeurs(y).Replace(".", ",")
                If IsNumeric(Valeurs(y)) And VTypes(y) <> "C" Then
                    VTypes(y) = "N"
                Else
                    VTypes(y) = "C"
                End If
            Next
        Next

        ListeTypes = ""
        For i As Integer = 0 To VTypes.Length - 1
            ListeTypes = ListeTypes & If(VTypes(i), "C") & " "
        Next
        ListeTypes = ListeTypes.Trim.ToUpper

    End Sub

    ''' <summary>
    ''' Same inference as GetTypeFromTab, but the values are read from the file, cut with Decoupe,
    ''' and stripped of surrounding double quotes before the numeric test.
    ''' </summary>
    Private Sub GetTypeFromFichier()

        'Donne le type (C/N) en fonction du contenu du fichier source
        FRead = New System.IO.StreamReader(FichierSource, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim i As Integer = 0
        Dim Tableau As String
        Dim VTypes(ListeVars.Split(" ").Length - 1) As String

        Try
            Tableau = "VALUE"
            If IsNameInFic Then
                ' The header line is skipped so that column names are not counted as values.
                Tableau = FRead.ReadLine().Replace(SepVar, " ")
            End If

            Do While Not (IsNothing(Tableau) Or i = 100)
                Tableau = FRead.ReadLine()
                ' This also overwrites the Tableau field with the last line read; GetLongueurs
                ' uses that field to choose between inline rows and the file.
                Me.Tableau = Tableau
                Dim lines() = Me.Tableau.Split(CChar(SepLigne))
                Dim Valeurs() As String

                For i2 As Integer = 0 To lines.Length - 1
                    Valeurs = Decoupe(lines(i2))
                    If Valeurs.Length < VTypes.Length Then
                        ReDim Preserve Valeurs(VTypes.Length - 1)
                    End If
                    For y As Integer = 0 To VTypes.Length - 1
                        If Valeurs(y) Is Nothing Then Continue For
                        Valeurs(y) = Valeurs(y).Replace(".", ",")
                        If Valeurs(y).StartsWith("""") And Valeurs(y).EndsWith("""") And Valeurs(y).Length > 1 Then
                            Valeurs(y) = Valeurs(y).Substring(1, Valeurs(y).Length - 2)
                        End If
                        If IsNumeric(Valeurs(y)) And VTypes(y) <> "C" Then
                            VTypes(y) = "N"
                        Else
                            VTypes(y) = "C"
                        End If
                    Next
                Next

            Loop

        Catch ex As Exception
        Finally
            FRead.Close()
        End Try

        ListeTypes = ""
        For i2 As Integer = 0 To VTypes.Length - 1
            ListeTypes = ListeTypes & If(VTypes(i2), "C") & " "
        Next
        ListeTypes = ListeTypes.Trim.ToUpper

    End Sub

    ''' <summary>
    ''' A caller-supplied list is only normalised. Otherwise the names are COL1, COL2 and so on,
    ''' counted from the first inline line: "a;b;c" gives "COL1 COL2 COL3".
    ''' </summary>
    Private Sub GetNomVarTab()
        If ListeVars <> "" Then
            ListeVars = ListeVars.Trim.ToUpper
            Exit Sub
        End If
        Dim lines() = Tableau.Split(CChar(SepLigne))
        Dim VTypes() As String = lines(0).Split(CChar(SepVar))

        For i As Integer = 0 To VTypes.Length - 1
            ListeVars = ListeVars & "COL" & i + 1 & " "
        Next
        ListeVars = ListeVars.Trim.ToUpper
    End Sub

    ''' <summary>
    ''' With a header line, its cells become the names. When the separator is not a space, spaces
    ''' inside a name become "_" first, so that the space-separated ListeVars keeps one entry per
    ''' column. Quotes are removed. Without a header, names are generated as COLn from the first
    ''' line.
    ''' </summary>
    Private Sub GetNomVarFichier()

        FRead = New System.IO.StreamReader(FichierSource, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Tableau As String

        Try
            If IsNameInFic Then
                Tableau = FRead.ReadLine()
                If SepVar <> " " Then
                    Tableau = Tableau.Replace(" ", "_")
                End If
                Tableau = Tableau.Replace(SepVar, " ")
                Tableau = Tableau.Replace("""", "")
                ListeVars = Tableau.ToUpper.Trim
            Else
                Tableau = FRead.ReadLine()
                Dim VTypes() As String = Tableau.Split(CChar(SepVar))

                For i As Integer = 0 To VTypes.Length - 1
                    ListeVars = ListeVars & "COL" & i + 1 & " "
                Next
            End If

        Catch ex As Exception
        Finally
            FRead.Close()
        End Try

        'Vire les espaces de fin si vides.
        ListeVars = ListeVars.Trim.ToUpper

    End Sub

    ''' <summary>
    ''' Records, per data column (Longueur index 0 = first column), the longest raw value seen.
    ''' Quotes kept by Decoupe count toward the length. For example, the rows "ab;c" and "abcd;"
    ''' give widths 4 and 1.
    ''' </summary>
    Private Sub GetLongueurs()
        Dim i As Integer = 0
        Dim Tableau As String

        'Controle sur le nombre de lignes,
        'sur une fichier de 400000 lignes = 3,917 Secondes,
        '250 000 = 2,69, 12 colonnes.
        If ListeVars <> "" Then
            ' This is called after InitialisationDeLaTable has prefixed ListeVars with "0 ", so
            ' there is one slot more than the number of columns.
            ReDim Longueur(ListeVars.Split(" ").Length - 1)
            ' Inline rows (Tableau ... FinTableau) are measured line by line as a file's are, then
            ' given back to RempliTable.
            Dim Lignes As String = Me.Tableau
            ' A Tableau left as Nothing by GetTypeFromFichier compares equal to "" here, so the
            ' file is read in that case.
            If Lignes <> "" Then FRead = New System.IO.StreamReader(New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(Lignes))) Else _
            FRead = New System.IO.StreamReader(FichierSource, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Try
                Tableau = "VALUE"
                If IsNameInFic Then
                    ' The header is skipped on the inline path too, whenever IsNameInFic is set.
                    Tableau = FRead.ReadLine().Replace(SepVar, " ")
                End If
                Do
                    Tableau = FRead.ReadLine()
                    Me.Tableau = Tableau
                    Dim lines() = Me.Tableau.Split(CChar(SepLigne))
                    Dim Valeurs() As String

                    For i2 As Integer = 0 To lines.Length - 1
                        Valeurs = Decoupe(lines(i2))
                        If Longueur.Length < Valeurs.Length Then
                            ReDim Preserve Longueur(Valeurs.Length - 1)
                        End If

                        For y As Integer = 0 To Valeurs.Length - 1
                            If Longueur(y) < Valeurs(y).Length Then
                                Longueur(y) = Valeurs(y).Length
                            End If
                        Next

                        i = i + 1
                        ' Exit Sub still runs the Finally block, so the reader is closed and the
                        ' inline rows are restored.
                        If i > Me.LongueurScan Then Exit Sub

                    Next
                Loop While Not IsNothing(Tableau)

            Catch ex As Exception
            Finally
                FRead.Close()
                ' The reading loop overwrote Tableau line by line, so the inline text is put back
                ' for RempliTable.
                If Lignes <> "" Then Me.Tableau = Lignes
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The names, types and count check must be done before InitialisationDeLaTable, because that
    ''' method prefixes the lists with "0 ".
    ''' </summary>
    Private Sub OuvreFichierSource()

        '----------------------------------------------------------
        'Ouvre le fichier source directement et
        'Crée un dbf à partir de ce dernier
        'Cest un peu plus long et moins complet que
        'Lorsque soucis du mémoire !
        '----------------------------------------------------------

        If Not System.IO.File.Exists(FichierSource) Then FichierSource = RenvoiFichier(FichierSource, ".selrazo", False)
        IsValide = ValideProperties()
        If Not IsValide Then Exit Sub

        If ListeVars = "" Then GetNomVarFichier()
        If ListeTypes = "" Then GetTypeFromFichier()

        ' With "A B" as names and "N" as types, the counts are 2 and 1, so an exception is thrown
        ' before the table is created.
        If ListeVars.Split(" ").Length <> ListeTypes.Split(" ").Length Then Throw New InvalidCastException("Le nombre de variable ne correspond pas à la longueur des champs.")

        Me.InitialisationDeLaTable()

        'Attribution des valeurs
        FRead = New System.IO.StreamReader(FichierSource, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Ligne As String

        Try
            Ligne = "VALUE"
            If IsNameInFic Then
                Ligne = FRead.ReadLine().Replace(SepVar, " ")
                If ListeVars = Nothing Then ListeVars = Ligne.ToUpper.Trim
            End If
            Do
                Ligne = FRead.ReadLine
                ' RempliTableFichier reads the current line from the Tableau field, so the field
                ' must be set before the call.
                Tableau = Ligne
                If IsNothing(Ligne) Then Exit Do
                Me.RempliTableFichier()
            Loop
        Catch ex As Exception
            Throw
        Finally
            ' Runs even when a row fails, so the table is always finished and closed before the
            ' exception reaches Execute.
            Ta.RempliFin()
            Ta.CloseTable()
            FRead.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Wraps each line of Syntaxe between a "Tab" line and an "Ouvre" line, both naming the output
    ''' table, and a closing "Fintab" line. Syntaxe "A" + CR LF + "B" yields "  A ;" and "  B ;".
    ''' The lines are split on CR and any LF is removed.
    ''' </summary>
    Private Sub TraiteSyntaxe()

        'Lance la syntaxe en réinjectant le tabulé dedans.
        If Not Syntaxe = Nothing Then

            Dim Tab() As String = Syntaxe.Split(Chr(13))
            Dim Bloc As String
            Bloc = "Tab " & Get_Librairie_Dot_Nom_FromFileWithOutExtension(FichierSortie) & " ;" & vbCrLf
            Bloc = Bloc & "  Ouvre " & Get_Librairie_Dot_Nom_FromFileWithOutExtension(FichierSortie) & " ;" & vbCrLf
            For i As Integer = 0 To UBound(Tab)
                Bloc = Bloc & "  " & Tab(i).Replace(Chr(10), "") & " ;" & vbCrLf
            Next
            Bloc = Bloc & "Fintab ;" & vbCrLf

            RaiseEvent Compile(Bloc, False, True)

        End If
    End Sub

    ''' <summary>
    ''' The count checks apply only when both lists are present. An empty type or format list is
    ''' accepted and filled in later.
    ''' </summary>
    Private Function ValideProperties() As Boolean

        Dim P() As String = Nothing
        Dim V() As String = Nothing
        Dim T() As String = Nothing

        If Not ListeVars = Nothing Then V = ListeVars.Split(" ")
        If Not ListeTypes = Nothing Then P = ListeTypes.Split(" ")
        If Not ListeFormats = Nothing Then T = ListeFormats.Split(" ")

        If Not (P Is Nothing Or V Is Nothing) Then
            If Not P.Length = V.Length Then
                RaiseEvent InfoLog("ERREUR:" & Chr(9) & "La liste des Variables et la liste des Types doivent avoir le même nombre d'éléments")
                Return False
            End If
        End If

        If Not (T Is Nothing Or V Is Nothing) Then
            If Not T.Length = V.Length Then
                RaiseEvent InfoLog("ERREUR:" & Chr(9) & "La liste des Variables et la liste des formats doivent avoir le même nombre d'éléments")
                Return False
            End If
        End If

        If FichierSortie = Nothing Then
            RaiseEvent InfoLog("ERREUR:" & Chr(9) & "L'option Nom est requise")
            Return False
        End If

        If FichierSource = "" AndAlso Tableau = Nothing Then
            RaiseEvent InfoLog("ERREUR:" & Chr(9) & "Le tableau de données doit comporter des données (Entre Tableau et FinTableau")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Puts a "0 " placeholder in front of the names, formats and types so that index i, from 1
    ''' upward, lines up across all three. Longueur has no placeholder, hence i - 1. Because
    ''' ListeVars is changed in place, this must run only once per table.
    ''' </summary>
    Private Sub InitialisationDeLaTable()

        Ta.NouveauFichier = FichierSortie

        If ListeVars <> "" Then

            '-----------------------------------------------------------
            '           Création des variables
            '-----------------------------------------------------------

            ListeVars = "0 " & ListeVars.ToUpper
            Dim Vars() As String = ListeVars.Split(" ")
            Dim Fmts() As String
            ' Widths are measured before the types are known, so they are measured for every
            ' column but used only for character columns.
            Call GetLongueurs()

            If ListeFormats <> "" Then
                ListeFormats = "0 " & ListeFormats
                Fmts = ListeFormats.Split(" ")
            Else
                ReDim Fmts(UBound(Vars))
                For i As Integer = 0 To Fmts.Length - 1
                    Fmts(i) = ""
                Next
            End If

            If ListeTypes <> "" Then
                ListeTypes = "0 " & ListeTypes.ToUpper
                mTyp = ListeTypes.Split(" ")
            Else
                ReDim mTyp(UBound(Vars))
                For i As Integer = 0 To UBound(mTyp)
                    ' When no types are given, every column is numeric and no width is passed.
                    mTyp(i) = "N"
                Next
            End If

            ' Keeps the names as given to serve as labels, before GetValideVarName rewrites the
            ' entries in Vars.
            Dim ValLibelle() As String = ListeVars.Split(" ")

            Me.Vars.Clear()
            For i As Integer = 1 To Vars.Length - 1
                Vars(i) = Me.Vars.GetValideVarName(Vars(i))
                If mTyp(i) = "N" Then
                    Me.Vars.Add(Vars(i), mTyp(i), Fmts(i), ValLibelle(i))
                Else
                    Me.Vars.Add(Vars(i), mTyp(i), Fmts(i), ValLibelle(i), Longueur(i - 1))
                End If
            Next

            Ta.InitTab(Me.Vars)

        End If


    End Sub

    ''' <summary>
    ''' Inline rows are cut with a plain Split, not Decoupe, so a quoted separator still splits the
    ''' value here.
    ''' </summary>
    Private Sub RempliTable()

        'Traitement des lignes
        Dim lines() = Tableau.Split(CChar(SepLigne))

        For i As Integer = 0 To lines.Length - 1

            'Recup les valeurs
            Dim Valeurs() As String = lines(i).Split(CChar(SepVar))
            'Test pour les dernières lignes, créer le nombre de valeurs manquante à la fin
            'Evite aussi les conversions.
            If Valeurs.Length < Ta.P + 1 Then
                ' Pads short lines so that every index up to Ta.P exists; the missing cells become
                ' Nothing.
                ReDim Preserve Valeurs(Ta.P)
            End If
            'Entre les valeurs dans le tableau
            For y As Integer = 0 To Vars.Count - 1
                If MyVariable.IsTypeNumeric(Vars(y).mType) Then

                    'C'est plus logique de renvoyer vide pour "Null" que 0
                    If Valeurs(y) = Nothing Then
                        ' Nothing and "" compare equal in VB, so an empty numeric cell is also
                        ' stored as ",".
                        Vars(y).Valeur = ","
                    Else
                        ' The CR/LF removal clears the CR left at the end of a line when rows end
                        ' in CR LF and SepLigne is LF alone.
                        Vars(y).Valeur = Valeurs(y).Replace(Chr(13), "").Replace(Chr(10), "").Replace(".", ",")
                    End If

                Else
                    If Valeurs(y) = Nothing Then
                        Vars(y).Valeur = ""
                    Else
                        Vars(y).Valeur = Valeurs(y).Replace(Chr(13), "").Replace(Chr(10), "")
                    End If
                End If
            Next

            ' Each row is written with the variables that InitialisationDeLaTable registered,
            ' taken in the order of ListeVars.
            Ta.RempliTab(Vars, False)
        Next

        'Fermeture & Suppression des fichiers temporaires
        Ta.RempliFin()
        Ta.CloseTable()

    End Sub
    ''' <summary>
    ''' Unlike RempliTable, this method does not turn a decimal point into a comma; values go to
    ''' SetValues after only the surrounding quotes are removed.
    ''' </summary>
    Private Sub RempliTableFichier()

        'Recup les valeurs
        Dim Valeurs() As String = Decoupe(Tableau)
        For y As Integer = 0 To Valeurs.Length - 1
            If Valeurs(y).StartsWith("""") And Valeurs(y).EndsWith("""") And Valeurs(y).Length > 1 Then
                ' For example, the cell "\"1;5\"" becomes 1;5.
                Valeurs(y) = Valeurs(y).Substring(1, Valeurs(y).Length - 2)
            End If
        Next

        Dim Vars As MyVariables = Ta.VariablesAttributs()
        Vars.SetValues(Valeurs)
        Ta.RempliTab(Vars, False)

    End Sub

    ''' <summary>
    ''' Cuts a line of the source file at each SepVar outside double quotes: the export quotes a
    ''' value that holds the separator ("513,3" with a comma).
    ''' </summary>
    Private Function Decoupe(ByVal Ligne As String) As String()
        ' Lines without any quote take the plain Split path.
        If Not Ligne.Contains("""") Then Return Ligne.Split(CChar(SepVar))
        ' Splits only at a separator followed by an even number of quotes up to the end of the
        ' line, which means outside a quoted value. The line a;"1;5";b gives a, "1;5", b, with the
        ' quotes kept for the callers to strip.
        Return System.Text.RegularExpressions.Regex.Split(Ligne, System.Text.RegularExpressions.Regex.Escape(CChar(SepVar)) & "(?=(?:[^""]*""[^""]*"")*[^""]*$)")
    End Function

    ''' <summary>
    ''' Finishes the table in the same order as the other paths: RempliFin, then CloseTable.
    ''' </summary>
    Private Sub RempliTableFichierFin()
        'Fermeture & Suppression des fichiers temporaires
        Ta.RempliFin()
        Ta.CloseTable()

    End Sub

End Class
