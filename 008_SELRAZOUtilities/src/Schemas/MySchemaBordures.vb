' Keeps an ordered collection of border entries, each wrapping a MyBordReseau, that can be saved
' as a "SchemaBord" XML element and reloaded by name. A name is looked up first among the
' executing assembly's embedded resources and then among .xml files in the COULEURS library
' folder. Embedded schemas can be read but not deleted or replaced. SetProcOptions builds a schema
' from a procedure's options: it checks NOM, REPLACE and OUVRE, runs each BORDURE option in
' execution order, then saves under the given name. SaveXML and Delete refresh the shared list
' through GetListe(True).
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.Reflection
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Dessin
Namespace Schemas
<System.Serializable> _
Partial Public Class MySchemaBordures
    Inherits CollectionBase
    Implements ICloneable

    ''' <summary>
    ''' Name the schema was opened or saved under. It stays empty for an unnamed schema, and IsNamed
    ''' then returns False.
    ''' </summary>
    Public Nom As String = ""
    Public Shared Liste As ArrayList
    Public Shared ImageListeImages As ArrayList

    'Indexeur
    Public Property Item(ByVal Index As Integer) As MySchemaBordure
        Get
            ' An out-of-range index or a wrong element type is swallowed here, so the getter falls
            ' through and returns Nothing.
            Try
                Return CType(List.Item(Index), MySchemaBordure)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As MySchemaBordure)
            List.Item(Index) = Value
        End Set
    End Property

#Region "Chargement"
    'Constructeur
    Public Sub New(ByVal HasInit As Boolean)
        ' With HasInit True, the instance takes a copy of the embedded "Defaut" schema. If no such
        ' resource exists, the current empty content is written as the Defaut user file, which
        ' also sets Nom to "Defaut".
        If HasInit Then
            If IsAssembly("Defaut") Then
                Dim S As MySchemaBordures = Open("Defaut")
                If S IsNot Nothing Then
                    Nom = S.Nom
                    GetProprietesFromOpen(S)
                End If
            Else
                SaveXML("Defaut")
            End If
        Else
            ' With HasInit False, nothing is loaded. The loaders and Clone use this form because
            ' Open("Defaut") itself builds instances, and building them with True would call Open
            ' again without end.
            If Not IsAssembly("Defaut") AndAlso Not IO.File.Exists(RenvoiFichier("COULEURS.Schemas.Bordures.Defaut", "") & ".xml") Then
                SaveXML("Defaut")
            End If
        End If
    End Sub
    ''' <summary>
    ''' A default instance therefore starts with Defaut's entries.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' For an unknown name, the collection and Nom both stay empty.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim S As MySchemaBordures = Open(Nom)
            If S IsNot Nothing Then
                Me.Nom = S.Nom
                GetProprietesFromOpen(S)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the content with deep copies of S's entries, so later edits do not reach S. Nom is
    ''' not copied; callers set it themselves.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal S As MySchemaBordures)
        List.Clear()
        For i As Integer = 0 To S.Count - 1
            Add(CType(S.Item(i).Clone, MySchemaBordure))
        Next
    End Sub
    'EVENEMENT
    Public Event InfoLog(ByVal Info As String)
    'Procédures liées au logiciel
    Public Sub SetProcOptions(ByVal P As MyProc)
        ' This start time is subtracted at the end to report how long the procedure ran.
        Dim d As Date = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & Chr(9) & "Début de la Proc SCHEMABORDURE, " & d.ToLongDateString & " " & d.ToLongTimeString)
        onInfoLog("")
        Dim NomS As String
        ' NOM is mandatory. Both a missing NOM and an uninitialised NOM end in the same error.
        If P.OptionExistAndInit("NOM", 1) Then
            If P.Item("NOM1").IsInit = False Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
            Else
                'Traitement de l'option NOM
                NomS = P.Item("NOM1").GetString("")
                If NomS = "" Then
                    Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un schéma prédéfini")
                End If
                'Présence d'une option REPLACE ou pas
                If Not P.OptionExistAndInit("REPLACE", 1) Then
                    If NomExist(NomS) Then
                        Throw New MyErreurException("le schéma prédéfini " & NomS & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                    End If
                Else
                    If IsAssembly(NomS) Then
                        Throw New MyErreurException("le schéma prédéfini " & NomS & " est un interne à Cynorel et ne peut pas être modifié.")
                    End If
                End If
                'Traitement de l'option OUVRE
                If P.OptionExistAndInit("OUVRE", 1) Then
                    If P.Item("OUVRE1").Args("NOM").IsInit Then
                        If NomExist(P.Item("OUVRE1").Args("NOM").GetString("")) Then
                            Dim S As MySchemaBordures = Open(P.Item("OUVRE1").Args("NOM").GetString(""))
                            If S IsNot Nothing Then
                                GetProprietesFromOpen(S)
                            End If
                        Else
                            onInfoLog("ATTENTION:" & Chr(9) & "Le schéma prédéfini " & P.Item("OUVRE1").Args("NOM").GetString("") & " n'existe pas.")
                        End If
                    End If
                End If
            End If
        Else
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
        End If
        ' Options run in execution order from 1 to the count. Warnings are logged and the loop
        ' goes on. Any other failure leaves as an InvalidCastException with the same message and
        ' stops the run before anything is saved.
        For i As Integer = 1 To P.GetNbLignesMultipleExecution()
            Dim Op As MyOption = P.GetItemByExecutionOrder(i)
            Try
                ExecuteOption(Op)
            Catch ex As MyErreurException
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                onInfoLog(ex.Message)
            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            End Try
        Next
        ' Reached only when every option succeeded. SaveXML also sets Nom to NomS.
        SaveXML(NomS)
        onInfoLog("NOTE:" & Chr(9) & "Le schéma prédéfini " & NomS & " est créé.")
        Dim Fin As TimeSpan = Now.Subtract(d)
        onInfoLog("")
        onInfoLog("NOTE:" & Chr(9) & "Fin de la Proc SCHEMABORDURE, le traitement a pris : " & FormatIntervalTemps(Fin))
        onInfoLog("")
    End Sub
    ''' <summary>
    ''' Uninitialised options are errors. Only options whose name starts with BORDURE change the
    ''' schema; other options are passed over silently.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        If Op.IsInit = False Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If
        If Op.Nom.StartsWith("BORDURE") Then
            GestionBORDURE(Op)
        End If
    End Sub
    ''' <summary>
    ''' Each BORDURE option appends one entry holding a clone of the named predefined border. An
    ''' option without an initialised NOM argument adds nothing.
    ''' </summary>
    Private Sub GestionBORDURE(ByVal Op As MyOption)
        If Op.Args("NOM").IsInit Then
            Dim Nom As String = Op.Args("NOM").GetString("")
            If MyBordReseau.NomExist(Nom) Then
                Dim mB As MyBordReseau = MyBordReseau.Open(Nom)
                Dim S As New MySchemaBordure
                S.mBord = CType(mB.Clone, MyBordReseau)
                Me.Add(S)
            Else
                Throw New MyErreurException("La bordure prédéfinie " & Nom & " n'existe pas.")
            End If
        End If
    End Sub
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    Public Sub Add(ByVal Lig As MySchemaBordure)
        List.Add(Lig)
    End Sub
    ''' <summary>
    ''' Indices outside 0 to Count-1 are ignored instead of raising an error.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then
            Exit Sub
        End If
        Try
            List.RemoveAt(Index)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' True only when Nom resolves to a stored schema whose entries equal the current ones. An
    ''' edited copy that keeps its name therefore counts as unnamed.
    ''' </summary>
    Public Function IsNamed() As Boolean
        Dim Rep As Boolean = False
        If Nom <> "" Then
            If NomExist(Nom) Then
                Dim S As MySchemaBordures = Open(Nom)
                If S.Egale(Me) Then
                    Rep = True
                End If
            End If
        End If
        Return Rep
    End Function
    ''' <summary>
    ''' The comparison depends on order and ignores Nom. It checks the counts, then each pair's
    ''' borders, so [A,B] and [B,A] are not equal.
    ''' </summary>
    Public Function Egale(ByVal B As MySchemaBordures) As Boolean
        If B.Count <> Count Then
            Return False
        End If
        For i As Integer = 0 To Count - 1
            Dim S1 As MySchemaBordure = Item(i)
            Dim S2 As MySchemaBordure = B.Item(i)
            If S1.mBord.Egale(S2.mBord) = False Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' A non-empty Nom attribute marks a reference of the kind GetXMLNamed writes. That schema is
    ''' opened and copied in, and its inline Bord children are ignored. If the referenced schema
    ''' can't be opened, the instance is left unchanged.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        'Vérifier la présence de l'attribut NOM
        Dim NomSchema As String = It.Current.GetAttribute("Nom", "")
        If NomSchema <> "" Then
            Dim S As MySchemaBordures = Open(NomSchema)
            If S IsNot Nothing Then
                GetProprietesFromOpen(S)
                Nom = NomSchema
            End If
        Else
            ' In the inline case, each Bord child becomes a new entry appended after any existing
            ' ones; the list is not cleared first.
            Dim I As XPathNodeIterator = It.Current.Select("Bord")
            While I.MoveNext
                Dim myS As New MySchemaBordure
                myS.mBord.SetXML(I)
                Me.Add(myS)
            End While
        End If
    End Sub
    ''' <summary>
    ''' Nom is set first but can be overwritten when the element is a named reference. With Root set
    ''' to "", the path "/SchemaBord" selects the document element, and only the first match is
    ''' read.
    ''' </summary>
    Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
        Me.Nom = Nom
        Dim XPit As XPathNodeIterator
        Dim nav As XPathNavigator = xPathDoc.CreateNavigator()
        XPit = nav.Select(Root & "/SchemaBord")
        If XPit.MoveNext Then
            SetXML(XPit)
        End If
    End Sub
    ''' <summary>
    ''' Produces a self-closing reference instead of the entries. For example, niveau 2 and Nom
    ''' "Fin" give two tabs, then &lt;SchemaBord Nom="Fin"/&gt;.
    ''' </summary>
    Public Function GetXMLNamed(ByVal niveau As Integer) As String
        'Renvoi le code xml d'un schéma par référence à un schéma nommé.
        Dim XML As String = ""
        Dim IND As String = ""
        For i As Integer = 1 To niveau
            IND = IND & Chr(9)
        Next
        XML = XML & IND & "<SchemaBord Nom=""" & Nom & """/>" & vbCrLf
        Return XML
    End Function
    ''' <summary>
    ''' Writes each entry's border one level deeper inside SchemaBord. This is the inline form that
    ''' SetXML reads back.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim Sr As New StringBuilder
        'Gestion de l'entete XML
        If IsHeader Then
            Sr.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Sr.Append(vbCrLf)
            Sr.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(Sr, niveau, "SchemaBord")
        For i As Integer = 0 To Count - 1
            Dim S As MySchemaBordure = Item(i)
            Sr.Append(S.mBord.GetXML(False, niveau + 1))
        Next
        MyXML.SetBaliseFerme(Sr, niveau, "SchemaBord")
        Return Sr.ToString
    End Function
#End Region
#Region "Sauvegarde"
    ''' <summary>
    ''' The file path comes from RenvoiFichier with the key "COULEURS.Schemas.Bordures." plus the
    ''' name, then ".xml" is added. FileMode.Create overwrites an existing file.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim Path As String = RenvoiFichier("COULEURS.Schemas.Bordures." & Nom, "")
        Path = Path & ".xml"
        Dim mStream As New IO.FileStream(Path, IO.FileMode.Create)
        Dim sr As New IO.StreamWriter(mStream)
        sr.Write(GetXML(True, 0))
        ' The writer is closed before the stream so that its buffered text is flushed to the file.
        sr.Close()
        mStream.Close()
        Me.Nom = Nom
        GetListe(True)
    End Sub
#End Region
#Region "Ouverture"
    ''' <summary>
    ''' Returns Nothing when the file is missing or its XML can't be loaded. The stream is closed on
    ''' both the success path and the failure path.
    ''' </summary>
    Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MySchemaBordures
        Dim MP As New MySchemaBordures(False)
        If IO.File.Exists(Path) Then
            Dim mStream As New IO.FileStream(Path, IO.FileMode.Open)
            Try
                Dim xPathDoc As New XPathDocument(mStream)
                MP.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
                mStream.Close()
                Return Nothing
            End Try
            mStream.Close()
            Return MP
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Embedded resources take precedence over a user file with the same name. Nom is set on the
    ''' result in both branches.
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MySchemaBordures
        If IsAssembly(Nom) Then
            Dim Assembly As Assembly = Assembly.GetExecutingAssembly
            Dim ms As MySchemaBordures
            Using rs As IO.Stream = Assembly.GetManifestResourceStream(GetAssemblyName(Nom))
                ms = Open(rs, Nom)
            End Using
            ms.Nom = Nom
            Return ms
        Else
            Dim Path As String = RenvoiFichier("COULEURS.Schemas.Bordures." & Nom, "")
            Path = Path & ".xml"
            Dim MsInt As MySchemaBordures = OpenPath(Path, Nom)
            If MsInt IsNot Nothing Then
                MsInt.Nom = Nom
                Return MsInt
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' A failure inside SetXML returns Nothing. A stream that can't be parsed as XML is swallowed
    ''' by the outer Catch and still returns the empty instance.
    ''' </summary>
    Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MySchemaBordures
        Dim MP As New MySchemaBordures(False)
        Try
            Dim xPathDoc As New XPathDocument(IOStream)
            Try
                MP.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try
        Catch ex As Exception
        End Try
        Return MP
    End Function
#End Region
#Region "Gestion des fichiers"
    ''' <summary>
    ''' Embedded resources are checked first; otherwise the name must match a user file that
    ''' actually loads.
    ''' </summary>
    Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then
            Return True
        Else
            If IsUserFile(Nom) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns False for embedded or unknown names. It returns True only after a user file has been
    ''' deleted and the shared list refreshed.
    ''' </summary>
    Shared Function Delete(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then
            Return False
        Else
            If IsUserFile(Nom) Then
                Dim Path As String
                Path = RenvoiFichier("COULEURS.Schemas.Bordures." & Nom, "")
                Path = Path & ".xml"
                IO.File.Delete(Path)
                GetListe(True)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Scans the COULEURS folder for .xml files whose base name starts with "SCHEMAS.BORDURES." (17
    ''' characters, any case). The rest of the name is compared to Nom without regard to case; for
    ''' example, "Schemas.Bordures.Fin.xml" matches "fin". A match counts only if the file then
    ''' loads through OpenPath.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        Dim Fi() As System.IO.FileInfo
        Dim Path As String
        'Recherche dans le répertoire Config
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim d As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Fi = d.GetFiles("*.xml")
                If Fi.Length > 0 Then
                    For Each fichier As System.IO.FileInfo In Fi
                        Dim t As String = fichier.Name.Substring(0, fichier.Name.LastIndexOf("."))
                        If t.ToUpper.StartsWith("SCHEMAS.BORDURES.") Then
                            t = t.Substring(17)
                            If t.ToUpper = Nom.ToUpper Then
                                Path = RenvoiFichier("COULEURS.Schemas.Bordures." & Nom, "")
                                Path = Path & ".xml"
                                Dim MS As MySchemaBordures = OpenPath(Path, Nom)
                                If MS IsNot Nothing Then
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim Assembly As Assembly = Assembly.GetExecutingAssembly
        Dim str() As String = Assembly.GetManifestResourceNames
        For Each S As String In str
            ' The last four characters (the ".xml" extension) are dropped before comparing, so
            ' "SELRAZO.Utilities.Schemas.Bordures.Defaut.xml" matches Nom "defaut".
            Dim t As String = S.Remove(S.Length - 4, 4)
            ' The EndsWith test keeps resources with other extensions from matching just because
            ' their trimmed names happen to coincide.
            If t.ToUpper = ("SELRAZO.UTILITIES.SCHEMAS.BORDURES." & Nom.ToUpper) And S.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same matching as IsAssembly but returns the full resource name for
    ''' GetManifestResourceStream, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim Assembly As Assembly = Assembly.GetExecutingAssembly
        Dim str() As String = Assembly.GetManifestResourceNames
        For Each S As String In str
            Dim t As String = S.Remove(S.Length - 4, 4)
            If t.ToUpper = ("SELRAZO.UTILITIES.SCHEMAS.BORDURES." & Nom.ToUpper) And S.ToUpper.EndsWith(".XML") Then
                Return S
            End If
        Next
        Return ""
    End Function
#End Region
#Region "Clone"
    ''' <summary>
    ''' Deep copy built with New(False), so Defaut is not loaded into the copy before the entries
    ''' are cloned in.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim p As New MySchemaBordures(False)
        p.Nom = Nom
        For Each S As MySchemaBordure In List
            p.Add(CType(S.Clone, MySchemaBordure))
        Next
        Return p
    End Function
#End Region
    'Classe MyErreurException
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Builds a two-line message, each line prefixed with ERREUR and a tab, stating that
        ''' processing will stop.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & Chr(9) & "Option " & Op.Nom & ". Le traitement va être interrompu." & Chr(13) & Chr(10) & "ERREUR:" & Chr(9) & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
    'Classe MyAttentionException
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Same layout with the ATTENTION prefix, stating that processing continues.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & Chr(9) & "Option " & Op.Nom & ". Le traitement continue." & Chr(13) & Chr(10) & "ATTENTION:" & Chr(9) & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
End Class 'Fin de la class SchemaBordures
''' <summary>
''' One schema entry. Drawing, XML and variable operations are all passed to its MyBordReseau.
''' </summary>
<System.Serializable> _
Public Class MySchemaBordure
    Implements ICloneable

    ''' <summary>
    ''' Created with MyBordReseau(False) and then filled by SetXML or replaced by a clone in
    ''' GestionBORDURE.
    ''' </summary>
    Public mBord As New MyBordReseau(False)
    Public Sub New()
    End Sub
    'Dessin----------------------------------------------------------------------------
    Public Sub SetProprietesToVars(ByRef Vars As Parseur.MyVariables)
        mBord.SetProprietesToVars(Vars)
    End Sub
    Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As Parseur.MyVariables)
        mBord.GetProprietesFromLigneTable(St, Vars)
    End Sub
    Public Sub Draw(ByVal g As Graphics)
        ' The current clip bounds become a rectangular path, so the border is drawn over the whole
        ' visible area. The path is disposed once drawing is done.
        Dim RecHachure As RectangleF = g.ClipBounds
        Dim HachP As New Drawing2D.GraphicsPath
        HachP.AddRectangle(RecHachure)
        mBord.Draw(g, HachP, False)
        HachP.Dispose()
    End Sub
    ''' <summary>
    ''' Without the Closed argument, the points are drawn as an open line.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF)
        Draw(g, Pts, False)
    End Sub
    Public Sub Draw(ByVal g As Graphics, ByVal Pts() As PointF, ByVal Closed As Boolean)
        mBord.Draw(g, Pts, Closed)
    End Sub
    'Fin Dessin------------------------------------------------------------------------
#Region "Clone"
    ''' <summary>
    ''' Clones the border as well, so the copy and the original never share one MyBordReseau.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim p As New MySchemaBordure
        p.mBord = CType(mBord.Clone, Dessin.MyBordReseau)
        Return p
    End Function
#End Region
End Class 'Fin de la class MySchemaBordure
End Namespace
