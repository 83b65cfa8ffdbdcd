''' <summary>
''' Models one command option, whose flags say whether it takes text, several words and named
''' arguments, with Args holding the argument definitions. Add parses the option's line, stores the
''' text after the name in Texte and, for options with arguments, tidies the spacing and passes that
''' text on to Args.Add for checking. TexteArg, GetString and GetMessages read the parsed result
''' back. GetXML and GetHTML describe the option, and Clone copies it together with its arguments.
''' </summary>
<Serializable()> _
Public Class MyOption
    Implements ICloneable

    Public NomProc As String
    Public NomAvecCasse As String
    Public Nom As String
    Public Symbole As String = ""
    Public Description As String = ""
    Public Texte As String
    Public IsAvecTexte As Boolean = False
    Public IsPlusieursMots As Boolean = False
    Public IsAvecArguments As Boolean = False
    Public IsInit As Boolean = False
    Public Args As MyArgs
    Public OrdreExecution As Integer = 0

    Sub New()

    End Sub

    Sub New(ByVal NomAvecCasse As String, ByVal AvecTexte As Boolean, ByVal PlusieursMots As Boolean, ByVal AvecArguments As Boolean)
        Me.NomAvecCasse = NomAvecCasse
        Nom = Me.NomAvecCasse.ToUpper
        IsAvecTexte = AvecTexte
        IsPlusieursMots = PlusieursMots
        IsAvecArguments = AvecArguments
    End Sub

    ''' <summary>
    ''' Returns an argument's text only when this option was parsed, has arguments, and the argument
    ''' exists and was set on the line; in every other case it returns Nothing.
    ''' </summary>
    Default Public Property TexteArg(ByVal NomArg As String) As String
        Get
            If IsInit AndAlso Not Args Is Nothing AndAlso Args.ArgExist(NomArg.ToUpper) AndAlso Args(NomArg.ToUpper).IsInit Then
                Return Args(NomArg.ToUpper).Texte
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Texte
    End Function

    ''' <summary>
    ''' Ligne begins with the option name, and the rest is joined with single spaces into Texte. For
    ''' OPT a b, three tokens raise an error when IsPlusieursMots is False; otherwise Texte becomes
    ''' 'a b'. Any non-empty line marks the option as set, even one that then fails.
    ''' </summary>
    Public Sub Add(ByVal Ligne As String)
        Dim Args() As String

        If Ligne = Nothing Then Exit Sub
        IsInit = True
        With Ligne
            Args = .Split(New Char() {" "c})
            If Args.Length > 1 Then
                If IsAvecTexte = False Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "L'option " & Args(0).ToUpper & " ne doit pas posséder d'arguments.")
                Else
                    ' Texte is cleared only when new text is present; a line holding just the name
                    ' keeps any earlier Texte.
                    Texte = Nothing
                    If Args.Length > 2 And IsPlusieursMots = False Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "L'option " & Args(0).ToUpper & " ne doit posséder qu'un arguments.")
                    Else
                        For I As Integer = 1 To Args.Length - 1
                            Texte = Texte & Args(I) & " "
                        Next
                        Texte = Texte.Trim
                    End If
                End If
            End If
        End With
        ' MyArgs.Add splits on spaces and then on '=', so NAME = v would reach it as three tokens.
        ' The replacement pairs pull spaces away from '=' and ',', add one after ')', and then
        ' target doubled spaces.
        If IsAvecArguments And Texte <> Nothing Then
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, " =", "=")
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, "= ", "=")
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, " ,", ",")
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, ", ", ",")
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, ")", ") ")
            Texte = MyEditeurFonctions.ReplaceChaine(Texte, "  ", " ")
            If Not Me.Args Is Nothing Then
                Me.Args.Add(Texte)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts with a warning line naming the option, then adds one line per argument that has a
    ''' message. The result is empty when no argument has a message.
    ''' </summary>
    Public Function GetMessages() As String
        If IsMessages() Then
            Dim Ctn As String = "ATTENTION:" & vbTab & "Option " & Nom & ". Le traitement continue." & vbCrLf
            For Each myEntry As System.Collections.DictionaryEntry In Args
                Dim mArg As MyArg = CType(myEntry.Value, MyArg)
                If mArg.IsMessage Then
                    Ctn &= mArg.Message & vbCrLf
                End If
            Next
            Return Ctn
        Else
            Return ""
        End If
    End Function
    Function IsMessages() As Boolean
        Return Args.IsMessages
    End Function

    ''' <summary>
    ''' Returns Texte once the option is set, otherwise Defaut, and never Nothing. A value longer
    ''' than two characters wrapped in single quotes loses them and has \' turned into ', so 'it\'s'
    ''' gives it's.
    ''' </summary>
    Public Function GetString(Optional ByVal Defaut As String = "") As String
        Dim Resultat As String = Defaut

        If IsInit Then
            Resultat = Texte
        End If

        If Resultat = Nothing Then Return ""
        If Resultat.Length > 2 AndAlso Resultat.StartsWith("'") And Resultat.EndsWith("'") Then
            Resultat = Resultat.Substring(1, Resultat.Length - 2).Replace("\'", "'")
        End If

        Return Resultat
    End Function

    ''' <summary>
    ''' Writes the name and three flags at the given depth, then the arguments at that same depth
    ''' when the option takes them. Symbole, Description and Texte are not written.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Dim nTab As String = ""
        Dim Ctn As String

        For K As Integer = 1 To Niveau
            nTab = nTab & vbTab
        Next

        Ctn = nTab & "<NomAvecCasse>" & NomAvecCasse & "</NomAvecCasse>" & vbCrLf
        Ctn &= nTab & "<IsAvecTexte>" & IsAvecTexte.ToString & "</IsAvecTexte>" & vbCrLf
        Ctn &= nTab & "<IsPlusieursMots>" & IsPlusieursMots.ToString & "</IsPlusieursMots>" & vbCrLf
        Ctn &= nTab & "<IsAvecArguments>" & IsAvecArguments.ToString & "</IsAvecArguments>" & vbCrLf

        If Me.IsAvecArguments AndAlso Not Me.Args Is Nothing Then
            Ctn &= Me.Args.GetXML(Niveau)
        End If

        Return Ctn
    End Function

    ''' <summary>
    ''' Produces a header row and a value row, with Oui or Non for each flag. An option with
    ''' arguments gets a third row whose four-column cell nests the arguments table.
    ''' </summary>
    Public Function GetHTML(ByVal Niveau As Integer) As String
        Dim nTab As String = ""

        For K As Integer = 1 To Niveau
            nTab = nTab & vbTab
        Next

        Dim nTab1 As String = nTab & vbTab

        Dim Ctn As String = nTab & "<TR>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionTitre'>Option</TD>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionTitre'>Description</TD>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionTitre'>Texte</TD>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionTitre'>Multiple</TD>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionTitre'>Arguments</TD>" & vbCrLf
        Ctn &= nTab & "</TR>" & vbCrLf
        Ctn &= nTab & "<TR>" & vbCrLf
        Ctn &= nTab1 & "<TD class='OptionNom'>" & NomAvecCasse & "</TD>" & vbCrLf
        Ctn &= nTab1 & "<TD class='Option'>" & Description.Replace(vbCrLf, "<BR>") & "</TD>" & vbCrLf
        If IsAvecTexte Then
            Ctn &= nTab1 & "<TD class='Option'>Oui</TD>" & vbCrLf
        Else
            Ctn &= nTab1 & "<TD class='Option'>Non</TD>" & vbCrLf
        End If
        If IsPlusieursMots Then
            Ctn &= nTab1 & "<TD class='Option'>Oui</TD>" & vbCrLf
        Else
            Ctn &= nTab1 & "<TD class='Option'>Non</TD>" & vbCrLf
        End If
        If IsAvecArguments Then
            Ctn &= nTab1 & "<TD class='Option'>Oui</TD>" & vbCrLf
        Else
            Ctn &= nTab1 & "<TD class='Option'>Non</TD>" & vbCrLf
        End If
        Ctn &= nTab & "</TR>" & vbCrLf
        If IsAvecArguments Then
            Ctn &= nTab & "<TR>" & vbCrLf
            Ctn &= nTab1 & "<TD class='Option'>" & vbCrLf
            Ctn &= nTab1 & "</TD>" & vbCrLf
            Ctn &= nTab1 & "<TD Colspan='4'>" & vbCrLf
            If Not Me.Args Is Nothing Then
                Ctn &= Me.Args.GetHTML(Niveau)
            End If
            Ctn &= nTab1 & "</TD>" & vbCrLf
            Ctn &= nTab & "</TR>" & vbCrLf
        End If

        Return Ctn
    End Function

    ''' <summary>
    ''' Copies every field, and Args is cloned through MyArgs.Clone rather than shared with the
    ''' original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewOption As New MyOption
        NewOption.NomProc = Me.NomProc
        NewOption.Nom = Me.Nom
        NewOption.Symbole = Me.Symbole
        NewOption.Description = Me.Description
        NewOption.NomAvecCasse = Me.NomAvecCasse
        NewOption.Texte = Me.Texte
        NewOption.IsAvecTexte = Me.IsAvecTexte
        NewOption.IsPlusieursMots = Me.IsPlusieursMots
        NewOption.IsAvecArguments = Me.IsAvecArguments
        NewOption.IsInit = Me.IsInit
        If Not Me.Args Is Nothing Then
            NewOption.Args = CType(Me.Args.Clone, MyArgs)
        End If
        NewOption.OrdreExecution = Me.OrdreExecution
        Return NewOption
    End Function
End Class
