' Holds a named, ordered list of background definitions that can be copied from stored schemes,
' built from a SCHEMA procedure, and written to or read from XML. A SCHEMA procedure requires a
' NOM option, can seed the list from an existing scheme through OUVRE, and then runs the options
' in execution order. Each BACKGROUND option appends a clone of a stored background. The finished
' scheme is registered in the shared scheme store under its name. Every copy path clones each
' background, so a scheme never shares background instances with its source.
Imports System.Drawing
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config

Namespace Schemas
Public Class MySchemaCouleur
    Inherits MyXMLObjectFactory
    Implements ICloneable
    Implements IEnumerable(Of MyBackground)


    Public Event InfoLog(ByVal Info As String)

    ''' <summary>
    ''' Built-in scheme names; IsInterne matches a scheme's name against these, case-insensitively.
    ''' None is the value for no match.
    ''' </summary>
    Private Enum InternalEnum
        Defaut
        Mosaique
        Pastels
        Pente
        Courbes
        None = 99
    End Enum

#Region "private"

    ''' <summary>
    ''' Single backing store for the scheme; Item, Count and the enumerators read this field
    ''' directly, so they follow any list assigned through Liste.
    ''' </summary>
    Private mListeBackgrounds As New List(Of MyBackground)
#End Region

#Region "public"

    Default Public Property Item(ByVal Index As Integer) As MyBackground
        Get
            Return mListeBackgrounds.Item(Index)
        End Get
        Set(ByVal Value As MyBackground)
            mListeBackgrounds.Item(Index) = Value
        End Set
    End Property

    Public Property Liste As List(Of MyBackground)
        Get
            Return mListeBackgrounds
        End Get
        Set(ByVal Value As List(Of MyBackground))
            ' Replaces the list reference itself, so the caller's list and this scheme share later
            ' changes.
            mListeBackgrounds = Value
        End Set
    End Property


   Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.SchemaCouleurs
        End Get
    End Property

#End Region
    ''' <summary>
    ''' The option overload builds a two-line message saying that processing stops. SetProcOptions
    ''' turns this exception into an InvalidCastException, which ends the procedure.
    ''' </summary>
    Private Class MyErreurException
        Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' The option overload builds a two-line message saying that processing continues.
    ''' SetProcOptions only logs this exception and moves on to the next option.
    ''' </summary>
    Private Class MyAttentionException
        Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' With HasInit True, the scheme starts as a copy of the stored "Defaut" entry, if one exists.
    ''' With False it starts empty, which is what Clone uses before filling the list itself.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        If HasInit Then
            Dim x As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject)("Defaut")
            If Not x Is Nothing Then
                Nom = x.Nom
                GetProprietesFromOpen(x)
            End If
        End If
    End Sub

    Public Sub New()
        Me.New(True)
    End Sub


    ''' <summary>
    ''' permet d'hériter à partir d'un objet prédéfini
    ''' </summary>
    ''' <param name="Nom"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Nom As String)
        ' Nothing is copied when the name is absent from the scheme store, so the instance stays
        ' unnamed and empty.
        If MySchemaCouleurs.Instance.ContainsKey(nom) Then
            Dim x As MySchemaCouleur = MyInstanceFactory.Instance(TypeObject)(nom)
            If Not x Is Nothing Then
                Me.Nom = x.Nom
                GetProprietesFromOpen(x)
            End If
        End If
    End Sub

    ''' <summary>
    ''' récupère les propriétés à partir d'un objet initial de même type.
    ''' </summary>
    ''' <param name="S"></param>
    ''' <remarks></remarks>
    Public Sub GetProprietesFromOpen(S As MySchemaCouleur)
        ' The list is cleared before the copy loop reads S, so passing this same instance leaves
        ' it empty. Each item is cloned so that later edits to the source do not reach this
        ' scheme.
        Liste.Clear()

        For j = 0 To S.Count - 1
            Liste.Add(S.Item(j).Clone)
        Next
    End Sub

    Public Overrides Sub GetProprietesFrom(ob As IClipBoardable)
        ' Objects of any other type are ignored and the current list is kept.
        If TypeOf ob Is MySchemaCouleur Then
            Dim sc As MySchemaCouleur
            sc = ob
            GetProprietesFromOpen(sc)
        End If
    End Sub

    Public Sub SetProcOptions(ByVal P As Selrazo.Config.MyProc)
        Dim DebutTraitement As DateTime = Now

        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc SCHEMA, " & DebutTraitement.ToLongDateString & " " & DebutTraitement.ToLongTimeString)
        onInfoLog("")

        Dim wNomTemp As String

        ' NOM is mandatory: the procedure stops if it is missing or its value is empty. Unless
        ' REPLACE is present, it also stops when a scheme with that name is already stored.
        If P.OptionExistAndInit("NOM", 1) Then
            If P.Item("NOM1").IsInit = False Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
            End If
            wNomTemp = P.Item("NOM1").GetString("")
            If wNomTemp = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
            End If
            'verification de la présence du nom
            If Not P.OptionExistAndInit("REPLACE", 1) Then
                If MySchemaCouleurs.Instance.ContainsKey(wNomTemp) Then
                    Throw New MyErreurException("le texte prédéfini " & wNomTemp & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                End If
            End If
            ' OUVRE seeds the list from an existing scheme before any option runs. For example,
            ' OUVRE naming a scheme with 2 backgrounds, followed by one BACKGROUND option, gives 3
            ' backgrounds. An unknown name is only logged.
            If P.OptionExistAndInit("OUVRE", 1) Then
                If P.Item("OUVRE1").Args.Item("NOM").IsInit Then
                    If MySchemaCouleurs.Instance.ContainsKey(P.Item("OUVRE1").Args.Item("NOM").GetString("")) Then
                        Dim tx = CType(MySchemaCouleurs.Instance(P.Item("OUVRE1").Args.Item("NOM").GetString("")), MySchemaCouleur)
                        If Not tx Is Nothing Then
                            GetProprietesFromOpen(CType(tx, MySchemaCouleur))
                        End If
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "Le schéma prédéfini " & P.Item("OUVRE1").Args.Item("NOM").GetString("") & " n'existe pas.")
                    End If
                End If

            End If
        Else
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
        End If

        ' Options run in execution order. Errors end the procedure as an InvalidCastException
        ' carrying the message, while warnings are logged and the loop continues.
        For i = 1 To P.GetNbLignesMultipleExecution()
            Dim op = P.GetItemByExecutionOrder(i)
            Try
                ExecuteOption(op)
            Catch ex As MyErreurException
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                onInfoLog(ex.Message)
            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            End Try


        Next
        ' The scheme is registered only after every option has run, so a failing option leaves the
        ' store unchanged.
        MySchemaCouleurs.Instance.Add(wNomTemp, Me)
        onInfoLog("NOTE:" & vbTab & "Le schéma prédéfini " & wNomTemp & " est créé.")

        Dim duration As TimeSpan = DateTime.Now.Subtract(DebutTraitement)

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc SCHEMA, le traitement a pris : " & Fonctions.FormatIntervalTemps(duration))
        onInfoLog("")

    End Sub

    Private Sub ExecuteOption(ByVal Op As MyOption)
        ' An option that is not initialised stops the procedure. Options whose name does not begin
        ' with BACKGROUND are accepted but have no effect.
        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If
        If Op.Nom.StartsWith("BACKGROUND") Then
            GestionBACKGROUND(Op)
        End If

    End Sub

    Private Sub GestionBACKGROUND(Op As MyOption)
        Dim s As String
        Dim wx As MyXMLObjectFactory
        ' Without a NOM argument the option adds nothing. An unknown background name stops the
        ' procedure.
        If Op.Args("NOM").IsInit Then
            s = Op.Args("NOM").GetString("")
            If MyBackgrounds.Instance.ContainsKey(s) Then
                wx = MyBackgrounds.Instance(s)
                ' The stored background is cloned so that later edits to this scheme do not alter
                ' the stored entry.
                Dim B = wx.Clone
                Add(CType(B, MyBackground))
            Else
                Throw New MyErreurException("L'arrière plan prédéfini " & s & " n'existe pas.")
            End If
        End If

    End Sub
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

#Region "Code spécifique "

    Public Sub Remove(ByVal Index As Integer)
        Liste.RemoveAt(Index)
    End Sub

    Public Overloads Sub Add(ByVal ob As MyBackground)
        Liste.Add(ob)
    End Sub

    Public Overloads Sub Insert(ByVal Index As Integer, ByVal ob As MyBackground)
        Liste.Insert(Index, ob)
    End Sub

    Public Function Count() As Integer
        Return mListeBackgrounds.Count
    End Function

#End Region


    Public Overrides Sub Draw(g As Graphics, P() As Drawing2D.GraphicsPath, Closed As Boolean)

    End Sub


    Public Overrides Sub Draw(g As Graphics, P As System.Drawing.Drawing2D.GraphicsPath, Closed As Boolean)

    End Sub


    Public Overrides Sub Draw(g As Graphics, x As Double, y As Double)

    End Sub

    Public Overrides Function IsInterne() As Boolean
        ' Uses Enum.TryParse, ignoring case. For example, "pastels" parses to Pastels and returns
        ' True, while "Bleu" fails to parse, becomes None and returns False. Numeric text also
        ' parses: "99" gives None and returns False.
        If nom <> "" And IsNamed() Then
            Dim s As InternalEnum = InternalEnum.None
            If Not [Enum].TryParse(nom, True, s) Then s = InternalEnum.None
            If s <> InternalEnum.None Then
                Return True
            End If
        End If
        Return False
    End Function


    Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String

        Dim sb As New System.Text.StringBuilder
        Dim Sauts As String = ""
        Dim SautsPlus As String
        ' The indent is one tab per level. For example, niveau 2 puts two tabs before the opening
        ' tag, and each background is written at level 3.
        For i = 1 To niveau
            Sauts += vbTab
        Next
        SautsPlus = Sauts & vbTab
        sb.Append(Sauts & "<Schema Nom=" & Chr(34) & nom & Chr(34) & ">" & vbCrLf)
        For i = 0 To Count() - 1
            Dim b = Item(i)
            sb.Append(b.GetXML(False, niveau + 1))
        Next

        MyXML.SetBaliseFerme(sb, niveau, "Schema")


        Return sb.ToString


    End Function


    ''' <summary>
    ''' The name is overwritten only when the Nom attribute is non-empty. Background children are
    ''' appended to the existing list without clearing it, so loading into a non-empty scheme keeps
    ''' the earlier items.
    ''' </summary>
    Public Overrides Sub SetXMLBulk(It As Xml.XPath.XPathNodeIterator)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then
            Me.Nom = Nom
        End If
        Dim It2 = It.Current.Select("Background")
        Do While It2.MoveNext
            Dim b As New MyBackground(False)
            b.SetXMLAll(It2)
            Liste.Add(b)
        Loop

    End Sub


    ''' <summary>
    ''' Returns the base text followed by one line per background, in list order.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = MyBase.ToString
        For i = 0 To Liste.Count - 1
            s &= vbCrLf & Item(i).ToString
        Next
        Return s
    End Function

    Public Overrides Function Egale(ob As IClipBoardable) As Boolean
        Dim w As MySchemaCouleur = ob
        ' Backgrounds are compared by reference, so two schemes holding separate clones of the
        ' same backgrounds compare as different.
        If w.Count <> Count() Then
            Return False
        End If
        For i = 0 To Count() - 1
            Dim b1 = Item(i)
            Dim b2 = w.Item(i)
            If b1 IsNot b2 Then
                Return False
            End If
        Next

        Return True
    End Function


    Public Overrides Sub SetColor(ByVal c As System.Drawing.Color)
        'on de peut pas modifier tout le schéma
    End Sub


#Region "Nommé"
    ''' <summary>
    ''' un texte de nom est une simulation de nom à partir d'un nom prédéfini
    ''' </summary>
    ''' <param name="niveau"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetXMLNamed(ByVal niveau As Integer) As String
        Dim s As String = ""
        Dim Sauts As String = ""
        For i = 1 To niveau
            Sauts += vbTab
        Next
        ' Writes only a self-closing tag carrying the name. A reader must resolve the backgrounds
        ' from the stored scheme of that name.
        s &= Sauts & "<Schema Nom=" & Chr(34) & nom & Chr(34) & "/>" & vbCrLf
        Return s
    End Function
#End Region

    ''' <summary>
    ''' Unlike GetXMLAll, this does not write the Nom attribute itself. When IsHeader is True, it
    ''' first writes an XML declaration and two line breaks.
    ''' </summary>
    Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sb As New System.Text.StringBuilder
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(sb, niveau, "Schema")

        For i = 0 To Count() - 1
            Dim b = Item(i)
            sb.Append(b.GetXML(False, niveau + 1))
        Next

        MyXML.SetBaliseFerme(sb, niveau, "Schema")

        Return sb.ToString
    End Function

    Public Overrides Function Clone() As Object Implements ICloneable.Clone
        ' Built with HasInit False, so the "Defaut" backgrounds are not loaded before the copies
        ' are added.
        Dim w As New MySchemaCouleur(False)
        w.Nom = Nom

        For Each B As MyBackground In Liste
            w.Liste.Add(CType(B.Clone, MyBackground))
        Next


        Return w
    End Function
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Return Nothing
    End Function

#Region "Iterator"

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of MyBackground) Implements System.Collections.Generic.IEnumerable(Of MyBackground).GetEnumerator
        Return mListeBackgrounds.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mListeBackgrounds.GetEnumerator
    End Function


#End Region

End Class
End Namespace
