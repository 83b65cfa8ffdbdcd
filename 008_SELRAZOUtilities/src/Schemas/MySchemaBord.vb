' Keeps a named, ordered list of MyBord borders and reads and writes it as a SchemaBord XML
' element. A schema is filled in one of three ways: by copying a schema from the MySchemaBords
' registry, by reading XML, or by running a procedure through SetProcOptions. That procedure
' checks the NOM, REPLACE and OUVRE options and may seed the list from an existing schema. It then
' runs each option in order, with BORDURE options appending clones of borders from MyBords, and
' finally adds the schema to MySchemaBords under the chosen name. Add, Insert, Remove and Clear
' each raise a specific item event followed by CollectionChanged. Progress and warnings go out
' through InfoLog.
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports System.Text
Imports System.Xml.XPath

Namespace Schemas

    Public Class MySchemaBord
        Inherits MyXMLObjectFactory
        Implements ICloneable
        Implements IEnumerable(Of MyBord)

        ''' <summary>
        ''' Fatal error: SetProcOptions catches it in the option loop and rethrows its message as
        ''' InvalidCastException, which stops the procedure. The MyOption overload prefixes
        ''' "ERREUR:" and the option name.
        ''' </summary>
        Private Class MyErreurException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & _
                         ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Warning: caught in the SetProcOptions option loop and only passed to InfoLog, so the
        ''' remaining options still run.
        ''' </summary>
        Private Class MyAttentionException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & _
                         ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class


        ''' <summary>
        ''' Order is meaningful: it sets Item indexes, the indexes in event args and the order of
        ''' Bord elements in the XML.
        ''' </summary>
        Private mListeBords As New List(Of MyBord)

#Region "Events"
        Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
        Public Event InfoLog As InfoLogEventHandler
#End Region


        ''' <summary>
        ''' With HasInit True, copies the name and borders of the registered "Defaut" schema when
        ''' the registry returns one. With False the schema starts empty and unnamed, which is how
        ''' Clone avoids that copy.
        ''' </summary>
        Public Sub New(ByVal HasInit As Boolean)
            MyBase.New()
            If HasInit Then
                Dim schmbd As MySchemaBord = CType(MySchemaBords.Instance.Item("Defaut"), MySchemaBord)
                If schmbd IsNot Nothing Then
                    Me.Nom = schmbd.Nom
                    GetProprietesFromOpen(schmbd)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Delegates to New(True), so a schema built without arguments starts as a copy of
        ''' "Defaut".
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub
        ''' <summary>
        ''' An unregistered name leaves the schema empty with Nom unset, and no exception is thrown.
        ''' </summary>
        Public Sub New(ByVal Nom As String)
            MyBase.New()
            If MySchemaBords.Instance.ContainsKey(Nom) Then
                Dim schmbd As MySchemaBord = CType(MySchemaBords.Instance.Item(Nom), MySchemaBord)
                If schmbd IsNot Nothing Then
                    Me.Nom = schmbd.Nom
                    GetProprietesFromOpen(schmbd)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces the contents with clones of S's borders, so later edits to one schema do not
        ''' reach the other's MyBord objects. Nom is not copied. Clear raises its events first, then
        ''' each Add raises its own pair.
        ''' </summary>
        Public Sub GetProprietesFromOpen(ByVal S As MySchemaBord)
            Clear()
            For i As Integer = 0 To S.Liste.Count - 1
                Add(CType(S.Item(i).Clone, MyBord))
            Next
        End Sub

        ''' <summary>
        ''' An object of any other type is ignored without error.
        ''' </summary>
        Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
            If TypeOf ob Is MySchemaBord Then
                Dim C As MySchemaBord = CType(ob, MySchemaBord)
                GetProprietesFromOpen(C)
            End If
        End Sub

#Region "Fonctions Globales"
        ''' <summary>
        ''' Requires the NOM option with a non-empty NOM1 value. A name that is already registered
        ''' also needs REPLACE. Every path without NOM throws, so NomFichier is always assigned
        ''' before the registration at the end.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim dend As DateTime = Now()
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc SCHEMABORDURE, " & dend.ToLongDateString() & " " & dend.ToLongTimeString())
            onInfoLog("")
            Dim NomFichier As String

            If P.OptionExistAndInit("NOM") Then
                If Not P.Item("NOM1").IsInit Then
                    Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
                End If

                NomFichier = P.Item("NOM1").GetString

                If NomFichier = "" Then
                    Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un schéma prédéfini")
                End If

                ' Example: NOM1 "Cadre" is already in MySchemaBords and REPLACE is absent, so the
                ' procedure stops before any option runs.
                If Not P.OptionExistAndInit("REPLACE") AndAlso _
                    MySchemaBords.Instance.ContainsKey(NomFichier) Then
                    Throw New MyErreurException("le schéma prédéfini " & NomFichier & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                End If

                ' Seeding happens before the option loop, so BORDURE borders are appended after
                ' the opened schema's borders. An unknown OUVRE name only logs a warning and
                ' leaves the list as it was.
                If P.OptionExistAndInit("OUVRE") AndAlso P.Item("OUVRE1").Args("NOM").IsInit Then
                    If MySchemaBords.Instance.ContainsKey(P.Item("OUVRE1").Args("NOM").GetString) Then
                        Dim schm As MySchemaBord = CType(MySchemaBords.Instance.Item(P.Item("OUVRE1").Args("NOM").GetString), MySchemaBord)
                        If schm IsNot Nothing Then
                            Me.GetProprietesFromOpen(schm)
                        End If
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "Le schéma prédéfini " & P.Item("OUVRE1").Args("NOM").GetString & " n'existe pas.")
                    End If
                End If

            Else
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
            End If

            ' Options run by execution order from 1 to GetNbLignesMultipleExecution. Any failure
            ' except a warning leaves the loop as InvalidCastException, so the schema is not
            ' registered.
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

            ' Reached only when every option ran without a fatal error.
            MySchemaBords.Instance.Add(NomFichier, Me)
            onInfoLog("NOTE:" & vbTab & "Le schéma prédéfini " & NomFichier & " est créé.")


            Dim finld As DateTime = DateTime.Now
            ' The elapsed time is measured from dend, which was captured at the start of the
            ' procedure.
            Dim dif As TimeSpan = finld.Subtract(dend)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc SCHEMABORDURE, le traitement a pris : " & FormatIntervalTemps(dif))
            onInfoLog("")
        End Sub


        ''' <summary>
        ''' An uninitialised option is fatal. Initialised options whose name does not start with
        ''' BORDURE are accepted and do nothing.
        ''' </summary>
        Private Sub ExecuteOption(ByVal Op As MyOption)
            If Not Op.IsInit Then
                Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
            End If
            If Op.Nom.StartsWith("BORDURE") Then
                GestionBORDURE(Op)
            End If
        End Sub


        ''' <summary>
        ''' Without a NOM argument the option does nothing, and an unknown name is fatal. Each call
        ''' appends a fresh clone, so naming the same border twice adds it twice.
        ''' </summary>
        Private Sub GestionBORDURE(ByVal Op As MyOption)
            If Op.Args("NOM").IsInit Then
                Dim Nom As String = Op.Args("NOM").GetString
                If MyBords.Instance.ContainsKey(Nom) Then
                    Dim Br As MyBord = CType(MyBords.Instance.Item(Nom), MyBord)
                    Add(CType(Br.Clone, MyBord))
                Else
                    Throw New MyErreurException("La bordure prédéfinie " & Nom & " n'existe pas.")
                End If
            End If
        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub
#End Region


        ''' <summary>
        ''' Indexes outside 0 to Count-1 throw from List. The setter replaces the item without
        ''' raising any event.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As MyBord
            Get
                Return mListeBords(Index)
            End Get
            Set(ByVal value As MyBord)
                mListeBords.Item(Index) = value
            End Set
        End Property

        Private Property Liste() As List(Of MyBord)
            Get
                Return mListeBords
            End Get
            Set(ByVal value As List(Of MyBord))
                mListeBords = value
            End Set
        End Property


        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.SchemaBords
            End Get
        End Property

        ''' <summary>
        ''' Signals a clear through ItemInserted and CollectionChanged with index -1 and a
        ''' placeholder MyBord(False). Listeners tell a clear apart by that -1 index.
        ''' </summary>
        Public Sub Clear()
            ' Vide tt la collection
            Liste.Clear()
            Dim args As New MySchemaBordEventArgs(-1, New MyBord(False))
            ' On lance l'évènement
            OnItemInserted(args)
            OnCollectionChanged(args)
        End Sub


        ''' <summary>
        ''' The item is read before RemoveAt so the event args carry the removed border and its
        ''' former index.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer)
            ' On stocke la valeur de cet item
            Dim it As MyBord = Me.Item(Index)
            ' On le supprime
            Liste.RemoveAt(Index)
            Dim args As New MySchemaBordEventArgs(Index, it)
            ' On lance l'évènement
            OnItemRemoved(args)
            OnCollectionChanged(args)
        End Sub

        ''' <summary>
        ''' The event index is Count-1 after adding, which is the new item's position: adding to a
        ''' list of 2 reports index 2.
        ''' </summary>
        Public Sub Add(ByVal ob As MyBord)
            ' On ajoute un nouvel item à la collection
            Liste.Add(ob)
            ' On lance l'évènement
            Dim args As New MySchemaBordEventArgs(Liste.Count - 1, ob)
            OnItemInserted(args)
            OnCollectionChanged(args)
        End Sub

        ''' <summary>
        ''' Valid indexes run from 0 to Count. Items at and after index shift up by one.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal ob As MyBord)
            ' On insert en position Index le nouvel item à la collection
            Liste.Insert(index, ob)
            ' On lance l'évènement
            Dim args As New MySchemaBordEventArgs(index, ob)
            OnItemInserted(args)
            OnCollectionChanged(args)
        End Sub

        Public Function Count() As Integer
            Return Liste.Count
        End Function

        Public Function IndexOf(ByVal p As MyBord) As Integer
            Return Liste.IndexOf(p)
        End Function


        ''' <summary>
        ''' The Draw overloads are empty, so a schema itself draws nothing.
        ''' </summary>
        Public Overrides Sub Draw(g As Drawing.Graphics, P() As Drawing2D.GraphicsPath, Closed As Boolean)

        End Sub

        Public Overrides Sub Draw(g As Drawing.Graphics, P As Drawing2D.GraphicsPath, Closed As Boolean)

        End Sub

        Public Overrides Sub Draw(g As Drawing.Graphics, x As Double, y As Double)

        End Sub

        ''' <summary>
        ''' True only when the schema is named and Nom parses, case-insensitively, to an
        ''' InternalEnum value other than None. For example, "defaut" gives Defaut and returns True,
        ''' while "Cadre" fails to parse, falls back to None and returns False. Enum.TryParse also
        ''' accepts numeric text, so "0" counts as Defaut.
        ''' </summary>
        Public Overrides Function IsInterne() As Boolean
            If Me.Nom <> "" And Me.IsNamed Then
                Dim intrn As InternalEnum = InternalEnum.None
                If Not [Enum].TryParse(Me.Nom, True, intrn) Then intrn = InternalEnum.None
                If intrn <> InternalEnum.None Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Writes the opening tag with the Nom attribute, indented by niveau tabs, and each border
        ''' one level deeper, then closes the element. For example, niveau 1 gives a tab followed by
        ''' &lt;SchemaBord Nom="X"&gt;.
        ''' </summary>
        Public Overrides Function GetXMLAll(niveau As Integer) As String
            Dim sc As New StringBuilder
            Dim n As String = ""
            For i As Integer = 1 To niveau
                n &= vbTab
            Next
            Dim n2 As String = n & vbTab
            sc.Append(n & "<SchemaBord Nom=""" & Me.Nom & """>" & vbNewLine)
            For i As Integer = 0 To Me.Count - 1
                Dim bord As MyBord = Me(i)
                sc.Append(bord.GetXML(False, niveau + 1))
            Next
            MyXML.SetBaliseFerme(sc, niveau, "SchemaBord")
            Return sc.ToString()
        End Function

        ''' <summary>
        ''' Sets Nom only from a non-empty attribute. Bord children are appended to whatever the
        ''' list already holds, so calling this on a filled schema keeps the old borders.
        ''' </summary>
        Public Overrides Sub SetXMLBulk(It As XPathNodeIterator)
            Dim s As String = It.Current.GetAttribute("Nom", "")
            If s <> "" Then
                Me.Nom = s
            End If
            Dim It2 As XPathNodeIterator = It.Current.Select("Bord")
            While It2.MoveNext()
                Dim bord As New MyBord(False)
                bord.SetXMLAll(It2)
                Add(bord)
            End While

        End Sub

        ''' <summary>
        ''' Returns the base text followed by one line per border, in list order.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = MyBase.ToString

            For i As Integer = 0 To Liste.Count - 1
                ToString &= vbNewLine & Item(i).ToString
            Next
        End Function

        Public Overrides Sub SetColor(ByVal c As System.Drawing.Color)
            '' rien
        End Sub

        ''' <summary>
        ''' The cast throws InvalidCastException for any other type. Borders are compared in order
        ''' with MyBord's = operator, so the same borders in a different order are unequal. Nom is
        ''' not compared.
        ''' </summary>
        Public Overrides Function Egale(ByVal ob As IClipBoardable) As Boolean
            Dim C As MySchemaBord = CType(ob, MySchemaBord)
            If C.Count <> Count() Then
                Return False
            End If
            For i As Integer = 0 To Count() - 1
                Dim A1 As MyBord = Me.Item(i)
                Dim A2 As MyBord = C.Item(i)
                If Not A1 = A2 Then
                    Return False
                End If
            Next
            Return True
        End Function

        '' Surcharges des méthodes standards
        Public Overloads Function GetXMLNamed(niveau As Integer) As String
            ' Emits only a self-closing tag that references the schema by name, with no borders.
            Dim s As String = ""
            Dim n As String = ""
            For i As Integer = 1 To niveau
                n &= vbTab
            Next
            s &= n & "<SchemaBord Nom=""" & Me.Nom & """/>" & vbNewLine
            Return s
        End Function

        ''' <summary>
        ''' The opening tag comes from MyXML.SetBaliseOuvre rather than being written here with the
        ''' Nom attribute as GetXMLAll does. With IsHeader, an XML declaration and a blank line come
        ''' first.
        ''' </summary>
        Overloads Function GetXML(IsHeader As Boolean, niveau As Integer) As String
            Dim sc As New StringBuilder
            If IsHeader Then
                sc.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sc.Append(vbNewLine)
                sc.Append(vbNewLine)
            End If
            MyXML.SetBaliseOuvre(sc, niveau, "SchemaBord")
            For i As Integer = 0 To Me.Count - 1
                Dim bord As MyBord = Me(i)
                sc.Append(bord.GetXML(False, niveau + 1))
            Next
            MyXML.SetBaliseFerme(sc, niveau, "SchemaBord")
            Return sc.ToString()
        End Function

        ''' <summary>
        ''' Uses New(False) so the clone does not first copy "Defaut". Each border is cloned, and
        ''' Add raises events on the new instance.
        ''' </summary>
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            Dim s As New MySchemaBord(False) With {.Nom = Me.Nom}
            For Each ps As MyBord In Me
                s.Add(CType(ps.Clone, MyBord))
            Next
            Return s
        End Function

        Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
            Return Nothing
        End Function


#Region "Enumerateur"
        ''' <summary>
        ''' Enumerates the live list, so adding or removing borders during a For Each throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Utilities.Dessin.MyBord) Implements System.Collections.Generic.IEnumerable(Of Utilities.Dessin.MyBord).GetEnumerator
            Return mListeBords.GetEnumerator()
        End Function

        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mListeBords.GetEnumerator()
        End Function

#End Region


#Region "Evènements"
        'liste des évènements
        Public Event CollectionChanged As EventHandler(Of MySchemaBordEventArgs)
        Public Event ItemInserted As EventHandler(Of MySchemaBordEventArgs)
        Public Event ItemRemoved As EventHandler(Of MySchemaBordEventArgs)
        Public Event ItemReplaced As EventHandler(Of MySchemaBordEventArgs)
        Public Event ItemsCleared As EventHandler(Of MySchemaBordEventArgs)

        'méthodes permettant de lever les évènements (pattern classique)
        Protected Overridable Sub OnCollectionChanged(ByVal e As MySchemaBordEventArgs)
            ' On vérifie si une quelconque méthode à été associée à l'évènement
            RaiseEvent CollectionChanged(Me, e)
        End Sub

        Protected Overridable Sub OnItemInserted(ByVal e As MySchemaBordEventArgs)
            ' On vérifie si une quelconque méthode à été associée à l'évènement
            RaiseEvent ItemInserted(Me, e)
        End Sub

        Protected Overridable Sub OnItemRemoved(ByVal e As MySchemaBordEventArgs)
            ' On vérifie si une quelconque méthode à été associée à l'évènement
            RaiseEvent ItemRemoved(Me, e)
        End Sub

        Protected Overridable Sub OnItemReplaced(ByVal e As MySchemaBordEventArgs)
            ' On vérifie si une quelconque méthode à été associée à l'évènement
            RaiseEvent ItemReplaced(Me, e)
        End Sub

        Protected Overridable Sub OnItemsCleared(ByVal e As MySchemaBordEventArgs)
            ' On vérifie si une quelconque méthode à été associée à l'évènement
            RaiseEvent ItemsCleared(Me, e)
        End Sub

#End Region

        ''' <summary>
        ''' IsInterne uses None, set apart at 99, as the "not internal" result. Defaut is the only
        ''' other member.
        ''' </summary>
        Private Enum InternalEnum
            Defaut
            None = 99
        End Enum

    End Class

End Namespace
