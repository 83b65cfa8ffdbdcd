' Holds an ordered list of colour-scheme lines, each carrying a background, and stores it as XML
' either as a resource embedded in the running assembly or as a user file whose path comes from
' RenvoiFichier. Open looks a name up in the embedded resources first and in user files second,
' then parses it through SetXML. SetXML either appends one line per Background element or, when
' the Schema element has a Nom attribute, copies the stored scheme of that name. SaveXML writes
' GetXML output and then rebuilds the shared Liste of known names and its parallel
' ImageListeImages thumbnails, which GetListe produces by opening every scheme. SetProcOptions
' builds a scheme from a procedure's options and saves it, while OpenSELRAZO and
' TransfertSchemasSELRAZO build schemes from tables that hold R, G and B variables.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Utilities.Dessin

Namespace Schemas

#Region "Schéma des couleurs"
    ''' <summary>
    ''' The position of each line in the list is its colour order: GetXML writes lines in that
    ''' order, Egale compares them pairwise, and GetListe draws the thumbnail stripes left to right
    ''' in it.
    ''' </summary>
    <Serializable()> Public Class MySchemaCouleurs
        Inherits CollectionBase
        Implements ICloneable

        ''' <summary>
        ''' Name used for lookups and saving; an empty value marks a scheme that IsNamedSchema never
        ''' treats as named.
        ''' </summary>
        Public Nom As String = ""

        ''' <summary>
        ''' Shared, sorted cache of every known scheme name, built-in and user, filled by GetListe
        ''' and refreshed after each SaveXML or Delete.
        ''' </summary>
        Public Shared Liste As ArrayList

        ''' <summary>
        ''' Shared Bitmaps kept parallel to Liste: entry i is the 80x24 thumbnail of scheme
        ''' Liste(i), so the two must always be rebuilt together.
        ''' </summary>
        Public Shared ImageListeImages As ArrayList

        Default Public Property Item(ByVal Index As Integer) As MySchemaCouleur
            Get
                ' An index outside the list is absorbed here, so the getter returns Nothing
                ' instead of raising.
                Try
                    Item = CType(List(Index), MySchemaCouleur)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal value As MySchemaCouleur)
                ' Unlike the getter, the setter lets CollectionBase raise on an index outside 0 to
                ' Count-1.
                List(Index) = value
            End Set
        End Property

        'Un nouveau schéma de couleur, peut etre initialisé avec les schéma de SELRAZO si HasINit=True
        Public Sub New(ByVal HasInit As Boolean)

            ' With HasInit, the built-in "Defaut" scheme is copied in when it exists; otherwise
            ' the current, still empty, list is saved as the user file "Defaut", which also sets
            ' Nom and refreshes the shared list.
            If HasInit = True Then
                If MySchemaCouleurs.IsAssembly("Defaut") = True Then
                    ' Open builds its result with New(False), which never calls Open, so loading
                    ' "Defaut" here cannot recurse back into this constructor.
                    Dim S As MySchemaCouleurs = MySchemaCouleurs.Open("Defaut")
                    If S Is Nothing = False Then
                        Nom = S.Nom
                        GetProprietesFromOpen(S)
                    End If
                Else
                    SaveXML("Defaut")
                End If
            Else
                ' Even without HasInit, a missing built-in "Defaut" causes an empty "Defaut" file
                ' to be written when no user "Defaut" file exists yet.
                If MySchemaCouleurs.IsAssembly("Defaut") = False AndAlso File.Exists(RenvoiFichier("COULEURS.Schemas.Couleurs" & "." & "Defaut", "") & ".xml") = False Then
                    SaveXML("Defaut")
                End If
            End If
        End Sub

        Public Sub New()
            ' The parameterless form always starts from "Defaut", so a caller that needs an empty
            ' scheme must use New(False).
            Me.New(True)
        End Sub

        Public Sub New(ByVal Nom As String)
            ' An unknown name leaves the scheme empty with Nom blank, and it is still created
            ' without error.
            If NomExist(Nom) Then
                Dim S As MySchemaCouleurs = Open(Nom)
                If S Is Nothing = False Then
                    Me.Nom = S.Nom
                    GetProprietesFromOpen(S)
                End If
            End If
        End Sub


        Public Sub GetProprietesFromOpen(ByVal S As MySchemaCouleurs)

            ' Existing lines are discarded first, so the result mirrors S exactly rather than
            ' appending to it.
            List.Clear()

            For i As Integer = 0 To S.Count - 1

                ' Each line is cloned so that later edits on this scheme do not reach the lines
                ' held by S.
                Add(CType(S(i).Clone, MySchemaCouleur))
            Next

        End Sub

#Region "Procedure d'écriture"

#Region "Déclaration"

        'La déclaration des écritures de log personnalises
        Public Event InfoLog(ByVal Info As String)

#End Region

#Region "Procedure"

        'La procedure concrete
        Public Sub SetProcOptions(ByVal P As MyProc)

            'Info de temps utilisé
            Dim MaintenantDebut As DateTime = Now

            onInfoLog("")
            onInfoLog("")
            ' Marks the start in the log; the same start time is used at the end to report how
            ' long the whole procedure took.
            onInfoLog("NOTE:" & vbTab & "Début de la Proc SCHEMA, " & MaintenantDebut.ToLongDateString & " " & MaintenantDebut.ToLongTimeString)
            onInfoLog("")

            'option NOM permettant de nommé le schéma
            Dim NomDeSchema As String
            ' NOM is mandatory: without it, or with an empty value, the procedure stops before
            ' anything is built or saved.
            If P.OptionExistAndInit("NOM", 1) Then
                If P.Item("NOM1").IsInit = False Then
                    Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
                Else
                    NomDeSchema = P.Item("NOM1").GetString("")
                End If
                If NomDeSchema = "" Then
                    Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
                Else
                    ' Without REPLACE an existing name, built-in or user, is refused; with REPLACE
                    ' only built-in names are refused, so a user file of the same name is
                    ' overwritten by SaveXML at the end.
                    If P.OptionExistAndInit("REPLACE", 1) = False Then
                        If NomExist(NomDeSchema) Then
                            Throw New MyErreurException("le texte prédéfini " & NomDeSchema & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                        End If
                    Else
                        If IsAssembly(NomDeSchema) Then
                            Throw New MyErreurException("le texte prédéfini " & NomDeSchema & " est un interne à Cynorel et ne peut pas être modifié.")
                        End If
                    End If
                    'option OUVRE permettant la limportation d'un schema
                    If P.OptionExistAndInit("OUVRE", 1) Then
                        ' OUVRE with a NOM argument preloads an existing scheme, so the BACKGROUND
                        ' options that follow append to its lines; an unknown name only logs a
                        ' warning and the scheme starts empty.
                        If P.Item("OUVRE1").Args("NOM").IsInit Then
                            If NomExist(P.Item("OUVRE1").Args("NOM").GetString("")) Then
                                Dim S As MySchemaCouleurs = Open(P.Item("OUVRE1").Args("NOM").GetString(""))
                                If S Is Nothing = False Then
                                    GetProprietesFromOpen(S)
                                End If
                            Else
                                onInfoLog("ATTENTION:" & vbTab & "Le schéma prédéfini " & P.Item("OUVRE1").Args("NOM").GetString("") & " n'existe pas.")
                            End If
                        End If
                    End If
                End If
            Else
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
            End If

            'On exécute les options restantes dans l'ordre donné en ligne d'exécution
            For i As Integer = 1 To P.GetNbLignesMultipleExecution
                ' Options run in the order they appear on the execution line, which is also the
                ' order in which BACKGROUND lines are appended.
                Dim Op As MyOption = P.GetItemByExecutionOrder(i)
                Try
                    'procede trouvé par l'nom de l'option
                    ExecuteOption(Op)
                Catch ex As MyErreurException
                    ' Errors from any option abort the whole procedure as InvalidCastException
                    ' carrying the original message, so nothing is saved; warnings are only logged
                    ' and the loop goes on.
                    Throw New InvalidCastException(ex.Message)
                Catch ex As MyAttentionException
                    onInfoLog(ex.Message)
                Catch ex As Exception
                    Throw New InvalidCastException(ex.Message)
                End Try
            Next
            ' Saving happens only after every option succeeded; it writes the file, sets Nom and
            ' rebuilds the shared name list and thumbnails.
            SaveXML(NomDeSchema)

            onInfoLog("NOTE:" & vbTab & "Le schéma prédéfini " & NomDeSchema & " est créé.")

            Dim TempsUtilise As TimeSpan = DateTime.Now.Subtract(MaintenantDebut)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc SCHEMA, le traitement a pris : " & FormatIntervalTemps(TempsUtilise))
            onInfoLog("")

        End Sub

        Private Sub ExecuteOption(ByVal Op As MyOption)

            ' An option that is present but not initialised stops the procedure through the error
            ' path in SetProcOptions.
            If Op.IsInit = False Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")

            ' Only names starting with BACKGROUND act; any other initialised option is accepted
            ' and silently does nothing.
            If Op.Nom.StartsWith("BACKGROUND") Then
                GestionBACKGROUND(Op)
            End If


        End Sub

        Private Sub GestionBACKGROUND(ByVal Op As MyOption)

            ' Without a NOM argument the option adds no line; an unknown background name raises an
            ' error, which aborts the procedure.
            If Op.Args("NOM").IsInit Then
                Dim Nom As String = Op.Args("NOM").GetString("")
                If MyPathBackground.NomExist(Nom) Then
                    Dim PT As MyPathBackground = MyPathBackground.Open(Nom)
                    Dim Lig As New MySchemaCouleur
                    ' The predefined background is cloned, so the new line does not share its
                    ' object with the one Open returned.
                    Lig.mBack = PT.Clone
                    Add(Lig)
                Else
                    Throw New MyErreurException("L'arrière plan prédéfini " & Nom & " n'existe pas.")
                End If
            End If

        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            ' When no handler is attached, RaiseEvent does nothing, so log messages are simply
            ' dropped.
            RaiseEvent InfoLog(Info)
        End Sub

        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                ' Produces a two-line message, each line prefixed with ERREUR and a tab, naming
                ' the option and saying processing stops.
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class

        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                ' Same two-line layout as the error form, prefixed with ATTENTION, saying
                ' processing continues.
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class

#End Region

#End Region

        Public Sub Add(ByVal Lig As MySchemaCouleur)

            List.Add(Lig)

        End Sub

        Public Sub Remove(ByVal Index As Integer)

            ' An index outside 0 to Count-1 is ignored without raising, so removing from an empty
            ' scheme does nothing.
            If Index > Count - 1 Or Index < 0 Then
                Exit Sub
            End If
            Try
                List.RemoveAt(Index)
            Catch ex As Exception

            End Try

        End Sub

        Public Sub OpenSchemas_old(ByVal Fichier As String)

            ' The scheme is emptied before the file check, so a missing file leaves an empty
            ' scheme.
            Clear()

            Dim sch As MySchemaCouleur
            Dim NomVariable As String
            Dim Lgval() As String
            Dim TableSELRAZO As New MyTable

            If File.Exists(Fichier) = False Then Exit Sub

            TableSELRAZO.Fichier = Fichier

            ' IsVarInTab leaves NomVariable empty when R, G and B are all present; any non-empty
            ' value means the table is refused with a message box and nothing is loaded.
            TableSELRAZO.IsVarInTab("R G B", NomVariable)
            If NomVariable <> "" Then
                MsgBox("La table Cynorel doit contenir les variables R G et B." & vbCrLf & "Modifiez la table et réessayez.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Mauvais format")
                Exit Sub
            End If

            Dim V As MyVariables = TableSELRAZO.VariablesAttributs

            ' Table rows are numbered from 1, and each row becomes one line appended in row order.
            For i As Integer = 1 To TableSELRAZO.N
                Lgval = TableSELRAZO.RecupLigneTexte(i)
                sch = New MySchemaCouleur
                sch.GetProprietesFromLigneTable(Lgval, V)

                Add(sch)
            Next

            'On ferme la table
            TableSELRAZO.CloseTable()

        End Sub

        Public Function IsNamedSchema() As Boolean

            ' True only when Nom is set, a stored scheme of that name exists, and its lines match
            ' these lines; the short reference from GetXMLNamed then reloads the same content
            ' through SetXML.
            IsNamedSchema = False
            'Teste si le nom du fichier est le nom d'un schéma qui existe
            If Me.Nom <> "" Then
                If NomExist(Nom) = True Then
                    Dim C As MySchemaCouleurs = Open(Nom)
                    If C.Egale(Me) Then
                        Return True
                    End If
                End If
            End If

        End Function

        Public Function Egale(ByVal B As MySchemaCouleurs) As Boolean

            ' Lines are compared position by position on their backgrounds only, so the same
            ' colours in another order, or a different Nom, still count as different or equal
            ' accordingly.
            If B.Count <> Count Then Return False

            For i As Integer = 0 To Count - 1
                Dim Sa As MySchemaCouleur = Me(i)
                Dim Sb As MySchemaCouleur = B(i)
                If Sa.mBack.Egale(Sb.mBack) = False Then Return False
            Next

            Return True

        End Function

        Public Sub SetXML(ByVal It As XPathNodeIterator)

            ' A Nom attribute makes the element a reference: the stored scheme replaces this
            ' content and any child elements are ignored.
            Dim IsNamed As String = It.Current.GetAttribute("Nom", "")

            'Teste si le nom du fichier est le nom d'un schéma qui existe
            If IsNamed <> "" Then
                ' If the reference cannot be opened, the current lines and Nom stay unchanged.
                Dim Schema As MySchemaCouleurs = Open(IsNamed)
                If Schema Is Nothing = False Then
                    GetProprietesFromOpen(Schema)
                    Me.Nom = IsNamed
                End If
            Else
                ' Inline form: each Background child becomes one new line appended to whatever is
                ' already in the list; the list is not cleared first.
                Dim It2 As XPathNodeIterator = It.Current.Select("Background")
                While (It2.MoveNext)
                    Dim l As New MySchemaCouleur
                    l.mBack.SetXML(It2)
                    Me.Add(l)
                End While

            End If

        End Sub

        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)

            Me.Nom = Nom

            Dim It As XPathNodeIterator

            Dim NavDoc As XPathNavigator = xPathDoc.CreateNavigator()

            ' With an empty Root, as Open and OpenPath pass, the path is "/Schema", the document's
            ' root element; only the first match is read.
            It = NavDoc.Select(Root & "/Schema")
            If (It.MoveNext()) = True Then
                SetXML(It)
            End If

        End Sub

        Public Function GetXMLNamed(ByVal niveau As Integer) As String

            Dim Myxml As String = ""
            Dim BranchPoint As String = ""

            ' One tab per level; for example niveau 2 gives two tabs and then <Schema Nom="Name"/>
            ' followed by a line break.
            For i As Integer = 1 To niveau
                BranchPoint &= vbTab
            Next
            Myxml &= BranchPoint & "<Schema Nom=""" & Me.Nom & """/>" & vbCrLf

            Return Myxml

        End Function


        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

            Dim Myxml As New StringBuilder

            ' The XML declaration is needed only when the result is a whole file, as in SaveXML;
            ' nested output passes False.
            If IsHeader = True Then
                Myxml.Append("<?xml version='1.0' encoding='UTF-8'?>")
                Myxml.Append(vbCrLf)
                Myxml.Append(vbCrLf)
            End If

            MyXML.SetBaliseOuvre(Myxml, niveau, "Schema")

            For i As Integer = 0 To Count - 1
                Dim Lc As MySchemaCouleur = Me(i)
                ' Each background is written one level deeper than the Schema element, so the
                ' nesting is shown by its indent.
                Myxml.Append(Lc.mBack.GetXML(False, niveau + 1))
            Next

            MyXML.SetBaliseFerme(Myxml, niveau, "Schema")

            Return Myxml.ToString

        End Function

        Public Sub SaveXML(ByVal Nom As String)

            Dim maFile As FileStream
            Dim MySr As StreamWriter

            ' User files live under the key COULEURS.Schemas.Couleurs.<Nom> plus ".xml", the same
            ' key Open, Delete and IsUserFile use to find them again.
            Dim Fichier As String = RenvoiFichier("COULEURS.Schemas.Couleurs" & "." & Nom, "")
            Fichier &= ".xml"

            ' FileMode.Create replaces an existing file of that name instead of failing.
            maFile = New FileStream(Fichier, FileMode.Create)
            MySr = New StreamWriter(maFile)

            MySr.Write(GetXML(True, 0))

            MySr.Close()
            maFile.Close()

            ' Nom and the shared list are updated only after the write, so GetListe finds the new
            ' file when it rebuilds names and thumbnails.
            Me.Nom = Nom

            'mise à jour de la liste interne
            GetListe(True)

        End Sub

        Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MySchemaCouleurs

            ' New(False) keeps the result empty instead of loading "Defaut" into it before the
            ' file's content.
            Dim Me_ As New MySchemaCouleurs(False)

            'renvoi si l'objet n'a pas été créer
            If File.Exists(Path) = True Then
                'ouverture du fichier xml
                'deserialisation du fichier
                Dim maFile As New FileStream(Path, FileMode.Open)
                Dim Reglages As New XmlReaderSettings
                ' DTDs are ignored and no resolver is set, so parsing never fetches external
                ' entities or documents.
                Reglages.DtdProcessing = DtdProcessing.Ignore
                Reglages.XmlResolver = Nothing
                Try
                    Dim xPathDoc As New XPath.XPathDocument(XmlReader.Create(maFile, Reglages))
                    Me_.SetXML(xPathDoc, "", Nom)
                Catch ex As Exception
                    maFile.Close()
                    Return Nothing
                End Try
                maFile.Close()
                Return Me_
            End If
            Return Nothing

        End Function

        Public Shared Function Open(ByVal Nom As String) As MySchemaCouleurs

            'ouverture des schémas enregisté par Cynorel
            If IsAssembly(Nom) = True Then
                ' Built-in resources take priority, so a user file with the same name as a
                ' built-in scheme is never opened by this method.
                Dim Ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                Open = Open(Ass.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
                Open.Nom = Nom
                Exit Function
            End If

            'ouverture des schémas enregisté par l'utilisateur
            Dim Fichier As String = RenvoiFichier("COULEURS.Schemas.Couleurs" & "." & Nom, "")
            Fichier &= ".xml"

            ' OpenPath returns Nothing when the file is missing or fails to parse, and this method
            ' then does too.
            Dim S As MySchemaCouleurs = OpenPath(Fichier, Nom)
            If S Is Nothing = False Then
                S.Nom = Nom
                Open = S
                Exit Function
            End If

            Return Nothing

        End Function

        Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MySchemaCouleurs

            ' New(False) keeps the instance from loading "Defaut", which would otherwise call Open
            ' again from within Open.
            Dim OBJ_ As New MySchemaCouleurs(False)

            Try
                'ouverture du fichier xml
                'deserialisation du fichier
                Dim Reglages As New XmlReaderSettings
                Reglages.DtdProcessing = DtdProcessing.Ignore
                Reglages.XmlResolver = Nothing
                ' A failure while building the reader or document is absorbed by the outer Catch,
                ' and the still-empty scheme is returned; only a failure inside SetXML returns
                ' Nothing.
                Dim xPathDoc As New XPath.XPathDocument(XmlReader.Create(IOStream, Reglages))
                Try
                    OBJ_.SetXML(xPathDoc, "", Nom)
                Catch ex As Exception
                    Return Nothing
                End Try
            Catch Me_ As Exception
            End Try

            'renvoi de l'objet
            Return OBJ_

        End Function


        ''' <summary>
        ''' A name counts as existing when it is a built-in resource or a user file that actually
        ''' parses.
        ''' </summary>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean

            'test si le schema xml existe dans les param par defaut de cynorel
            If IsAssembly(Nom) = True Then Return True

            'test si le schema xml existe dans les param par enregisté par l'utilisateur
            If IsUserFile(Nom) = True Then Return True

            Return False

        End Function

        Public Shared Function Delete(ByVal Nom As String) As Boolean

            ' Built-in schemes cannot be deleted; the method returns False for them, and for names
            ' with no readable user file, without touching anything.
            If IsAssembly(Nom) Then Return False

            'supprime si le schema xml existe dans les param par enregisté par l'utilisateur
            If IsUserFile(Nom) = True Then
                Dim Fichier As String = RenvoiFichier("COULEURS.Schemas.Couleurs" & "." & Nom, "")
                Fichier &= ".xml"
                'supprime le fichier xml
                File.Delete(Fichier)

                'mise à jour de la liste interne
                GetListe(True)

                Return True
            End If

            Return False

        End Function

        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean

            'teste si le schéma existe dans la bibliothèque de l'utilisateur
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim mFileInfo() As FileInfo
                Dim mDir As New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                mFileInfo = mDir.GetFiles("*.xml")

                If mFileInfo.Length > 0 Then

                    For Each FI As FileInfo In mFileInfo
                        ' The name is taken up to the last dot and must start with the
                        ' 17-character prefix SCHEMAS.COULEURS.; for example
                        ' Schemas.Couleurs.Pastel.xml gives Pastel, compared without regard to
                        ' case.
                        Dim NomShort As String = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
                        If NomShort.ToUpper.StartsWith("SCHEMAS.COULEURS.") Then
                            NomShort = NomShort.Substring(17)
                            If NomShort.ToUpper = Nom.ToUpper Then
                                Dim Fichier As String = RenvoiFichier("COULEURS.Schemas.Couleurs" & "." & Nom, "")
                                Fichier &= ".xml"
                                ' A file whose name matches but does not parse is not counted, so
                                ' NomExist stays False for it.
                                Dim S As MySchemaCouleurs = OpenPath(Fichier, Nom)
                                If S Is Nothing = False Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            Return False

        End Function

        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean

            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ToutelesRessources() As String = A.GetManifestResourceNames()

            'Teste l'existe de la ressource
            For Each Nomelement As String In ToutelesRessources
                'Enleve le .xml de la fin
                Dim str As String = Nomelement.Remove(Nomelement.Length - 4, 4)
                ' The last four characters are dropped and the rest is compared without case; for
                ' example SELRAZO.Utilities.Schemas.Couleurs.Defaut.xml matches Nom "defaut".
                If str.ToUpper = "SELRAZO.UTILITIES.SCHEMAS.COULEURS." & Nom.ToUpper And Nomelement.ToUpper.EndsWith(".XML") Then
                    Return True
                End If
            Next

            Return False

        End Function

        Public Shared Function GetAssemblyName(ByVal Nom As String) As String

            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ToutelesRessources() As String = A.GetManifestResourceNames()

            'Teste l'existe de la ressource
            For Each Nomelement As String In ToutelesRessources
                'Enleve le .xml de la fin
                Dim str As String = Nomelement.Remove(Nomelement.Length - 4, 4)
                ' Uses the same match as IsAssembly but returns the full resource name, extension
                ' included, as GetManifestResourceStream needs it; an empty string means no match.
                If str.ToUpper = "SELRAZO.UTILITIES.SCHEMAS.COULEURS." & Nom.ToUpper And Nomelement.ToUpper.EndsWith(".XML") Then
                    Return Nomelement
                End If
            Next

            Return ""

        End Function

        Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList

            ' The cached list is reused unless a rebuild is asked for or none exists yet; SaveXML
            ' and Delete always ask for one.
            If Reinit = True Or Liste Is Nothing Then

                Liste = New ArrayList

                Dim Espace As String = "Schemas.Couleurs"

                'création de la liste
                'Namespace par defaut de cynorel
                Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                Dim ToutelesRessources() As String = A.GetManifestResourceNames()

                'Teste l'existe de la ressource
                For Each Nomelement As String In ToutelesRessources
                    'Enleve le .xml de la fin
                    If Nomelement.ToUpper.StartsWith("SELRAZO.UTILITIES" & "." & Espace.ToUpper & ".") And Nomelement.ToUpper.EndsWith(".XML") Then
                        Dim str As String = Nomelement.Remove(Nomelement.Length - 4, 4)
                        'Enleve le prefixe supperflus
                        str = str.Remove(0, 18 + Espace.Length + 1)
                        Liste.Add(str)

                    End If
                Next

                'import des fichiers xml de l'utilisateur
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then

                    Dim mDir As New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim mFileInfo() As FileInfo
                    mFileInfo = mDir.GetFiles("*.xml")

                    If mFileInfo.Length > 0 Then
                        For Each FI As FileInfo In mFileInfo
                            Dim mExtension As String = FI.Extension.ToUpper
                            Select Case mExtension
                                Case ".XML"
                                    If FI.Name.ToUpper.StartsWith("SCHEMAS.COULEURS.") Then
                                        ' The 17-character prefix is cut and the name ends before
                                        ' the last dot; a user file whose name is already listed,
                                        ' such as a built-in one, is not added twice.
                                        If Not Liste.Contains(FI.Name.Substring(17, FI.Name.LastIndexOf(".") - 17)) Then
                                            Liste.Add(FI.Name.Substring(17, FI.Name.LastIndexOf(".") - 17))
                                        End If
                                    End If
                            End Select
                        Next
                    End If
                End If

                ' Sorting happens before the thumbnails are drawn, so ImageListeImages ends up in
                ' the same order as Liste.
                Liste.Sort()

                Dim PathB As New Drawing2D.GraphicsPath


                ' The previous thumbnails are disposed before the list is replaced, so their GDI
                ' resources are released rather than left for collection.
                If ImageListeImages Is Nothing = False Then
                    For Each Ancienne As Bitmap In ImageListeImages
                        Ancienne.Dispose()
                    Next
                End If
                ImageListeImages = New ArrayList
                ImageListeImages.Clear()

                'création de la image associées
                For i As Integer = 0 To Liste.Count - 1

                    ' Each thumbnail is 80 by 24 pixels and is drawn from the scheme opened by
                    ' name.
                    Dim R As New Bitmap(80, 24)
                    Dim G As Graphics = Graphics.FromImage(R)

                    Dim Lc As MySchemaCouleurs = Open(Liste(i))

                    'découpage de l'image 80 px par le nombre de couleurs 
                    Dim ix As Integer = 0
                    ' Below 48 lines the width is split into equal stripes rounded up; for example
                    ' 3 lines give Ceiling(80/3) = 27, so stripes start at 0, 27 and 54, with the
                    ' last cut at the bitmap edge. An empty scheme leaves the bitmap blank; 48
                    ' lines or more fill it with the first colour only.
                    If Lc.Count < 48 Then
                        Dim ixt As Integer = CType(Math.Ceiling(80 / Math.Max(Lc.Count, 1)), Integer)
                        For j As Integer = 0 To Lc.Count - 1
                            Lc(j).mBack.Back.DrawRectangle(G, New Rectangle(ix, 0, ixt, 24))
                            ix += ixt
                        Next
                    Else
                        'sinon juste la première couleur pleine
                        Lc(0).mBack.Back.DrawRectangle(G, New Rectangle(0, 0, 80, 24))
                    End If

                    G.Dispose()
                    ' Added in the same loop as Liste, which keeps index i of both lists in step.
                    ImageListeImages.Add(R)
                Next

                PathB.Dispose()

            End If

            Return Liste

        End Function


        Public Shared Function TransfertSchemasSELRAZO(ByVal EspaceNom As String) As ArrayList

            ' This local list hides the shared Liste and collects table names to convert, not XML
            ' scheme names.
            Dim Liste As New ArrayList

            Dim T As String = ""

            'Namespace par defaut de cynorel
            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ToutelesRessources() As String = A.GetManifestResourceNames()

            'Teste l'existe de la ressource
            For Each Nomelement As String In ToutelesRessources
                'Enleve le .selrazo de la fin
                If Nomelement.ToUpper.StartsWith("SELRAZO.UTILITIES" & "." & EspaceNom.ToUpper & ".") And Nomelement.ToUpper.EndsWith(".SELRAZO") Then
                    Dim TSelrazo As New MyTable
                    TSelrazo.FichierAssembly(System.Reflection.Assembly.GetExecutingAssembly) = Nomelement

                    ' Built-in tables are kept only when IsVarInTab leaves T empty, meaning R, G
                    ' and B are present.
                    TSelrazo.IsVarInTab("R G B", T)
                    If T = "" Then

                        Dim str As String = Nomelement.Remove(Nomelement.Length - 8, 8)
                        'Enleve le prefixe supperflus
                        str = str.Remove(0, 18 + EspaceNom.Length + 1)
                        ' The 8 characters of .selrazo are removed first, then 18 + length of
                        ' EspaceNom + 1 characters of prefix; for example, with Schemas.Couleurs,
                        ' SELRAZO.Utilities.Schemas.Couleurs.Pastel.selrazo becomes Pastel.
                        Liste.Add(str)
                    End If
                    TSelrazo.CloseTable()
                End If
            Next

            'import des fichiers selrazo de l'utilisateur
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then

                Dim mDir As New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim mFileInfo() As FileInfo
                mFileInfo = mDir.GetFiles("*.selrazo")

                If mFileInfo.Length > 0 Then
                    For Each FI As FileInfo In mFileInfo
                        Dim mExtension As String = FI.Extension.ToUpper
                        Select Case mExtension
                            Case ".SELRAZO"
                                ' User tables are added by their base name without the R G B
                                ' check; OpenSELRAZO checks that later when it loads them.
                                If Liste.Contains(FI.Name.Substring(0, FI.Name.LastIndexOf("."))) = False Then
                                    Liste.Add(FI.Name.Substring(0, FI.Name.LastIndexOf(".")))
                                End If
                        End Select
                    Next
                End If
            End If

            Liste.Sort()


            'création des schemas
            For i As Integer = 0 To Liste.Count - 1

                ' The parameterless constructor loads "Defaut" first. If OpenSELRAZO finds no
                ' usable table, that content is what gets saved under the name.
                Dim Lc As New MySchemaCouleurs

                ' Each name is loaded from its table and saved as an XML scheme of the same name,
                ' so each SaveXML also rebuilds the shared list and thumbnails.
                Lc.OpenSELRAZO(Liste(i), "Schemas.Couleurs")

                Lc.SaveXML(Liste(i))

            Next


            Return Liste

        End Function


#Region "Interface Schema .Selrazo"

        ''' <summary>
        ''' Looks for the table first in the resources, then as Nom.SELRAZO in the COULEURS library,
        ''' then with Nom as a file path. The first table that has R, G and B wins; otherwise it
        ''' returns False and the current content is kept.
        ''' </summary>
        Public Function OpenSELRAZO(ByVal Nom As String, ByVal EspaceNom As String) As Boolean

            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ToutelesRessources() As String = A.GetManifestResourceNames()
            Dim T As String

            'Teste la présence d'un fichier Cynorel en ressource
            For Each Nomelement As String In ToutelesRessources
                'Enleve l'extension de la fin
                Dim str As String = Nomelement.Remove(Nomelement.Length - 8, 8)
                ' The last 8 characters, the length of .selrazo, are removed before the
                ' comparison, which ignores case.
                If str.ToUpper = "SELRAZO.UTILITIES." & EspaceNom.ToUpper & "." & Nom.ToUpper And Nomelement.ToUpper.EndsWith(".SELRAZO") Then
                    Dim TSelrazo As New MyTable
                    TSelrazo.FichierAssembly(System.Reflection.Assembly.GetExecutingAssembly) = Nomelement
                    TSelrazo.IsVarInTab("R G B", T)
                    If T = "" Then
                        Dim V As MyVariables = TSelrazo.VariablesAttributs
                        Me.Clear()
                        For i As Integer = 1 To TSelrazo.N

                            Dim LgVal() As String = TSelrazo.RecupLigneTexte(i)
                            Me.Add(New MySchemaCouleur)
                            ' Table rows start at 1 while the collection starts at 0, so row i
                            ' fills the line just added at index i-1.
                            Me(i - 1).GetProprietesFromLigneTable(LgVal, V)
                        Next
                        ' The table is closed on both the success path and the refused path before
                        ' moving on.
                        TSelrazo.CloseTable()

                        Me.Nom = Nom
                        Return True
                    End If
                    TSelrazo.CloseTable()
                End If
            Next

            'Teste la présence d'un fichier Cynorel chez l'utilisateur
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then

                ' Windows file names ignore case, so the upper-case extension still finds
                ' ".selrazo" files.
                Dim nomfichier As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS") & "\" & Nom & ".SELRAZO"
                If File.Exists(nomfichier) Then
                    Dim TSelrazo As New MyTable
                    TSelrazo.Fichier = nomfichier
                    TSelrazo.IsVarInTab("R G B", T)
                    ' The current lines are cleared only once the table is accepted, so a refused
                    ' table leaves the scheme as it was.
                    If T = "" Then
                        Dim V As MyVariables = TSelrazo.VariablesAttributs
                        Me.Clear()
                        For i As Integer = 1 To TSelrazo.N

                            Dim LgVal() As String = TSelrazo.RecupLigneTexte(i)
                            Me.Add(New MySchemaCouleur)
                            Me(i - 1).GetProprietesFromLigneTable(LgVal, V)
                        Next
                        TSelrazo.CloseTable()

                        Me.Nom = Nom
                        Return True
                    End If
                    TSelrazo.CloseTable()
                End If
            End If

            ' Last resort: Nom taken as a direct file path; on success that whole path becomes
            ' Nom.
            If File.Exists(Nom) = True Then
                Dim TSelrazo As New MyTable
                TSelrazo.Fichier = Nom
                TSelrazo.IsVarInTab("R G B", T)
                If T = "" Then
                    Dim V As MyVariables = TSelrazo.VariablesAttributs
                    Me.Clear()
                    For i As Integer = 1 To TSelrazo.N

                        Dim LgVal() As String = TSelrazo.RecupLigneTexte(i)
                        Me.Add(New MySchemaCouleur)
                        Me(i - 1).GetProprietesFromLigneTable(LgVal, V)
                    Next
                    TSelrazo.CloseTable()

                    Me.Nom = Nom

                    Return True
                End If
                TSelrazo.CloseTable()
            End If

            Return False

        End Function

#End Region

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' New(False) gives an empty copy that does not load "Defaut" before the lines are
            ' copied in.
            Dim O As New MySchemaCouleurs(False)
            O.Nom = Nom

            For Each Ob As MySchemaCouleur In Me.List
                ' Each line is cloned so the copy and the original do not share line objects.
                O.Add(CType(Ob.Clone, MySchemaCouleur))
            Next

            Return O

        End Function

    End Class

#End Region

End Namespace
