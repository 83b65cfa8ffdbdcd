' Keeps a named schema as an ordered list of arrows, built by copying a library entry, by reading
' XML, or by running a procedure's options, and it also supplies the bullet-schema library and its
' preview images. MySchemaFleche owns a private list, and its Add, Insert, Remove and Clear
' methods each raise a specific event followed by CollectionChanged. SetProcOptions needs a
' non-empty NOM option, can start from an existing schema named by OUVRE, appends one library
' arrow per FLECHE option, and then registers itself in the MySchemaFleches library. Arrows taken
' from a library entry are cloned, so later edits do not reach the library. MySchemaPuces is a
' lazily created shared library whose GetListe draws one thumbnail per schema.
Imports System.Drawing
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin

Namespace Schemas
''' <summary>
''' Classe qui enregistre les informations d'un ensemble de flèches (appelé Schéma) comme étant :
''' une Flèche : MyFleche
''' un Schéma : MySchemaFleche
''' une Bibliotheque de Schémas : MySchemaFleches
''' </summary>
Partial Public Class MySchemaFleche
    Inherits MyXMLObjectFactory
    Implements ICloneable
    Implements IEnumerable(Of MyFleche)

    ''' <summary>
    ''' Backing store for the arrows, in drawing order; the Liste property and the indexer both read
    ''' this same list.
    ''' </summary>
    Private mListeFleches As New List(Of MyFleche)
    ''' <summary>
    ''' With HasInit True the new schema copies the name and arrows of the library entry "Defaut"
    ''' when one exists. False gives an empty schema, which Clone uses so it does not load the
    ''' default first.
    ''' </summary>
    Public Sub New(HasInit As Boolean)
        If HasInit = True Then
            Dim ob As MySchemaFleche = MySchemaFleches.Instance("Defaut")
            If ob IsNot Nothing Then
                Me.Nom = ob.Nom
                GetProprietesFromOpen(ob)
            End If
        End If
    End Sub

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' If no library entry has this name, the schema stays empty and its name is left unset.
    ''' </summary>
    Public Sub New(Nom As String)
        If MySchemaFleches.Instance.ContainsKey(Nom) Then
            Dim ob As MySchemaFleche = MySchemaFleches.Instance.Item(Nom)
            If ob IsNot Nothing Then
                Me.Nom = ob.Nom
                GetProprietesFromOpen(ob)
            End If
        End If
    End Sub

#Region "Copie des propriétés d'un Schéma, identiques à celles d'un autre Schéma"
    ''' <summary>
    ''' Procedure qui copie les propriétés dans le Schéma
    ''' </summary>
    Public Sub GetProprietesFromOpen(S As MySchemaFleche)
        ' Existing arrows are removed before copying, so the result matches S exactly and is not
        ' merged into it.
        Me.Clear()
        For i As Integer = 0 To S.Count - 1
            ' Each arrow is cloned so that this schema and S never share arrow objects.
            Add(S(i).Clone)
        Next
    End Sub
    Public Overrides Sub GetProprietesFrom(ob As IClipBoardable)
        ' Any other clipboard type is ignored and leaves this schema unchanged.
        If TypeOf ob Is MySchemaFleche Then
            Dim O As MySchemaFleche = ob
            GetProprietesFromOpen(O)
        End If
    End Sub


#End Region

#Region "Gestion des Logs : Info, Erreur, et procedure initiale de la Procedure SETSCHEMAFLECHE"

#Region "initialisation des exception par defaut "
    ''' <summary>
    ''' Private error type. SetProcOptions catches it and rethrows it as InvalidCastException, which
    ''' stops the whole procedure.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, Op As MyOption)
            ' Builds a two-line message: the first line names the option and says processing
            ' stops, and the second carries the detail. Both lines start with "ERREUR:" and a tab.
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Warning type. When it is caught in SetProcOptions, its message is logged and the next option
    ''' still runs.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
#End Region

    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    ''' <summary>
    ''' Receives each log line written by SetProcOptions, including the empty lines used as spacing.
    ''' </summary>
    Public Event InfoLog As InfoLogEventHandler

    ''' <summary>
    ''' Builds this schema from procedure P and stores it in the schema library under the NOM value.
    ''' Error paths throw before anything is stored, so a failed run leaves the library unchanged.
    ''' </summary>
    Public Sub SetProcOptions(P As MyProc)
        Dim Nom As String
        Dim dateDebut As Date = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc SCHEMAFLECHE, " & dateDebut.ToLongDateString & " " & dateDebut.ToLongTimeString)
        onInfoLog("")

        '*******************************************************************************************************
        'Liste des Schémas prédéfinis
        If P.OptionExistAndInit("NOM", 1) Then
            If Not P("NOM1").IsInit Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
            End If
            Nom = P("NOM1").GetString("")
            If Nom = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un schéma prédéfini")
            End If
            ' Without REPLACE, an existing name is refused. With REPLACE, the check is skipped and
            ' the later Add at the end receives the existing key.
            If Not P.OptionExistAndInit("REPLACE", 1) Then
                If MySchemaFleches.Instance.ContainsKey(Nom) Then
                    Throw New MyErreurException("le schéma prédéfini " & Nom & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                End If
            End If

            ' OUVRE uses an existing schema's arrows as the starting content. A missing name only
            ' logs a warning, and the schema keeps whatever it already holds.
            If P.OptionExistAndInit("OUVRE", 1) Then
                If P("OUVRE1").Args("NOM").IsInit Then
                    If MySchemaFleches.Instance.ContainsKey(P("OUVRE1").Args("NOM").GetString("")) Then
                        Dim Ob As MySchemaFleche = MySchemaFleches.Instance.Item(P("OUVRE1").Args("NOM").GetString(""))
                        If Ob IsNot Nothing Then
                            GetProprietesFromOpen(Ob)
                        End If
                    Else
                        onInfoLog("ATTENTION:" & vbTab & "Le schéma prédéfini " & P("OUVRE1").Args("NOM").GetString("") & " n'existe pas.")
                    End If
                End If
            End If
        Else
            Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma prédéfini")
        End If

        '*******************************************************************************************************

        For iP As Integer = 1 To P.GetNbLignesMultipleExecution
            Dim Op As MyOption = P.GetItemByExecutionOrder(iP)
            Try
                ExecuteOption(Op)
            Catch ex As MyErreurException
                ' Every failure other than a warning is turned into an InvalidCastException that
                ' carries only the message, so the original exception type and inner exception are
                ' lost.
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                onInfoLog(ex.Message)
            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            End Try
        Next

        '*******************************************************************************************************
        MySchemaFleches.Instance.Add(Nom, Me)
        onInfoLog("NOTE:" & vbTab & "Le schéma prédéfini " & Nom & " est créé.")

        ' Elapsed time is measured from dateDebut, which is captured before the first log line.
        Dim IntervalleHorloge As TimeSpan = System.DateTime.Now.Subtract(dateDebut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc SCHEMAFLECHE, le traitement a pris : " & Fonctions.FormatIntervalTemps(IntervalleHorloge))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' An option that is not initialised stops the procedure. Names that do not start with "FLECHE"
    ''' are accepted and do nothing.
    ''' </summary>
    Private Sub ExecuteOption(Op As MyOption)

        If Not Op.IsInit Then
            Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        End If

        If Op.Nom.StartsWith("FLECHE") Then
            GestionFLECHE(Op)
        End If


    End Sub
    ''' <summary>
    ''' Appends a clone of the library arrow named by the NOM argument. If NOM is not initialised,
    ''' the option adds nothing. If the name is unknown, an error stops the procedure.
    ''' </summary>
    Private Sub GestionFLECHE(Op As MyOption)
        If Op.Args("NOM").IsInit Then
            Dim Nom As String = Op.Args("NOM").GetString("")
            If MyFleches.Instance.ContainsKey(Nom) Then
                Dim Ob As MyFleche = MyFleches.Instance.Item(Nom)
                Add(Ob.Clone)
            Else
                Throw New MyErreurException("La flèche prédéfinie " & Nom & " n'existe pas.")
            End If
        End If

    End Sub

    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
#End Region

#Region "Interface implementee"
    Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.SchemaFleches
        End Get
    End Property

    Private Property Liste As List(Of MyFleche)
        Get
            Return mListeFleches
        End Get
        Set(value As List(Of MyFleche))
            mListeFleches = value
        End Set
    End Property
    ''' <summary>
    ''' Raises ItemInserted and CollectionChanged with index -1 and a new empty arrow, not
    ''' ItemsCleared.
    ''' </summary>
    Public Sub Clear()
        Liste.Clear()
        Dim Args As New MySchemaFlecheEventArgs(-1, New MyFleche(False))
        OnItemInserted(Args)
        OnCollectionChanged(Args)
    End Sub
    ''' <summary>
    ''' Reads the arrow before removing it, so the event can report both the removed arrow and its
    ''' former index. An index out of range fails in the list before any event is raised.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim Ob As MyFleche = Me(Index)
        Liste.RemoveAt(Index)
        Dim Args As New MySchemaFlecheEventArgs(Index, Ob)
        OnItemRemoved(Args)
        OnCollectionChanged(Args)
    End Sub
    Public Sub Add(ob As MyFleche)
        Liste.Add(ob)
        ' The new arrow's index is Count - 1 after appending. For example, adding to a schema of 3
        ' arrows reports index 3.
        Dim Args As New MySchemaFlecheEventArgs(Liste.Count - 1, ob)
        OnItemInserted(Args)
        OnCollectionChanged(Args)
    End Sub
    Public Sub Insert(ByVal index As Integer, ByVal ob As MyFleche)
        Liste.Insert(index, ob)
        Dim Args As New MySchemaFlecheEventArgs(index, ob)
        OnItemInserted(Args)
        OnCollectionChanged(Args)
    End Sub
    ''' <summary>
    ''' Setting an item replaces it directly in the list and raises no event.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyFleche
        Get
            Return mListeFleches.Item(Index)
        End Get
        Set(value As MyFleche)
            mListeFleches.Item(Index) = value
        End Set
    End Property
    Public Function Count() As Integer
        Return Liste.Count
    End Function
    Public Function IndexOf(ByVal p As MyFleche) As Integer
        Return Liste.IndexOf(p)
    End Function
    Public Overrides Sub Draw(g As Graphics, P() As Drawing2D.GraphicsPath, Closed As Boolean)
    End Sub
    Public Overrides Sub Draw(g As Graphics, P As Drawing2D.GraphicsPath, Closed As Boolean)

    End Sub
    Public Overrides Sub Draw(g As Graphics, x As Double, y As Double)
    End Sub
    ''' <summary>
    ''' The name is parsed case-insensitively into InternalEnum. For example, "defaut" gives Defaut
    ''' and counts as internal, while a name that does not parse, or parses to None (99), does not.
    ''' </summary>
    Public Overrides Function IsInterne() As Boolean
        If Nom <> "" And IsNamed() Then
            Dim E As InternalEnum = InternalEnum.None
            If [Enum].TryParse(Of InternalEnum)(Nom, True, E) AndAlso E <> InternalEnum.None Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes the SchemaFleche element indented by niveau tabs, then each arrow one level deeper,
    ''' then the closing tag produced by MyXML.SetBaliseFerme.
    ''' </summary>
    Public Overrides Function GetXMLAll(niveau As Integer) As String
        Dim sXML As New System.Text.StringBuilder
        Dim BlancInit As String = ""
        For i As Integer = 1 To niveau
            BlancInit &= vbTab
        Next
        Dim Blanc As String = BlancInit & vbTab

        sXML.Append(BlancInit & "<SchemaFleche Nom=""" & Nom & """>" & vbCrLf)
        For i As Integer = 0 To Count() - 1
            Dim Ob As MyFleche = Me(i)
            sXML.Append(Ob.GetXML(False, niveau + 1))
        Next
        MyXML.SetBaliseFerme(sXML, niveau, "SchemaFleche")

        Return sXML.ToString
    End Function
    ''' <summary>
    ''' An empty or missing Nom attribute keeps the current name. Arrows read from the Fleche child
    ''' elements are appended after any arrows already present, because the list is not cleared
    ''' first.
    ''' </summary>
    Public Overrides Sub SetXMLBulk(It As System.Xml.XPath.XPathNodeIterator)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Nom <> "" Then Me.Nom = Nom

        Dim It2 As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Fleche")
        While It2.MoveNext
            Dim Ob As New MyFleche(False)
            Ob.SetXMLAll(It2)
            Add(Ob)
        End While

    End Sub

    ''' <summary>
    ''' Returns the base text followed by one line per arrow, in list order.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sRes As String = MyBase.ToString
        For i As Integer = 0 To Liste.Count - 1
            sRes &= vbCrLf & Me(i).ToString
        Next
        Return sRes
    End Function
    Public Overrides Sub SetColor(c As System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' Two schemas are equal only if they have the same count and each position holds arrows equal
    ''' under the = operator, so the order of the arrows matters.
    ''' </summary>
    Public Overrides Function Egale(ob As IClipBoardable) As Boolean
        Dim SL As MySchemaFleche = ob
        If SL.Count <> Count() Then Return False
        For i As Integer = 0 To Count() - 1
            Dim MyFlecheI As MyFleche = Me(i)
            Dim LPI As MyFleche = SL(i)
            If Not MyFlecheI = LPI Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Makes a deep copy: an empty schema that skips the default load, the same name, and a clone
    ''' of each arrow.
    ''' </summary>
    Public Overrides Function Clone() As Object Implements ICloneable.Clone
        Dim Res As New MySchemaFleche(False)
        Res.Nom = Nom
        For Each ob As MyFleche In Me
            Res.Add(ob.Clone)
        Next
        Return Res
    End Function
    Public Overrides Function CloneSansPositions(ob As Object) As Object
        Return Nothing
    End Function

#End Region

#Region "Enumerateur et IEnumerable Interfaces impémentées"
    ''' <summary>
    ''' Both enumerators walk the live backing list, so changing the schema during a For Each breaks
    ''' the enumeration.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of MyFleche) Implements _
         System.Collections.Generic.IEnumerable(Of MyFleche).GetEnumerator
        Return mListeFleches.GetEnumerator
    End Function
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements _
         System.Collections.IEnumerable.GetEnumerator
        Return mListeFleches.GetEnumerator
    End Function

#End Region
#Region "Evenement"
    ''' <summary>Collection changed event</summary>
    Public Event CollectionChanged As EventHandler(Of MySchemaFlecheEventArgs)
    ''' <summary>Item inserted event</summary>
    Public Event ItemInserted As EventHandler(Of MySchemaFlecheEventArgs)
    ''' <summary>Item removed event</summary>
    Public Event ItemRemoved As EventHandler(Of MySchemaFlecheEventArgs)
    ''' <summary>Item replaced event</summary>
    Public Event ItemReplaced As EventHandler(Of MySchemaFlecheEventArgs)
    ''' <summary>Items cleared event</summary>
    Public Event ItemsCleared As EventHandler(Of MySchemaFlecheEventArgs)

    ''' <summary>Called when the collection changed</summary>
    Protected Overridable Sub OnCollectionChanged(e As MySchemaFlecheEventArgs)
        RaiseEvent CollectionChanged(Me, e)
    End Sub

    ''' <summary>Called when an item has been inserted</summary>
    Protected Overridable Sub OnItemInserted(e As MySchemaFlecheEventArgs)
        RaiseEvent ItemInserted(Me, e)
    End Sub

    ''' <summary>Called when an item has been removed</summary>
    Protected Overridable Sub OnItemRemoved(e As MySchemaFlecheEventArgs)
        RaiseEvent ItemRemoved(Me, e)
    End Sub
    ''' <summary>Called when an item has been replaced</summary>
    Protected Overridable Sub OnItemReplaced(e As MySchemaFlecheEventArgs)
        RaiseEvent ItemReplaced(Me, e)
    End Sub

    ''' <summary>Called when the collection has been cleared</summary>
    Protected Overridable Sub OnItemsCleared(e As MySchemaFlecheEventArgs)
        RaiseEvent ItemsCleared(Me, e)
    End Sub
#End Region

#Region "Enumération interne des Flèches internes"
    ''' <summary>
    ''' Names of internal schemas recognised by IsInterne. None is set apart at 99 and means no
    ''' internal match.
    ''' </summary>
    Private Enum InternalEnum
        Defaut
        None = 99
    End Enum
#End Region

End Class

#Region "MySchemaPuceEventArgs"
''' <summary>
''' Arguments liés aux modifications de l'indicateur MySchemaPuce
''' </summary>
Public Class MySchemaPuceEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Index and Puce have protected setters, so only this constructor or a derived class can set
    ''' them.
    ''' </summary>
    Public Sub New(index As Integer, puce As MyPuce)
        Me.Index = index
        Me.Puce = puce
    End Sub
    Protected Sub New()
    End Sub
    ''' <summary>Elément associé aux modifications de l'indicateur MySchemaPuce</summary>
    Public Property Puce As MyPuce
        Get
            Return m_Puce
        End Get
        Protected Set(value As MyPuce)
            m_Puce = value
        End Set
    End Property
    Private m_Puce As MyPuce

    ''' <summary>Index de la puce associée aux modifications de l'indicateur MySchemaPuce</summary>
    Public Property Index As Integer
        Get
            Return m_Index
        End Get
        Protected Set(value As Integer)
            m_Index = value
        End Set
    End Property
    Private m_Index As Integer
End Class

#End Region
''' <summary>
''' Bibliotheque des Schémas de Puces : MySchemaPuces.Instance("Defaut")
''' </summary>
Partial Public Class MySchemaPuces
    Inherits MyInstanceFactory

    ''' <summary>
    ''' Created and loaded on the first read of Instance, and then shared by all callers.
    ''' </summary>
    Private Shared mInstance As MySchemaPuces
    Public Shared ReadOnly Property Instance() As MyInstanceFactory
        Get
            If (mInstance Is Nothing) Then
                mInstance = New MySchemaPuces
                mInstance.Load()
            End If
            Return mInstance
        End Get
    End Property

    Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
        Get
            Return TypeXMLObject.SchemaPuces
        End Get
    End Property
    ''' <summary>
    ''' Fixed root element, entry path and file name that identify this library's storage.
    ''' </summary>
    Public Overrides ReadOnly Property Root As String
        Get
            Return "Schemas"
        End Get
    End Property
    Public Overrides ReadOnly Property Navigation As String
        Get
            Return "Schemas/SchemaPuce"
        End Get
    End Property
    Public Overrides ReadOnly Property Fichier As String
        Get
            Return "SchemaPuces"
        End Get
    End Property

    ''' <summary>
    ''' With Reinit False, the existing images are kept and only the names are returned. With Reinit
    ''' True, the old bitmaps are disposed and one 120x24 preview is rebuilt for each schema, in
    ''' enumeration order.
    ''' </summary>
    Public Overrides Function GetListe(Reinit As Boolean) As List(Of String)
        If Reinit Then
            If Images IsNot Nothing Then
                For Each b As Bitmap In Images
                    b.Dispose()
                Next
            End If
            Images = New List(Of Bitmap)
            'Image de la liste ImageList2
            Dim l As New StringFormat
            l.LineAlignment = StringAlignment.Center
            l.Alignment = StringAlignment.Center
            Dim Ft As New Font("Arial", 8, FontStyle.Bold)
            For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                Dim bm As New Bitmap(120, 24)
                Dim G As Graphics = Graphics.FromImage(bm)
                Dim OuF As MySchemaPuce = kvp.Value
                Dim x As Integer = 1
                ' Each bullet gets a width of ceiling(118 / count), and at most the first six are
                ' drawn. For example, 4 bullets give a width of 30 at x = 1, 31, 61 and 91. An
                ' empty schema shows only the frame and its text.
                If OuF.Count > 0 AndAlso OuF.Count < 118 Then
                    Dim nbmax As Integer = Math.Ceiling(118 / OuF.Count())
                    For i As Integer = 0 To Math.Min(OuF.Count - 1, 5)
                        Dim MyPuceI As MyPuce = OuF(i)
                        MyPuceI.DrawPuce(G, New Rectangle(x, 1, nbmax, 22))
                        x += nbmax
                    Next
                ElseIf OuF.Count >= 118 Then
                    Dim MyPuceI As MyPuce = OuF(0)
                    MyPuceI.DrawPuce(G, New Rectangle(0, 0, 118, 22))
                End If
                G.DrawRectangle(Pens.Gray, New Rectangle(1, 1, 118, 22))
                ' The item count is centred over the bullets in bold navy text, for example "4
                ' items".
                Dim st As String = OuF.Count.ToString & " items"
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                G.DrawString(st, Ft, Brushes.Navy, New RectangleF(1, 1, 118, 22), l)
                G.Dispose()
                Images.Add(bm)
            Next
            l.Dispose()
            Ft.Dispose()
        End If
        Return ToStrings()
    End Function
End Class


End Namespace
