' Describes, stores and draws a bullet marker. A marker is a shape from TypeDePuce (or, when
' IsSymbol is set, a symbol), a size rectangle, and a fill-and-border background held in mBack.
' Named bullets come from XML resources embedded in the assembly and from "Puce.<name>.xml" files
' in the COULEURS library folder. GetListe gathers them into four shared lists that run in
' parallel: the sorted names, an embedded flag, the loaded objects and 48x48 preview images. Open
' reads that cache first and falls back to the resource or the file; SaveXML and Delete change the
' files and then rebuild the cache. An instance can also be written as XML, as MSH layer syntax or
' as a fixed binary record. Draw moves the Graphics origin to a point and then picks a drawing
' routine by type.
Option Explicit On
Imports System
Imports System.IO
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config
Imports SELRAZO.Config.Formats.MSH
Imports SELRAZO.Utilities.Formats
Imports System.Xml
Imports System.Xml.XPath

Namespace Dessin
#Region "puce"
    ''' <summary>
    ''' dessine les différentes puces possibles
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Partial Public Class MyPuce
        Implements ICloneable
        Implements Runtime.Serialization.ISerializable
        Implements IClipBoardable


        ''' <summary>
        ''' enumère les différentes puces graphiques
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TypeDePuce
            ''' <summary>
            ''' Members without an explicit value are numbered from 0 in declaration order, from
            ''' Carre = 0 to Verglas = 50. WriteBytes stores the number as one byte and GetFromBytes
            ''' reads it back, so inserting or reordering members changes how saved binary data
            ''' decodes. XML and MSH output use the member name instead.
            ''' </summary>
            Carre
            Etoile
            Disque
            Triangle
            Diamant
            Plus
            Moins
            Croix
            TriangleInverse
            Camping
            Eglise
            Hopital
            Aeroport
            Port
            Travaux1
            Chantier1
            Chantier2
            Courrier1
            Courrier2
            Electricite
            Radioactivite
            Information
            Maison
            Pharmacie
            Video1
            Video2
            Averses
            AversesNeige
            BellesEclaircies
            Brouillard
            BrouillardGivrant
            Bruines
            Couvert
            Neige
            NeigeFaible
            Orages
            OragesIsoles
            Pluies
            Soleil
            SoleilVoile
            TresNuageux
            Variable
            VentEst
            VentNord
            VentNordEst
            VentNordOuest
            VentOuest
            VentSud
            VentSudEst
            VentSudOuest
            Verglas
            ''' <summary>
            ''' DrawPuce has no Case for Aucune, so a non-symbol puce of this type draws nothing.
            ''' </summary>
            Aucune = 99
        End Enum


        ''' <summary>
        ''' le Nom attribué à la puce
        ''' </summary>
        ''' <remarks></remarks>
        Public Nom As String
        ''' <summary>
        ''' Défini le type de puce
        ''' </summary>
        ''' <remarks></remarks>
        Public Puce As TypeDePuce
        ''' <summary>
        ''' SetProcOptions builds this rectangle centred on the origin, so Draw, which translates to
        ''' the target point, centres the shape on that point. XML keeps only its size, while the
        ''' binary record keeps X, Y, width and height as 16-bit integers.
        ''' </summary>
        Public Bounds As RectangleF
        ''' <summary>
        ''' Cette valeur est vraie quand la puce est un symbole
        ''' </summary>
        ''' <remarks></remarks>
        Public IsSymbol As Boolean

#Region "definition pour affichage log console"
        ''' <summary>
        ''' déclanche l'information du log
        ''' </summary>
        ''' <param name="Info">le texte à afficher</param>
        ''' <remarks></remarks>
        Protected Sub onInfoLog(ByVal Info As String)
            ' If no handler is attached to InfoLog, RaiseEvent does nothing, so logging is
            ' optional for callers.
            RaiseEvent InfoLog(Info)
        End Sub
        ''' <summary>
        ''' Exceptions utilisées à l'intérieur de cette classe
        ''' </summary>
        ''' <remarks></remarks>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                ' Builds a two-line message in which each line starts with ERREUR and a tab. The
                ' first line names the option and says processing stops; the second carries the
                ' given text.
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
                ' Same two-line layout as the error form, but with ATTENTION and the statement
                ' that processing continues.
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
#End Region

        ''' <summary>
        ''' propriétés de la puce prévue par defaut
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Delegates to the Boolean constructor with False, the same form that OpenPath and the
            ' stream Open use.
            MyClass.New(False)
        End Sub

        ''' <summary>
        ''' Copies everything except Nom. The background and symbol come through their Clone calls
        ''' instead of shared references. When T has no symbol, the current mSymbol is left as it
        ''' was.
        ''' </summary>
        Public Sub GetProprietesFromOpen(ByVal T As MyPuce)
            Bounds = T.Bounds
            mBack = T.mBack.Clone()
            Puce = T.Puce
            IsSymbol = T.IsSymbol
            If T.mSymbol IsNot Nothing Then mSymbol = T.mSymbol.Clone()
        End Sub
        ''' <summary>
        ''' With a name set, the result is True only when that name is listed and the stored puce
        ''' equals this one under Egale. With an empty name, the cache is searched for an equal puce
        ''' and its name is adopted into Nom as a side effect. For example, an unnamed 10x10 red
        ''' Disque that matches the cached "Rouge" becomes named "Rouge" and returns True.
        ''' </summary>
        Public Function IsNamedPuce() As Boolean
            Dim Egale As Boolean = False
            If Nom <> "" Then
                If NomExist(Nom) Then
                    Dim P As MyPuce = Open(Nom)
                    If P.Egale(Me) Then
                        Egale = True
                    End If
                End If
            Else
                Nom = GetName(Me)
                If Nom <> "" Then Egale = True
            End If
            Return Egale
        End Function
        ''' <summary>
        ''' Linear scan of the cached objects, in sorted-name order; the first equal one wins and ""
        ''' means no match. ListeObjet must already have been filled by GetListe.
        ''' </summary>
        Public Shared Function GetName(ByVal B As MyPuce) As String
            For I As Integer = 0 To ListeObjet.Count - 1
                If B.Egale(ListeObjet(I)) Then Return CType(ListeObjet(I), MyPuce).Nom
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Nom is ignored. Type, background, the whole Bounds rectangle (position and size) and
        ''' IsSymbol must all match. Symbol files are compared only when both sides hold a symbol
        ''' object; if either is Nothing, the file check is skipped.
        ''' </summary>
        Public Function Egale(ByVal B As MyPuce) As Boolean
            If Puce <> B.Puce Then Return False
            If Not mBack.Egale(B.mBack) Then Return False
            If Not Bounds.Equals(B.Bounds) Then Return False
            If IsSymbol <> B.IsSymbol Then Return False
            If IsSymbol Then
                If Not mSymbol Is Nothing And Not B.mSymbol Is Nothing Then
                    If mSymbol.Fichier <> B.mSymbol.Fichier Then Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' With Root "" the path is "/Puce", the document element written by GetXML. Each match is
        ''' applied to this same instance in turn, so with several matches the later ones overwrite
        ''' earlier values.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
            Me.Nom = Nom
            Dim Iter As XPathNodeIterator
            Dim Nav As XPathNavigator = xPathDoc.CreateNavigator()
            Iter = Nav.Select(Root & "/Puce")
            While Iter.MoveNext()
                SetXML(Iter)
            End While
        End Sub
        ''' <summary>
        ''' Renvoie le code Syntaxe COUCHE MSH
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSyntaxeCOUCHEMSH() As String
            ' A shape puce 12 wide and 8 high of type Carre gives "  Points Largeur = 12 Hauteur =
            ' 8 Puce = Carre " followed by the BORD syntax from mBack and " ;". The symbol branch
            ' applies only when IsSymbol is set and a symbol object is present; it replaces the
            ' type and border with the symbol's library-dot-name.
            Dim S As String = ""
            S &= "  Points"
            S &= " Largeur = " & Bounds.Width.ToString
            S &= " Hauteur = " & Bounds.Height.ToString
            If IsSymbol And Not Me.mSymbol Is Nothing Then
                If mSymbol.Fichier <> "" Then
                    ' The Symbole clause is added only when the symbol's file resolves to a
                    ' non-empty path.
                    Dim NF As String = Config.Fonctions.RenvoiFichier(Me.mSymbol.Fichier)
                    If NF <> "" Then S &= " Symbole = '" & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(NF) & "' ;"
                End If
            Else
                S &= " Puce = " & Puce.ToString
                S &= " " & mBack.GetSyntaxeCOUCHEMSH("BORD") & " ;"
            End If
            Return S
        End Function
        ''' <summary>
        ''' Same copy as GetProprietesFromOpen, plus Nom. GetProprietesFrom and SetProprietes use
        ''' this to take on another puce's full state.
        ''' </summary>
        Public Sub GetProprietesFromPuce(ByVal P As MyPuce)
            Nom = P.Nom
            Puce = P.Puce
            mBack = P.mBack.Clone
            IsSymbol = P.IsSymbol
            If P.mSymbol IsNot Nothing Then mSymbol = P.mSymbol.Clone
            Bounds = P.Bounds
        End Sub
        ''' <summary>
        ''' Pasting accepts three kinds of clipboard object. A whole puce replaces everything. A
        ''' background replaces mBack. A border replaces only mBack.Bord. Any other type is ignored.
        ''' </summary>
        Friend Sub GetProprietesFrom(ByVal Ob As IClipBoardable) Implements IClipBoardable.GetProprietesFrom
            If TypeOf Ob Is MyPuce Then
                Dim P As MyPuce = Ob
                GetProprietesFromPuce(P)
            ElseIf TypeOf Ob Is MyPathBackground Then
                Me.mBack = CType(Ob, MyPathBackground).Clone()
            ElseIf TypeOf Ob Is MyBordReseau Then
                Me.mBack.Bord = CType(Ob, MyBordReseau).Clone()
            End If
        End Sub
        ''' <summary>
        ''' Looser than Egale(MyPuce): only the type and background are compared, so size, position
        ''' and symbol differences still count as equal. Non-puce objects are never equal.
        ''' </summary>
        Friend Function Egale(ByVal Ob As IClipBoardable) As Boolean Implements IClipBoardable.Egale
            If TypeOf Ob Is MyPuce Then
                Dim P As MyPuce = Ob
                If P.Puce <> Me.Puce Then Return False
                If Not P.mBack.Egale(Me.mBack) Then Return False
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Retourne la syntaxe XML de la puce
        ''' </summary>
        ''' <param name="IsHeader">True si on ecrit l'entete du fichier</param>
        ''' <remarks></remarks>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            ' niveau is the indentation depth in tabs. Header mode adds the XML declaration and
            ' always writes the full element, which is how SaveXML writes files. Otherwise a puce
            ' that IsNamedPuce recognises is written as a short reference by name. That check may
            ' fill Nom as a side effect.
            Dim s As New System.Text.StringBuilder
            Dim nv As String = ""
            For I As Integer = 1 To niveau
                nv &= vbTab
            Next
            Dim nv2 As String = nv & vbTab
            If IsHeader Then
                s.Append("<?xml version='1.0' encoding='UTF-8'?>")
                s.Append(vbCrLf)
                s.Append(vbCrLf)
            End If
            ' The early return happens only when IsHeader is False, so no header text is lost by
            ' returning here.
            If Not IsHeader And IsNamedPuce() Then Return GetXMLNamed(niveau)
            MyXML.SetBaliseOuvre(s, niveau, "Puce")
            MyXML.SetBalise(s, niveau + 1, "Puce", Puce.ToString)
            ' Only the size is written, so the rectangle's position does not round-trip through
            ' XML.
            MyXML.SetBalise(s, niveau + 1, "Bounds", MyXML.GetXMLSizeF(Bounds.Size))
            s.Append(mBack.GetXML(False, niveau + 1))
            MyXML.SetBalise(s, niveau + 1, "IsSymbol", IsSymbol.ToString)
            If IsSymbol AndAlso Me.mSymbol IsNot Nothing Then
                ' The symbol is stored as the library-dot-name derived from its file path, not as
                ' the path itself.
                MyXML.SetBalise(s, niveau + 1, "Symbole", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.mSymbol.Fichier))
            Else
                ' An empty Symbole element keeps the same element list whether or not a symbol is
                ' used, or loaded.
                s.Append(nv2 & "<Symbole />" & vbCrLf)
            End If
            MyXML.SetBaliseFerme(s, niveau, "Puce")
            Return s.ToString
        End Function
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim s As String = ""
            Dim nv As String = ""
            For I As Integer = 1 To niveau
                nv &= vbTab
            Next
            ' For niveau 1 and Nom "Rouge" this gives a tab, then <Puce Nom="Rouge"/>, then a line
            ' break.
            s &= nv & "<Puce" & " Nom=" & Chr(34) & Nom & Chr(34) & "/>" & vbCrLf
            Return s
        End Function
        ''' <summary>
        ''' The path is resolved from "COULEURS.Puce.&lt;Nom&gt;" plus ".xml", and FileMode.Create
        ''' overwrites any existing file. Nom is set only after writing. GetListe(True) then
        ''' rebuilds every shared list so the new name appears in NomExist, Open and the previews.
        ''' </summary>
        Public Sub SaveXML(ByVal Nom As String)
            Dim FileN As String
            FileN = Config.Fonctions.RenvoiFichier("COULEURS.Puce." & Nom, "")
            FileN &= "." & "xml"
            Dim FS As New System.IO.FileStream(FileN, IO.FileMode.Create)
            Dim SW As New StreamWriter(FS)
            SW.Write(GetXML(True, 0))
            SW.Close()
            FS.Close()
            Me.Nom = Nom
            GetListe(True)
        End Sub
        ''' <summary>
        ''' DtdProcessing.Ignore skips any DOCTYPE, and a Nothing resolver means no external
        ''' resource is fetched while reading. Every XML load in this class goes through this
        ''' reader.
        ''' </summary>
        Private Shared Function CreeLecteurXML(ByVal S As IO.Stream) As XmlReader
            Dim Parametres As New XmlReaderSettings
            Parametres.DtdProcessing = DtdProcessing.Ignore
            Parametres.XmlResolver = Nothing
            Return XmlReader.Create(S, Parametres)
        End Function
        ''' <summary>
        ''' Returns Nothing when the file is absent or when SetXML throws, and closes the stream on
        ''' both paths. Only errors from SetXML are caught, because the XML is parsed when the
        ''' XPathDocument is constructed, before the Try.
        ''' </summary>
        Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyPuce
            Dim Pu As New MyPuce(False)
            If File.Exists(Path) Then
                Dim FS As New System.IO.FileStream(Path, System.IO.FileMode.Open)
                Dim XDOC As New System.Xml.XPath.XPathDocument(CreeLecteurXML(FS))
                Try
                    Pu.SetXML(XDOC, "", Nom)
                Catch ex As Exception
                    FS.Close()
                    Return Nothing
                End Try
                FS.Close()

                Return Pu
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Any exception from GetFromBytes, for example an array too short for the record, turns
        ''' into Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyPuce
            Dim P As New MyPuce
            Try
                P.GetFromBytes(B, Index)
            Catch ex As Exception
                Return Nothing
            End Try
            Return P
        End Function
        ''' <summary>
        ''' Lookup is case-insensitive. A cache hit returns the shared cached instance itself, so
        ''' changing it changes what every later Open of that name returns. On a miss, the embedded
        ''' flag chooses between the resource and the user file, and the loaded puce's Nom is set to
        ''' the caller's spelling.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String) As MyPuce
            If ListeObjet IsNot Nothing Then
                For I As Integer = 0 To ListeObjet.Count - 1
                    If CType(ListeObjet(I), MyPuce).Nom.ToUpper = Nom.ToUpper Then
                        Return CType(ListeObjet(I), MyPuce)
                    End If
                Next
            End If
            If IsAssemblyListe(Nom) Then 'c'est un fichier de l'assembly
                Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                Dim P As MyPuce = Open(ass.GetManifestResourceStream(GetAssemblyName(Nom)), Nom)
                P.Nom = Nom
                Return P
            Else 'c'est un fichier utilisateur
                Dim FileN As String
                FileN = Config.Fonctions.RenvoiFichier("COULEURS.Puce." & Nom, "")
                FileN &= "." & "xml"
                Dim P As MyPuce = OpenPath(FileN, Nom)
                If P IsNot Nothing Then
                    P.Nom = Nom
                    Return P
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Reads a full Puce document from the stream and returns Nothing if SetXML throws. The
        ''' stream is not closed here.
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MyPuce
            Dim XDOC = New XPathDocument(CreeLecteurXML(IOStream))
            Dim Pu As New MyPuce(False)
            Try
                Pu.SetXML(XDOC, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try
            Return Pu
        End Function
        ''' <summary>
        ''' Case-insensitive membership test over embedded and user names. The first call builds the
        ''' cache through GetListe.
        ''' </summary>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean
            Dim L As ArrayList = GetListe(False)
            For I As Integer = 0 To L.Count - 1
                If Nom.ToUpper = CStr(L(I)).ToUpper Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Embedded puces are never deleted. A user file is removed only when IsUserFile confirms
        ''' it exists and loads. The cache is then rebuilt so the name disappears from the lists.
        ''' </summary>
        Public Shared Function Delete(ByVal Nom As String) As Boolean
            If IsAssembly(Nom) Then Return False
            If IsUserFile(Nom) Then
                Dim FileN As String
                FileN = Config.Fonctions.RenvoiFichier("COULEURS.Puce." & Nom, "")
                FileN &= "." & "xml"
                System.IO.File.Delete(FileN)
                MyPuce.GetListe(True)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Requires a COULEURS library entry and an existing folder for it. A match means a
        ''' "Puce.&lt;name&gt;.xml" file whose name part equals Nom, compared case-insensitively,
        ''' and which OpenPath can load; a file that fails to load counts as absent.
        ''' </summary>
        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim Di As New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim FiInf() As IO.FileInfo
                    FiInf = Di.GetFiles("*.xml")
                    If FiInf.Length > 0 Then
                        For Each Fi As IO.FileInfo In FiInf
                            ' Cutting at the last dot removes the extension, so "Puce.Rouge.xml"
                            ' becomes "Puce.Rouge"; Substring(5) then leaves "Rouge".
                            Dim N As String = Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))
                            If N.ToUpper.StartsWith("PUCE.") Then 'c'est un fichier puce,on test le nom
                                N = N.Substring(5)
                                If N.ToUpper = Nom.ToUpper Then 'ok on charge ce fichier user
                                    Dim FileN As String
                                    FileN = Config.Fonctions.RenvoiFichier("COULEURS.Puce." & Nom, "")
                                    FileN &= "." & "xml"
                                    Dim P As MyPuce = MyPuce.OpenPath(FileN, Nom)
                                    If P IsNot Nothing Then Return True
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Searches the manifest directly rather than the cache, so it works before GetListe has
        ''' run. A resource such as "SELRAZO.Utilities.Puce.Fleche.xml" matches Nom "fleche",
        ''' because both sides are upper-cased and the four-character ".xml" suffix is dropped
        ''' before comparing.
        ''' </summary>
        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
            Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim RN As String() = ass.GetManifestResourceNames
            For Each item As String In RN
                Dim R As String = item.Remove(item.Length - 4, 4)
                If (R.ToUpper = "SELRAZO.UTILITIES.PUCE." & Nom.ToUpper) And item.ToUpper.EndsWith(".XML") Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Finds the name's index in Liste and returns the flag at the same index in ListeAssembly.
        ''' This relies on GetListe filling both lists in the same sorted order.
        ''' </summary>
        Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
            Dim L As ArrayList = GetListe(False)
            For I As Integer = 0 To L.Count - 1
                If Nom.ToUpper = CStr(L(I)).ToUpper Then Return ListeAssembly(I)
            Next
            Return False
        End Function
        ''' <summary>
        ''' Rebuilds the manifest resource name from the list's own spelling, so "fleche" gives
        ''' "SELRAZO.Utilities.Puce.Fleche.xml" when the list holds "Fleche". Returns "" for
        ''' user-only or unknown names.
        ''' </summary>
        Public Shared Function GetAssemblyName(ByVal Nom As String) As String
            Dim L As ArrayList = GetListe(False)
            For I As Integer = 0 To L.Count - 1
                If ListeAssembly(I) Then 'Renvoie le nom du fichier de l'assembly
                    If Nom.ToUpper = CStr(L(I)).ToUpper Then Return "SELRAZO.Utilities.Puce." & CStr(L(I)) & ".xml"
                End If
            Next
            Return ""
        End Function
        Private Shared ListeAssembly As MyBooleanArray
        Public Shared Liste As ArrayList
        Private Shared ListeObjet As ArrayList
        Public Shared ImageListeImages As ArrayList
        ''' <summary>
        ''' Rebuilds only when Reinit is True or on first use; otherwise it returns the existing
        ''' list. The returned list is the shared Liste itself, not a copy.
        ''' </summary>
        Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
            If Reinit Or Liste Is Nothing Then
                Liste = New ArrayList
                'on charge les puces internes
                Dim Libs As String = "Puce"
                Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                Dim RN() As String = ass.GetManifestResourceNames
                For Each ress As String In RN
                    ' Embedded candidates are the manifest resources whose names start with the
                    ' Puce prefix and end in .XML, compared case-insensitively.
                    If (ress.ToUpper.StartsWith("SELRAZO.UTILITIES." & Libs.ToUpper & ".") And ress.ToUpper.EndsWith(".XML")) Then
                        Dim T As String = ress.Remove(ress.Length - 4, 4)
                        T = T.Remove(0, 14 + Libs.Length + 1)
                        Liste.Add(T)
                    End If
                Next
                ' User files are added only when the COULEURS library and its folder exist. A file
                ' whose name also exists as an embedded resource is skipped, so the embedded one
                ' wins. "Puce.Bleu.xml" has its last dot at index 9, so Substring(5, 4) yields
                ' "Bleu".
                If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                    If IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                        Dim D As New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                        Dim Fichiers() As IO.FileInfo
                        Fichiers = D.GetFiles("*.xml")
                        If Fichiers.Length > 0 Then
                            For Each Fi As IO.FileInfo In Fichiers
                                Dim ext As String = Fi.Extension.ToUpper
                                If ext = ".XML" Then 'c'est un fichier paramètre
                                    If Fi.Name.ToUpper.StartsWith("PUCE.") Then 'c'est un fichier puce
                                        If Not IsAssembly(Fi.Name.Substring(5, Fi.Name.LastIndexOf(".") - 5)) Then
                                            'le fichier n'existe pas dans l'assembly, on le charge
                                            Liste.Add(Fi.Name.Substring(5, Fi.Name.LastIndexOf(".") - 5))
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' Sorting happens before any flags or objects are built, so every parallel list
                ' follows the sorted order.
                Liste.Sort()
                'on met à jour la liste des puces
                ImageListeImages = New ArrayList
                ListeObjet = New ArrayList
                ListeAssembly = New MyBooleanArray
                ImageListeImages.Clear()
                ' The flags must be complete before the loading loop below, because Open reads
                ' them through IsAssemblyListe. GetListe(False) called from there sees Liste
                ' already set and does not rebuild.
                For I As Integer = 0 To Liste.Count - 1
                    If IsAssembly(CStr(Liste(I))) Then
                        ListeAssembly.Add(True)
                    Else
                        ListeAssembly.Add(False)
                    End If
                Next
                ' Each preview is a 48x48 bitmap with a gray outline, with the puce drawn at (24,
                ' 24). Because Draw translates to that point, a puce with centred Bounds sits in
                ' the middle. Only the Graphics is disposed; the bitmap stays owned by
                ' ImageListeImages.
                For I As Integer = 0 To Liste.Count - 1
                    Dim B As New Bitmap(48, 48)
                    Dim gr As Graphics = Graphics.FromImage(B)
                    gr.DrawRectangle(New Pen(Color.Gray), New Rectangle(0, 0, 48, 48))
                    Dim P As MyPuce = Open(CStr(Liste(I)))
                    ListeObjet.Add(P)
                    P.Draw(gr, 24, 24)

                    gr.Dispose()
                    ImageListeImages.Add(B)
                Next
            End If
            Return Liste
        End Function
        ''' <summary>
        ''' The PUCE procedure runs its steps in a fixed order. It validates NOM and the REPLACE
        ''' rule, optionally loads a base puce from OUVRE, then applies ARRIEREPLAN, BORDURE, PUCE
        ''' and SYMBOLE on top. Finally it saves under the new name and logs the elapsed time.
        ''' Because the base comes first, unspecified options keep the base values.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim Depart As Date = Now
            Dim Fin As Date
            Dim Duree As TimeSpan
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc PUCE, " & Depart.ToLongDateString & " " & Depart.ToLongTimeString)
            onInfoLog("")
            'récupère les options obligatoires
            If Not CType(P("NOM"), MyOption).IsInit Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer une puce")
            End If
            Dim NomI As String = CType(P("NOM"), MyOption).GetString("")
            If NomI = "" Then Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer une puce")
            'vérifie si on doit remplacer ce fichier s'il existe
            If Not CType(P("REPLACE"), MyOption).IsInit Then
                If NomExist(NomI) Then
                    Throw New MyErreurException("La puce " & NomI & " exite déjà. Utilisez l'option REPLACE pour la remplacer.")
                End If
            Else
                If IsAssembly(NomI) Then
                    Throw New MyErreurException("La puce " & NomI & " est une puce interne à Cynorel et ne peut pas être modifiée.")
                End If
            End If
            'ouvre la Puce de base si nécéssaire
            Dim Pu As MyPuce
            ' The jump skips the base-puce step when OUVRE or its NOM argument is absent. An
            ' unknown base name only logs a warning and processing continues from the current
            ' values.
            If Not CType(P("OUVRE"), MyOption).IsInit Then GoTo Lb
            If Not CType(P("OUVRE").Args("NOM"), MyOption).IsInit Then GoTo Lb
            If NomExist(CType(P("OUVRE").Args("NOM"), MyOption).GetString("")) Then
                Pu = Open(CType(P("OUVRE").Args("NOM"), MyOption).GetString(""))
                If Not Pu Is Nothing Then GetProprietesFrom(Pu)
            Else
                onInfoLog("ATTENTION:" & vbTab & "La puce prédéfinie " & CType(P("OUVRE").Args("NOM"), MyOption).GetString("") & " n'existe pas.")
            End If
Lb:         'CONSTRUCTION DES ELEMENTS
            mBack.Back = MyBackPathInterieur.GetBackFromOption(P("ARRIEREPLAN"), "", mBack.Back)
            mBack.Bord = MyBordReseau.GetBordFromOption(P("BORDURE"), "", mBack.Bord)

            ' The current width and height, possibly from the base puce, are the defaults when X
            ' or Y is not given.
            Dim W As Integer = CType(P("PUCE").Args("X"), MyOption).GetInteger(Bounds.Width)
            Dim H As Integer = CType(P("PUCE").Args("Y"), MyOption).GetInteger(Bounds.Height)
            ' An unparsable TYPE leaves Puce unchanged, because the exception is swallowed.
            ' Enum.Parse also accepts numeric text.
            Try
                Puce = System.Enum.Parse(GetType(TypeDePuce), CType(P("PUCE").Args("TYPE"), MyOption).GetString(Puce.ToString))
            Catch ex As Exception
            End Try
            ' W and H are centred on the origin. The halves are Doubles converted to Integer with
            ' round-half-to-even, so W = 5 and H = 3 give X = -2 (from -2.5) and Y = -2 (from
            ' -1.5), i.e. (-2, -2, 5, 3).
            Bounds = New Rectangle(-W / 2, -H / 2, W, H)

            ' IsSymbol is set only when the symbol loads. Otherwise it keeps its previous value,
            ' which may come from the base puce.
            If CType(P("SYMBOLE"), MyOption).IsInit Then
                If CType(P("SYMBOLE").Args("NOM"), MyOption).IsInit Then
                    mSymbol = Symboles.MySymbole.Open(CType(P("SYMBOLE").Args("NOM"), MyOption).GetString(""), False)
                    If mSymbol IsNot Nothing Then IsSymbol = True
                End If
            End If
            ' SaveXML also rebuilds the shared lists, so the new puce is listed before the
            ' completion note is logged.
            SaveXML(NomI)
            onInfoLog("NOTE:" & vbTab & "La puce " & NomI & " est créée.")

            Fin = Date.Now
            Duree = Fin.Subtract(Depart)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc PUCE, le traitement a pris : " & Fonctions.FormatIntervalTemps(Duree))
            onInfoLog("")
        End Sub

#Region "lecture ecriture binaire"
        ''' <summary>
        ''' The binary record is laid out as four Int16 values (X, Y, width, height) at Index, the
        ''' type byte at +8 and a flag byte at +9 whose bit 0 is IsSymbol. A 100-byte
        ''' background-and-border block starts at +10. When the flag is set, an Int32 length and
        ''' that many symbol bytes follow. The return value is the index just past the record: 110
        ''' with no symbol, or 134 for a 20-byte symbol read from Index 0.
        ''' </summary>
        Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
            Dim I As Integer
            Dim x, y, w, h As Short
            x = BitConverter.ToInt16(B, Index)
            y = BitConverter.ToInt16(B, Index + 2)
            w = BitConverter.ToInt16(B, Index + 4)
            h = BitConverter.ToInt16(B, Index + 6)
            Me.Bounds = New Rectangle(x, y, w, h)
            Puce = B(Index + 8)
            Dim bits As Boolean() = MyConvert.GetBool(B(Index + 9))
            IsSymbol = bits(0)
            Index += 10
            mBack.Back = MyPathBackground.GetBackFromBytes(B, Index)
            mBack.Bord = MyPathBackground.GetBordFromBytes(B, Index)
            ' Both readers start at the same offset, and the block is then skipped as a whole,
            ' matching the fixed 100-byte array that WriteBytes writes.
            Index += 100
            If IsSymbol Then
                Dim Size As Integer = BitConverter.ToInt32(B, Index)
                Index += 4
                ' A length of 0, which WriteBytes writes when IsSymbol is set but no symbol is
                ' loaded, gives an empty array here.
                Dim By(Size - 1) As Byte
                For I = 0 To By.Length - 1
                    By(I) = B(Index + I)
                Next
                Me.mSymbol = Symboles.MySymbole.Open(By)
                Index += Size
            End If
            Return Index
        End Function
        ''' <summary>
        ''' Mirrors GetFromBytes field for field, so the two must change together. The
        ''' Single-to-Short conversions round half to even and raise OverflowException outside
        ''' -32768 to 32767.
        ''' </summary>
        Public Sub WriteBytes(ByVal FW As IO.BinaryWriter)
            FW.Write(BitConverter.GetBytes(CType(Bounds.X, Short)))
            FW.Write(BitConverter.GetBytes(CType(Bounds.Y, Short)))
            FW.Write(BitConverter.GetBytes(CType(Bounds.Width, Short)))
            FW.Write(BitConverter.GetBytes(CType(Bounds.Height, Short)))

            FW.Write(CType(Puce, Byte))
            ' Eight flags are packed into one byte; only index 0 is used, and GetFromBytes reads
            ' it back as bits(0).
            Dim bts(7) As Boolean
            bts(0) = IsSymbol
            FW.Write(MyConvert.BoolToByte(bts))
            ' The background and border each write their own bytes into this one shared 100-byte
            ' block.
            Dim bytes(99) As Byte
            If Not mBack.Back Is Nothing Then
                mBack.Back.SetBytes(bytes)
            Else
                bytes(29) = 0
            End If
            If Not mBack.Bord Is Nothing Then
                mBack.Bord.SetBytes(bytes)
            Else
                bytes(30) = 0
            End If
            FW.Write(bytes)

            ' GetFromBytes reads symbol bytes only when the IsSymbol bit is set, so they are
            ' written under the same bit: a length of 0 when no symbol is loaded.
            If IsSymbol AndAlso Not Me.mSymbol Is Nothing Then 'on suppose que IsSymbol est vrai, on enregistre le symbole
                Dim B As Byte() = mSymbol.GetBytes()
                FW.Write(BitConverter.GetBytes(B.Length))
                FW.Write(B)
            ElseIf IsSymbol Then
                FW.Write(BitConverter.GetBytes(0))
            End If
        End Sub
#End Region


#Region "interface"
        ''' <summary>
        ''' Permet de modifier les propriétés du symbole
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetProprietes() As Boolean
            ' Opens the properties dialog on this puce. On OK it copies the dialog's puce, keeping
            ' a name only when IsNamedPuce confirms the edited puce matches a stored one exactly,
            ' and clears it otherwise. Returns True only when the dialog was accepted.
            Dim F As New Formes.Proprietes.DessinPucesProprietes(Me)
            If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Nom = ""
                If F.mPuce.IsNamedPuce Then
                    Nom = F.mPuce.Nom
                Else
                    F.mPuce.Nom = ""
                End If
                GetProprietesFromPuce(F.mPuce)
                Return True
            End If
            Return False
        End Function
#End Region

#Region "fonctions de dessin"
        ''' <summary>
        ''' Cette fonction dessine la puce à la position x y
        ''' </summary>
        ''' <param name="g"></param>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double)
            ' Nothing is drawn when the target point lies outside the current clip. The
            ' Save/Restore pair undoes both the translation and the clip change that DrawPuce
            ' makes.
            Dim Reg As Drawing.Region = g.Clip
            If Not Reg.IsVisible(CSng(x), CSng(y)) Then Exit Sub
            Dim GS As Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(x, y)
            DrawPuce(g, Bounds)
            g.Restore(GS)
        End Sub
        ''' <summary>
        ''' dessine directement les parties basiques des puces
        ''' </summary>
        ''' <param name="g"></param>
        ''' <param name="R"></param>
        ''' <remarks></remarks>
        Public Sub DrawPuce(ByVal g As Graphics, ByVal R As RectangleF)
            ' Exits when R is outside the current clip, then widens the clip to include R.
            ' DrawPuce does not restore the clip itself; Draw's Restore does, but direct callers
            ' keep the widened clip.
            Dim Reg As Region = g.Clip
            If Not Reg.IsVisible(R, g) Then Exit Sub
            g.SetClip(R, CombineMode.Union)

            If IsSymbol Then
                If Me.mSymbol IsNot Nothing Then
                    mSymbol.Draw(g, R, SmoothingMode.HighQuality)
                End If
            Else
                Select Case Puce
                    Case MyPuce.TypeDePuce.Carre : DrawCarre(g, R)
                    Case MyPuce.TypeDePuce.Disque : DrawDisque(g, R)
                    Case MyPuce.TypeDePuce.Etoile : DrawForme(g, GetEtoile(R))
                    Case MyPuce.TypeDePuce.Triangle : DrawForme(g, GetTriangle(R))
                    ' Uses the same GetPlus path as Plus, but in a frame translated to R's centre
                    ' and rotated -45 degrees, so the plus appears as an X.
                    Case MyPuce.TypeDePuce.Croix
                        Dim GS As Drawing2D.GraphicsState = g.Save
                        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
                        g.RotateTransform(-45)
                        DrawPath(g, GetPlus(R))
                        g.Restore(GS)
                    ' The square is rebuilt around the origin of the translated frame and turned
                    ' 45 degrees. Its corners therefore reach beyond R: a 10x10 R gives a diamond
                    ' about 14.1 units across.
                    Case MyPuce.TypeDePuce.Diamant
                        Dim GS As Drawing2D.GraphicsState = g.Save
                        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
                        g.RotateTransform(45)
                        Dim RB As New RectangleF(-R.Width / 2, -R.Height / 2, R.Width, R.Height)
                        DrawCarre(g, RB)
                        g.Restore(GS)
                    ' Keeps the middle third of R's height: a 12-high R gives a band starting 4
                    ' below the top, 4 high.
                    Case MyPuce.TypeDePuce.Moins
                        Dim RB As New RectangleF(R.Left, R.Top + R.Height * 0.3333333333333333, _
                                                 R.Width, R.Height * 0.3333333333333333)
                        DrawCarre(g, RB)
                    Case MyPuce.TypeDePuce.Plus
                        Dim GS As Drawing2D.GraphicsState = g.Save
                        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
                        DrawPath(g, GetPlus(R))
                        g.Restore(GS)
                    Case MyPuce.TypeDePuce.TriangleInverse : DrawForme(g, GetTriangleInverse(R))
                    Case MyPuce.TypeDePuce.Camping : DrawCamping(g, R)
                    Case MyPuce.TypeDePuce.Eglise : DrawEglise(g, R)
                    Case MyPuce.TypeDePuce.Hopital : DrawHopital(g, R)
                    Case MyPuce.TypeDePuce.Aeroport : DrawAeroport(g, R)
                    ' Port has no drawing code, so it renders nothing.
                    Case MyPuce.TypeDePuce.Port
                    Case MyPuce.TypeDePuce.Travaux1, _
                        MyPuce.TypeDePuce.Chantier1, _
                        MyPuce.TypeDePuce.Chantier2, _
                        MyPuce.TypeDePuce.Courrier1, _
                        MyPuce.TypeDePuce.Courrier2, _
                        MyPuce.TypeDePuce.Electricite, _
                        MyPuce.TypeDePuce.Radioactivite, _
                        MyPuce.TypeDePuce.Information, _
                        MyPuce.TypeDePuce.Maison, _
                        MyPuce.TypeDePuce.Pharmacie, _
                        MyPuce.TypeDePuce.Video1, _
                        MyPuce.TypeDePuce.Video2
                        ' The resource "SELRAZO.Utilities.<Name>.ico" must exist for each of these
                        ' names.
                        DrawIcon(g, R, Puce.ToString)
                    Case MyPuce.TypeDePuce.Averses, _
                        MyPuce.TypeDePuce.AversesNeige, _
                        MyPuce.TypeDePuce.BellesEclaircies, _
                        MyPuce.TypeDePuce.Brouillard, _
                        MyPuce.TypeDePuce.BrouillardGivrant, _
                        MyPuce.TypeDePuce.Bruines, _
                        MyPuce.TypeDePuce.Couvert, _
                        MyPuce.TypeDePuce.Neige, _
                        MyPuce.TypeDePuce.NeigeFaible, _
                        MyPuce.TypeDePuce.Orages, _
                        MyPuce.TypeDePuce.OragesIsoles, _
                        MyPuce.TypeDePuce.Pluies, _
                        MyPuce.TypeDePuce.Soleil, _
                        MyPuce.TypeDePuce.SoleilVoile, _
                        MyPuce.TypeDePuce.TresNuageux, _
                        MyPuce.TypeDePuce.Variable, _
                        MyPuce.TypeDePuce.VentEst, _
                        MyPuce.TypeDePuce.VentNord, _
                        MyPuce.TypeDePuce.VentNordEst, _
                        MyPuce.TypeDePuce.VentNordOuest, _
                        MyPuce.TypeDePuce.VentOuest, _
                        MyPuce.TypeDePuce.VentSud, _
                        MyPuce.TypeDePuce.VentSudEst, _
                        MyPuce.TypeDePuce.VentSudOuest, _
                        MyPuce.TypeDePuce.Verglas
                        ' The resource "SELRAZO.Utilities.<Name>.jpg" must exist for each name;
                        ' white pixels are made transparent.
                        DrawBMP(g, R, Puce.ToString & ".jpg", True, Color.White)
                End Select
            End If
        End Sub
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean)
        End Sub
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)

        End Sub

        ''' <summary>
        ''' The Icon(Icon, width, height) constructor picks the icon image closest to the requested
        ''' size. A missing resource yields a Nothing stream, and the Icon constructor then throws.
        ''' Both icons are disposed after drawing.
        ''' </summary>
        Public Overloads Sub DrawIcon(ByVal g As Graphics, ByVal R As RectangleF, ByVal NomRessource As String)
            Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim IconeR As New Drawing.Icon(ass.GetManifestResourceStream("SELRAZO.Utilities." & NomRessource & ".ico"))
            Dim IconeN As New Drawing.Icon(IconeR, R.Width, R.Height)

            If g.IsVisible(R) Then g.DrawIcon(IconeN, Drawing.Rectangle.Round(R))

            IconeN.Dispose()
            IconeR.Dispose()
        End Sub
        Public Overloads Sub DrawBMP(ByVal g As Graphics, ByVal R As RectangleF, _
                   ByVal NomRessource As String, _
                   ByVal IsTransparent As Boolean, ByVal TransColor As Color)
            'sous dossier "SELRAZO.Utilities."
            Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            ' The resource is loaded, TransColor is made transparent when asked, and the image is
            ' scaled to R. It is drawn through a colour matrix whose alpha entry is Opacite / 100,
            ' so Opacite 100 keeps alpha and 50 halves it. This reads mBack.Back, so a background
            ' must be set.
            Dim BMP As New Bitmap(ass.GetManifestResourceStream("SELRAZO.Utilities." & NomRessource))
            If IsTransparent Then BMP.MakeTransparent(TransColor)
            Dim BMPs As New Bitmap(BMP, R.Width, R.Height)
            Dim ImgAttribut As New Imaging.ImageAttributes
            Dim CM As New Imaging.ColorMatrix
            Dim Matrice As Single(,) = New Single(,) _
                         {{1, 0, 0, 0, 0}, _
                          {0, 1, 0, 0, 0}, _
                          {0, 0, 1, 0, 0}, _
                          {0, 0, 0, mBack.Back.Opacite / 100, 0}, _
                          {0, 0, 0, 0, 1}}
            For Li As Short = 0 To 4
                For Co As Short = 0 To 4
                    CM(Li, Co) = Matrice(Li, Co)
                Next
            Next
            ImgAttribut.SetColorMatrix(CM)

            If g.IsVisible(R) Then
                g.DrawImage(BMPs, Drawing.Rectangle.Round(R), 0, 0, BMPs.Width, BMPs.Height, GraphicsUnit.Pixel, ImgAttribut)
            End If
            ImgAttribut.Dispose()
            BMPs.Dispose()
            BMP.Dispose()
        End Sub

        ''' <summary>
        ''' Fill is drawn before the border on the same path, so the border lies on top of the fill.
        ''' </summary>
        Private Sub DrawCarre(ByVal g As Graphics, ByVal R As rectangle)
            Dim P As New GraphicsPath
            P.AddRectangle(R)
            mBack.Back.Draw(g, P)
            mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' The IsPlein variants work on a clone of mBack, so forcing the fill on or off does not
        ''' alter the puce's own background.
        ''' </summary>
        Private Sub DrawCarre(ByVal g As Graphics, ByVal R As Rectangle, ByVal IsPlein As Boolean)
            Dim NMB As MyPathBackground = mBack.Clone
            NMB.Back.IsBack = IsPlein
            Dim P As New GraphicsPath
            P.AddRectangle(R)
            NMB.Back.Draw(g, P)
            NMB.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        Private Sub DrawCarre(ByVal g As Graphics, ByVal R As RectangleF)
            Dim P As New GraphicsPath
            P.AddRectangle(R)
            mBack.Back.Draw(g, P)
            mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' The background and border each provide their own disc drawing; fill comes first, then
        ''' the outline.
        ''' </summary>
        Private Sub DrawDisque(ByVal g As Graphics, ByVal R As RectangleF)
            mBack.Back.DrawDisque(g, R)
            mBack.Bord.DrawDisque(g, R)
        End Sub
        Private Sub DrawDisque(ByVal g As Graphics, ByVal R As RectangleF, ByVal IsPlein As Boolean)
            Dim NMB As MyPathBackground = mBack.Clone
            NMB.Back.IsBack = IsPlein
            NMB.Back.DrawDisque(g, R)
            NMB.Bord.DrawDisque(g, R)
        End Sub
        ''' <summary>
        ''' AddLines plus CloseFigure joins the last point back to the first, so callers pass only
        ''' the corners.
        ''' </summary>
        Private Sub DrawForme(ByVal g As Graphics, ByVal Op() As PointF)
            Dim P As New GraphicsPath()
            P.AddLines(Op)
            P.CloseFigure()
            mBack.Back.Draw(g, P)
            mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' Used by Hopital and Camping with IsPlein True to force a filled shape whatever the
        ''' background's own setting.
        ''' </summary>
        Private Sub DrawForme(ByVal g As Graphics, ByVal Op() As PointF, ByVal IsPlein As Boolean)
            Dim NMB As MyPathBackground = mBack.Clone
            NMB.Back.IsBack = IsPlein
            Dim P As New GraphicsPath()
            P.AddLines(Op)
            P.CloseFigure()
            NMB.Back.Draw(g, P)
            NMB.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Same steps as the two-argument DrawForme.
        ''' </summary>
        Private Sub DrawPath(ByVal g As Graphics, ByVal Op() As PointF)
            Dim P As New GraphicsPath()
            P.AddLines(Op)
            P.CloseFigure()
            mBack.Back.Draw(g, P)
            mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Draws only the border pen on an open path. Pct places the line across the width, and
        ''' PctWidth sets its length as a share of the height. For a 20x20 R with Pct 50 and
        ''' PctWidth 100, PCA is 0, so the line runs the full height at R.X + 10. Point rounds
        ''' coordinates to integers.
        ''' </summary>
        Private Sub DrawVerticaleLigne(ByVal g As Graphics, ByVal R As RectangleF, ByVal Pct As Integer, ByVal PctWidth As Integer)
            Dim PCA As Integer = (R.Height - R.Height * PctWidth / 100) / 2
            Dim P1 As New Point(R.X + R.Width * Pct / 100, R.Y + PCA)
            Dim P2 As New Point(R.X + R.Width * Pct / 100, R.Y + R.Height - PCA)
            Dim P As New GraphicsPath
            P.AddLine(P1, P2)
            mBack.Bord.Draw(g, P, False)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' Horizontal counterpart: for a 20x20 R, Pct 25 and PctWidth 50 give PCA = 5, so the line
        ''' runs at R.Y + 5 from R.X + 5 to R.X + 15.
        ''' </summary>
        Private Sub DrawHorizontaleLigne(ByVal g As Graphics, ByVal R As RectangleF, ByVal Pct As Integer, ByVal PctWidth As Integer)
            Dim PCA As Integer = (R.Width - R.Width * PctWidth / 100) / 2
            Dim P1 As New Point(R.X + PCA, R.Y + R.Height * Pct / 100)
            Dim P2 As New Point(R.X + R.Width - PCA, R.Y + R.Height * Pct / 100)
            Dim P As New GraphicsPath
            P.AddLine(P1, P2)
            mBack.Bord.Draw(g, P, False)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' A square in the puce's own fill, with a plus drawn over it, filled and centred through
        ''' the translated frame.
        ''' </summary>
        Private Sub DrawHopital(ByVal g As Graphics, ByVal R As RectangleF)
            DrawCarre(g, R)
            Dim GS As Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
            DrawForme(g, GetPlus(R), True)
            g.Restore(GS)
        End Sub
        ''' <summary>
        ''' For R at (0, 0, 20, 20) the filled body is (5, 10, 10, 10). A full-height line then runs
        ''' down the centre, and a half-width bar sits a quarter of the way down.
        ''' </summary>
        Private Sub DrawEglise(ByVal g As Graphics, ByVal R As RectangleF)
            Dim RN As New Rectangle(R.X + R.Width / 4, R.Y + R.Height / 2, R.Width / 2, R.Height / 2)
            DrawCarre(g, RN, True)
            DrawVerticaleLigne(g, R, 50, 100)
            DrawHorizontaleLigne(g, R, 25, 50)
        End Sub
        ''' <summary>
        ''' The pen uses the fill colour with its opacity and a width of Ceiling(R.Width / 4). The
        ''' body runs bottom to top, and the pen is then halved, rounding up, for the two wings.
        ''' These slope from a third of the way down at the centre out to both sides at two thirds.
        ''' A 20-wide R gives widths 5 and 3.
        ''' </summary>
        Private Sub DrawAeroport(ByVal g As Graphics, ByVal R As RectangleF)
            Dim Pe As New Pen(MyColor.OpacityColor(mBack.Back.Col1, mBack.Back.Opacite), CSng(Math.Ceiling(R.Width / 4)))
            Pe.DashStyle = Drawing2D.DashStyle.Solid
            Pe.EndCap = Drawing2D.LineCap.Round
            Dim P1 As New Point(R.X + R.Width / 2, R.Y + R.Height)
            Dim P2 As New Point(R.X + R.Width / 2, R.Y)
            g.DrawLine(Pe, P1, P2)
            Pe.Width = Math.Ceiling(Pe.Width / 2)
            P1 = New Point(R.X + R.Width / 2, R.Y + R.Height * 0.3333333333333333)
            P2 = New Point(R.X, R.Y + R.Height * 0.6666666666666666)
            g.DrawLine(Pe, P1, P2)
            P2 = New Point(R.X + R.Width, R.Y + R.Height * 0.6666666666666666)
            g.DrawLine(Pe, P1, P2)
            Pe.Dispose()
        End Sub
        ''' <summary>
        ''' After the filled tent outline, two 1-pixel lines in the border colour with the
        ''' background's opacity run from a point a fifth of the way down the centre to the top edge
        ''' at 40% and 60% of the width.
        ''' </summary>
        Private Sub DrawCamping(ByVal g As Graphics, ByVal R As RectangleF)
            DrawForme(g, GetCamping(R), True)
            Dim P As New Pen(MyColor.OpacityColor(mBack.Bord.Color1, mBack.Back.Opacite), 1)
            Dim P1 As New Point(R.X + R.Width / 2, R.Top + R.Height / 5)
            Dim P2 As New Point(R.X + R.Width * 0.4, R.Y)
            g.DrawLine(P, P1, P2)
            P2 = New Point(R.X + R.Width * 0.6, R.Y)
            g.DrawLine(P, P1, P2)
        End Sub
#End Region

#Region "clonage"
        ''' <summary>
        ''' Clone la puce
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone, IClipBoardable.Clone
            ' All fields are copied, including Nom. The background and symbol go through their
            ' Clone calls, and a missing symbol stays Nothing.
            Dim L As New MyPuce
            L.Nom = Nom
            L.Puce = Puce
            L.mBack = mBack.Clone
            L.Bounds = Bounds
            L.IsSymbol = IsSymbol
            If mSymbol IsNot Nothing Then L.mSymbol = mSymbol.Clone
            Return L
        End Function
        Public Function CloneSansPositions(ByVal Ob As Object) As Object Implements IClipBoardable.CloneSansPositions
            Return Nothing
        End Function
        ''' <summary>
        ''' The parameterless constructor supplies defaults first; MySerialiseur.SetValues then
        ''' fills fields from the stored info.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyClass.New()

            MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Writing is handed entirely to MySerialiseur.GetValues, which must stay paired with
        ''' SetValues in the deserialising constructor.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            MySerialiseur.GetValues(Me, info)

        End Sub
#End Region
    End Class
#End Region
End Namespace
