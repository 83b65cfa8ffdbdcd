' Holds the named arguments of one option, keyed by upper-cased name, and turns a line of
' NAME=value tokens into values set on them. SetXML builds the collection from an XML description
' through AddArgument, relaying each argument's list request through GetListeEnumProcedure so
' outside handlers can supply its entries. Add then parses a line against those definitions: each
' name must exist, values must appear only where text is allowed, and enumerated values must match
' the argument's list. Any breach raises InvalidCastException. GetXML and GetHTML write the
' definitions out, and Clone copies them argument by argument.
Imports System.Xml.XPath

<Serializable()> _
Public Class MyArgs
    Inherits DictionaryBase
    Implements ICloneable

    ''' <summary>
    ''' Name of the owning option; AddArgument copies it onto each argument and Add quotes it in its
    ''' error texts.
    ''' </summary>
    Public NomOption As String

    Sub New(ByVal Nom As String)
        NomOption = Nom
    End Sub

    ''' <summary>
    ''' Walks the keys in the dictionary's enumeration order, which need not match insertion order,
    ''' counting until the position matches, so each call costs a scan. An index below zero or past
    ''' the end yields a fresh MyArg instead of an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As MyArg
        Get
            Dim Compt As Integer = 0
            For Each Cle As String In Me.Dictionary.Keys
                If Compt = Index Then
                    Return CType(Me.Dictionary.Item(Cle), MyArg)
                End If
                Compt += 1
            Next
            Return New MyArg
        End Get
    End Property
    ''' <summary>
    ''' Looks up by name regardless of case. A missing name yields a new MyArg with IsInit False
    ''' instead of throwing, so callers can test IsInit without calling ArgExist first.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal NomArg As String) As MyArg
        Get
            If Me.ArgExist(NomArg) Then
                Return CType(Me.Dictionary.Item(NomArg.ToUpper), MyArg)
            Else
                Dim mArg As New MyArg
                mArg.IsInit = False
                Return mArg
            End If
        End Get
    End Property
    ''' <summary>
    ''' Every lookup here compares against upper-cased keys. Dictionary.Add throws on a key already
    ''' present, so names must be unique ignoring case.
    ''' </summary>
    Public Sub AddArgument(ByVal ArgName As String, ByVal mArg As MyArg)
        mArg.NomOption = NomOption
        Me.Dictionary.Add(ArgName.ToUpper, mArg)
    End Sub
    ''' <summary>
    ''' For the line MODE='a b' FLAG, the space split gives MODE='a, b' and FLAG. MODE's value is
    ''' rebuilt as 'a b' by joining tokens, then FLAG, having no '=', just gets IsInit True.
    ''' Arguments the line does not name keep their previous state.
    ''' </summary>
    Public Sub Add(ByVal Ligne As String)
        Dim Args() As String

        ' Nothing and an empty string both leave every argument untouched.
        If Ligne = Nothing Then Exit Sub

        Args = Ligne.Trim.Split(New Char() {" "c})
        For I As Integer = 0 To Args.Length - 1
            ' Consecutive spaces leave empty tokens, which are skipped here.
            If Args(I) <> Nothing Then
                Dim Arg() As String = Args(I).Split(New Char() {"="c})

                ' An undefined name stops the parse with an error; arguments handled earlier in
                ' the line stay set.
                If ArgExist(Arg(0).ToUpper) Then
                    Dim mArg As MyArg = Item(Arg(0).ToUpper)
                    If Arg.Length > 1 Then
                        If mArg.IsAvecTexte Then
                            If Arg(1) Is Nothing Then
                                Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " doit recevoir des paramètres")
                            Else
                                If Arg(1).StartsWith("'") Then
                                    ' A quoted value may hold "=", which the split above cut
                                    ' apart; the pieces are joined back with "=" until one ends
                                    ' with a quote that no backslash escapes.
                                    If Arg.Length > 2 Then
                                        Dim K As Integer = 1
                                        Do While Not Arg(1).EndsWith("'") Or Arg(1).EndsWith("\'")
                                            K += 1
                                            If K >= Arg.Length Then Exit Do
                                            Arg(1) = Arg(1) & "=" & Arg(K)
                                        Loop
                                    End If
                                    ' Whole space-separated tokens are then appended until the
                                    ' value ends in an unescaped quote. If the line ends first,
                                    ' Exit For leaves the token loop, so this value is never
                                    ' stored and nothing after it is parsed.
                                    Do While Not Arg(1).EndsWith("'") Or Arg(1).EndsWith("\'")
                                        I = I + 1
                                        If I >= Args.Length Then Exit For
                                        Arg(1) = Arg(1) & " " & Args(I)
                                    Loop
                                End If

                                ' With neither an enum type nor a list, the value is free text
                                ' kept with its quotes. For multi-word arguments, the text is also
                                ' split into Mots on the first character of SeparateurMots.
                                If mArg.EnumType Is Nothing And mArg.EnumListe = "" Then
                                    mArg.IsInit = True
                                    mArg.Texte = Arg(1)
                                    If mArg.IsPlusieursMots Then mArg.Mots = mArg.Texte.Split(New Char() {CChar(mArg.SeparateurMots)})
                                Else
                                    ' For multi-word enumerated values, the quotes are stripped
                                    ' and the text is split on the separator. Each word is rebuilt
                                    ' from its space-separated parts, keeping AND and OR as
                                    ' connectors and replacing every other part with the matching
                                    ' ListeType entry in that entry's own casing.
                                    If mArg.IsPlusieursMots Then
                                        If Arg(1).StartsWith("'") Then
                                            Do While Not Arg(1).EndsWith("'")
                                                I += 1
                                                If I >= Args.Length Then Exit Do
                                                Arg(1) = Arg(1) & " " & Args(I)
                                            Loop
                                        End If

                                        mArg.Texte = Arg(1)

                                        If mArg.Texte.StartsWith("'") And mArg.Texte.EndsWith("'") Then
                                            mArg.Texte = mArg.Texte.Remove(0, 1)
                                            mArg.Texte = mArg.Texte.Remove(mArg.Texte.Length - 1, 1)
                                        End If

                                        mArg.Mots = mArg.Texte.Split(New Char() {CChar(mArg.SeparateurMots)})
                                        For iMot As Integer = 0 To mArg.Mots.Length - 1
                                            Dim TrouveMot As Boolean = False
                                            ' For the word 'x and y' with ListeType holding X and
                                            ' Y, the parts are X, AND, Y. The word becomes ' X',
                                            ' then 'X AND', then 'X AND Y'. A lone word keeps its
                                            ' leading space, as in ' X'.
                                            Dim Mots() As String = mArg.Mots(iMot).ToUpper.Split(New Char() {" "c})
                                            mArg.Mots(iMot) = ""
                                            For iPartie As Integer = 0 To Mots.Length - 1
                                                If Mots(iPartie) = "AND" Or Mots(iPartie) = "OR" Then
                                                    mArg.Mots(iMot) = mArg.Mots(iMot).Trim + " " + Mots(iPartie)
                                                Else
                                                    ' TrouveMot is reset only for non-connector parts,
                                                    ' so an AND or OR inherits the previous part's
                                                    ' result. One that begins a word meets False and
                                                    ' raises the error.
                                                    TrouveMot = False
                                                    For iType As Integer = 0 To mArg.ListeType.Count - 1
                                                        Dim EnumString As String = mArg.ListeType(iType)
                                                        ' List entries may be quoted; their quotes are
                                                        ' dropped before the case-insensitive comparison.
                                                        If EnumString.StartsWith("'") And EnumString.EndsWith("'") Then
                                                            EnumString = EnumString.Remove(0, 1)
                                                            EnumString = EnumString.Remove(EnumString.Length - 1, 1)
                                                        End If
                                                        If EnumString.ToUpper = Mots(iPartie) Then
                                                            mArg.Mots(iMot) = mArg.Mots(iMot) + " " + EnumString
                                                            TrouveMot = True
                                                            Exit For
                                                        End If
                                                    Next
                                                End If

                                                If TrouveMot = False Then
                                                    Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " ne peut pas recevoir '" & mArg.Mots(iMot) & "' comme paramètre. Seuls les mots de la chaîne ci-dessous sont acceptés:" & vbCrLf & "ERREUR:" & vbTab & mArg.GetListeEnum)
                                                End If
                                            Next

                                            If TrouveMot = False Then
                                                Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " ne peut pas recevoir '" & mArg.Mots(iMot) & "' comme paramètre. Seuls les mots de la chaîne ci-dessous sont acceptés:" & vbCrLf & "ERREUR:" & vbTab & mArg.GetListeEnum)
                                            End If

                                        Next
                                        mArg.IsInit = True
                                    Else
                                        ' For a single enumerated value, the unquoted text must
                                        ' equal one ListeType entry ignoring case, and it is
                                        ' replaced by that entry's spelling. Otherwise IsInit
                                        ' becomes False and the error is raised.
                                        If Arg(1).StartsWith("'") Then
                                            Do While Not Arg(1).EndsWith("'")
                                                I += 1
                                                If I >= Args.Length Then Exit Do
                                                Arg(1) = Arg(1) & " " & Args(I)
                                            Loop
                                        End If

                                        mArg.Texte = Arg(1)

                                        If mArg.Texte.StartsWith("'") And mArg.Texte.EndsWith("'") Then
                                            mArg.Texte = mArg.Texte.Remove(0, 1)
                                            mArg.Texte = mArg.Texte.Remove(mArg.Texte.Length - 1, 1)
                                        End If

                                        Dim TrouveMot As Boolean = False
                                        For iType As Integer = 0 To mArg.ListeType.Count - 1
                                            Dim EnumString As String = mArg.ListeType(iType)
                                            If EnumString.StartsWith("'") And EnumString.EndsWith("'") Then
                                                EnumString = EnumString.Remove(0, 1)
                                                EnumString = EnumString.Remove(EnumString.Length - 1, 1)
                                            End If
                                            If EnumString.ToUpper = mArg.Texte.ToUpper Then
                                                mArg.Texte = EnumString
                                                TrouveMot = True
                                                Exit For
                                            End If
                                        Next

                                        mArg.IsInit = TrouveMot

                                        If Not mArg.IsInit Then
                                            Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " ne peut pas recevoir '" & mArg.Texte & "' comme paramètre. Seuls les mots de la chaîne ci-dessous sont acceptés:" & vbCrLf & "ERREUR:" & vbTab & mArg.GetListeEnum)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " ne doit pas recevoir de paramètres")
                        End If
                    Else
                        ' Without '=', an argument that requires text is an error, while a plain
                        ' flag is just marked as set.
                        If mArg.IsAvecTexte Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "l'argument " & mArg.Nom & " de l'option " & NomOption & " doit recevoir des paramètres")
                        Else
                            mArg.IsInit = True
                        End If
                    End If
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & Arg(0) & " n'est pas un argument de l'option " & NomOption)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Scans every key against the upper-cased name, so the test ignores case. Nothing or an empty
    ''' name returns False.
    ''' </summary>
    Public Function ArgExist(ByVal NomArg As String) As Boolean
        Dim Trouve As Boolean

        If NomArg = Nothing Then Return False

        For Each Cle As String In Dictionary.Keys
            If Cle = NomArg.ToUpper Then
                Trouve = True
                Exit For
            End If
        Next
        Return Trouve
    End Function
    ''' <summary>
    ''' True as soon as any argument reports IsMessage; MyOption.GetMessages relies on this before
    ''' building its warning text.
    ''' </summary>
    Function IsMessages() As Boolean
        For Each myEntry As System.Collections.DictionaryEntry In Me
            Dim mArg As MyArg = CType(myEntry.Value, MyArg)
            If mArg.IsMessage Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads each Arguments/Argument child of Node: name and symbol come from attributes, with
    ''' symbol defaulting to Mat, and settings come from child elements. IsAvecTexte and
    ''' IsPlusieursMots must hold text that CBool accepts, such as True or False. Storing through
    ''' AddArgument means a repeated name throws.
    ''' </summary>
    Public Sub SetXML(ByVal Node As XPathNavigator)
        Dim iCmds As XPathNodeIterator
        Dim Noeuds As XPathNodeIterator

        iCmds = Node.Select("Arguments/Argument")

        Do While iCmds.MoveNext

            Dim NomArg As String = iCmds.Current.GetAttribute("nom", "")

            Dim Symbole As String = iCmds.Current.GetAttribute("symbole", "")
            If Symbole = "" Then Symbole = "Mat"

            Dim mArg As New MyArg
            mArg.Nom = NomArg
            mArg.Symbole = Symbole

            With iCmds.Current
                Noeuds = .Select("NomAvecCasse")
                Noeuds.MoveNext()
                mArg.NomAvecCasse = Noeuds.Current.Value

                Noeuds = .Select("IsAvecTexte")
                Noeuds.MoveNext()
                mArg.IsAvecTexte = CBool(Noeuds.Current.Value)

                Noeuds = .Select("IsPlusieursMots")
                Noeuds.MoveNext()
                mArg.IsPlusieursMots = CBool(Noeuds.Current.Value)

                Noeuds = .Select("SeparateurMots")
                Noeuds.MoveNext()
                mArg.SeparateurMots = Noeuds.Current.Value

                Noeuds = .Select("TypeValue")
                Noeuds.MoveNext()
                mArg.TypeValue = Noeuds.Current.Value

                ' Each Type element's Assembly text is passed to Type.GetType as a type name. When
                ' it resolves, the argument's list request is hooked to this collection's relay
                ' only while CreeListeTypes runs, then unhooked.
                Noeuds = .Select("Type")
                Do While Noeuds.MoveNext

                    Dim XNode As XPathNodeIterator
                    Dim Node2 As XPathNavigator = Noeuds.Current

                    XNode = Node2.Select("Assembly")
                    XNode.MoveNext()
                    Dim Assmbly As String = XNode.Current.Value

                    XNode = Node2.Select("BaseType")
                    XNode.MoveNext()
                    Dim BaseType As String = XNode.Current.Value

                    XNode = Node2.Select("Name")
                    XNode.MoveNext()
                    Dim TypeName As String = XNode.Current.Value

                    mArg.EnumType = System.Type.GetType(Assmbly)
                    If Not mArg.EnumType Is Nothing Then
                        AddHandler mArg.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
                        mArg.CreeListeTypes()
                        RemoveHandler mArg.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
                    End If

                Loop

                ' Each non-empty Liste element sets EnumListe and rebuilds the list the same way;
                ' with several such elements, the last one's text remains in EnumListe.
                Noeuds = .Select("Liste")
                Do While Noeuds.MoveNext
                    mArg.EnumListe = Noeuds.Current.Value
                    If mArg.EnumListe <> "" Then
                        AddHandler mArg.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
                        mArg.CreeListeTypes()
                        RemoveHandler mArg.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
                    End If
                Loop

                ' Description lines are joined with CRLF, then the trailing CRLF is removed.
                ' Because the check needs a length above 2, a description holding only one CRLF
                ' stays unchanged.
                Noeuds = .Select("Description")
                Do While Noeuds.MoveNext
                    mArg.Description &= Noeuds.Current.Value & vbCrLf
                Loop
                If mArg.Description.Length > 2 Then mArg.Description = mArg.Description.Remove(mArg.Description.Length - 2, 2)

            End With
            AddArgument(NomArg, mArg)
        Loop

    End Sub

    Public Event GetListeEnumProcedure(ByVal EnumType As System.Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of System.Drawing.Bitmap))
    ''' <summary>
    ''' Re-raises an argument's request to this collection's subscribers, so one handler attached
    ''' here serves every argument SetXML creates. Handlers fill Liste and ListeImages by reference.
    ''' </summary>
    Protected Sub onGetListeEnumProcedure(ByVal EnumType As System.Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of System.Drawing.Bitmap))
        RaiseEvent GetListeEnumProcedure(EnumType, EnumListe, Liste, ListeImages)
    End Sub

    ''' <summary>
    ''' Indents with Niveau tabs, placing each Argument two tabs deeper and MyArg.GetXML's elements
    ''' at Niveau+4. The nom attribute is the stored key, so names come out upper-cased; SetXML
    ''' upper-cases again on reading, so the keys survive a round trip.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Dim nTab As String = ""

        For K As Integer = 1 To Niveau
            nTab = nTab & vbTab
        Next

        Dim nTab1 As String = nTab & vbTab & vbTab

        Dim Ctn As String = nTab & "<Arguments>" & vbCrLf
        For Each myEntry As System.Collections.DictionaryEntry In Me.Dictionary
            Dim mArg As MyArg = CType(myEntry.Value, MyArg)
            Ctn &= nTab1 & "<Argument nom='" & myEntry.Key & "' symbole='" & mArg.Symbole & "'>" & vbCrLf
            Ctn &= mArg.GetXML(Niveau + 4)
            Ctn &= nTab1 & "</Argument>" & vbCrLf
        Next
        Ctn &= nTab & "</Arguments>" & vbCrLf

        Return Ctn
    End Function

    ''' <summary>
    ''' Builds a seven-column table with a title row and a header row, then one block per argument
    ''' from MyArg.GetHTML two levels deeper, in dictionary enumeration order.
    ''' </summary>
    Public Function GetHTML(ByVal Niveau As Integer) As String
        Dim nTab As String = ""

        For K As Integer = 1 To Niveau
            nTab = nTab & vbTab
        Next

        Dim nTab1 As String = nTab & vbTab

        Dim Ctn As String = nTab & "<TABLE Border='1' width='100%' cellspacing=0>" & vbCrLf
        Ctn &= nTab & vbTab & "<TR>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD colspan='7' align='center' class='ArgTitre'><b>Tableau des arguments</b></TD>" & vbCrLf
        Ctn &= nTab & vbTab & "</TR>" & vbCrLf
        Ctn &= nTab & vbTab & "<TR>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Argument</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Description</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Type</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Texte</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Multiple</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Separateur</TD>" & vbCrLf
        Ctn &= nTab1 & vbTab & "<TD class='ArgTitre'>Enumération</TD>" & vbCrLf
        Ctn &= nTab & vbTab & "</TR>" & vbCrLf
        For Each myEntry As System.Collections.DictionaryEntry In Me.Dictionary
            Dim mArg As MyArg = CType(myEntry.Value, MyArg)
            Ctn &= mArg.GetHTML(Niveau + 2)
        Next
        Ctn &= nTab & "</TABLE>" & vbCrLf

        Return Ctn
    End Function

    ''' <summary>
    ''' Each argument goes through MyArg.Clone and is re-added under its Nom, which AddArgument
    ''' upper-cases and stamps with the same NomOption. Item(Compt) rescans the keys on every call,
    ''' so the work grows with the square of the count.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewMyArgs As New MyArgs(Me.NomOption)
        For Compt As Integer = 0 To Me.Dictionary.Count - 1
            NewMyArgs.AddArgument(Me.Item(Compt).Nom, CType(Me.Item(Compt).Clone, MyArg))
        Next
        Return NewMyArgs
    End Function

End Class
