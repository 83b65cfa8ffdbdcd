' Manages a horizontal row of Colonne objects, one per variable, which together draw a grid of
' string cells on a PictureBox. InitColonnes is the entry point: it rebuilds the columns from the
' variables, loads each column's cells from a row-by-column string table, applies fonts and
' colours read from the configuration, then lays out widths, left positions, a shared header
' height and per-row heights so that cells line up across columns. Scrolling is done through
' PremiereLigne and PremiereColonne, which push the change down to the columns. IsOnObject turns a
' hit header or cell into an event.
Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur.MyVariable



Public Class Colonnes
    Inherits CollectionBase
    Implements IDisposable


    Private mVars As MyVariables
    ''' <summary>
    ''' Cell texts indexed as (row, column); the column index matches the position of the variable
    ''' in mVars.
    ''' </summary>
    Private mT As String(,)
    ''' <summary>
    ''' Row numbers parallel to the first dimension of mT; they are the keys used to fetch cells
    ''' with cells.item, not positions.
    ''' </summary>
    Private mNumLignes As Integer()
    Private mHeightHeader As Short
    Private mHeightCell As Short = 20
    ''' <summary>
    ''' Tallest cell height for each row position across all columns; filled by InitLargeurCellules,
    ''' or replaced by SetHauteurLignes in observation mode.
    ''' </summary>
    Friend mHeightLignes As ArrayList = New ArrayList()
    ''' <summary>
    ''' Starting width given to every column on each layout pass.
    ''' </summary>
    Private mWidthCol As Short = 80
    ''' <summary>
    ''' Horizontal shift added to the column left positions; changing it takes effect only on the
    ''' next layout call.
    ''' </summary>
    Private mOffSet As Short = 0
    Private mRect As Rectangle
    Private mP As PictureBox
    ''' <summary>
    ''' First visible row and first visible column, both 1-based.
    ''' </summary>
    Private mPremiereLigne As Integer = 1
    Private mPremiereColonne As Integer = 1
    Private mF As System.Drawing.Font
    Private mDegrade11 As Color
    Private mDegrade12 As Color
    Private mDegrade21 As Color
    Private mDegrade22 As Color
    Private mDegradeObs1 As Color
    Private mDegradeObs2 As Color
    Private mTextColorSel As Color
    Private mTextColor As Color
    Private mTextObsColor As Color
    Private mBordSel As Color
    Private mBord As Color
    Private mTitreColor As Color
    Private mTitreColorSel As Color
    Private mTitreDegrade1 As Color
    Private mTitreDegrade2 As Color
    Private mTitreBordSel As Color
    Private mTitreBord As Color
    ''' <summary>
    ''' Switches cells to the observation colours and enables the SetHauteur methods.
    ''' </summary>
    Private mIsObs As Boolean = False
    Private mIsLabel As Boolean
    Private mMaxWidth As Integer


    Public Sub New()
        ReInitOptions()
    End Sub

    ''' <summary>
    ''' Copies the current display settings from the global configuration into the fields, so later
    ''' config changes reach the columns only after this runs again.
    ''' </summary>
    Public Sub ReInitOptions()
        mF = Selrazo.Config.Déclarations.CONFIG.DONNEES.Font
        mDegrade11 = Selrazo.Config.Déclarations.CONFIG.DONNEES.Degrade11
        mDegrade12 = Selrazo.Config.Déclarations.CONFIG.DONNEES.Degrade12
        mDegrade21 = Selrazo.Config.Déclarations.CONFIG.DONNEES.Degrade21
        mDegrade22 = Selrazo.Config.Déclarations.CONFIG.DONNEES.Degrade22
        mDegradeObs1 = Selrazo.Config.Déclarations.CONFIG.DONNEES.DegradeObs1
        mDegradeObs2 = Selrazo.Config.Déclarations.CONFIG.DONNEES.DegradeObs2
        mTextColorSel = Selrazo.Config.Déclarations.CONFIG.DONNEES.TextColorSel
        mTextColor = Selrazo.Config.Déclarations.CONFIG.DONNEES.TextColor
        mTextObsColor = Selrazo.Config.Déclarations.CONFIG.DONNEES.TextObsColor
        mBordSel = Selrazo.Config.Déclarations.CONFIG.DONNEES.BordSel
        mBord = Selrazo.Config.Déclarations.CONFIG.DONNEES.Bord
        mTitreColor = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreColor
        mTitreColorSel = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreColorSel
        mTitreDegrade1 = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreDegrade1
        mTitreDegrade2 = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreDegrade2
        mTitreBordSel = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreBordSel
        mTitreBord = Selrazo.Config.Déclarations.CONFIG.DONNEES.TitreBord
        mIsLabel = Selrazo.Config.Déclarations.CONFIG.DONNEES.IsLabel
        mMaxWidth = Selrazo.Config.Déclarations.CONFIG.DONNEES.MaxWidth
    End Sub


    <System.ComponentModel.Browsable(False)> _
    Default Public ReadOnly Property Item(ByVal Nom As String) As Colonne
        Get
            Return GetColonne(Nom)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Colonne
        Get
            ' Positional lookup; positions follow mVars order because InitColonnes adds columns in
            ' that order.
            Return List(Index)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property OffSet() As Short
        Get
            Return mOffSet
        End Get
        Set(ByVal Value As Short)
            mOffSet = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property HeightHeader() As Integer
        Get
            Return mHeightHeader
        End Get
        Set(ByVal Value As Integer)
            mHeightHeader = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property HeightCell() As Integer
        Get
            Return mHeightCell
        End Get
        Set(ByVal Value As Integer)
            mHeightCell = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property PremiereLigne() As Integer
        Get
            Return mPremiereLigne
        End Get
        Set(ByVal Value As Integer)
            mPremiereLigne = Value
            ' Setting the first visible row immediately scrolls every column.
            ChangeLigne()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property PremiereColonne() As Integer
        Get
            Return mPremiereColonne
        End Get
        Set(ByVal Value As Integer)
            mPremiereColonne = Value
            ' Setting the first visible column immediately recomputes all left positions.
            InitLeftPosCellules()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property IsObservation() As Boolean
        Get
            Return mIsObs
        End Get
        Set(ByVal Value As Boolean)
            mIsObs = Value
        End Set
    End Property

    Public ReadOnly Property Variable(ByVal Nom As String) As Parseur.MyVariable
        Get
            Return mVars.Variable(Nom)
        End Get
    End Property

    ''' <summary>
    ''' The order matters: cells must exist before PassageParametresAuxColonnes styles them, and
    ''' before InitLargeurCellules reads their heights.
    ''' </summary>
    Public Function InitColonnes( _
                ByVal Vars As MyVariables, _
                ByVal NumLignes As Integer(), _
                ByVal T As String(,), _
                ByVal P As System.Windows.Forms.PictureBox _
            )
        Dim Col As Colonne, Var As MyVariable, J As Integer
        mVars = Vars
        mNumLignes = NumLignes
        mT = T
        mP = P

        ' Old columns are disposed before the list is cleared, so calling this again rebuilds the
        ' grid without leaving the previous columns alive.
        For Each C As Colonne In List
            C.Dispose()
        Next
        List.Clear()
        For J = 0 To mVars.Count - 1
            Var = mVars.Item(J)
            Col = New Colonne(Me, Var, mP)
            List.Add(Col)
        Next J

        InitTableau()
        PassageParametresAuxColonnes()
        InitLargeurCellules()
    End Function


    Private Sub InitTableau()
        Dim J As Integer
        For J = 0 To mVars.Count - 1
            ChargeCellulesDansColonne(List(J), J)
        Next
    End Sub

    Private Sub ChargeCellulesDansColonne(ByVal C As Colonne, ByVal j As Integer)
        Dim I As Integer
        C.cells.P = mP
        ' Loops over the first dimension of mT (rows); mNumLignes must hold at least that many
        ' entries.
        For I = 0 To UBound(mT)
            C.cells.Add(mT(I, j), mVars.Item(j), mNumLignes(I))
        Next
    End Sub

    Public Sub InitLargeurCellules()
        Dim C1 As Colonne, C0 As Colonne, HT As Integer
        Dim HC As Integer, J As Integer, CL As Cellule, k As Integer, I As Integer
        ' Both accumulators are reset because each pass keeps only maximum values, and stale
        ' values would only ever grow.
        mHeightHeader = 0
        mHeightLignes.Clear()

        For I = 0 To mVars.Count - 1
            C1 = GetColonne(mVars.Item(I).Nom)
            If I > 0 Then
                C0 = GetColonne(mVars.Item(I - 1).Nom)
            End If
            ' Columns are chained left to right. With mOffSet 0 and width 80, the lefts come out
            ' as 0, 80 and 160.
            C1.Width = mWidthCol
            C1.CalculeBoundsCells()
            If I > 0 Then
                C1.Left = C0.Left + C0.Width
            Else
                C1.Left = mOffSet
            End If
            HT = C1.GetHeightTitre()
            If HT > mHeightHeader Then mHeightHeader = HT

            ' The first column seeds one height per row. Later columns only raise an entry, so row
            ' J ends at the tallest cell in that row across all columns.
            If mHeightLignes.Count = 0 Then
                For J = 0 To C1.cells.Count - 1
                    mHeightLignes.Add(C1.cells.item(mNumLignes(J)).Height)
                Next
            Else
                For J = 0 To C1.cells.Count - 1
                    CL = C1.cells.item(mNumLignes(J))
                    If mHeightLignes.Item(J) < CL.Height Then mHeightLignes.Item(J) = CL.Height
                Next

            End If
        Next

        HC = 0

        ' This second pass runs after the loop above because the header height is known only once
        ' every title has been measured; the cells of every column start just below it.
        For J = 0 To mVars.Count - 1
            C1 = GetColonne(mVars.Item(J).Nom)
            C1.Height = mHeightHeader
            C1.cells.TopCells = mHeightHeader
            C1.cells.WidthCell = C1.Width
            C1.cells.LeftCell = C1.Left
        Next

        ' Cells are forced to their row's maximum height so that rows align horizontally even when
        ' one column wraps its text.
        For J = 0 To mVars.Count - 1
            C1 = GetColonne(mVars.Item(J).Nom)
            For k = 0 To C1.cells.Count - 1
                C1.cells.item(mNumLignes(k)).Height = mHeightLignes.Item(k)
            Next
        Next

    End Sub


    ''' <summary>
    ''' In observation mode, imposes a header height from outside on the first column, reapplies the
    ''' stored row heights, and redraws it. It does nothing otherwise.
    ''' </summary>
    Sub SetHauteurTitreOBS(ByVal Hauteur As Integer)
        If mIsObs Then
            Dim CT As Colonne = Item(0)
            mHeightHeader = Hauteur
            CT.Height = mHeightHeader
            CT.cells.TopCells = mHeightHeader
            CT.cells.WidthCell = Item(0).Width
            CT.cells.LeftCell = Item(0).Left
            For k = 0 To CT.cells.Count - 1
                If mHeightLignes.Count > 0 Then
                    CT.cells.item(mNumLignes(k)).Height = mHeightLignes.Item(k)
                End If
            Next
            CT.ReDraw()
        End If
    End Sub

    Sub SetHauteurLignes(ByVal ArrayLignes As ArrayList)
        If mIsObs Then
            ' Keeps a reference to the caller's list rather than a copy, so later changes the
            ' caller makes to that list are seen here too.
            mHeightLignes = ArrayLignes
            Dim CT As Colonne = Item(0)
            For k = 0 To CT.cells.Count - 1
                If mHeightLignes.Count > 0 Then
                    CT.cells.item(mNumLignes(k)).Height = mHeightLignes.Item(k)
                End If
            Next
            CT.ReDraw()
        End If
    End Sub



    ''' <summary>
    ''' Rebuilds the lefts from zero, then shifts them so that the column numbered mPremiereColonne
    ''' starts at mOffSet. For example, with widths of 80 and PremiereColonne = 3, the raw lefts 0,
    ''' 80 and 160 minus ledeb (160) become -160, -80 and 0, so the hidden columns sit at negative
    ''' positions.
    ''' </summary>
    Private Sub InitLeftPosCellules()
        Dim C1 As Colonne, C0 As Colonne
        Dim I As Integer, ledeb As Short
        For I = 0 To mVars.Count - 1
            C1 = GetColonne(mVars.Item(I).Nom)
            If I > 0 Then
                C0 = GetColonne(mVars.Item(I - 1).Nom)
                C1.Left = C0.Left + C0.Width
            Else
                C1.Left = 0
            End If
            C1.OffSet = mOffSet
        Next
        If mPremiereColonne > 1 Then
            ' Index mPremiereColonne - 2 is the column just before the first visible one, and its
            ' right edge is the amount to scroll by.
            C0 = GetColonne(mVars.Item(mPremiereColonne - 2).Nom)
            ledeb = C0.Left + C0.Width
            For I = 0 To mVars.Count - 1
                Item(I).Left = Item(I).Left - ledeb + mOffSet
                Item(I).cells.LeftCell = Item(I).Left
            Next
        Else
            For I = 0 To mVars.Count - 1
                Item(I).Left = Item(I).Left + mOffSet
                Item(I).cells.LeftCell = Item(I).Left
            Next
        End If
    End Sub


    ''' <summary>
    ''' Matches the variable name without regard to case, then returns the column Decale positions
    ''' away from it. It returns Nothing when no name matches.
    ''' </summary>
    Public Function SelectCol(ByVal Nom As String, ByVal Decale As Integer) As Colonne
        Dim J As Integer
        For J = 0 To mVars.Count - 1
            If mVars.Item(J).Nom.ToUpper = Nom.ToUpper Then
                Return Me.Item(J + Decale)
            End If
        Next
    End Function

    Overloads Sub Remove()
        Dim J As Short
        ' The upper bound is evaluated once, so removing index 0 Count times empties the list.
        For J = 0 To List.Count - 1
            CType(List(0), Colonne).Dispose()
            List.RemoveAt(0)
        Next
    End Sub

    ''' <summary>
    ''' Case-insensitive search that returns the first match, or Nothing when no column has that
    ''' name.
    ''' </summary>
    Public Function GetColonne(ByVal Nom As String) As Colonne
        For Each C As Colonne In List
            If C.Nom.ToUpper = Nom.ToUpper Then
                Return C
            End If
        Next
    End Function


    Private Sub ChangeLigne()
        Dim C As Colonne
        For Each C In List
            C.PremiereLigne = mPremiereLigne
        Next
    End Sub


    ''' <summary>
    ''' Refreshes the options from the configuration first, then returns early if no variables have
    ''' been loaded yet. Titles take the Titre colours; cells take the plain colours.
    ''' </summary>
    Public Function PassageParametresAuxColonnes()
        ReInitOptions()
        Dim C As Colonne, J As Short
        If mVars Is Nothing Then Return Nothing
        For J = 0 To mVars.Count - 1
            C = GetColonne(mVars.Item(J).Nom)
            C.Font = mF
            C.CouleurBord = mTitreBord
            C.CouleurBordSel = mTitreBordSel
            C.CouleurDegrade1 = mTitreDegrade1
            C.CouleurDegrade2 = mTitreDegrade2
            C.CouleurTitre = mTitreColor
            C.CouleurTitreSel = mTitreColorSel
            C.OffSet = mOffSet
            C.IsLabel = mIsLabel
            C.MaxWidth = mMaxWidth
            For Each CL As Cellule In C.cells
                CL.Font = mF
                CL.CouleurBord = mBord
                CL.CouleurBordSel = mBordSel
                ' In observation mode, even and odd rows share one gradient, and selected text
                ' looks the same as unselected text.
                If mIsObs Then
                    CL.CouleurPairDegrade1 = mDegradeObs1
                    CL.CouleurPairDegrade2 = mDegradeObs2
                    CL.CouleurImpairDegrade1 = mDegradeObs1
                    CL.CouleurImpairDegrade2 = mDegradeObs2
                    CL.CouleurText = mTextObsColor
                    CL.CouleurTextSel = mTextObsColor
                Else
                    CL.CouleurPairDegrade1 = mDegrade11
                    CL.CouleurPairDegrade2 = mDegrade12
                    CL.CouleurImpairDegrade1 = mDegrade21
                    CL.CouleurImpairDegrade2 = mDegrade22
                    CL.CouleurText = mTextColor
                    CL.CouleurTextSel = mTextColorSel
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Each column runs its own hit test. A selected header takes priority over a selected cell in
    ''' the same column, and every column that reports a hit raises its own event.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        Dim C As Colonne
        For Each C In List
            C.IsOnObject(x, y)
            If C.IsSelected Then
                RaiseEvent ClickOnColonne(C.Nom)
            ElseIf C.SelectedCell IsNot Nothing Then
                RaiseEvent ClickOnCell(C.SelectedCell)
            End If
        Next
    End Function


    Public Event ClickOnColonne(ByVal Nom As String)
    Public Event ClickOnCell(ByVal It As Cellule)

    ''' <summary>
    ''' Disposes each column but leaves them in the list; Remove both disposes and removes them.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        For Each C As Colonne In List
            C.Dispose()
        Next
    End Sub

End Class
