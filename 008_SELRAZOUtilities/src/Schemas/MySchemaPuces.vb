' Keeps a named, ordered list of MyPuce items that can come from an embedded XML resource or from
' a user file in the COULEURS library, and writes user sets back as XML. Open, NomExist and Delete
' give built-in resources priority over user files of the same name, and built-ins cannot be
' deleted. SetProcOptions builds a set from a parsed procedure: it checks the NOM and REPLACE
' options, optionally seeds the set from OUVRE, appends puces for each PUCE option, then saves.
' The shared Liste and ImageListeImages caches hold every known name and a matching preview, and
' are rebuilt after each save or delete.
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Utilities.Dessin

Namespace Schemas

   ''' <summary>
   ''' Named, ordered set of MyPuce items. Built-in sets are XML resources named
   ''' SELRAZO.Utilities.Schemas.Puces.&lt;Nom&gt;.xml; user sets are Schemas.Puces.&lt;Nom&gt;.xml
   ''' files in the COULEURS library.
   ''' </summary>
   <Serializable()> Public Class MySchemaPuces
      Inherits System.Collections.CollectionBase
      Implements ICloneable

#Region "Variables privée"
      ''' <summary>
      ''' Raised for faults that stop SetProcOptions; the MyOption constructor prefixes the message
      ''' with ERREUR and the option name.
      ''' </summary>
      Private Class MyErreurException
         Inherits Exception
         Sub New()
            MyBase.New()
         End Sub
         Sub New(ByVal message As String)
            MyBase.New(message)
         End Sub
         Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
         End Sub
         Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
         End Sub
      End Class
      ''' <summary>
      ''' Raised for problems that are only logged: SetProcOptions sends the message to InfoLog and
      ''' goes on with the next option.
      ''' </summary>
      Private Class MyAttentionException
         Inherits Exception
         Sub New()
            MyBase.New()
         End Sub
         Sub New(ByVal message As String)
            MyBase.New(message)
         End Sub
         Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
         End Sub
         Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
         End Sub
      End Class
#End Region

#Region "Proprietes Public"
      Public Nom As String = ""
      ''' <summary>
      ''' For an index out of range the getter swallows the exception and returns Nothing instead of
      ''' throwing.
      ''' </summary>
      Default Public Property Items(ByVal Index As Integer) As MyPuce
         Get
            Try
               Return CType(Me.List(Index), MyPuce)
            Catch ex As Exception
            End Try
         End Get
         Set(ByVal Value As MyPuce)
            Me.List(Index) = Value
         End Set
      End Property
#End Region

#Region "Variables Shared"
      ''' <summary>
      ''' Sorted names of all known sets, built by GetListe; ImageListeImages holds one preview
      ''' bitmap per name at the same index.
      ''' </summary>
      Public Shared Liste As ArrayList
      Public Shared ImageListeImages As ArrayList
#End Region

#Region "Constructeurs"
      ''' <summary>
      ''' True loads the built-in Defaut set into this one. With either value, when neither a
      ''' built-in nor a user Defaut exists, this still-empty set is saved as Defaut.
      ''' </summary>
      Public Sub New(ByVal HasInit As Boolean)
         If HasInit Then
            If IsAssembly("Defaut") Then
               Dim S As MySchemaPuces = Open("Defaut")
               If S IsNot Nothing Then
                  Me.Nom = S.Nom
                  GetProprietesFromOpen(S)
               End If
            ElseIf Not DefautFichierExiste() Then
               Me.SaveXML("Defaut")
            End If
         Else
            If Not IsAssembly("Defaut") AndAlso Not DefautFichierExiste() Then
               Me.SaveXML("Defaut")
            End If
         End If
      End Sub
      Public Sub New()
         Me.New(True)
      End Sub
      ''' <summary>
      ''' When Nom names neither a resource nor a readable user file, the set stays empty and Nom
      ''' stays the empty string.
      ''' </summary>
      Public Sub New(ByVal Nom As String)
         If Me.NomExist(Nom) Then
            Dim S As MySchemaPuces = Open(Nom)
            If S IsNot Nothing Then
               Me.Nom = S.Nom
               GetProprietesFromOpen(S)
            End If
         End If
      End Sub
      Private Shared Function DefautFichierExiste() As Boolean
         ' Builds the same path that SaveXML and Open use for the name Defaut.
         Return File.Exists(Config.Fonctions.RenvoiFichier("COULEURS.Schemas.Puces.Defaut", "") & ".xml")
      End Function
#End Region

#Region "MyEvent"
      ''' <summary>
      ''' Replaces the current contents with clones of the puces in S; Nom is left unchanged, so
      ''' callers set it themselves.
      ''' </summary>
      Public Sub GetProprietesFromOpen(ByVal S As MySchemaPuces)
         List.Clear()
         For i As Integer = 0 To S.Count - 1
            Me.Add(CType(S(i).Clone, MyPuce))
         Next
      End Sub
      Public Event InfoLog(ByVal Info As String)
      ''' <summary>
      ''' Order matters: the NOM and REPLACE checks run before anything is loaded, OUVRE then fills
      ''' the set as a starting point, the options in execution order append to it, and only then is
      ''' the result saved under NomSchema.
      ''' </summary>
      Public Sub SetProcOptions(ByVal P As MyProc)
         Dim NomSchema As String
         Dim d2 As DateTime = Now
         onInfoLog("")
         onInfoLog("")
         onInfoLog("NOTE:" & vbTab & "Début de la Proc SCHEMAPUCES, " & d2.ToLongDateString & " " & d2.ToLongTimeString)
         onInfoLog("")

         If (P.OptionExistAndInit("NOM", 1)) Then
            If Not P.Item("NOM1").IsInit Then
               Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
            End If
            NomSchema = P.Item("NOM1").GetString("")

            If NomSchema = "" Then
               Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
            End If

            ' Without REPLACE, any existing name, built-in or user, is refused; with REPLACE only
            ' built-in names are refused, so SaveXML overwrites a user file of that name.
            If Not P.OptionExistAndInit("REPLACE", 1) Then
               If (NomExist(NomSchema)) Then
                  Throw New MyErreurException("le texte prédéfini " & NomSchema & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
               End If
            Else
               If IsAssembly(NomSchema) Then
                  Throw New MyErreurException("le texte prédéfini " & NomSchema & " est un interne à Cynorel et ne peut pas être modifié.")
               End If
            End If

            ' OUVRE with a NOM argument preloads an existing set; an unknown name is only logged
            ' and the set starts empty.
            If (P.OptionExistAndInit("OUVRE", 1)) Then
               If P.Item("OUVRE1").Args("NOM").IsInit Then
                  If (NomExist(P.Item("OUVRE1").Args("NOM").GetString(""))) Then
                     Dim S As MySchemaPuces = Open(P.Item("OUVRE1").Args("NOM").GetString(""))
                     If S IsNot Nothing Then
                        GetProprietesFromOpen(S)
                     End If
                  Else
                     onInfoLog("ATTENTION:" & vbTab & "Le schéma prédéfini " & P.Item("OUVRE1").Args("NOM").GetString("") & " n'existe pas.")
                  End If
               End If
            End If
         Else
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
         End If

         ' Blocking errors and unexpected exceptions are rethrown as InvalidCastException carrying
         ' the same message, so the caller sees one exception type; MyAttentionException is logged
         ' and the loop moves to the next option.
         For i As Integer = 1 To P.GetNbLignesMultipleExecution()
            Dim x As MyOption = P.GetItemByExecutionOrder(i)
            Try
               ExecuteOption(x)
            Catch ex As MySchemaPuces.MyErreurException
               Throw New InvalidCastException(ex.Message)
            Catch ex As MySchemaPuces.MyAttentionException
               onInfoLog(ex.Message)
            Catch ex As Exception
               Throw New InvalidCastException(ex.Message)
            End Try
         Next
         ' SaveXML also sets Nom and refreshes the shared list and previews.
         Me.SaveXML(NomSchema)
         onInfoLog("NOTE:" & vbTab & "Le schéma prédéfini " & NomSchema & " est créé.")

         Dim tt As TimeSpan = DateTime.Now.Subtract(d2)
         onInfoLog("")
         onInfoLog("NOTE:" & vbTab & "Fin de la Proc SCHEMAPUCES, le traitement a pris : " & Fonctions.FormatIntervalTemps(tt))
         onInfoLog("")
      End Sub
      ''' <summary>
      ''' Options that are not initialised abort the procedure; initialised options whose name does
      ''' not start with PUCE are ignored here.
      ''' </summary>
      Private Sub ExecuteOption(ByVal Op As MyOption)
         If (Op.IsInit = False) Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
         Else
            If Op.Nom.StartsWith("PUCE") Then
               GestionPUCE(Op)
            End If
         End If
      End Sub
      Private Sub GestionPUCE(ByVal Op As MyOption)
         ' A PUCE option without a NOM argument adds nothing, and a name that MyPuce does not know
         ' aborts the procedure. Each match is appended at the end, so puce order follows
         ' execution order.
         If (Op.Args("NOM").IsInit) Then
            Dim NomPuce As String = Op.Args("NOM").GetString("")
            If MyPuce.NomExist(NomPuce) Then
               Dim m As MyPuce = MyPuce.Open(NomPuce)
               Me.Add(CType(m.Clone(), MyPuce))
            Else
               Throw New MySchemaPuces.MyErreurException("La puce prédéfinie " & NomPuce & " n'existe pas.")
            End If
         End If
      End Sub
      Protected Sub onInfoLog(ByVal Info As String)
         RaiseEvent InfoLog(Info)
      End Sub
#End Region

#Region "Méthodes sur les Puces"
      Public Sub Add(ByVal Lig As MyPuce)
         Me.List.Add(Lig)
      End Sub
      Public Sub Remove(ByVal Index As Integer)
         ' Out-of-range indexes are ignored silently, as are failures of RemoveAt.
         If Index > Count - 1 Or Index < 0 Then
         Else
            Try
               List.RemoveAt(Index)
            Catch ex As Exception
            End Try
         End If
      End Sub

#End Region

#Region "Méthodes Public de Fonctionnement"
      ''' <summary>
      ''' True only when a set saved under Nom exists and holds equal puces in the same order; an
      ''' empty Nom gives False.
      ''' </summary>
      Public Function IsNamed() As Boolean
         Dim Exist As Boolean = False
         If Me.Nom <> "" AndAlso NomExist(Me.Nom) Then
            Dim S As MySchemaPuces = Open(Me.Nom)
            If S.Egale(Me) Then
               Exist = True
            End If
         End If
         Return Exist
      End Function
      ''' <summary>
      ''' Comparison is position by position, so the same puces in another order are unequal; Nom is
      ''' not compared.
      ''' </summary>
      Public Function Egale(ByVal B As MySchemaPuces) As Boolean
         If B.Count <> Me.Count Then
            Return False
         Else
            For i As Integer = 0 To Me.Count - 1
               Dim t1 As MyPuce = Me.Items(i)
               Dim t2 As MyPuce = B.Items(i)
               If Not t1.Egale(t2) Then
                  Return False
               End If
            Next
         End If
         Return True
      End Function
#End Region

#Region "IO XML"
      ''' <summary>
      ''' An element with a Nom attribute is a reference of the kind GetXMLNamed writes, so the
      ''' named set is opened and copied in and Nom is taken from it. Otherwise each Puce child is
      ''' parsed and appended after any items already present.
      ''' </summary>
      Public Sub SetXML(ByVal It As XPathNodeIterator)
         Dim NomSchema As String = It.Current.GetAttribute("Nom", "")
         If NomSchema <> "" Then
            Dim S As MySchemaPuces = Open(NomSchema)
            If S IsNot Nothing Then
               Me.GetProprietesFromOpen(S)
               Me.Nom = NomSchema
            End If
         Else
            Dim itt As XPathNodeIterator
            itt = It.Current.Select("Puce")
            While itt.MoveNext
               Dim M As New MyPuce
               M.SetXML(itt)
               Me.Add(M)
            End While
         End If
      End Sub
      ''' <summary>
      ''' Nom is set before parsing, so a reference element may replace it; with Root empty the
      ''' XPath is /SchemaPuces, which selects the document element.
      ''' </summary>
      Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
         Me.Nom = Nom
         Dim xPathIt As XPathNodeIterator
         Dim xPathNav As XPathNavigator = xPathDoc.CreateNavigator
         xPathIt = xPathNav.Select(Root & "/SchemaPuces")
         If xPathIt.MoveNext Then
            SetXML(xPathIt)
         End If
      End Sub
      ''' <summary>
      ''' Writes only a reference to the set by name, indented by niveau tabs: for Nom Defaut and
      ''' niveau 1 it gives one tab, then &lt;SchemaPuces Nom="Defaut"/&gt; and a line break.
      ''' </summary>
      Public Function GetXMLNamed(ByVal niveau As Integer) As String
         Dim St As String = ""
         Dim tab As String = ""
         For i As Integer = 1 To niveau
            tab &= vbTab
         Next
         St &= tab & "<SchemaPuces Nom=" & Chr(34) & Nom & Chr(34) & "/>" & vbCrLf
         Return St
      End Function
      ''' <summary>
      ''' Full form: an optional XML declaration, then the SchemaPuces element at niveau with each
      ''' puce one level deeper, which SetXML reads back through its Puce children.
      ''' </summary>
      Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
         Dim Build As New System.Text.StringBuilder
         If IsHeader Then
            Build.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Build.Append(vbCrLf)
            Build.Append(vbCrLf)
         End If
         MyXML.SetBaliseOuvre(Build, niveau, "SchemaPuces")
         For i As Integer = 0 To Me.Count - 1
            Dim Puce As MyPuce = Me.Items(i)
            Build.Append(Puce.GetXML(False, niveau + 1))
         Next
         MyXML.SetBaliseFerme(Build, niveau, "SchemaPuces")
         Return Build.ToString
      End Function
      ''' <summary>
      ''' FileMode.Create overwrites an existing file of that name. Nom is updated and
      ''' GetListe(True) rebuilds the shared caches so the new name appears.
      ''' </summary>
      Public Sub SaveXML(ByVal Nom As String)
         Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Schemas.Puces." & Nom, "")
         Path &= ".xml"
         Dim str As New FileStream(Path, FileMode.Create)
         Dim stw As New StreamWriter(str)
         stw.Write(GetXML(True, 0))
         stw.Close()
         str.Close()
         Me.Nom = Nom
         GetListe(True)
      End Sub
      ''' <summary>
      ''' Returns Nothing when the file is missing or reading it throws; the stream is closed on
      ''' both the success and the failure path.
      ''' </summary>
      Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MySchemaPuces
         Dim Sh As New MySchemaPuces(False)
         If System.IO.File.Exists(Path) Then
            Dim str As New FileStream(Path, FileMode.Open)
            Try
               Dim xPathDoc As New XPathDocument(str)
               Sh.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
               str.Close()
               Return Nothing
            End Try
            str.Close()
            Return Sh
         Else
            Return Nothing
         End If
      End Function
      ''' <summary>
      ''' A built-in resource is chosen over a user file of the same name.
      ''' </summary>
      Public Shared Function Open(ByVal Nom As String) As MySchemaPuces
         If IsAssembly(Nom) Then
            Dim C As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' Nom is set again after loading, because a reference element in the resource would
            ' have set it to the referenced name.
            Dim S As MySchemaPuces = Open(C.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
            S.Nom = Nom
            Return S
         Else
            Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Schemas.Puces." & Nom, "")
            Path &= ".xml"
            Dim s As MySchemaPuces = OpenPath(Path, Nom)
            If s IsNot Nothing Then
               s.Nom = Nom
               Return s
            Else
               Return Nothing
            End If
         End If
      End Function
      ''' <summary>
      ''' If the document itself cannot be parsed, the exception is caught and the empty set is
      ''' still returned; a failure while reading its content returns Nothing.
      ''' </summary>
      Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MySchemaPuces
         Dim Sh As New MySchemaPuces(False)
         Try
            Dim xPathDoc As New XPathDocument(IOStream)
            Try
               Sh.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
               Return Nothing
            End Try
         Catch ex As Exception
         End Try
         Return Sh
      End Function
      ''' <summary>
      ''' A user file counts only if it can be read, since IsUserFile opens it through OpenPath.
      ''' </summary>
      Public Shared Function NomExist(ByVal Nom As String) As Boolean
         If IsAssembly(Nom) Then
            Return True
         End If
         If IsUserFile(Nom) Then
            Return True
         End If
         Return False
      End Function
      ''' <summary>
      ''' Built-in names are never deleted and give False; a matching user file is deleted, the
      ''' caches are rebuilt and True is returned.
      ''' </summary>
      Public Shared Function Delete(ByVal Nom As String) As Boolean
         If IsAssembly(Nom) Then
            Return False
         End If
         If IsUserFile(Nom) Then
            Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Schemas.Puces." & Nom, "")
            Path &= ".xml"
            System.IO.File.Delete(Path)
            GetListe(True)
            Return True
         End If
         Return False
      End Function
      ''' <summary>
      ''' File names are matched case-insensitively: the extension is dropped, the 14-character
      ''' prefix SCHEMAS.PUCES. is removed, and the rest is compared with Nom. For example
      ''' Schemas.Puces.Bleu.xml matches Nom bleu.
      ''' </summary>
      Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
         If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
               Dim DI As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
               Dim FI() As System.IO.FileInfo = DI.GetFiles("*.xml")
               If FI.Length > 0 Then
                  For Each F As System.IO.FileInfo In FI
                     Dim NF As String = F.Name.Substring(0, F.Name.LastIndexOf("."))
                     If NF.ToUpper.StartsWith("SCHEMAS.PUCES.") Then
                        NF = NF.Substring(14)
                        If NF.ToUpper = Nom.ToUpper Then
                           Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Schemas.Puces." & Nom, "")
                           Path &= ".xml"
                           Dim s As MySchemaPuces = OpenPath(Path, Nom)
                           If s IsNot Nothing Then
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
      ''' <summary>
      ''' The last four characters of each resource name are taken as the .xml extension, and the
      ''' remainder must equal SELRAZO.UTILITIES.SCHEMAS.PUCES. plus Nom, compared in upper case.
      ''' </summary>
      Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
         Dim AsmInterne As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
         Dim ResNames() As String = AsmInterne.GetManifestResourceNames()
         For Each str As String In ResNames
            Dim NameLight As String = str.Remove(str.Length - 4, 4)
            If ((NameLight.ToUpper = "SELRAZO.UTILITIES.SCHEMAS.PUCES." & Nom.ToUpper) And (str.ToUpper.EndsWith(".XML"))) Then
               Return True
            End If
         Next
         Return False
      End Function
      ''' <summary>
      ''' Uses the same match as IsAssembly but returns the exact resource name needed by
      ''' GetManifestResourceStream, or the empty string when nothing matches.
      ''' </summary>
      Public Shared Function GetAssemblyName(ByVal Nom As String) As String
         Dim AsmInterne As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
         Dim ResNames() As String = AsmInterne.GetManifestResourceNames()
         For Each str As String In ResNames
            Dim NameLight As String = str.Remove(str.Length - 4, 4)
            If ((NameLight.ToUpper = "SELRAZO.UTILITIES.SCHEMAS.PUCES." & Nom.ToUpper) And (str.ToUpper.EndsWith(".XML"))) Then
               Return str
            End If
         Next
         Return ""
      End Function
      ''' <summary>
      ''' The cache is built once and reused unless Reinit is True. Built-in names come first, and
      ''' user names are added only if not already present (Contains is case-sensitive). All names
      ''' are sorted before the previews are drawn, so each bitmap shares its name's index.
      ''' </summary>
      Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
         If Reinit Or (Liste Is Nothing) Then
            Liste = New ArrayList
            Dim Prefixe As String = "Schemas.Puces"

            Dim AsmInterne As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim ResNames() As String = AsmInterne.GetManifestResourceNames()
            For Each str As String In ResNames
               If (str.ToUpper.StartsWith("SELRAZO.UTILITIES." & Prefixe.ToUpper & ".") And str.ToUpper.EndsWith(".XML")) Then
                  Dim StName As String = str.Remove(str.Length - 4, 4)
                  ' Strips "SELRAZO.Utilities." plus "Schemas.Puces" plus the dot, 32 characters,
                  ' e.g. "SELRAZO.Utilities.Schemas.Puces.Defaut.xml" gives "Defaut".
                  StName = StName.Remove(0, "SELRAZO.UTILITIES.".Length + Prefixe.Length + 1)
                  Liste.Add(StName)
               End If
            Next
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
               If System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                  Dim DI As New System.IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                  Dim FI() As System.IO.FileInfo = DI.GetFiles("*.xml")
                  If FI.Length > 0 Then
                     For Each F As System.IO.FileInfo In FI
                        Dim Ext As String = F.Extension.ToUpper
                        ' Substring(14, ...) keeps the part between the SCHEMAS.PUCES. prefix and
                        ' the last dot.
                        If (Ext = ".XML") AndAlso F.Name.ToUpper.StartsWith("SCHEMAS.PUCES.") AndAlso Not Liste.Contains(F.Name.Substring(14, F.Name.LastIndexOf(".") - 14)) Then
                           Liste.Add(F.Name.Substring(14, F.Name.LastIndexOf(".") - 14))
                        End If
                     Next
                  End If
               End If
            End If
            Liste.Sort()

            ImageListeImages = New ArrayList()
            ImageListeImages.Clear()
            For j As Integer = 0 To Liste.Count - 1
               ' Each preview is a 120x24 bitmap; sets that fail to open or are empty stay blank.
               Dim b As Bitmap = New Bitmap(120, 24)
               Dim g As Graphics = Graphics.FromImage(b)
               Dim M As MySchemaPuces = Open(CStr(Liste.Item(j)))
               Dim p As Integer = 0
               If M Is Nothing OrElse M.Count = 0 Then
                  ' Nothing to draw: the preview stays blank.
               ElseIf (M.Count < 48) Then
                  ' The width per puce is 120 divided by the count, rounded up, and at most the
                  ' first six puces are drawn. For example 4 puces give 30-pixel cells at 0, 30,
                  ' 60 and 90, while 10 puces give 12-pixel cells and only six are drawn, ending
                  ' at x 72.
                  Dim inc As Integer = CInt(Math.Ceiling(120 / M.Count))
                  For i As Integer = 0 To Math.Min(M.Count - 1, 5)
                     Dim Op As MyPuce = M.Items(i)
                     Op.DrawPuce(g, New Rectangle(p, 0, inc, 24))
                     p += inc
                  Next
               Else
                  ' Sets of 48 or more puces show only their first puce across the whole strip.
                  Dim Op As MyPuce = M.Items(0)
                  Op.DrawPuce(g, New Rectangle(0, 0, 120, 24))
               End If
               g.Dispose()
               ImageListeImages.Add(b)
            Next
         End If
         Return Liste
      End Function
#End Region

#Region "Méthodes Overrides"
      ''' <summary>
      ''' Built with False so no built-in Defaut content is loaded first; Nom is copied and each
      ''' puce is cloned into the new set.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
         Dim S As New MySchemaPuces(False)
         S.Nom = Nom
         For Each Puc As MyPuce In Me.List
            S.Add(CType(Puc.Clone(), MyPuce))
         Next
         Return S
      End Function
#End Region

   End Class

End Namespace
