Option Explicit On
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Drawing

''' <summary>
''' Classe de gestion des Procédures du logiciel
''' </summary>
<Serializable()> _
Public Class MyProc : Inherits DictionaryBase
    Implements ICloneable

    ''' <summary>
    ''' Options are keyed by upper-cased name, so lookups ignore case while NomAvecCasse keeps
    ''' the display form.
    ''' </summary>
    Public NomProc As String
    Public Symbole As String = ""
    Public Description As String = ""
    Public IsMultipleOptions As Boolean

    ''' <summary>
    ''' This is raised only while SetXML parses option arguments, relaying the request from
    ''' MyArgs to the caller.
    ''' </summary>
    Public Event GetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))

    Public Sub New(ByVal Nom As String, ByVal Description As String)
        NomProc = Nom
        Me.Description = Description
    End Sub
    Public Sub New(ByVal Nom As String)
        NomProc = Nom
    End Sub
    ''' <summary>
    ''' Renvoie l'option identifiée par son indice
    ''' </summary>
    ''' <value>numéro d'ordre de l'option</value>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyOption
        Get
            Dim i As Integer = 0
            ' The index is a position in the enumeration order of the underlying Hashtable,
            ' not the insertion order. An out-of-range or negative index returns Nothing, and
            ' each call walks the keys, so a loop over all indexes costs O(n²).
            Dim key As String
            For Each key In Dictionary.Keys
                If i = Index Then
                    Return CType(Dictionary(key), MyOption)
                End If
                i += 1
            Next key
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Renvoi l'option identifiée par son nom
    ''' </summary>
    ''' <value>Nom de l'option</value>
    Default Public ReadOnly Property Item(ByVal NomOption As String) As MyOption
        Get
            ' Keys are stored upper-cased by AddOption, so the lookup upper-cases the name
            ' too.
            If OptionExist(NomOption) Then
                Return CType(Dictionary(NomOption.ToUpper), MyOption)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal NomOption As String, ByVal Indice As Integer) As MyOption
        Get
            ' The key is the name followed by the index. For example, "de" and 2 look up
            ' "DE2".
            If OptionExist(NomOption & Indice.ToString) Then
                Return CType(Dictionary(NomOption.ToUpper & Indice.ToString), MyOption)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Renvoie l'option identifiée par son rang d'exécution
    ''' </summary>
    ''' <value>Rang d'exécution de l'option</value>
    Public ReadOnly Property GetItemByExecutionOrder(ByVal Index As Integer) As MyOption
        Get
            For Each key As String In Dictionary.Keys
                Dim mop As MyOption = CType(Dictionary(key), MyOption)
                ' The first option with this rank in Hashtable order is returned, or Nothing
                ' when none has it.
                If mop.OrdreExecution = Index Then
                    Return mop
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Ajoute une option à la procédure.
    ''' </summary>
    ''' <param name="OpName">Nom de l'option</param>
    ''' <param name="mOp">Objet MyOption à ajouter</param>
    Public Sub AddOption(ByVal OpName As String, ByVal mOp As MyOption)
        ' The option is stamped with this procedure's name before storing. Keys are
        ' upper-cased, and a duplicate key throws ArgumentException.
        mOp.NomProc = NomProc
        Dictionary.Add(OpName.ToUpper, mOp)
    End Sub

    ''' <summary>
    ''' Ajoute l'option définie sur une ligne du bloc Fichier
    ''' </summary>
    ''' <param name="Ligne">Ligne du bloc Fichier</param>
    ''' <remarks>
    '''    Cette méthode génère une exception si l'option n'existe pas dans la procédure.
    ''' </remarks>
    Private Sub AddLigne(ByVal Ligne As String, ByVal Index As Integer)
        Dim bl As String()

        If Ligne = Nothing Then
            Return
        End If

        ' The first space-separated token is the option name, and the whole line, name
        ' included, is passed to Add. A line starting with a space yields an empty name and
        ' ends in the exception below.
        bl = Ligne.Split(" "c)

        Dim NomOption As String = bl(0).ToUpper
        If OptionExist(NomOption) Then
            ' L'option existe, on la clone
            Dim mop As MyOption = CType(Me(NomOption).Clone, MyOption)
            mop.OrdreExecution = Index

            If IsMultipleOptions Then
                ' In sequential mode each line gets its own clone, stored under the name plus
                ' the first free suffix (DE1, DE2, ...). These keys are what Item(NomOption,
                ' Indice) and OptionExistAndInit look up.
                Dim nouveauNom As String = GetFreeOptionName(NomOption)
                mop.Add(Ligne)
                AddOption(nouveauNom, mop)
            Else
                ' In non-sequential mode the line is added to the template option itself, so
                ' repeated lines accumulate on one option.
                Me(NomOption).Add(Ligne)
            End If
        Else
            ' Callers that detect an unknown option must catch InvalidCastException. The
            ' message starts with "ERREUR:" and a tab.
            Throw New InvalidCastException("ERREUR:" & vbTab & "L'option " & NomOption & " n'appartient pas à la procédure " & NomProc)
        End If
    End Sub
    ''' <summary>
    ''' Ajoute toutes les options trouvées dans un bloc Fichier de définition de la procédure.
    ''' </summary>
    ''' <param name="Lignes">Bloc Fichier sous la forme d'un tableau de ligne.</param>
    Public Sub AddLignes(ByVal Lignes As String())
        Dim i As Integer
        Dim index As Integer = 1

        ' OrdreExecution is the 1-based array position, so blank lines are skipped but still
        ' counted. Lines "A", "", "B" give orders 1 and 3.
        For i = 0 To Lignes.Length - 1
            If Lignes(i) <> "" Then
                AddLigne(Lignes(i), i + 1)
                index += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Ajoute toutes les options trouvées dans un bloc Fichier de définition de la procédure.
    ''' </summary>
    ''' <param name="Lignes">Bloc Fichier sous la forme d'un tableau de ligne.</param>
    Public Sub AddLignes(ByVal Lignes As String(), ByVal deb As Integer, ByVal fin As Integer)
        Dim i As Integer
        Dim index As Integer = deb

        ' Unlike the other overload, this one numbers from deb and advances only on non-empty
        ' lines, so blank lines leave no gaps. Both deb and fin are inclusive and must lie
        ' within Lignes.
        For i = deb To fin
            If Lignes(i) <> "" Then
                AddLigne(Lignes(i), index)
                index += 1
            End If
        Next
    End Sub
    Public Function IsOption(ByVal OpProc As String) As Boolean
        For Each OpName As String In Dictionary.Keys
            ' OpProc must not be Nothing, since ToUpper is called on it without a guard.
            If OpName.ToUpper = OpProc.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function OptionExist(ByVal NomOption As String) As Boolean

        ' Both Nothing and "" compare equal to Nothing in VB, so an empty name returns False.
        If NomOption = Nothing Then
            Return False
        End If

        For Each OpName As String In Dictionary.Keys
            If OpName = NomOption.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function OptionExistAndInit(ByVal NomOption As String, Optional ByVal Indice As Integer = 1) As Boolean

        If NomOption = Nothing Then
            Return False
        End If

        For Each OpName As String In Dictionary.Keys
            If OpName = NomOption.ToUpper & Indice.ToString Then
                ' This is true only when the numbered copy exists and is initialised. A copy
                ' that exists but is not initialised counts as absent.
                If Item(OpName).IsInit Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Renvoie le nombre de lignes nécessaire à la saisie de la procédure.
    ''' </summary>
    ''' <returns>Nombre de lignes nécessaire</returns>
    Public Function GetNbLignesMultipleExecution() As Integer
        Dim i As Integer
        Dim NbLignes As Integer = 0

        ' This returns the highest execution rank, not a count. Ranks 1 and 3 give 3, and a
        ' non-sequential or empty procedure gives 0.
        If IsMultipleOptions Then
            For i = 0 To Count - 1
                If NbLignes < Item(i).OrdreExecution Then
                    NbLignes = Item(i).OrdreExecution
                End If
            Next
        End If
        Return NbLignes
    End Function

    ''' <summary>
    ''' Initialise les options de la procédure à partir d'une définition XML
    ''' </summary>
    ''' <param name="Node">Noeud de la procédure</param>
    Public Sub SetXML(ByVal Node As XPathNavigator)
        Dim it As XPathNodeIterator
        Dim att As String

        ' Traitement de l'attribut IsMultipleOptions
        att = Node.GetAttribute("IsMultipleOptions", "")
        If att <> "" Then
            ' CType from String accepts True/False in any case or a number. Any other text
            ' throws InvalidCastException, as do the flag elements read below.
            IsMultipleOptions = CType(att, Boolean)
        End If

        ' Lecture des commentaires associés à la procédure
        it = Node.Select("Description")
        Do While it.MoveNext()
            ' Each Description element becomes one line joined by CrLf, and the trailing CrLf
            ' is removed. Elements "A" and "B" give "A" CrLf "B". A single empty element
            ' leaves a bare CrLf, because its length is not above 2.
            Description &= it.Current.Value & ControlChars.CrLf
        Loop
        If Description.Length > 2 Then
            Description = Description.Remove(Description.Length - 2, 2)
        End If

        Dim att1 As String
        Dim att2 As String
        Dim symb As String
        Dim nav As XPathNavigator
        Dim mop As MyOption
        Dim it2 As XPathNodeIterator

        it = Node.Select("Option")
        Do While (it.MoveNext)
            ' Ajout des options
            att1 = it.Current.GetAttribute("nom", "")
            att2 = it.Current.GetAttribute("symbole", "")
            ' A missing or empty symbole attribute defaults to "Mat".
            symb = IIf(att2 = "", "Mat", att2.ToString)
            mop = New MyOption
            mop.Nom = att1
            mop.Symbole = symb
            nav = it.Current

            ' Lecture du nom de l'option dans la casse souhaitée
            it2 = nav.Select("NomAvecCasse")
            it2.MoveNext()
            mop.NomAvecCasse = it2.Current.Value

            ' Option avec un texte à fournir ?
            it2 = nav.Select("IsAvecTexte")
            it2.MoveNext()
            mop.IsAvecTexte = CType(it2.Current.Value, Boolean)

            ' Option indiquant plusieurs mots dans le texte ?
            it2 = nav.Select("IsPlusieursMots")
            it2.MoveNext()
            mop.IsPlusieursMots = CType(it2.Current.Value, Boolean)

            ' Option avec des arguments ?
            it2 = nav.Select("IsAvecArguments")
            it2.MoveNext()
            mop.IsAvecArguments = CType(it2.Current.Value, Boolean)
            If mop.IsAvecArguments Then
                ' Ajout des arguments si nécessaire
                it2 = nav.Select("Arguments")
                mop.Args = New MyArgs(att1)
                ' The handler is attached only while the arguments parse, so enum list
                ' requests raised by MyArgs reach this procedure's event. Removing it
                ' afterwards leaves MyArgs holding no reference to this procedure.
                AddHandler mop.Args.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
                mop.Args.SetXML(it2.Current)
                RemoveHandler mop.Args.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
            End If

            it2 = nav.Select("Description")
            Do While (it2.MoveNext)
                ' Ajout des commentaires liés à l'option
                mop.Description &= it2.Current.Value & ControlChars.CrLf
            Loop
            ' Supprimer les 2 derniers caractères
            If mop.Description.Length > 2 Then
                mop.Description = mop.Description.Remove(mop.Description.Length - 2, 2)
            End If

            ' The key is the nom attribute upper-cased, so two options whose names differ only
            ' by case make Hashtable.Add throw ArgumentException.
            AddOption(att1, mop)
        Loop
    End Sub
    Protected Sub onGetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))
        ' The lists are passed ByRef so that a handler replacing them hands the new instances
        ' back to the original requester.
        RaiseEvent GetListeEnumProcedure(EnumType, EnumListe, Liste, ListeImages)
    End Sub

    ''' <summary>
    ''' Génère un nom d'option libre dans la procédure
    ''' </summary>
    ''' <param name="Nom">Nom de l'option</param>
    ''' <returns>Nom libre</returns>
    Private Function GetFreeOptionName(ByVal Nom As String) As String
        Dim i As Integer = 1

        ' Hashtable.Contains is case-sensitive, and Nom arrives already upper-cased. The
        ' suffix starts at 1, so the template key itself is never returned. With DE1 and DE2
        ' present, the result is DE3.
        Do While (Dictionary.Contains(Nom & i))
            i += 1
        Loop
        Return Nom & i
    End Function

    ''' <summary>
    ''' Renvoi la définition XML de la procédure
    ''' </summary>
    ''' <param name="Niveau">Niveau d'indentation du code XML généré</param>
    ''' <returns>Définition XML de la procédure</returns>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Dim buf As String
        Dim s2 As String
        Dim desc As String = ""
        Dim ent As DictionaryEntry
        Dim prop As MyOption
        Dim Param As MyOption
        Dim i As Integer

        ' Tabulation permettant de rendre le code lisible ...
        For i = 1 To Niveau
            ' When Niveau is 0 the loop does not run, and Nothing concatenates as "", so there
            ' is no indentation.
            buf &= ControlChars.Tab
        Next

        ' Ecriture des commentaires
        For Each s2 In Split(Description, ControlChars.CrLf)
            desc &= buf & "<Description>" & System.Security.SecurityElement.Escape(s2) & "</Description>" & ControlChars.CrLf
        Next

        s2 = buf & ControlChars.Tab & ControlChars.Tab

        ' Ecriture des options de la procédure
        For Each ent In Dictionary
            prop = CType(ent.Value, MyOption)
            ' The key is written as nom, so reloaded option keys come back upper-case whatever
            ' the source casing was.
            desc &= buf & "<Option nom='" & ent.Key & "' symbole='" & System.Security.SecurityElement.Escape(prop.Symbole) & "'>" & ControlChars.CrLf
            Param = CType(ent.Value, MyOption)
            desc &= Param.GetXML(Niveau + 2)
            desc &= buf & "</Option>" & ControlChars.CrLf
        Next
        Return desc
    End Function

    ''' <summary>
    ''' Renvoie la définition de la procédure à afficher dans le fichier d'aide HTML
    ''' </summary>
    ''' <param name="Niveau">Niveau d'indentation</param>
    Public Function GetHTML(ByVal Niveau As Integer) As String
        Dim buf As String
        Dim s2 As String
        Dim i As Integer
        Dim ent As DictionaryEntry
        Dim Param As MyOption

        ' Add buf in front of each line of html code
        For i = 1 To Niveau
            buf &= ControlChars.Tab
        Next
        s2 = buf & ControlChars.Tab

        ' This builds a five-column table. Option rows come from MyOption.GetHTML one level
        ' deeper, and CrLf in Description becomes <BR>.
        GetHTML = buf & "<TABLE border='1' cellspacing=1 width='100%'>" & ControlChars.CrLf
        GetHTML &= buf & ControlChars.Tab & "<TR>" & ControlChars.CrLf
        GetHTML &= s2 & ControlChars.Tab & "<TD colspan='5' align='center' class='ProcTitre'>Procédure " & NomProc & "</TD>" & ControlChars.CrLf
        GetHTML &= buf & ControlChars.Tab & "</TR>" & ControlChars.CrLf

        GetHTML &= buf & ControlChars.Tab & "<TR>" & ControlChars.CrLf
        GetHTML &= s2 & ControlChars.Tab & "<TD colspan='5' class='ProcSynt'><b>Proc</b> " & NomProc.ToUpper & "; <br>&nbsp;&nbsp;<i>Options + Arguments ;</i><br>&nbsp;&nbsp;...<br> <b>Finproc</b>;</TD>" & ControlChars.CrLf
        GetHTML &= buf & ControlChars.Tab & "</TR>" & ControlChars.CrLf

        GetHTML &= buf & ControlChars.Tab & "<TR>" & ControlChars.CrLf
        GetHTML &= s2 & ControlChars.Tab & "<TD colspan='5' align='left' class='ProcSynt'>" & Description.Replace(ControlChars.CrLf, "<BR>") & "</TD>" & ControlChars.CrLf
        GetHTML &= buf & ControlChars.Tab & "</TR>" & ControlChars.CrLf

        ' Spécifie une procédure de type séquentielle
        If IsMultipleOptions Then
            GetHTML &= buf & ControlChars.Tab & "<TR>" & ControlChars.CrLf
            GetHTML &= s2 & ControlChars.Tab & "<TD colspan='5' class='ProcSynt'><b>Cette procédure est séquentielle, ce qui signifie que les options sont exécutées dans leur ordre d'apparition.</b></TD>" & ControlChars.CrLf
            GetHTML &= buf & ControlChars.Tab & "</TR>" & ControlChars.CrLf
        End If
        GetHTML &= buf & ControlChars.Tab & "<TR>" & ControlChars.CrLf
        GetHTML &= s2 & ControlChars.Tab & "<TD colspan='5' align='center' class='ProcOption'>Tableau des options</TD>" & ControlChars.CrLf
        GetHTML &= buf & ControlChars.Tab & "</TR>" & ControlChars.CrLf

        For Each ent In Dictionary
            Param = CType(ent.Value, MyOption)
            GetHTML &= Param.GetHTML(Niveau + 1)
        Next
        GetHTML &= buf & "</TABLE>" & ControlChars.CrLf

    End Function

#Region "Implémente ICloneable"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Options are cloned so the copy shares none of them. They are re-added under their
        ' Nom, and AddOption re-stamps NomProc.
        Dim MyNewProc As New MyProc(NomProc, Description)

        MyNewProc.NomProc = NomProc
        MyNewProc.Symbole = Symbole
        MyNewProc.Description = Description
        MyNewProc.IsMultipleOptions = IsMultipleOptions
        Dim i As Integer
        For Each ent As DictionaryEntry In Dictionary
            ' Ajouter les options et les arguments
            MyNewProc.AddOption(CStr(ent.Key), CType(CType(ent.Value, MyOption).Clone, MyOption))
        Next
        Return MyNewProc
    End Function
#End Region

End Class

''' <summary>
''' This is the procedure collection, keyed by upper-cased NomProc, and the same
''' enumeration-order rules as MyProc apply.
''' </summary>
<Serializable()> _
Public Class MyProcs
    Inherits DictionaryBase

    Public Event GetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))

    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyProc
        Get
            Dim i As Integer = 0
            Dim key As String
            For Each key In Dictionary.Keys
                If i = Index Then
                    Return CType(Dictionary(key), MyProc)
                End If
                i += 1
            Next key
            Return Nothing
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal NomProc As String) As MyProc
        Get
            If ProcExist(NomProc) Then
                Return CType(Dictionary(NomProc.ToUpper), MyProc)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub Add(ByVal P As MyProc)
        Dictionary.Add(P.NomProc.ToUpper, P)
    End Sub
    Public Function ProcExist(ByVal NomProc As String) As Boolean
        Dim op As String

        If NomProc = Nothing Then
            Return False
        End If

        For Each op In Dictionary.Keys
            If op = NomProc.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Charge les définitions des procédures à partir d'un flux XML.
    ''' </summary>
    ''' <param name="xPathDoc">Flux XML de définition des procédures.</param>
    ''' <remarks>
    ''' Format de fichier XML :<br/>
    ''' <Procédures>
    '''     <Procedure nom="Reunir">
    '''         <Option nom="de">
    '''             <Arguments>
    '''                 <Fichier>
    '''                 </Fichier>
    '''             </Arguments>        
    '''         </Option>        
    '''     </Procedure>
    ''' </Procedures>
    ''' </remarks>
    Public Sub SetXML(ByVal xPathDoc As XPathDocument)
        Dim it As XPathNodeIterator
        Dim p As MyProc
        Dim xPathNav As XPathNavigator
        Dim att1 As String
        Dim att2 As String
        Dim symb As String

        xPathNav = xPathDoc.CreateNavigator
        ' Only Procedure elements under a root named Procedures are loaded. Any other root
        ' loads nothing without raising an error.
        it = xPathNav.Select("/Procedures/Procedure")
        Do While (it.MoveNext)
            att1 = it.Current.GetAttribute("nom", "")

            att2 = it.Current.GetAttribute("symbole", "")
            symb = IIf(att2 = "", "Mat", att2.ToString)
            p = New MyProc(att1)
            p.Symbole = symb
            AddHandler p.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
            p.SetXML(it.Current)
            RemoveHandler p.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
            ' The key is the upper-cased nom. Two procedures differing only by case throw
            ' ArgumentException.
            Add(p)
        Loop
    End Sub
    Public Sub onGetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))
        RaiseEvent GetListeEnumProcedure(EnumType, EnumListe, Liste, ListeImages)
    End Sub
    Public Function GetXML() As String
        Dim buf As String = ""
        Dim i As Integer
        Dim ent As DictionaryEntry
        Dim prop As MyProc

        For i = 1 To 2
            buf = buf & ControlChars.Tab
        Next
        GetXML = "<?xml version='1.0' encoding='UTF-8'?>" & ControlChars.CrLf & ControlChars.CrLf
        GetXML &= "<Procedures>" & ControlChars.CrLf
        For Each ent In Dictionary
            prop = CType(ent.Value, MyProc)
            GetXML = GetXML & buf & "<Procedure nom='" & ent.Key & "' IsMultipleOptions='" & prop.IsMultipleOptions.ToString & "' symbole='" & System.Security.SecurityElement.Escape(prop.Symbole) & "'>" & ControlChars.CrLf
            ' Procedure elements are indented by two tabs and their options by four.
            GetXML &= prop.GetXML(4)
            GetXML = GetXML & buf & "</Procedure>" & ControlChars.CrLf
        Next
        GetXML &= "</Procedures>" & ControlChars.CrLf
    End Function

    Public Sub GetHTML()
        Dim buf As String = ""
        Dim i As Integer
        Dim ent As DictionaryEntry
        Dim prop As MyProc
        Dim st As String

        For i = 1 To 1
            buf = buf & ControlChars.Tab
        Next
        For Each ent In Dictionary
            prop = CType(ent.Value, MyProc)
            st = prop.GetHTML(0)
            ' One file is written per procedure, named after the upper-cased procedure name.
            SaveProcHTML(st, prop.NomProc.ToUpper)
        Next
    End Sub
    Private Sub SaveProcHTML(ByVal St As String, ByVal NomProc As String)

        ' FileMode.Create truncates an existing file of the same name.
        Dim fsToPath As New FileStream("J:\G\WEB\CynorelNew\AideMMT\proc\Tableaux\" & NomProc.ToUpper & ".php", FileMode.Create)
        Dim sr As New StreamWriter(fsToPath, System.Text.Encoding.Default)

        sr.Write(St)

        sr.Close()
        fsToPath.Close()

    End Sub
    ''' <summary>
    ''' Ouvre le fichier d'aide en ligne sur la procédure spécifiée
    ''' </summary>
    ''' <param name="NomProc">Commande Selrazo</param>
    Public Sub OpenHelp(ByVal NomProc As String)
        Dim Assembly As System.Reflection.Assembly
        Dim fsCSS As FileStream
        Dim StreamReader As StreamReader
        Dim oStream As Stream

        ' An unknown procedure name does nothing.
        Dim proc As MyProc = Me(NomProc)
        If proc IsNot Nothing Then
            Dim myBuffer As Byte()
            Dim Path1 As String
            Dim Path2 As String

            ' Vérifier si le fichier CSS existe, sinon le générer par copie de la ressource
            Path1 = Fonctions.RenvoiFichier("TEMP.Proc", ".css", False)
            ' The style sheet is copied from the embedded resource only once. Later calls
            ' reuse the file already on disk.
            If Not File.Exists(Path1) Then
                ' Créer le fichier resultat
                Assembly = System.Reflection.Assembly.GetExecutingAssembly
                ' The manifest name must match the embedded resource exactly. A missing
                ' resource returns Nothing, and the StreamReader then throws.
                oStream = Assembly.GetManifestResourceStream("Selrazo.Config.Proc.css")
                StreamReader = New StreamReader(oStream)
                myBuffer = System.Text.Encoding.UTF8.GetBytes(StreamReader.ReadToEnd)
                StreamReader.Close()
                oStream.Close()

                ' CreateNew throws IOException if the file appears between the existence check
                ' and this call.
                fsCSS = New FileStream(Path1, FileMode.CreateNew, FileAccess.Write)
                fsCSS.Write(myBuffer, 0, myBuffer.Length)
                fsCSS.Close()
            End If

            ' Vérifier si le fichier d'aide existe
            Path2 = Fonctions.RenvoiFichier("TEMP.Help_" & NomProc, ".html", False)
            ' Once the help file exists it is never regenerated, so definition changes show
            ' only after the temporary file is removed.
            If Not File.Exists(Path2) Then
                Dim head As String = "<head>" & ControlChars.CrLf
                Dim st As String
                Dim fichierSource2 As FileStream

                ' The declared charset matches the Encoding.Default writer only where the
                ' system ANSI code page is 1252.
                head &= "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">" & ControlChars.CrLf
                head &= "<meta http-equiv=""Content-Language"" content=""fr"">" & ControlChars.CrLf
                head &= "<title>Utilisation du logiciel</title>" & ControlChars.CrLf & "<LINK rel=""StyleSheet"" type=""text/css"" href=""" & Path1 & """>" & ControlChars.CrLf
                head &= "</head>" & ControlChars.CrLf
                head &= " <body>" & ControlChars.CrLf
                Dim foot As String = "</body>"
                st = proc.GetHTML(0)
                ' Ecrire le fichier HTML
                fichierSource2 = New FileStream(Path2, FileMode.Create)
                Dim sr As New StreamWriter(fichierSource2, System.Text.Encoding.Default)
                sr.Write(head)
                sr.Write(st)
                sr.Write(foot)
                sr.Close()
                fichierSource2.Close()
            End If

            ' Afficher le fichier d'aide
            Process.Start("IExplore.exe", Path2)
        End If
    End Sub

End Class
