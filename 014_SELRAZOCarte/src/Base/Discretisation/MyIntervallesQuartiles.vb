' Keeps the ordered bounds of a discretisation as MyIntervallesQuartile entries, so n classes use
' n+1 entries. Bounds are loaded from a preset profile, a class count, a percentage array or a
' value array. The sample passed to SetValues lets value bounds be turned into quartiles through
' Stats.GetQuartileFromValue. Bulk loads raise NbClassesChanged with Count-1, then QuartileChanged
' or ValeursChanged with the current bound array, so listeners can rebuild their classes. The list
' round-trips through a Classes/Classe XML layout and can be deep-copied.
Imports SELRAZO.Carte.Base.Discretisation.MyIntervals
Imports System.Xml.XPath 'Pour la gestion des fichiers XML

Namespace Base.Discretisation
    <Serializable(), _
    System.Runtime.InteropServices.ComVisible(False)> _
    Public Class MyIntervallesQuartiles
        Inherits CollectionBase
        Implements ICloneable

#Region "Propriétés"
        ''' <summary>
        ''' Defaults to Q6. Init(nbClasses) switches it to Personalisé.
        ''' </summary>
        Public Profil As MyIntervals.ProfilIntervalle = MyIntervals.ProfilIntervalle.Q6
        ''' <summary>
        ''' Sorted data sample that value bounds are converted against. It is set through SetValues.
        ''' </summary>
        Public Values As Double()
#End Region

#Region "Evenements"
        Public Event QuartileChanged(ByVal Bornes As Double())
        Public Event ValeursChanged(ByVal Bornes As Double())
        Public Event NbClassesChanged(ByVal nb As Integer)
#End Region

#Region "Proriétés d'index"
        Public Default Property Item(ByVal Index As Integer) As MyIntervallesQuartile
            Get
                ' An index outside the list returns Nothing instead of throwing, because the
                ' getter swallows the exception.
                Try
                    Return Me.List(Index)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal value As MyIntervallesQuartile)
                Me.List(Index) = value
            End Set
        End Property
#End Region

#Region "Méthodes"

        Public Sub Add(ByVal Lig As MyIntervallesQuartile)
            Me.List.Add(Lig)
        End Sub

        Public Sub Remove(ByVal Index As Integer)
            ' Out-of-range indices are ignored, so Init can trim the list without checking first.
            If Index > Count - 1 Or Index < 0 Then Exit Sub
            Try
                Me.List.RemoveAt(Index)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Fetches the preset bounds for the Q4 to Q7 profiles and loads them as quartile bounds.
        ''' SetBornesPCT then raises both change events.
        ''' </summary>
        Public Sub Init(ByVal P As ProfilIntervalle)
            Profil = P
            Dim Val As Double()

            Select Case Profil
                Case ProfilIntervalle.Q4
                    Val = Stats.GetProfilIntervalles(ProfilIntervalle.Q4)
                Case ProfilIntervalle.Q5
                    Val = Stats.GetProfilIntervalles(ProfilIntervalle.Q5)
                Case ProfilIntervalle.Q6
                    Val = Stats.GetProfilIntervalles(ProfilIntervalle.Q6)
                Case ProfilIntervalle.Q7
                    Val = Stats.GetProfilIntervalles(ProfilIntervalle.Q7)
            End Select

            Me.SetBornesPCT(Val)
        End Sub

        Public Sub Init(ByVal nbClasses As Integer)
            ' Resizes the list to nbClasses+1 bounds. For nbClasses = 5, an 8-entry list loses its
            ' last two, and a 3-entry list gains three bounds with Q = 0. NbClassesChanged fires
            ' only when the count changed.
            Dim Modif As Boolean = False
            Profil = ProfilIntervalle.Personalisé
            'On crééra les intervalles avec un minimum et maximum arbitraire
            While Count - 1 > nbClasses
                Remove(Me.Count - 1)
                Modif = True
            End While
            While Count - 1 < nbClasses
                Add(New MyIntervallesQuartile(0, True))
                Modif = True
            End While
            If Modif Then RaiseEvent NbClassesChanged(Count - 1)
        End Sub

        Public Sub SetValues(ByVal B As Double())
            ' Array.Sort works on the same array object, so the caller's array ends up sorted too.
            Values = B
            Array.Sort(Values)
        End Sub

        Public Sub CalculPCT()
            Dim i As Integer
            For i = 0 To Count - 1
                Dim MyInt As MyIntervallesQuartile
                MyInt = Me.Item(i)
                ' Only value-based bounds are converted; bounds already in quartile form keep
                ' their Q.
                If MyInt.IsQuartile = False Then
                    MyInt.Q = Stats.GetQuartileFromValue(Values, MyInt.V)
                    MyInt.IsQuartile = True
                End If
            Next
            'on génère un nouvel intervalle
            RaiseEvent QuartileChanged(GetBornesPCT())
        End Sub

        Public Sub SetBornesPCT(ByVal B As Double())
            Me.Clear()
            ' B is sorted in place, so the caller sees it reordered. For example, {100, 0, 50}
            ' gives bounds 0, 50, 100 and raises NbClassesChanged(2).
            Array.Sort(B)
            Dim i As Integer
            For i = 0 To B.Length - 1
                Add(New MyIntervallesQuartile(B(i), True))
            Next

            RaiseEvent NbClassesChanged(Count - 1) 'On prévient alors que le nombre de classes à changé
            RaiseEvent QuartileChanged(GetBornesPCT())
        End Sub

        Public Sub SetBornesPCT(ByVal Index As Integer, ByVal Q As Double)
            If Index < Count Then
                Me.Item(Index).Q = Q
                Me.Item(Index).IsQuartile = True
                'On génère un nouvel intervalle
                RaiseEvent QuartileChanged(GetBornesPCT())
            End If
        End Sub

        Public Sub SetBornesValeur(ByVal B As Double())
            Me.Clear()
            Array.Sort(B)
            Dim i As Integer
            For i = 0 To B.Length - 1
                Add(New MyIntervallesQuartile(B(i), False))
            Next
            RaiseEvent NbClassesChanged(Count - 1)
            RaiseEvent ValeursChanged(GetBornesValeurs()) 'On avertit qu'il faut recaluler car les valeurs extérieurs ont changés. On ne se base plus sur les quartiles mais sur les valeurs
        End Sub

        Public Sub SetBornesValeur(ByVal Index As Integer, ByVal V As Double, ByVal CalculPCT As Boolean)
            If Index < Count Then
                Me.Item(Index).V = V
                ' With CalculPCT set, the bound is converted at once and QuartileChanged fires.
                ' Without it, the bound is only marked value-based, raises nothing and waits for
                ' CalculPCT.
                If CalculPCT Then
                    Me.Item(Index).Q = Stats.GetQuartileFromValue(Values, V)
                    Me.Item(Index).IsQuartile = True
                    RaiseEvent QuartileChanged(GetBornesPCT())
                Else
                    Me.Item(Index).IsQuartile = False
                End If
            End If
        End Sub

        Public Function GetBornesPCT() As Double()
            ' Value-based entries leave their slot at 0. After CalculPCT, every slot holds a Q.
            Dim Val(Count - 1) As Double
            For i As Integer = 0 To Count - 1
                If Me.Item(i).IsQuartile Then
                    Val(i) = Me.Item(i).Q
                End If
            Next
            Return Val
        End Function

        Public Function GetBornesValeurs() As Double()
            Dim Val(Count - 1) As Double
            For i As Integer = 0 To Count - 1
                ' Entries built from a quartile hold V = 0 unless it was set later.
                Val(i) = Me.Item(i).V
            Next
            Return Val
        End Function

#Region "XML"
        Private Sub OpenXML(ByVal Path As String)
            Dim DocXML As XPathDocument = New XPathDocument(Path)
            Dim Nav As XPathNavigator = DocXML.CreateNavigator()
            Dim CpClasse As XPathNodeIterator

            CpClasse = Nav.Select("/Classes/Classe")

            'On initialise le dictionnaire
            Me.Clear()

            'Pour chaque classe
            While CpClasse.MoveNext
                ' Each Classe node, in document order, feeds one bound through the XPathNavigator
                ' constructor. This matches the layout GetXML writes.
                Dim MyInt As New MyIntervallesQuartile(CpClasse.Current)
                Me.Add(MyInt)
            End While
        End Sub

        Private Sub SaveXML(ByVal Path As String)
            Dim Fs As New System.IO.FileStream(Path, System.IO.FileMode.Create)
            Dim Sr As New System.IO.StreamWriter(Fs)
            Sr.Write(GetXML)
            Sr.Close()
            Fs.Close()
        End Sub

        Public Function GetXML() As String
            Dim i As Integer
            Dim Decal As String
            For i = 1 To 2
                Decal += vbTab
            Next

            Dim S As String
            S = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
            S &= "<Classes>" & vbCrLf
            Dim j As Integer
            Dim MyInt As MyIntervallesQuartile
            ' Bounds are written in list order as Classe elements indented two tabs, with their
            ' fields at four tabs, so OpenXML reloads them in the same order.
            For j = 0 To Count - 1
                MyInt = Me.Item(j)
                S &= Decal & "<Classe>" & vbCrLf
                S &= MyInt.GetXML(4)
                S &= Decal & "</Classe>" & vbCrLf
            Next
            S &= "</Classes>" & vbCrLf

            Return S
        End Function
#End Region

#End Region

#Region "Fonctions"

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Nouveau As New MyIntervallesQuartiles
            ' Each bound is cloned separately, so edits to the copy leave this list unchanged.
            ' Values and event subscribers are not carried over.
            For Each MyClasse As MyIntervallesQuartile In Me.List
                Nouveau.Add(CType(MyClasse.Clone, MyIntervallesQuartile))
            Next
            Nouveau.Profil = Profil
            Return Nouveau
        End Function

#End Region

    End Class
End Namespace
