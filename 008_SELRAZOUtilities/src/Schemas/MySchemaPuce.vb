' Keeps an ordered list of MyPuce items that form a named bullet scheme, and fills it from another
' scheme in the MySchemaPuces registry, from a command procedure, or from XML. Every change to the
' list goes through the private Liste accessor, and each change raises its specific event followed
' by CollectionChanged. SetProcOptions reads the NOM, REPLACE and OUVRE options first, then runs
' the remaining options in execution order, and PUCE options append copies of registry puces. Only
' after all options succeed does it store the scheme in the registry under the chosen name.
Imports System.ComponentModel
Imports Selrazo.Utilities.Dessin
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports System.Text

Namespace Schemas
  Public Class MySchemaPuce
    Inherits MyXMLObjectFactory
    Implements ICloneable
    Implements IEnumerable(Of MyPuce)


#Region "Champs"
    ''' <summary>
    ''' Backing store whose order is the scheme's order; indexer, enumerators, XML output and Egale
    ''' all read it by position.
    ''' </summary>
    Private mListePuces As New List(Of MyPuce)
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' With HasInit True the scheme starts as a copy of the registry entry "Defaut" when that entry
    ''' is not Nothing. With False it starts empty and unnamed, which lets Clone avoid copying the
    ''' default first.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
      If HasInit Then
        Dim M As MySchemaPuce = MySchemaPuces.Instance("Defaut")
        If M IsNot Nothing Then
          Me.Nom = M.Nom
          Me.GetProprietesFromOpen(M)
        End If
      End If
    End Sub

    Public Sub New()
      Me.New(True)
    End Sub

    ''' <summary>
    ''' An unknown name leaves the scheme empty and Nom unset rather than raising an error.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
      If MySchemaPuces.Instance.ContainsKey(Nom) Then
        Dim M As MySchemaPuce = MySchemaPuces.Instance(Nom)
        If M IsNot Nothing Then
          Me.Nom = M.Nom
          Me.GetProprietesFromOpen(M)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls replace the items instead of accumulating them; each
    ''' source item goes through its own Clone. Nom is not copied here, so callers set it
    ''' themselves.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal S As MySchemaPuce)
      Me.Clear()
      For j As Integer = 0 To S.mListePuces.Count - 1
        Me.Add(S(j).Clone())
      Next
    End Sub
#End Region

    ''' <summary>
    ''' Objects of any other type are ignored without error.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
      If TypeOf (ob) Is MySchemaPuce Then
        GetProprietesFromOpen(ob)
      End If
    End Sub

#Region "Proprietes"
    Default Public Property Item(ByVal Index As Integer) As MyPuce
      Get
        Return mListePuces.Item(Index)
      End Get
      Set(ByVal value As MyPuce)
        mListePuces.Item(Index) = value
      End Set
    End Property

    ''' <summary>
    ''' The setter swaps the whole list and raises no events.
    ''' </summary>
    Private Property Liste As List(Of MyPuce)
      Get
        Return mListePuces
      End Get
      Set(ByVal value As List(Of MyPuce))
        mListePuces = value
      End Set
    End Property

    Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
      Get
        Return MyInstanceFactory.TypeXMLObject.SchemaPuces
      End Get
    End Property

    ''' <summary>
    ''' IsInterne matches Nom against these names; None only serves as the "not found" value.
    ''' </summary>
    Private Enum InternalEnum
      Defaut
      None = 99
    End Enum
#End Region

#Region "Methodes"
#Region "Proc"
    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    Public Event InfoLog As InfoLogEventHandler

    ''' <summary>
    ''' Throws MyErreurException for a missing or empty NOM, or for an existing name without
    ''' REPLACE. Errors raised while running options come back out as InvalidCastException.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
      Dim t As Date = Now
      onInfoLog("")
      onInfoLog("")
      onInfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc SCHEMAPUCES, " & t.ToLongDateString & " " & t.ToLongTimeString)
      onInfoLog("")
      Dim NomConstante As String
      If P.OptionExistAndInit("NOM", 1) Then
        If Not P("NOM1").IsInit Then Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma de puces")
        NomConstante = P("NOM1").GetString
        If NomConstante = "" Then Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un schéma de puces")
        If Not P.OptionExistAndInit("REPLACE", 1) Then
          If MySchemaPuces.Instance.ContainsKey(NomConstante) Then
            Throw New MyErreurException("le schéma de puces " & NomConstante & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
          End If
        End If
        ' OUVRE seeds the scheme from an existing one; an unknown name only logs a warning, and
        ' processing continues with the current items.
        If P.OptionExistAndInit("OUVRE", 1) Then
          If P("OUVRE1").Args("NOM").IsInit Then
            If MySchemaPuces.Instance.ContainsKey(P("OUVRE1").Args("NOM").GetString) Then
              Dim Ob As MySchemaPuce = MySchemaPuces.Instance.Item(P("OUVRE1").Args("NOM").GetString)
              If Ob IsNot Nothing Then
                GetProprietesFromOpen(Ob)
              End If
            Else
              onInfoLog("ATTENTION:" & ControlChars.Tab & "Le schéma prédéfini " & P("OUVRE1").Args("NOM").GetString & " n'existe pas.")
            End If
          End If
        End If
      Else
        Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un schéma de puces")
      End If

      ' Options run by their 1-based execution order. A MyAttentionException is logged and the
      ' loop goes on. Any other exception is rethrown with its message only, which stops the
      ' procedure before registration.
      For i = 1 To P.GetNbLignesMultipleExecution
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

      ' Reached only when every option ran without an error, so a failed procedure never registers
      ' a partial scheme.
      MySchemaPuces.Instance.Add(NomConstante, Me)
      onInfoLog("NOTE:" & ControlChars.Tab & "Le schéma prédéfini " & NomConstante & " est créé.")

      Dim te As TimeSpan = DateTime.Now.Subtract(t)
      onInfoLog("")
      onInfoLog("NOTE:" & ControlChars.Tab & "Fin de la Proc SCHEMAPUCES, le traitement a pris : " & Utilities.Fonctions.FormatIntervalTemps(te))
      onInfoLog("")
    End Sub

    ''' <summary>
    ''' An uninitialised option is an error; initialised options not starting with PUCE are accepted
    ''' and do nothing.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
      If Not Op.IsInit Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
      If Op.Nom.StartsWith("PUCE") Then
        GestionPUCE(Op)
      End If

    End Sub

    ''' <summary>
    ''' A PUCE option without NOM is skipped. For example, PUCE1 naming a puce present in MyPuces
    ''' appends its clone at the end of the list, while an unknown name aborts the whole procedure.
    ''' </summary>
    Private Sub GestionPUCE(ByVal Op As MyOption)
      If Not Op.Args("NOM").IsInit Then Exit Sub
      Dim t As String = Op.Args("NOM").GetString
      If MyPuces.Instance.ContainsKey(t) Then
        Dim oo As MyPuce = MyPuces.Instance.Item(t)
        Add(oo.Clone)
      Else
        Throw New MyErreurException("La puce prédéfinie " & t & " n'existe pas.")
      End If
    End Sub

    Protected Sub onInfoLog(ByVal Info As String)
      RaiseEvent InfoLog(Info)
    End Sub

#Region "Class des erreurs"
    ''' <summary>
    ''' The overload taking an option prefixes ERREUR lines naming the option; this class itself
    ''' uses only the message constructor.
    ''' </summary>
    Private Class MyErreurException
      Inherits Exception
      Public Sub New()
        MyBase.New()
      End Sub

      Public Sub New(ByVal message As String)
        MyBase.New(message)
      End Sub

      Public Sub New(ByVal message As String, ByVal Op As MyOption)
        MyBase.New("ERREUR:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & ControlChars.Tab & message)
      End Sub

      Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
      End Sub
    End Class

    ''' <summary>
    ''' Signals a non-fatal problem, and SetProcOptions logs its message instead of stopping.
    ''' </summary>
    Private Class MyAttentionException
      Inherits Exception
      Public Sub New()
        MyBase.New()
      End Sub

      Public Sub New(ByVal message As String)
        MyBase.New(message)
      End Sub

      Public Sub New(ByVal message As String, ByVal Op As MyOption)
        MyBase.New("ATTENTION:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & ControlChars.Tab & message)
      End Sub

      Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
      End Sub
    End Class
#End Region
#End Region

#Region "Modif Generale"
    ''' <summary>
    ''' The events carry index -1 and a fresh MyPuce(False) as their item, since no single puce was
    ''' affected.
    ''' </summary>
    Public Sub Clear()
      Liste.Clear()
      Dim P As New MySchemaPuceEventArgs(-1, New MyPuce(False))
      OnItemInserted(P)
      OnCollectionChanged(P)
    End Sub

    ''' <summary>
    ''' The item is read before RemoveAt so the event args carry the removed puce and its former
    ''' index.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
      Dim b = Item(Index)
      Liste.RemoveAt(Index)
      Dim ee = New MySchemaPuceEventArgs(Index, b)
      OnItemRemoved(ee)
      OnCollectionChanged(ee)
    End Sub

    Public Sub Add(ByVal ob As MyPuce)
      Liste.Add(ob)
      ' The event index is the new last position, for example 2 after adding to a scheme of two
      ' puces.
      Dim ee As MySchemaPuceEventArgs = New MySchemaPuceEventArgs(Liste.Count - 1, ob)
      OnItemInserted(ee)
      OnCollectionChanged(ee)
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal ob As MyPuce)
      Liste.Insert(index, ob)
      Dim ee As MySchemaPuceEventArgs = New MySchemaPuceEventArgs(index, ob)
      OnItemInserted(ee)
      OnCollectionChanged(ee)
    End Sub


    Public Function Count() As Integer
      Return Liste.Count
    End Function

    Public Function IndexOf(ByVal p As MyPuce) As Integer
      Return Liste.IndexOf(p)
    End Function
#End Region

#Region "Dessin"
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)

    End Sub
#End Region


    ''' <summary>
    ''' Needs a non-empty Nom and IsNamed. Enum.TryParse ignores case and also accepts numeric text,
    ''' so "defaut" or "0" map to Defaut and return True, while "99" maps to None.
    ''' </summary>
    Public Overrides Function IsInterne() As Boolean
      If Me.Nom <> "" And IsNamed() Then
        Dim Int As InternalEnum = InternalEnum.None
        If Not [Enum].TryParse(Me.Nom, True, Int) Then Int = InternalEnum.None
        If Int <> InternalEnum.None Then Return True
      End If
      Return False
    End Function
#End Region

#Region "XML"
    ''' <summary>
    ''' Indents with niveau tabs. For example, niveau 2 writes the opening tag after two tabs and
    ''' each puce at level 3 through GetXML(False, niveau + 1), and SetBaliseFerme closes the
    ''' element at level 2.
    ''' </summary>
    Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
      Dim s As New StringBuilder
      Dim t As String = ""
      For i = 1 To niveau
        t = t & ControlChars.Tab
      Next
      Dim t2 As String = t & ControlChars.Tab
      s.Append(t & "<SchemaPuce Nom=" & ControlChars.Quote & Nom & ControlChars.Quote & ">" & vbCrLf)


      For i = 0 To Me.Count - 1
        Dim co As MyPuce = Me.Item(i)
        s.Append(co.GetXML(False, niveau + 1))
      Next

      MyXML.SetBaliseFerme(s, niveau, "SchemaPuce")

      Return s.ToString
    End Function

    ''' <summary>
    ''' Appends to the current items without clearing them: puces generated from SchemaCouleur come
    ''' first, followed by each explicit Puce element in document order.
    ''' </summary>
    Public Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
      Dim t As String
      Dim ItCouleur As Xml.XPath.XPathNodeIterator
      Dim ItPuce As Xml.XPath.XPathNodeIterator

      t = It.Current.GetAttribute("Nom", "")
      If t <> "" Then Nom = t

      ' Template for colour-generated puces: the "Defaut" puce, or the one named by a DefautPuce
      ' element when that name exists in MyPuces.
      Dim P As MyPuce = MyPuces.Instance("Defaut").Clone
      ItPuce = It.Current.Select("DefautPuce")
      If ItPuce.MoveNext Then
        If MyPuces.Instance.ContainsKey(ItPuce.Current.Value) Then
          P = MyPuces.Instance(ItPuce.Current.Value).Clone
        End If
      End If

      ItPuce = It.Current.Select("SchemaCouleur")
      If ItPuce.MoveNext Then
        Dim t2 As String = ItPuce.Current.Value
        If MySchemaCouleurs.Instance.ContainsKey(t2) Then
          Dim c As MySchemaCouleur = MySchemaCouleurs.Instance(t2)
          ' One puce per colour that differ only by Back; a three-colour scheme adds three puces.
          ' Cloning the template on each Add keeps every added item a separate object from the
          ' template being reassigned.
          For i = 0 To c.Count - 1
            P.Back = c(i).Clone
            Me.Add(P.Clone)
          Next
        End If
      End If


      ItCouleur = It.Current.Select("Puce")
      Do While ItCouleur.MoveNext
        Dim po As New MyPuce(False)
        po.SetXMLAll(ItCouleur)
        Me.Add(po)
      Loop
    End Sub

    ''' <summary>
    ''' Base text followed by one line per puce, in list order.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim t As String = MyBase.ToString
      For j = 0 To Liste.Count - 1
        t = t & vbCrLf & Item(j).ToString
      Next
      Return t
    End Function
#End Region

#Region "Implémentation ICloneable"
    ''' <summary>
    ''' Compares count first, then each pair by position with the = operator, so the same puces in
    ''' another order give False.
    ''' </summary>
    Public Overrides Function Egale(ByVal ob As IClipBoardable) As Boolean
      Dim a As MySchemaPuce = ob
      If a.Count <> Count() Then Return False
      For i = 0 To Count() - 1
        Dim Mo As MyPuce = Me.Item(i)
        Dim Mc As MyPuce = a.Item(i)
        If Not (Mo = Mc) Then Return False
      Next
      Return True
    End Function

    Public Overrides Sub SetColor(ByVal c As System.Drawing.Color)

    End Sub

    ''' <summary>
    ''' New(False) skips the copy of "Defaut", and each item is cloned. Event subscribers are not
    ''' carried over, because the new instance starts with none.
    ''' </summary>
    Public Overrides Function Clone() As Object Implements ICloneable.Clone
      Dim m As New MySchemaPuce(False)
      m.Nom = Nom
      For Each br As MyPuce In Liste
        m.Add(br.Clone)
      Next

      Return m
    End Function

    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
      Return Nothing
    End Function
#End Region


    ''' <summary>
    ''' Returns the list's own enumerator, so changing the scheme while a For Each is running makes
    ''' the next MoveNext throw InvalidOperationException.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of MyPuce) Implements System.Collections.Generic.IEnumerable(Of MyPuce).GetEnumerator
      Return mListePuces.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
      Return mListePuces.GetEnumerator
    End Function

#Region "Evenement"

#Region "Delegate"
    ''' <summary>
    ''' Raised by Add, Insert, Remove and Clear after their specific event, so one handler here sees
    ''' every change.
    ''' </summary>
    Public Event CollectionChanged As EventHandler(Of MySchemaPuceEventArgs)

    Public Event ItemInserted As EventHandler(Of MySchemaPuceEventArgs)
    Public Event ItemRemoved As EventHandler(Of MySchemaPuceEventArgs)
    Public Event ItemReplaced As EventHandler(Of MySchemaPuceEventArgs)
    Public Event ItemsCleared As EventHandler(Of MySchemaPuceEventArgs)
#End Region
#Region "Provocation des evenements"

    ''' <summary>
    ''' Overridable so derived classes can act on changes before or instead of raising the event.
    ''' </summary>
    Protected Overridable Sub OnCollectionChanged(ByVal e As MySchemaPuceEventArgs)

      RaiseEvent CollectionChanged(Me, e)
    End Sub
    Protected Overridable Sub OnItemInserted(ByVal e As MySchemaPuceEventArgs)
      RaiseEvent ItemInserted(Me, e)

    End Sub
    Protected Overridable Sub OnItemRemoved(ByVal e As MySchemaPuceEventArgs)
      RaiseEvent ItemRemoved(Me, e)

    End Sub

    Protected Overridable Sub OnItemReplaced(ByVal e As MySchemaPuceEventArgs)
      RaiseEvent ItemReplaced(Me, e)

    End Sub

    Protected Overridable Sub OnItemsCleared(ByVal e As MySchemaPuceEventArgs)
      RaiseEvent ItemsCleared(Me, e)

    End Sub
#End Region

#End Region
  End Class
End Namespace
