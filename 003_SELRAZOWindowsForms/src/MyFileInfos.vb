Imports SELRAZO.Config.Index
''' <summary>
''' Liste des FileInfo
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfos
    ' Liste de MyFileInfo
    Friend ANormal As New ArrayList()
    ''' <summary>
    ''' ANoms, ADates and ATailles hold the same entries as ANormal, ordered ascending by name, date
    ''' and size; only InitTri rebuilds them.
    ''' </summary>
    Friend ANoms As New ArrayList()
    Friend ADates As New ArrayList()
    Friend ATailles As New ArrayList()
    ''' <summary>
    ''' Enumeration pour savoir sur quoi porte le tri : noms, taille, date ou extensions
    ''' </summary>
    ''' <remarks></remarks>
    Enum SortType
        Noms
        Tailles
        Dates
        Extensions
    End Enum
    ''' <summary>
    ''' Enumenration pour savoir si le tri est ascendant ou descendant 
    ''' </summary>
    ''' <remarks></remarks>
    Enum SortOrdre
        Ascending
        Descending
    End Enum
    ''' <summary>
    ''' Parallel key lists: position k holds the key of ANormal(k) until a sort moves it.
    ''' </summary>
    Private mLNom As New ArrayList()
    Private mLDate As New ArrayList()
    Private mLTaille As New ArrayList()
    ''' <summary>
    ''' After sorting, mNomOrdre(k) is the ANormal index of the k-th entry in name order; names "b",
    ''' "A", "c" give 1, 0, 2.
    ''' </summary>
    Private mNomOrdre() As Integer
    Private mDateOrdre() As Integer
    Private mTailleOrdre() As Integer 'pour savoir où on aura cette taille dans ....
    ''' <summary>
    ''' Initialise les tri
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub InitTri()
        ' The key lists must be built from ANormal before sorting, and CreeArrayList needs the
        ' finished order arrays, so these three steps keep this order. The order here is always
        ' ascending.
        Dim Ordre As SortOrdre = SortOrdre.Ascending
        CreeListes()
        TriStringArray(mLNom, mNomOrdre, Ordre)
        TriDateArray(mLDate, mDateOrdre, Ordre)
        TriIntArray(mLTaille, mTailleOrdre, Ordre)
        CreeArrayList()
    End Sub
    ''' <summary>
    ''' Ajoute un MyFileInfo au tableau de MyFileInfo
    ''' </summary>
    ''' <param name="F"></param>
    ''' <remarks></remarks>
    Friend Sub Add(ByVal F As MyFileInfo)
        ' The sorted views are not refreshed here; they stay stale until InitTri runs again.
        ANormal.Add(F)
    End Sub
    ''' <summary>
    ''' Crée la ArrayList de Noms, taille et date
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreeListes()
        mLNom.Clear()
        mLDate.Clear()
        mLTaille.Clear()
        Dim F As MyFileInfo
        ' The keys are copied out so the sorts can move them around without reordering ANormal
        ' itself.
        For i As Integer = 0 To ANormal.Count - 1
            F = CType(ANormal(i), MyFileInfo)
            'on est obligé de le faire comme sa pour pouvoir faire un tri par 
            ' la suite ...
            mLNom.Add(F.Name)
            mLDate.Add(F.LastWriteTime)
            mLTaille.Add(F.Length)
        Next
    End Sub
    ''' <summary>
    ''' Crée les array de tri et remplit les tableaux de
    ''' MyFileInfo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreeArrayList()
        ANoms.Clear()
        ADates.Clear()
        ATailles.Clear()
        For i As Integer = 0 To ANormal.Count - 1
            ' The order arrays were just built from ANormal.Count keys, so these bounds checks
            ' normally pass; they only keep a shorter order array from failing.
            If i < mNomOrdre.Length Then
                If mNomOrdre(i) < ANormal.Count Then
                    ANoms.Add(ANormal(mNomOrdre(i)))
                End If
            End If
            If i < mDateOrdre.Length Then
                If mDateOrdre(i) < ANormal.Count Then
                    ADates.Add(ANormal(mDateOrdre(i)))
                End If
            End If
            If i < mTailleOrdre.Length Then
                If mTailleOrdre(i) < ANormal.Count Then
                    ATailles.Add(ANormal(mTailleOrdre(i)))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de string par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriString(ByRef U() As String, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(UBound(U))
        Dim I, J, TempIndex As Integer
        Dim Temp As String
        For I = 0 To UBound(U)
            T(I) = I
        Next
        For I = 1 To UBound(U)
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    ' Moves the new value left while it sorts before its neighbour; equal values
                    ' are not swapped, so they keep their input order.
                    While U(J).ToUpper < U(J - 1).ToUpper
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToUpper < U(0).ToUpper Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J).ToUpper > U(J - 1).ToUpper
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToUpper > U(0).ToUpper Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de dates par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriDate(ByRef U() As Date, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(UBound(U))
        Dim I, J, TempIndex As Integer
        Dim Temp As Date
        For I = 0 To UBound(U)
            T(I) = I
        Next
        For I = 1 To UBound(U)
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    While U(J).ToOADate < U(J - 1).ToOADate
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToOADate < U(0).ToOADate Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J).ToOADate > U(J - 1).ToOADate
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToOADate > U(0).ToOADate Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de integer par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriInt(ByRef U() As Integer, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(UBound(U))
        Dim I, J, Temp, TempIndex As Integer
        For I = 0 To UBound(U)
            T(I) = I
        Next
        For I = 1 To UBound(U)
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    While U(J) < U(J - 1)
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1) < U(0) Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J) > U(J - 1)
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1) > U(0) Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de string  par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriStringArray(ByRef U As ArrayList, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(U.Count - 1)
        Dim I, J, TempIndex As Integer
        Dim Temp As String
        For I = 0 To U.Count - 1
            T(I) = I
        Next
        ' Insertion sort: with 1,000 entries the worst case is 499,500 swaps per list, so large
        ' lists get slow.
        For I = 1 To U.Count - 1
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    ' Strict comparison never swaps equal keys, so entries with the same name keep
                    ' their ANormal order. Exit at J = 1 stops before index -1.
                    While U(J).ToUpper < U(J - 1).ToUpper
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToUpper < U(0).ToUpper Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J).ToUpper > U(J - 1).ToUpper
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToUpper > U(0).ToUpper Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de dates par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriDateArray(ByRef U As ArrayList, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(U.Count - 1)
        Dim I, J, TempIndex As Integer
        Dim Temp As Date
        For I = 0 To U.Count - 1
            T(I) = I
        Next
        For I = 1 To U.Count - 1
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    While U(J).ToOADate < U(J - 1).ToOADate
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToOADate < U(0).ToOADate Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J).ToOADate > U(J - 1).ToOADate
                        Temp = U(J - 1) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1).ToOADate > U(0).ToOADate Then
                        Temp = U(0) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Trie un tableau de integer par rapport à un autre
    ''' </summary>
    ''' <param name="U">Tableau à trier</param>
    ''' <param name="T">Nouvel indice du tableau U</param>
    ''' <param name="Ordre">Ordre du tri</param>
    ''' <remarks></remarks>
    Private Sub TriIntArray(ByRef U As ArrayList, ByRef T() As Integer, ByVal Ordre As SortOrdre)
        ReDim T(U.Count - 1)
        Dim I, J, TempIndex As Integer
        Dim Temp As Long
        For I = 0 To U.Count - 1
            T(I) = I
        Next
        For I = 1 To U.Count - 1
            J = I
            Select Case Ordre
                Case SortOrdre.Ascending
                    While U(J) < U(J - 1)
                        Temp = CType(U(J - 1), Long) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1) < U(0) Then
                        Temp = CType(U(0), Long) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
                Case SortOrdre.Descending
                    While U(J) > U(J - 1)
                        Temp = CType(U(J - 1), Long) : TempIndex = T(J - 1)
                        U(J - 1) = U(J) : T(J - 1) = T(J)
                        U(J) = Temp : T(J) = TempIndex
                        If J = 1 Then Exit While
                        J -= 1
                    End While
                    If U(1) > U(0) Then
                        Temp = CType(U(0), Long) : TempIndex = T(0)
                        U(0) = U(1) : T(0) = T(1)
                        U(1) = Temp : T(1) = TempIndex
                        J -= 1
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Libération de la mémoire 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Dispose()
        ' Only clears the four lists; any exception raised is caught and dropped, so this call
        ' does not throw.
        Try
            Dim i As Integer
            Dim vF As MyFileInfo
            For i = 0 To ANormal.Count - 1
                If i < ANormal.Count Then vF = ANormal(i)
                If i < ANoms.Count Then vF = ANoms(i)
                If i < ADates.Count Then vF = ADates(i)
                If i < ATailles.Count Then vF = ATailles(i)
            Next
            ANormal.Clear()
            ANoms.Clear()
            ADates.Clear()
            ATailles.Clear()
        Catch ex As Exception
        End Try
    End Sub
End Class
''' <summary>
''' Fournit une valeur pour créer un index sur une liste de 
''' MyFileInfo
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfoIndexValue
    Inherits MyIndexValueFactory
    Private mLongueurLigne As Integer = 0
    ''' <summary>
    ''' T holds a single value, here an empty MyFileInfo placeholder, and the order list a single
    ''' Ascending entry.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim vF As New MyFileInfo
        T.Add(vF)
        TOrder = New MyOrderValueArray()
        TOrder.Add(MyIndexValueFactory.SortOrder.Asc)
    End Sub
    Public Sub New(ByVal Fi As MyFileInfo, ByVal Order As MyOrderValueArray)
        MyBase.New()
        ' Fi is stored as it is, without a copy.
        T.Add(Fi)
        TOrder = New MyOrderValueArray()
        TOrder.Add(Order(0))
    End Sub
    ''' <summary>
    ''' Retourne l'élément i
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            ' Every index below Count yields the one file entry; past it an empty string comes
            ' back instead of an exception.
            If i < Count Then Return T(0) Else Return ""
        End Get
    End Property
    ''' <summary>
    ''' Affecte les valeurs du table à la ligne RowID
    ''' </summary>
    ''' <param name="RowID">Ligne de la table</param>
    ''' <param name="Fi">Objet MyFileInfo contenant les informations du fichier </param>
    ''' <remarks>Utiliser cette méthode pour accélérer le code ....</remarks>
    Public Overloads Sub SetValues(ByVal RowID As Integer, ByVal Fi As MyFileInfo)
        ' Stores Fi itself, not a copy, so later edits to Fi show through this value; the
        ' ArrayList overload below clones instead.
        Row = RowID
        T(0) = Fi
    End Sub
    ''' <summary>
    ''' Affecte les valeurs du table à la ligne RowID
    ''' </summary>
    ''' <param name="RowID">Ligne de la table</param>
    ''' <param name="T">Tableau de valeurs à affecter</param>
    ''' <remarks></remarks>
    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As System.Collections.ArrayList)
        Row = RowID
        ' The parameter T hides the inherited list, hence MyBase.T; only the first element is
        ' read, and it must be a MyFileInfo.
        MyBase.T(0) = CType(T(0), MyFileInfo).Clone
    End Sub

    ''' <summary>
    ''' Ecrit tous les bytes typés dans FWrite
    ''' </summary>
    ''' <param name="FWrite"></param>
    ''' <remarks></remarks>
    Public Overrides Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter)

    End Sub

    ''' <summary>
    ''' Place dans T les bytes 
    ''' </summary>
    ''' <param name="RowID"></param>
    ''' <param name="B"></param>
    ''' <remarks></remarks>
    Public Overrides Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)

    End Sub


    ''' <summary>
    ''' Ecrit l'index d'entête dans le fichier
    ''' </summary>
    ''' <param name="FWrite"></param>
    ''' <remarks></remarks>
    Public Overrides Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter)

    End Sub

    Public Overrides Function GetLongueurHeader() As Integer

    End Function
    Public Overrides Function GetLongueurLigne() As Integer

    End Function
    Public Overrides Sub SetHeader(ByVal B() As Byte)

    End Sub
    ''' <summary>
    ''' Clone les objets
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone() As Object
        ' The file entry and the order list are both copied, so the clone shares no MyFileInfo
        ' with this value.
        Dim FIC As New MyFileInfoIndexValue
        FIC.LongueurLigne = LongueurLigne
        FIC.T = New ArrayList
        FIC.T.Add(CType(T(0), MyFileInfo).Clone)
        FIC.TOrder = CType(TOrder.Clone, MyOrderValueArray)
        FIC.Row = Row
        Return FIC
    End Function
    Public Overrides Function GetNewInstance() As IIndexValue
        ' Copies order, row and line length, but T keeps the empty placeholder from the
        ' parameterless constructor.
        Dim FIC As New MyFileInfoIndexValue
        FIC.TOrder = TOrder.Clone
        FIC.Row = Row
        FIC.LongueurLigne = LongueurLigne
        Return FIC
    End Function
End Class
''' <summary>
''' Comparaison des MyFileInfoIndexValue 
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfoIndexValueComparer
    Implements IIndexValueComparer
    Private ObjectCompare As New CaseInsensitiveComparer()
    Private mIsUnique As Boolean
    Public Property IsUnique() As Boolean Implements IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(ByVal Value As Boolean)
            mIsUnique = Value
        End Set
    End Property
    ''' <summary>
    ''' A file value holds one MyFileInfo: values are ordered by file name, ignoring case, in the
    ''' order of that single component.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim Ix As IIndexValue = CType(x, IIndexValue), Iy As IIndexValue = CType(y, IIndexValue)
        Return Ix.Order(0) * ObjectCompare.Compare(CType(Ix.Item(0), MyFileInfo).Name, CType(Iy.Item(0), MyFileInfo).Name)
    End Function
    Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Return Compare(x, y)
    End Function
End Class
''' <summary>
''' Comparaison de MyFileInfo
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfoComparer
    Implements IComparer
    ''' <summary>
    ''' Objet de Comparaison
    ''' </summary>
    ''' <remarks></remarks>
    Private ObjectCompare As New CaseInsensitiveComparer()
    ''' <summary>
    ''' Type du tri 
    ''' </summary>
    ''' <remarks></remarks>
    Private TypeTri As MyFileInfos.SortType = MyFileInfos.SortType.Noms
    ''' <summary>
    ''' Ordre
    ''' </summary>
    ''' <remarks></remarks>
    Private OrdreTri As MyFileInfos.SortOrdre = MyFileInfos.SortOrdre.Ascending
    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="T">Type de tri</param>
    ''' <param name="O">Ordre</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal T As MyFileInfos.SortType,  ByVal O As MyFileInfos.SortOrdre)
        TypeTri = T
        OrdreTri = O
    End Sub
    ''' <summary>
    ''' Compare deux objets de MyFileInfo
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' x and y must both be MyFileInfo, or CType throws InvalidCastException.
        Dim objX As MyFileInfo = CType(x, MyFileInfo)
        Dim objY As MyFileInfo = CType(y, MyFileInfo)
        Dim R As Integer = 0
        Select Case TypeTri
            Case MyFileInfos.SortType.Noms
                ' CaseInsensitiveComparer uses the culture of the current thread when it was
                ' built; names and extensions compare ignoring case, dates and sizes by their own
                ' ordering, and Nothing sorts before any value.
                R = ObjectCompare.Compare(objX.Name, objY.Name)
            Case MyFileInfos.SortType.Dates
                R = ObjectCompare.Compare(objX.LastWriteTime, objY.LastWriteTime)
            Case MyFileInfos.SortType.Tailles
                R = ObjectCompare.Compare(objX.Length, objY.Length)
            Case MyFileInfos.SortType.Extensions
                R = ObjectCompare.Compare(objX.Extension, objY.Extension)
        End Select
        ' Negating the result flips ascending to descending; ties stay 0.
        If OrdreTri = MyFileInfos.SortOrdre.Descending Then R = -R
        Return R
    End Function
End Class
