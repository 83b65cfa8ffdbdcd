' Holds an ordered list of class boundaries (MyBorneValue) that split a data series into classes,
' with Count - 1 as the number of classes. TypeIntervalle decides whether each boundary is read
' from its Pct field, a fraction for which GetBornesVAL uses 0 and 1.01 as outer bounds, or from
' its Valeur field, a data value. The setters replace or edit boundaries and raise
' NbClassesChanged, QuartileChanged or ValeursChanged with arrays built by GetBornes. GetBornesVAL
' converts the boundaries to the other scale against a data array through Stats. The constructors
' load named presets from the MyBornes.Instance registry, and the base-class overrides read and
' write a Borne XML element, clone, compare and enumerate the values.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports System.Windows.Forms

Namespace Dessin
    Partial Public Class MyBorne : Inherits MyXMLObjectFactory : Implements ICloneable : Implements IEnumerable(Of MyBorneValue)

        ''' <summary>
        ''' Resizes the list to nbClasses + 1 boundaries and forces percentage mode. Extra entries
        ''' are dropped from the end and new zeroed ones are appended, so existing boundaries keep
        ''' their positions. For example, with 6 entries (5 classes) and nbClasses = 3, the last two
        ''' are removed. NbClassesChanged fires only when the size actually changed, and it reports
        ''' Count - 1.
        ''' </summary>
        Public Sub Init(ByVal nbClasses As Integer)
            Dim evt As Boolean = False
            mTypeIntervalle = TypeIntervalleEnum.PCT

            While Me.Count - 1 > nbClasses
                Me.Remove(Me.Count - 1)
                evt = True
            End While

            While Me.Count - 1 < nbClasses
                Me.Add(New MyBorneValue(0, 0))
                evt = True
            End While

            If (evt) Then RaiseEvent NbClassesChanged(Me.Count - 1)
        End Sub

        ''' <summary>
        ''' The arrays passed come from GetBornes or GetBornesVAL at the moment of the change;
        ''' NbClassesChanged passes Count - 1, the number of classes.
        ''' </summary>
        Public Event QuartileChanged(ByVal Bornes() As Double)
        Public Event ValeursChanged(ByVal Bornes() As Double)
        Public Event NbClassesChanged(ByVal nb As Integer)
        ''' <summary>
        ''' Publishes the boundaries converted against Tableau by GetBornesVAL without storing
        ''' anything: in percentage mode these are data values, in value mode fractions.
        ''' </summary>
        Public Sub CalculPCT(ByVal Tableau() As Double)
            RaiseEvent QuartileChanged(GetBornesVAL(Tableau))
        End Sub
        ''' <summary>
        ''' Array.Sort sorts the caller's array in place before the list is rebuilt, so boundaries
        ''' are ascending whatever order they arrive in. Each one goes in as the second MyBorneValue
        ''' constructor argument, with 0 as the first. NbClassesChanged is raised before
        ''' QuartileChanged even when the count did not change.
        ''' </summary>
        Public Sub SetBornesPCT(ByVal B() As Double)
            Me.Clear()
            Array.Sort(B)
            mTypeIntervalle = TypeIntervalleEnum.PCT
            For i As Integer = 0 To B.Length - 1
                Me.Add(New MyBorneValue(0, B(i)))
            Next
            RaiseEvent NbClassesChanged(Me.Count - 1)
            RaiseEvent QuartileChanged(GetBornes())
        End Sub
        ''' <summary>
        ''' Edits one stored fraction. An Index at or past Count is ignored without an event, while
        ''' a negative Index reaches the list indexer and throws.
        ''' </summary>
        Public Sub SetBornesPCT(ByVal Index As Integer, ByVal Q As Double)
            If Index < Me.Count Then
                Me(Index).Pct = Q
                RaiseEvent QuartileChanged(GetBornes())
            End If
        End Sub
        ''' <summary>
        ''' Works like the percentage overload, but stores each sorted value as the first
        ''' constructor argument and switches to value mode before raising ValeursChanged.
        ''' </summary>
        Public Sub SetBornesValeur(ByVal B() As Double)
            Me.Clear()
            Array.Sort(B)
            mTypeIntervalle = TypeIntervalleEnum.Valeur
            For i As Integer = 0 To B.Length - 1
                Me.Add(New MyBorneValue(B(i), 0))
            Next
            RaiseEvent NbClassesChanged(Me.Count - 1)
            RaiseEvent ValeursChanged(GetBornes())
        End Sub
        ''' <summary>
        ''' Sets one boundary value and ignores an Index at or past Count. When IsCalculPCT is True,
        ''' the fraction is also recomputed from Tableau and QuartileChanged is raised; otherwise no
        ''' event fires.
        ''' </summary>
        Public Sub SetBornesValeur(ByVal Index As Integer, ByVal V As Double, ByVal Tableau() As Double, ByVal IsCalculPCT As Boolean)
            If Index < Me.Count Then
                Me(Index).Valeur = V
                If IsCalculPCT Then
                    Me(Index).Pct = Stats.GetQuartileFromValue(Tableau, V)
                    ' In percentage mode the stored fractions are published directly; in value
                    ' mode GetBornesVAL turns the values into fractions against Tableau.
                    If mTypeIntervalle = TypeIntervalleEnum.PCT Then
                        RaiseEvent QuartileChanged(GetBornes())
                    Else
                        RaiseEvent QuartileChanged(GetBornesVAL(Tableau))
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' HasInit loads the "DEFAUT" entry from MyBornes. GetProprietesFromOpen also copies the
        ''' mode.
        ''' </summary>
        Public Sub New(ByVal HasInit As Boolean)
            MyBase.New()
            If HasInit Then
                ' MyBornes.Instance is indexed by preset name; if the DEFAUT entry yields Nothing,
                ' the instance stays empty, unnamed and in percentage mode.
                Dim b As MyBorne = MyBornes.Instance("DEFAUT")
                If Not b Is Nothing Then
                    Nom = b.Nom
                    GetProprietesFromOpen(b)
                End If
            End If
        End Sub
        Public Sub New()
            ' Parameterless construction always tries to load the DEFAUT preset; Clone uses
            ' New(False) to skip it.
            Me.New(True)
        End Sub
        Public Sub New(ByVal Nom As String)
            MyBase.New()
            ' ContainsKey is checked first, so an unknown name leaves an empty, unnamed list in
            ' percentage mode.
            If MyBornes.Instance.ContainsKey(Nom) Then
                Dim b As MyBorne = MyBornes.Instance(Nom)
                If Not b Is Nothing Then
                    Me.Nom = b.Nom
                    GetProprietesFromOpen(b)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Replaces the list with clones of S's values and takes S's TypeIntervalle. Nom is not
        ''' taken from S.
        ''' </summary>
        Public Sub GetProprietesFromOpen(ByVal S As MyBorne)
            Me.Clear()
            mTypeIntervalle = S.TypeIntervalle
            For j As Integer = 0 To S.Liste.Count - 1
                Me.Add(S(j).Clone())
            Next
        End Sub
        Public Overloads Overrides Sub GetProprietesFrom(ob As IClipBoardable)
            ' Objects of any other type are ignored and leave this instance unchanged.
            If TypeOf ob Is MyBorne Then
                Dim p As MyBorne = ob
                GetProprietesFromOpen(p)
            End If
        End Sub

        ''' <summary>
        ''' Indexes the backing list directly, so an out-of-range index throws as List(Of T) does.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As MyBorneValue
            Get
                Return mListeBornes(Index)
            End Get
            Set(value As MyBorneValue)
                mListeBornes(Index) = value
            End Set
        End Property

        Private Property Liste As List(Of MyBorneValue)
            Get
                Return mListeBornes
            End Get
            Set(ByVal value As List(Of MyBorneValue))
                mListeBornes = value
            End Set
        End Property
        ''' <summary>
        ''' Backing list used by Item, Liste, the enumerators and every list wrapper below; its
        ''' order is boundary order, from the lowest class up.
        ''' </summary>
        Private mListeBornes As New List(Of MyBorneValue)
        Public Overloads Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Bornes
            End Get
        End Property

        ''' <summary>
        ''' PCT keeps each boundary in Pct as a distribution fraction, Valeur keeps it in Valeur as
        ''' a data value. The mode picks the field GetBornes reads and is passed to each value's
        ''' GetXML, ToString and Egale.
        ''' </summary>
        Enum TypeIntervalleEnum
            PCT
            Valeur
        End Enum

        Private mTypeIntervalle As TypeIntervalleEnum = TypeIntervalleEnum.PCT
        Public Property TypeIntervalle As TypeIntervalleEnum
            Get
                Return mTypeIntervalle
            End Get
            Set(value As TypeIntervalleEnum)
                mTypeIntervalle = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the active field of each boundary in list order. An empty list still yields a
        ''' one-element array holding 0, because B(0) declares one slot.
        ''' </summary>
        Public Function GetBornes() As Double()
            Dim B(0) As Double
            If Count() > 0 Then
                ReDim B(Count() - 1)
                For i As Integer = 0 To Count() - 1
                    If mTypeIntervalle = TypeIntervalleEnum.PCT Then
                        B(i) = Me(i).Pct
                    Else
                        B(i) = Me(i).Valeur
                    End If
                Next
            End If
            Return B
        End Function

        ''' <summary>
        ''' Converts the boundaries against the data in Tableau: fractions become data values in
        ''' percentage mode, and values become fractions in value mode. A Nothing Tableau makes the
        ''' function return Nothing, and an empty list returns {0}. With two or more boundaries, the
        ''' first and last results are replaced by the data minimum and maximum + 1, or by 0 and
        ''' 1.01.
        ''' </summary>
        Public Function GetBornesVAL(ByVal Tableau() As Double) As Double()
            Dim B(0) As Double
            If Tableau Is Nothing Then Exit Function
            If Count() > 0 Then
                If mTypeIntervalle = TypeIntervalleEnum.PCT Then
                    Dim c() As Double = GetBornes()
                    ReDim B(UBound(c))
                    ' c is a fresh array from GetBornes, so forcing 0 and 1.01 here leaves the
                    ' stored fractions untouched.
                    c(0) = 0
                    c(UBound(c)) = 1.01
                    For i As Integer = 1 To c.Length - 2
                        ' La borne est la valeur qui suit le quantile (rang ceil(N x p)) : celui-ci reste dans la
                        ' classe du dessous, les classes prenant leur borne inférieure.
                        Dim Q As Double = Stats.Quartile(Tableau, c(i))
                        ' With Tableau {1, 2, 3, 4} and a 0.5 fraction, if Stats.Quartile returns
                        ' 2 the boundary becomes 3. When no value exceeds Q, DefaultIfEmpty keeps
                        ' Q itself.
                        B(i) = Tableau.Where(Function(x) x > Q).DefaultIfEmpty(Q).Min
                    Next
                    B(0) = Stats.Min(Tableau)
                    ' Adding 1 puts the top boundary above every data value, so the maximum falls
                    ' inside the last class. With a single boundary, this line overwrites the
                    ' minimum written just above.
                    B(UBound(c)) = Stats.Max(Tableau) + 1
                Else
                    Dim c() As Double = GetBornes()
                    ReDim B(UBound(c))
                    ' The outer entries of the copy are replaced by the data range before each
                    ' entry is turned into a fraction with Stats.GetQuartileFromValue.
                    c(0) = Stats.Min(Tableau)
                    c(UBound(c)) = Stats.Max(Tableau) + 1
                    B(0) = 0
                    For i As Integer = 1 To c.Length - 1
                        B(i) = Stats.GetQuartileFromValue(Tableau, c(i))
                    Next
                    ' The last fraction computed in the loop is replaced by 1.01, the same upper
                    ' bound the percentage branch uses for fractions.
                    B(UBound(c)) = 1.01
                End If
            End If
            Return B
        End Function
        Public Sub Clear()
            Me.Liste.Clear()
        End Sub
        ''' <summary>
        ''' Raises no event; Init raises NbClassesChanged itself after its removals.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer)
            Dim o As MyBorneValue = Me(Index)
            Me.Liste.RemoveAt(Index)
        End Sub

        Public Overloads Sub Add(ByVal ob As MyBorneValue)
            Me.Liste.Add(ob)
        End Sub

        Public Overloads Sub Insert(ByVal index As Integer, ByVal ob As MyBorneValue)
            Me.Liste.Insert(index, ob)
        End Sub

        ''' <summary>
        ''' The events report Count - 1, not Count, as the number of classes.
        ''' </summary>
        Public Overloads Function Count() As Integer
            Return Me.Liste.Count()
        End Function
        Public Overloads Function IndexOf(ByVal p As MyBorneValue) As Integer
            Return Me.Liste.IndexOf(p)
        End Function

        Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

        End Sub

        Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)

        End Sub

        ''' <summary>
        ''' Preset names that IsInterne treats as built-in; None = 99 marks a name that is not one
        ''' of them.
        ''' </summary>
        Private Enum InternalEnum
            DEFAUT
            Q7
            Q6
            Q5
            Q4
            None = 99
        End Enum

        ''' <summary>
        ''' A name counts as internal when Enum.TryParse matches it case-insensitively to a member
        ''' other than None, so "q5" is internal. TryParse also accepts numeric text: "0" maps to
        ''' DEFAUT and is internal, while "99" maps to None and is not.
        ''' </summary>
        Public Overloads Overrides Function IsInterne() As Boolean
            If Me.Nom = "" Or Not IsNamed() Then Return False
            Dim It As InternalEnum = InternalEnum.None
            If System.Enum.TryParse(Nom, True, It) Then
                If Not It = InternalEnum.None Then
                    Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Writes a Borne element with its Nom attribute escaped for XML, then a TypeIntervalle
        ''' child and one child per boundary, each one level deeper. SetXMLBulk reads this same
        ''' layout back.
        ''' </summary>
        Public Overloads Overrides Function GetXMLAll(ByVal niveau As Integer) As String
            Dim sb As New Text.StringBuilder
            Dim TabLevel As String = "" : For i As Integer = 1 To niveau : TabLevel &= vbTab : Next
            Dim TabLevel1 As String = TabLevel & vbTab
            sb.Append(TabLevel & "<Borne Nom=""" & System.Security.SecurityElement.Escape(Me.Nom) & """>" & vbCrLf)
            MyXML.SetBalise(sb, niveau + 1, "TypeIntervalle", mTypeIntervalle.ToString)
            For i As Integer = 0 To Count - 1
                sb.Append(Me(i).GetXML(niveau + 1, mTypeIntervalle))
            Next
            MyXML.SetBaliseFerme(sb, niveau, "Borne")
            Return sb.ToString
        End Function
        ''' <summary>
        ''' An empty or missing Nom attribute keeps the current name.
        ''' </summary>
        Public Overloads Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim p As System.Xml.XPath.XPathNodeIterator
            Dim S As String = It.Current.GetAttribute("Nom", "")
            If Not S = "" Then Nom = S

            p = It.Current.Select("TypeIntervalle")
            If p.MoveNext Then
                ' The match is case-insensitive. When the text does not parse, Enum.TryParse sets
                ' the mode to its default, PCT; a missing element leaves the current mode.
                System.Enum.TryParse(p.Current.Value, True, mTypeIntervalle)
            End If


            ' BorneValue children are appended to whatever the list already holds; the list is not
            ' cleared first.
            p = It.Current.Select("BorneValue")
            Dim bv As MyBorneValue
            While p.MoveNext
                bv = New MyBorneValue
                bv.SetXMLBulk(p)
                Me.Add(bv)
            End While
        End Sub


        ''' <summary>
        ''' Returns the base text followed by one line per boundary, each formatted according to the
        ''' current mode.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim t As String = MyBase.ToString
            For i As Integer = 0 To Liste.Count - 1
                t &= vbCrLf & Me(i).ToString(Me.TypeIntervalle)
            Next
            Return t
        End Function

        Public Overloads Overrides Sub SetColor(c As System.Drawing.Color)

        End Sub

        ''' <summary>
        ''' Compares mode, count and each boundary pair in order using the current mode; the name is
        ''' not compared. The assignment from ob is a late conversion, so an argument that is not a
        ''' MyBorne throws InvalidCastException.
        ''' </summary>
        Public Overrides Function Egale(ob As IClipBoardable) As Boolean
            Dim S As MyBorne
            S = ob

            If S.TypeIntervalle <> Me.TypeIntervalle Then Return False
            If S.Count <> Me.Count Then Return False

            For i As Integer = 0 To Me.Count - 1
                Dim p1 As MyBorneValue = Me(i)
                Dim p2 As MyBorneValue = S(i)
                If Not p1.Egale(p2, mTypeIntervalle) Then Return False
            Next
            Return True
        End Function
        Public Function SetProprietes() As Boolean

        End Function
        ''' <summary>
        ''' Built with New(False) so the DEFAUT preset is not loaded and the copied values start
        ''' from an empty list; name, mode and a clone of each boundary are carried over.
        ''' </summary>
        Public Overloads Overrides Function Clone() As Object Implements ICloneable.Clone

            Dim ob As New MyBorne(False)
            ob.Nom = Nom
            ob.TypeIntervalle = mTypeIntervalle
            For Each bv As MyBorneValue In Me
                ob.Add(bv.Clone)
            Next
            Return ob

        End Function
        Public Overrides Function CloneSansPositions(Ob As Object) As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Both enumerators walk the backing list directly, so adding or removing boundaries during
        ''' a For Each throws InvalidOperationException.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of MyBorneValue) Implements System.Collections.Generic.IEnumerable(Of MyBorneValue).GetEnumerator
            Return mListeBornes.GetEnumerator
        End Function

        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mListeBornes.GetEnumerator
        End Function
    End Class
End Namespace
