' Pages a large table into overlapping windows of rows. It keeps drawable column sets for the
' selected window and for its two neighbours. PlaceCurseur, or PlaceCurseurInNewThread, loads a
' block of rows around the scroll position mVSValue through Bornes and cuts it into Tableau
' windows with ExploseTab. It then selects one window, builds that window's columns at once and
' fills the previous and next column sets on other threads. SelectTableau is then called with each
' new scroll value: a move into a neighbour window rotates the three column sets and prefetches
' the missing one, while larger moves rebuild the block. Tableau holds one window and takes its
' first and last row numbers from its observation column.
Imports System.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Fonctions
''' <summary>
''' The inherited list holds Tableau windows in increasing row order; each window starts Pas - Inter
''' rows after the one before and shares Inter rows with it.
''' </summary>
Public Class Tableaux
    Inherits CollectionBase

    Private mTa As Data.MyTable
    Private mP As PictureBox
    ''' <summary>
    ''' Rows per window. With the defaults, windows hold 140 rows and start every 140 - 40 = 100
    ''' rows.
    ''' </summary>
    Public Pas As Integer = 140
    Public Inter As Integer = 40
    ''' <summary>
    ''' Block size in window steps: a loaded block spans NbFenetres * (Pas - Inter) + Pas rows and
    ''' starts up to NbFenetres / 2 steps before the window of the scroll position.
    ''' </summary>
    Public NbFenetres As Int16 = 10
    Public mNom() As String
    Public WithEvents mCols As New Colonnes
    Public WithEvents mObs As New Colonnes
    ''' <summary>
    ''' Column sets for the windows after and before mSelectedTab; other threads fill them and
    ''' SelectTableau swaps them with mObs and mCols.
    ''' </summary>
    Private mObsNext As Colonnes
    Private mColsNext As Colonnes
    Private mObsPrevious As Colonnes
    Private mColsPrevious As Colonnes
    ''' <summary>
    ''' Threads filling the neighbour sets; SelectTableau joins them before moving their output into
    ''' the current sets.
    ''' </summary>
    Private mThNext As Threading.Thread
    Private mThPrevious As Threading.Thread
    Private mSelectedTab As Tableau
    ''' <summary>
    ''' Row numbers of the first and last row of the loaded block, read from column 0 of the fetched
    ''' data.
    ''' </summary>
    Private mMin As Integer
    Private mMax As Integer
    Private mMaxTable As Integer
    ''' <summary>
    ''' Last scroll position passed to SelectTableau, as a 1-based row number.
    ''' </summary>
    Private mVSValue As Integer = 1
    ''' <summary>
    ''' Names of attribute variables whose columns get the ID, origin, destination, value or
    ''' circle-radius flag; a name that is not set or not found in Variables is ignored.
    ''' </summary>
    Friend IDVar, IDORIVar, IDDESTVar, ValeurVar, RayonCercleVar As String
    ''' <summary>
    ''' Loads the first block at once, around mVSValue = 1.
    ''' </summary>
    Public Sub New(ByVal Ta As Data.MyTable, ByVal P As PictureBox)
        mTa = Ta
        mMaxTable = mTa.N
        mP = P
        PlaceCurseur()
    End Sub

    ''' <summary>
    ''' Does the same loading as PlaceCurseur, but holds the list lock and fills the neighbour sets
    ''' on its own thread. SelectTableau starts it after a jump while still holding the lock, so it
    ''' waits until SelectTableau returns. It has no branch for an empty table.
    ''' </summary>
    Public Sub PlaceCurseurInNewThread()
        SyncLock Me.InnerList.SyncRoot
        Dim Deb, Taille, Index As Integer
        Bornes(Deb, Taille, Index)
        If mTa.N > 0 Then

            Dim T(,), T2(,), Tobs(,) As String
            mTa.RecupTableauDonnees(T, Deb, Taille)
            ' Column 0 of each fetched row holds its row number, so mMin and mMax are the first
            ' and last row numbers of the block.
            mMin = T(0, 0)
            mMax = T(UBound(T, 1), 0)
            Me.List.Clear()
            Dim I As Integer


            For I = 0 To UBound(T, 1) Step Pas - Inter
                ExploseTab(T, I, T2, Tobs)
                Me.Add(T2, Tobs)
            Next
            ' If no window starts exactly at Index, mSelectedTab keeps its previous value.
            For I = 0 To Me.List.Count - 1
                If CType(Me.List(I), Tableau).MinL = Index Then
                    mSelectedTab = Me.List(I)
                End If
            Next

        End If
        ' The current columns are built first because the neighbour builders locate their windows
        ' from mSelectedTab; neighbours are built only when more than one window exists.
        DrawCurrentInNewThread()
        If Me.List.Count > 1 Then
            DrawPreviousInNewThread()
            DrawNextInNewThread()
        End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Computes the block to fetch from mVSValue. Index is mVSValue rounded down to a window start
    ''' (1, 101, 201…): for mVSValue = 1050, R = 1049 mod 100 = 49 and Index = 1001. Deb goes back
    ''' NbFenetres / 2 = 5 steps to 501, with a floor of 1. Taille is 10 * 100 + 140 = 1140, so rows
    ''' 501 to 1640 are loaded.
    ''' </summary>
    Private Sub Bornes(ByRef Deb As Integer, ByRef Taille As Integer, ByRef Index As Integer)

        Dim R As Integer
        Math.DivRem(mVSValue - 1, Pas - Inter, R)
        Index = mVSValue - R
        Deb = FonctionsDivers.Max(1.0, (Index - ((NbFenetres / 2) * (Pas - Inter))))
        ' Near the end of the table the block is moved back so that it ends at row N while Deb
        ' stays on a 1 + k * (Pas - Inter) boundary. With N = 2000: R = 860 mod 100 = 60, Deb =
        ' 2000 - 1100 - 140 - 60 + 100 + 1 = 801, and Taille = 1200.
        If NbFenetres * (Pas - Inter) + Pas + Deb > mTa.N Then
            Math.DivRem(mTa.N - NbFenetres * (Pas - Inter) - Pas, Pas - Inter, R)
            Deb = FonctionsDivers.Max(1, (mTa.N - ((NbFenetres + 1) * (Pas - Inter)) - Pas - R + (Pas - Inter) + 1))

            Taille = mTa.N - Deb + 1
        Else
            Taille = NbFenetres * (Pas - Inter) + Pas
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the whole window list and the current column sets around mVSValue. It then starts
    ''' one thread for the previous set and one for the next set, and keeps their handles so
    ''' SelectTableau can join them.
    ''' </summary>
    Public Sub PlaceCurseur()
        Dim Deb, Taille, Index As Integer
        Bornes(Deb, Taille, Index)
        If mTa Is Nothing Then Exit Sub

        If mTa.N > 0 Then

            Dim T(,), T2(,), Tobs(,) As String
            mTa.RecupTableauDonnees(T, Deb, Taille)
            mMin = T(0, 0)
            mMax = T(UBound(T, 1), 0)
            Me.List.Clear()
            Dim I As Integer


            ' Each pass cuts up to Pas rows, starting Pas - Inter rows after the previous start.
            ' From 1140 fetched rows this makes 12 windows at offsets 0 to 1100; the last one
            ' holds 40 rows.
            For I = 0 To UBound(T, 1) Step Pas - Inter
                ExploseTab(T, I, T2, Tobs)
                Me.Add(T2, Tobs)
            Next
            For I = 0 To Me.List.Count - 1
                If CType(Me.List(I), Tableau).MinL = Index Then
                    mSelectedTab = Me.List(I)
                End If
            Next

        Else
            ' Empty table: one window with a single blank row as wide as the variable list, so
            ' mSelectedTab and the column builders still have a window to work with.
            Dim T(,), Tobs(,) As String
            ReDim T(0, mTa.mVariables.Count - 1)
            ReDim Tobs(0, 0)
            Me.Add(T, Tobs)
            mSelectedTab = Me.List(0)
        End If


        ' Despite its name, this runs on the calling thread, so mObs and mCols are ready when
        ' PlaceCurseur returns.
        DrawCurrentInNewThread()


        Dim Th As New Threading.Thread(AddressOf DrawPreviousInNewThread)
        mThPrevious = Th
        Th.Start()
        mThNext = New Threading.Thread(AddressOf DrawNextInNewThread)
        mThNext.Start()


    End Sub
    ''' <summary>
    ''' Builds the observation-number column and the attribute columns for mSelectedTab and stores
    ''' them in mObs and mCols. Despite their names, C holds the single Obs. column and Cobs holds
    ''' the attribute columns.
    ''' </summary>
    Private Sub DrawCurrentInNewThread()

        Dim C As New Data.Colonnes
        Dim Cobs As New Colonnes
        Dim Vvvv As MyVariables
        Vvvv = New MyVariables
        Dim V As New MyVariable
        V.Nom = "Obs."
        V.mFormat = "#,##0"
        V.mType = MyVariable.TypeDeVariable.Int32

        Vvvv.Add(V)

        C.InitColonnes(Vvvv, GetNumLignes, mSelectedTab.Obs, mP)
        C.IsObservation = True
        C.PassageParametresAuxColonnes()

        Dim Var As MyVariables = mTa.VariablesAttributs
        ' The attribute columns start to the right of the observation column.
        Cobs.OffSet = C(0).Width
        Cobs.InitColonnes(Var, GetNumLignes, mSelectedTab.T, mP)


        If IDVar <> Nothing Then
            If Variables.VariableExiste(IDVar) Then

                Cobs(Me.IDVar).IsID = True
            End If
        End If

        If IDORIVar <> Nothing Then
            If Variables.VariableExiste(IDORIVar) Then
                Cobs(Me.IDORIVar).IsIDORI = True
            End If
        End If
        If IDDESTVar <> Nothing Then
            If Variables.VariableExiste(IDDESTVar) Then
                Cobs(Me.IDDESTVar).IsIDDEST = True
            End If
        End If
        If ValeurVar <> Nothing Then
            If Variables.VariableExiste(ValeurVar) Then
                Cobs(Me.ValeurVar).IsValeur = True
            End If
        End If
        If RayonCercleVar <> Nothing Then
            If Variables.VariableExiste(RayonCercleVar) Then
                Cobs(Me.RayonCercleVar).IsRayonCercle = True
            End If
        End If
        Cobs.PassageParametresAuxColonnes()

        ' The observation header takes the attribute header height so that both header rows line
        ' up.
        C.SetHauteurTitreOBS(Cobs.HeightHeader)
        ' The new sets are assigned only after both are fully built.
        Me.mObs = C
        Me.mCols = Cobs
    End Sub

    ''' <summary>
    ''' Builds the same column pair for the window after mSelectedTab into mObsNext and mColsNext.
    ''' It does nothing when mSelectedTab is the last window.
    ''' </summary>
    Public Sub DrawNextInNewThread()
        Dim Ta As Data.Tableau = GetNextTableau()
        If Ta Is Nothing Then Exit Sub

        mObsNext = New Colonnes
        mColsNext = New Colonnes
        Dim Vvvv As MyVariables
        Vvvv = New MyVariables
        Dim V As New MyVariable
        V.Nom = "Obs."
        V.mFormat = "#,##0"
        V.mType = MyVariable.TypeDeVariable.Int32

        Vvvv.Add(V)
        mObsNext.InitColonnes(Vvvv, GetNumLignes(Ta), Ta.Obs, mP)
        mObsNext.IsObservation = True
        mObsNext.PassageParametresAuxColonnes()


        Dim Var As MyVariables = mTa.VariablesAttributs
        mColsNext.OffSet = mObsNext(0).Width
        mColsNext.InitColonnes(Var, GetNumLignes(Ta), Ta.T, mP)


        If IDVar <> Nothing Then
            If Variables.VariableExiste(IDVar) Then
                mColsNext(Me.IDVar).IsID = True
            End If
        End If

        If IDORIVar <> Nothing Then
            If Variables.VariableExiste(IDORIVar) Then
                mColsNext(Me.IDORIVar).IsIDORI = True
            End If
        End If
        If IDDESTVar <> Nothing Then
            If Variables.VariableExiste(IDDESTVar) Then
                mColsNext(Me.IDDESTVar).IsIDDEST = True
            End If
        End If
        If ValeurVar <> Nothing Then
            If Variables.VariableExiste(ValeurVar) Then
                mColsNext(Me.ValeurVar).IsValeur = True
            End If
        End If
        If RayonCercleVar <> Nothing Then
            If Variables.VariableExiste(RayonCercleVar) Then
                mColsNext(Me.RayonCercleVar).IsRayonCercle = True
            End If
        End If
        mColsNext.PassageParametresAuxColonnes()

        mObsNext.SetHauteurTitreOBS(mColsNext.HeightHeader)

    End Sub
    ''' <summary>
    ''' Mirror of DrawNextInNewThread for the window before mSelectedTab, writing mObsPrevious and
    ''' mColsPrevious. It does nothing for the first window.
    ''' </summary>
    Public Sub DrawPreviousInNewThread()
        Dim Ta As Data.Tableau = GetPreviousTableau()
        If Ta Is Nothing Then Exit Sub
        mObsPrevious = New Colonnes
        mColsPrevious = New Colonnes
        Dim Vvvv As MyVariables
        Vvvv = New MyVariables
        Dim V As New MyVariable
        V.Nom = "Obs."
        V.mFormat = "#,##0"
        V.mType = MyVariable.TypeDeVariable.Int32

        Vvvv.Add(V)
        mObsPrevious.InitColonnes(Vvvv, GetNumLignes(Ta), Ta.Obs, mP)
        mObsPrevious.IsObservation = True
        mObsPrevious.PassageParametresAuxColonnes()

        Dim Var As MyVariables = mTa.VariablesAttributs
        mColsPrevious.OffSet = mObsPrevious(0).Width
        mColsPrevious.InitColonnes(Var, GetNumLignes(Ta), Ta.T, mP)


        If IDVar <> Nothing Then
            If Variables.VariableExiste(IDVar) Then
                mColsPrevious(Me.IDVar).IsID = True
            End If
        End If

        If IDORIVar <> Nothing Then
            If Variables.VariableExiste(IDORIVar) Then
                mColsPrevious(Me.IDORIVar).IsIDORI = True
            End If
        End If
        If IDDESTVar <> Nothing Then
            If Variables.VariableExiste(IDDESTVar) Then
                mColsPrevious(Me.IDDESTVar).IsIDDEST = True
            End If
        End If
        If ValeurVar <> Nothing Then
            If Variables.VariableExiste(ValeurVar) Then
                mColsPrevious(Me.ValeurVar).IsValeur = True
            End If
        End If
        If RayonCercleVar <> Nothing Then
            If Variables.VariableExiste(RayonCercleVar) Then
                mColsPrevious(Me.RayonCercleVar).IsRayonCercle = True
            End If
        End If
        mColsPrevious.PassageParametresAuxColonnes()

        mObsPrevious.SetHauteurTitreOBS(mColsPrevious.HeightHeader)

    End Sub
    ''' <summary>
    ''' Returns Nothing when mSelectedTab is the last window.
    ''' </summary>
    Private Function GetNextTableau() As Data.Tableau
        If Me.List.IndexOf(Me.mSelectedTab) < Me.List.Count - 1 Then
            Return CType(Me.List.Item(Me.List.IndexOf(mSelectedTab) + 1), Tableau)
        End If
    End Function
    ''' <summary>
    ''' Finds the window with MinL &lt;= Value &lt;= MaxL - Inter, the part it does not share with
    ''' the next window; so a shared row belongs to the later window. For Value = 1120, window
    ''' 1001..1140 fails, since 1120 &gt; 1100, and window 1101..1240 matches. Returns Nothing if no
    ''' window matches.
    ''' </summary>
    Private Function GetTableau(ByVal Value As Integer) As Data.Tableau

        For Each T As Tableau In List
            If Value <= T.MaxL - Inter And Value >= T.MinL Then
                Return T
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns Nothing when mSelectedTab is the first window.
    ''' </summary>
    Private Function GetPreviousTableau() As Data.Tableau
        If Me.List.IndexOf(Me.mSelectedTab) > 0 Then
            Return CType(Me.List.Item(Me.List.IndexOf(mSelectedTab) - 1), Tableau)
        End If
    End Function
    ''' <summary>
    ''' Row numbers MinL to MaxL of the selected window, one per row, passed to InitColonnes as line
    ''' labels.
    ''' </summary>
    Private Function GetNumLignes() As Int32()
        Dim T(mSelectedTab.MaxL - mSelectedTab.MinL) As Integer
        For I As Integer = mSelectedTab.MinL To mSelectedTab.MaxL
            T(I - mSelectedTab.MinL) = I
        Next
        Return T
    End Function
    ''' <summary>
    ''' Same as the version above, but for any given window; used for the neighbour sets.
    ''' </summary>
    Private Function GetNumLignes(ByVal Ta As Tableau) As Int32()
        Dim T(Ta.MaxL - Ta.MinL) As Integer
        For I As Integer = Ta.MinL To Ta.MaxL
            T(I - Ta.MinL) = I
        Next
        Return T
    End Function
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Data.Tableau
        Get
            Return CType(Me.List.Item(Index), Tableau)
        End Get
    End Property
    Public ReadOnly Property SelectedTab() As Data.Tableau
        Get
            Return mSelectedTab
        End Get
    End Property
    Public ReadOnly Property Min() As Integer
        Get
            Return mMin
        End Get
    End Property
    Public ReadOnly Property Max() As Integer
        Get
            Return mMax
        End Get
    End Property

    Public ReadOnly Property Variables() As MyVariables
        Get
            Return mTa.VariablesAttributs
        End Get
    End Property
    Public Sub Add(ByVal T As String(,), ByVal Obs As String(,))
        List.Add(New Tableau(T, Obs))
    End Sub
    ''' <summary>
    ''' Copies at most Pas rows of T, starting at row Deb. Column 0 goes to TObs and columns 1
    ''' onward go to T2, each shifted one place left. The window is shorter when fewer than Pas rows
    ''' remain.
    ''' </summary>
    Private Sub ExploseTab(ByVal T(,) As String, ByVal Deb As Integer, ByRef T2(,) As String, ByRef TObs(,) As String)
        ReDim TObs(FonctionsDivers.Min(UBound(T, 1) - Deb, Pas - 1), 0)
        ReDim T2(FonctionsDivers.Min(UBound(T, 1) - Deb, Pas - 1), UBound(T, 2) - 1)
        For I As Integer = 0 To UBound(TObs)
            TObs(I, 0) = T(Deb + I, 0)
            For J As Int16 = 1 To CType(UBound(T, 2), Int16)
                T2(I, J - 1) = T(Deb + I, J)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same split, taken from row 0.
    ''' </summary>
    Private Sub ExploseTab(ByVal T(,) As String, ByRef T2(,) As String, ByRef TObs(,) As String)
        ReDim TObs(FonctionsDivers.Min(UBound(T, 1), Pas - 1), 0)
        ReDim T2(FonctionsDivers.Min(UBound(T, 1), Pas - 1), UBound(T, 2) - 1)
        For I As Integer = 0 To UBound(TObs)
            TObs(I, 0) = T(I, 0)
            For J As Int16 = 1 To CType(UBound(T, 2), Int16)
                T2(I, J - 1) = T(I, J)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reacts to a new scroll position under the list lock. A move inside the selected window's own
    ''' range changes nothing. A move into the next or previous window swaps in the prefetched sets
    ''' and prefetches one new neighbour. A longer jump inside the block redraws the target window
    ''' at once. Leaving the block reloads it. A value equal to MinL or to MaxL - Inter matches no
    ''' branch and leaves the selection as it is.
    ''' </summary>
    Public Sub SelectTableau(ByVal Value As Integer)
        SyncLock Me.InnerList.SyncRoot

        mVSValue = Value

        If mVSValue > mSelectedTab.MinL And mVSValue < mSelectedTab.MaxL - Inter Then
            Exit Sub
        ElseIf mSelectedTab.MaxL = mTa.N And mVSValue > mSelectedTab.MaxL - Inter Then
            Exit Sub
        ElseIf mSelectedTab.MaxL - Inter < mVSValue Then
            ' Too close to the end of the loaded block for a full next window: reload the block
            ' around the new position.
            If mVSValue > mMax - Pas Then
                PlaceCurseur()
                Exit Sub
            ElseIf mVSValue <= mMax - Pas Then
                ' Example: with window 1001..1140 selected, 1120 is within one step past 1100, and
                ' if 1220 <= N the next window 1101..1240 becomes current.
                If mVSValue <= mSelectedTab.MaxL - Inter + Pas - Inter And mVSValue + Pas - Inter <= mTa.N Then
                    ' Waits for the prefetch so that mObsNext and mColsNext are complete before
                    ' they become the current sets.
                    If mThNext IsNot Nothing Then mThNext.Join()
                    mSelectedTab = GetTableau(mVSValue)
                    If Me.List.Count > 1 Then
                        mObsPrevious = New Colonnes
                        mColsPrevious = New Colonnes
                        ' Forward rotation: current becomes previous, the prefetched next becomes
                        ' current, then a new next window is prefetched.
                        mObsPrevious = mObs
                        mColsPrevious = mCols
                        mObs = New Colonnes
                        mCols = New Colonnes
                        mObs = mObsNext
                        mCols = mColsNext
                        Dim Th As New Threading.Thread(AddressOf DrawNextInNewThread)
                        Th.Name = "DrawNextInNewThread"
                        mThNext = Th
                        Th.Start()
                    End If
                Else
                    ' Near row N: rotates forward but starts no new prefetch.
                    If mVSValue + Pas - Inter > mTa.N Then
                        If Me.List.Count > 1 Then
                            If mThNext IsNot Nothing Then mThNext.Join()
                            mSelectedTab = GetTableau(mVSValue)
                            mObsPrevious = New Colonnes
                            mColsPrevious = New Colonnes
                            mObsPrevious = mObs
                            mColsPrevious = mCols
                            mObs = New Colonnes
                            mCols = New Colonnes
                            mObs = mObsNext
                            mCols = mColsNext

                            Exit Sub
                        End If
                    Else
                        ' Longer jump inside the block: draw the target window now and reload the
                        ' surrounding block on another thread.
                        mSelectedTab = GetTableau(mVSValue)
                        DrawCurrentInNewThread()
                        Dim Th As New Threading.Thread(AddressOf PlaceCurseurInNewThread)
                        Th.Name = "PlaceCurseurInNewThread"
                        Th.Start()
                    End If
                End If
            End If
        ElseIf mSelectedTab.MinL > mVSValue Then
            ' Scrolling above the loaded block reloads it around the new position.
            If mVSValue < mMin Then
                PlaceCurseur()
            ElseIf mSelectedTab.MinL - (Pas - Inter) < mVSValue Then
                If mThPrevious IsNot Nothing Then mThPrevious.Join()
                mSelectedTab = Me.List.Item(Me.List.IndexOf(mSelectedTab) - 1)
                mObsNext = New Colonnes
                mColsNext = New Colonnes
                mObsNext = mObs
                mColsNext = mCols
                mObs = New Colonnes
                mCols = New Colonnes
                mObs = mObsPrevious
                mCols = mColsPrevious
                Dim Th As New Threading.Thread(AddressOf DrawPreviousInNewThread)
                Th.Name = "DrawPreviousInNewThread"
                mThPrevious = Th
                Th.Start()
            Else
                mSelectedTab = GetTableau(mVSValue)
                DrawCurrentInNewThread()
                Dim Th As New Threading.Thread(AddressOf PlaceCurseurInNewThread)
                Th.Name = "PlaceCurseurInNewThread"
                Th.Start()
            End If
        End If


        End SyncLock
    End Sub
End Class
''' <summary>
''' One window of rows: T holds the attribute values and Obs holds the row numbers in its column 0.
''' </summary>
Public Class Tableau

    Private mMinLigne As Integer
    Private mMaxLigne As Integer
    Public Sub New(ByVal Ta As String(,), ByVal Obser As String(,))
        T = Ta
        Obs = Obser
    End Sub
    Public Property T() As String(,)
        Get
            Return mT
        End Get
        Set(ByVal Value As String(,))
            mT = Value
        End Set
    End Property
    Public Property Obs() As String(,)
        Get
            Return mObs
        End Get
        Set(ByVal Value As String(,))
            mObs = Value
            ' Setting Obs takes MinL and MaxL from its first and last row numbers, converted from
            ' string to Integer, so Obs needs at least one row.
            mMinLigne = mObs(0, 0)
            mMaxLigne = mObs(UBound(mObs, 1), 0)
        End Set
    End Property
    Public ReadOnly Property MinL() As Integer
        Get
            Return mMinLigne
        End Get
    End Property
    Public ReadOnly Property MaxL() As Integer
        Get
            Return mMaxLigne
        End Get
    End Property
    Private mT(,) As String
    Private mObs(,) As String

End Class
