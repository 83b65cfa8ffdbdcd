' A table built from columns (MyColonne) of cells. It loads and saves itself as XML, is filled
' from a MyTable data file or from MySeries, lays itself out and draws onto a Graphics. SetXML or
' InitDatasource builds the columns and cells. Draw then refreshes from DataSource when that
' property returns a table, runs InitLargeurCellules for widths, left edges and shared row
' heights, stores the total size, and lets each column draw itself with the origin moved to the
' table's top-left corner. The table-level styles reach columns and cells only through
' ChangeProprietesItems, so a style change must be followed by that call to be seen. Position is
' the table's center, so GetBounds, Draw, DrawTitre and the hit tests all subtract half of Size,
' and the layout fields are only meaningful after InitLargeurCellules has run.
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Utilities.Dessin
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyXML
Imports System.IO
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Serialisation
Imports System.Resources
Imports System.Drawing.Drawing2D

Namespace Tableaux
<Serializable()> Partial Public Class MyTableau
    Inherits CollectionBase
    Implements ICloneable, ISerializable
    Public ID As String
    ''' <summary>
    ''' Not serialized; ReDraw does nothing while it is Nothing, and Clone gives the copy the same
    ''' reference.
    ''' </summary>
    <NonSerialized()> Public oP As MyTableaux
    ''' <summary>
    ''' Cached open table, not serialized; the DataSource getter reuses it only while its Fichier
    ''' still equals mDataSourceFile.
    ''' </summary>
    <NonSerialized()> Private mDataSource As MyTable
    ''' <summary>
    ''' Names of the data source variables shown as columns, in column order; SetXML and
    ''' InitDatasource rebuild it, GetXML writes it back.
    ''' </summary>
    Public mVars As ArrayList
    ''' <summary>
    ''' Center of the table, not its corner: every bound and the drawing origin are Position minus
    ''' half of Size.
    ''' </summary>
    Public Position As Point
    ''' <summary>
    ''' Draw recomputes it through CalculeSize, so a value read from XML only lasts until the first
    ''' draw.
    ''' </summary>
    Public Size As Size
    Public mDataSourceFile As String
    Public mBackground As MyBackground
    Public mTexteTitre As MyTexteSimple
    Public mBackTitre As MyBackground
    Public mMargeTitre As Size
    Public mTexteColonne As MyTexteSimple
    Public mBackColonne As MyBackground
    Public mMargeColonne As Size
    Public mTexteCellule As MyTexteSimple
    Public mBackCellule As MyBackground
    Public mMargeCellule As Size
    ''' <summary>
    ''' Row count; InitDatasource sets it from the data table, InitTableau from its argument, and
    ''' SetLignes reads it only when the table has no column yet.
    ''' </summary>
    Public nLignes As Integer
    Public nCol As Integer
    Public IsEntete As Boolean
    Public IsTitre As Boolean
    Public IsLabel As Boolean
    ''' <summary>
    ''' The three heights below are results of InitLargeurCellules; title and header heights are
    ''' zero when those parts are hidden.
    ''' </summary>
    Public HeightTitreTableau As Int16
    Public HeightHeader As Int16
    Public HeightCell As Int16
    ''' <summary>
    ''' Height of each row, index 0 holding row 1: the tallest cell of that row across all columns.
    ''' </summary>
    Public HeightLignes As ArrayList
    ''' <summary>
    ''' Width given to every column's cells before CalculeBoundsCells runs, which may change it.
    ''' </summary>
    Public WidthCol As Int16
    ''' <summary>
    ''' Left inset of the first column; copied into each column and added to the left edges.
    ''' </summary>
    Public OffSet As Int16
    Public mRect As Rectangle
    Public MaxWidth As Integer
    Public Sub ReInitOptions()
        ' Columns only receive a new MaxWidth through ChangeProprietesItems, or when SetXML
        ' creates them.
        MaxWidth = Global.SELRAZO.Config.Déclarations.CONFIG.DONNEES.MaxWidth
    End Sub
    ''' <summary>
    ''' Reads the optional children of the current Tableau node; a missing element leaves its field
    ''' unchanged, and columns are appended to any already present.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim Ito As XPathNodeIterator
        Dim t1 As String
        Dim Nv1 As XPathNodeIterator
        Dim Tm As MyColonne
        Ito = It.Current.Select("Position")
        If Ito.MoveNext Then Position = GetPointFromXML(Ito.Current.Value)
        Ito = It.Current.Select("Size")
        If Ito.MoveNext Then Size = GetSizeFromXML(Ito.Current.Value)
        Ito = It.Current.Select("DataSource")
        ' The variable list is cleared even when there is no DataSource element, and is only
        ' refilled when the resolved file exists.
        mVars.Clear()
        If Ito.MoveNext Then
            ' If the resolved path does not exist, mDataSourceFile keeps whatever value it had
            ' before.
            t1 = RenvoiFichier(Ito.Current.Value, ".selrazo", False)
            If File.Exists(t1) Then
                mDataSourceFile = t1
                mDataSource = New MyTable
                mDataSource.Fichier = t1
                Ito = It.Current.Select("Variables")
                If Ito.MoveNext Then
                    Nv1 = Ito.Current.Select("Variable")
                    Do While Nv1.MoveNext
                        mVars.Add(Nv1.Current.Value)
                    Loop
                End If
            End If
        End If
        Ito = It.Current.Select("IsEntete")
        ' Boolean.Parse accepts True or False in any letter case and throws on any other text.
        If Ito.MoveNext Then IsEntete = Boolean.Parse(Ito.Current.Value)
        Ito = It.Current.Select("IsTitre")
        If Ito.MoveNext Then IsTitre = Boolean.Parse(Ito.Current.Value)
        Ito = It.Current.Select("IsLabel")
        If Ito.MoveNext Then IsLabel = Boolean.Parse(Ito.Current.Value)
        Ito = It.Current.Select("Background")
        If Ito.MoveNext Then mBackground.SetXMLAll(Ito)
        Ito = It.Current.Select("Titre")
        If Ito.MoveNext Then
            Nv1 = Ito.Current.Select("TexteSimple")
            If Nv1.MoveNext Then mTexteTitre.SetXML(Nv1)
            Nv1 = Ito.Current.Select("Background")
            If Nv1.MoveNext Then mBackTitre.SetXMLAll(Nv1)
            Nv1 = Ito.Current.Select("Marge")
            If Nv1.MoveNext Then mMargeTitre = GetSizeFromXML(Nv1.Current.Value)
            Nv1 = Ito.Current.Select("MacroTexte")
            If Nv1.MoveNext Then mTexteTitre.MacroTexte = Nv1.Current.Value
        End If
        Ito = It.Current.Select("Cellules")
        If Ito.MoveNext Then
            Nv1 = Ito.Current.Select("TexteSimple")
            If Nv1.MoveNext Then mTexteCellule.SetXML(Nv1)
            Nv1 = Ito.Current.Select("Background")
            If Nv1.MoveNext Then mBackCellule.SetXMLAll(Nv1)
            Nv1 = Ito.Current.Select("Marge")
            If Nv1.MoveNext Then mMargeCellule = GetSizeFromXML(Nv1.Current.Value)
        End If
        ' Colonnes is read after Cellules, so the cell style is already loaded when each new
        ' column copies it.
        Ito = It.Current.Select("Colonnes")
        If Ito.MoveNext Then
            Nv1 = Ito.Current.Select("TexteSimple")
            If Nv1.MoveNext Then mTexteColonne.SetXML(Nv1)
            Nv1 = Ito.Current.Select("Background")
            If Nv1.MoveNext Then mBackColonne.SetXMLAll(Nv1)
            Nv1 = Ito.Current.Select("Marge")
            If Nv1.MoveNext Then mMargeColonne = GetSizeFromXML(Nv1.Current.Value)
            Nv1 = Ito.Current.Select("Colonne")
            ' On rajoute chaque colonne
            Do While Nv1.MoveNext
                ' Each column is added (named "Colonne n", indexed, linked to this table) and
                ' given the table styles before its own XML is read, so its own settings override
                ' those defaults.
                Tm = New MyColonne
                Add(Tm)
                Tm.mTexteColonne.GetProprietesFromOpen(mTexteColonne)
                Tm.mBackColonne.GetProprietesFromBackground(mBackColonne)
                Tm.mMargeColonne = mMargeColonne
                Tm.mTexteCellule.GetProprietesFromOpen(mTexteCellule)
                Tm.mBackCellule.GetProprietesFromBackground(mBackCellule)
                Tm.mMargeCellule = mMargeCellule
                Tm.OffSet = OffSet
                Tm.MaxWidth = MaxWidth
                Tm.SetXML(Nv1)
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Builds the text by concatenation: niveau tabs before the Tableau tags and one more before
    ''' its children, with nested styles at niveau+1 or niveau+2; with niveau 1 the Tableau line
    ''' starts with one tab and Position with two.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim Xml As String, tx As String, t1 As String
        Xml = ""
        t1 = ""
        tx = ""
        Dim J As Integer, Col As MyColonne, _i As Integer
        For _i = 1 To niveau
            t1 &= vbTab
        Next
        tx = t1 & vbTab
        ' Only a top-level call writes the XML declaration.
        If IsHeader Then Xml &= "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
        Xml &= t1 & "<Tableau Nom='" & ID & "'>" & vbCrLf
        Xml &= tx & "<Position>" & GetXMLPoint(Position) & "</Position>" & vbCrLf
        Xml &= tx & "<Size>" & GetXMLSize(Size) & "</Size>" & vbCrLf
        ' In VB string comparison Nothing equals the empty string, so an empty path, which the
        ' DataSource setter stores for Nothing, writes no DataSource element.
        If mDataSourceFile <> Nothing Then
            ' The library-dot-name form is what SetXML resolves back to a file with RenvoiFichier.
            Xml &= tx & "<DataSource>" & Get_Librairie_Dot_Nom_FromFile(mDataSourceFile) & "</DataSource>" & vbCrLf
            If mVars.Count > 0 Then
                Xml &= tx & "<Variables>" & vbCrLf
                For _i = 0 To mVars.Count - 1
                    Xml += tx + vbTab + "<Variable>" + mVars(_i) + "</Variable>" + _
                        vbCrLf
                Next
                Xml &= tx & "</Variables>" & vbCrLf
            End If
        End If
        Xml &= tx & "<IsEntete>" & IsEntete.ToString & "</IsEntete>" & vbCrLf
        Xml &= tx & "<IsTitre>" & IsTitre.ToString & "</IsTitre>" & vbCrLf
        Xml &= tx & "<IsLabel>" & IsLabel.ToString & "</IsLabel>" & vbCrLf
        ' SetXML selects children by name, so reading does not depend on the order written here.
        Xml &= mBackground.GetXML(False, niveau + 1)
        Xml &= tx & "<Titre>" & vbCrLf
        Xml &= mTexteTitre.GetXML(False, niveau + 2, False)
        Xml &= mBackTitre.GetXML(False, niveau + 2)
        Xml &= tx & vbTab & "<Marge>" & GetXMLSize(mMargeTitre) & "</Marge>" & vbCrLf
        Xml &= tx & vbTab & "<MacroTexte>" & GetXMLString(mTexteTitre.MacroTexte) & "</MacroTexte>" & vbCrLf
        Xml &= tx & "</Titre>" & vbCrLf
        'Cellules
        Xml &= tx & "<Cellules>" & vbCrLf
        Xml &= mTexteCellule.GetXML(False, niveau + 2, False)
        Xml &= mBackCellule.GetXML(False, niveau + 2)
        Xml &= tx & vbTab & "<Marge>" & GetXMLSize(mMargeCellule) & "</Marge>" & vbCrLf
        Xml &= tx & "</Cellules>" & vbCrLf
        'Colonnes
        Xml &= tx & "<Colonnes>" & vbCrLf
        Xml &= mTexteColonne.GetXML(False, niveau + 2, False)
        Xml &= mBackColonne.GetXML(False, niveau + 2)
        Xml &= tx & vbTab & "<Marge>" & GetXMLSize(mMargeColonne) & "</Marge>" & vbCrLf
        ' Each column writes its own element inside Colonnes, after the shared column style and
        ' margin.
        For J = 0 To Me.Count - 1
            Col = Item(J)
            Xml &= Col.GetXML(False, niveau + 2)
        Next
        Xml &= tx & "</Colonnes>" & vbCrLf
        Xml &= t1 & "</Tableau>" & vbCrLf
        Return Xml
    End Function
    ''' <summary>
    ''' An index at or past the count returns Nothing instead of throwing; InitDatasource relies on
    ''' this to find the columns it must create.
    ''' </summary>
    Default Public Shadows Property Item(ByVal Index As Integer) As MyColonne
        Get
            If Index < Me.List.Count Then
                Return Me.List.Item(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MyColonne)
            Me.List.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Case-insensitive match through ToUpper; the getter returns the first match, the setter
    ''' replaces every match.
    ''' </summary>
    Default Public Shadows Property Item(ByVal Nom As String) As MyColonne
        Get
            Dim Col As MyColonne, I As Integer
            For I = 0 To Me.Count - 1
                Col = Me.Item(I)
                If Col.Nom.ToUpper = Nom.ToUpper Then Return Col
            Next
            Return Nothing
        End Get
        Set(ByVal value As MyColonne)
            Dim Col As MyColonne, I As Integer
            For I = 0 To Me.Count - 1
                Col = Me.Item(I)
                If Col.Nom.ToUpper = Nom.ToUpper Then Me.List.Item(I) = value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Returns the cached table, or else a new MyTable on the file, which is returned only when its
    ''' N is above zero; that new table is not stored in mDataSource.
    ''' </summary>
    Public Property DataSource() As MyTable
        Get
            'Si le fichier de connection n'existe pas alors on revoit Nothing
            If Not File.Exists(mDataSourceFile) Then Return Nothing
            'Si la table est ouverte avec le bon fichier
            If mDataSource IsNot Nothing AndAlso mDataSource.Fichier = mDataSourceFile Then
                Return mDataSource
            Else
                Dim T As New MyTable
                T.Fichier = mDataSourceFile
                If T.N > 0 Then
                    Return T
                Else
                    Return Nothing
                End If
            End If
        End Get
        Set(ByVal Value As MyTable)
            ' Only the path is kept; the cache is left in place and the getter ignores it while
            ' its Fichier differs.
            If Not Value Is Nothing Then
                mDataSourceFile = Value.Fichier
            Else
                mDataSourceFile = ""
            End If
        End Set
    End Property
    Public Sub Add(ByVal C As MyColonne)
        ' The given name is overwritten: a third column becomes "Colonne 3" with Colindex 2.
        C.Nom = "Colonne " & (Me.Count + 1).ToString
        C.Colindex = Me.Count
        C.Tableau = Me
        Me.List.Add(C)
    End Sub
    Public Sub AddColonne(ByVal C As MyColonne)
        ' Unlike Add, this keeps the column's own name.
        C.Colindex = Me.Count
        C.Tableau = Me
        Me.List.Add(C)
    End Sub
    ''' <summary>
    ''' Same case-insensitive comparison as the name indexer.
    ''' </summary>
    Public Function NomExist(ByVal Nom As String)
        Dim Col As MyColonne, I As Integer
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            If Col.Nom.ToUpper = Nom.ToUpper Then Return True
        Next
        Return False
    End Function
    Public Sub Remove(ByVal Nom As String)
        Dim Col As MyColonne, I As Integer
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            ' Only the first matching column is removed.
            If Col.Nom.ToUpper = Nom.ToUpper Then Me.RemoveAt(I) : Exit Sub
        Next
    End Sub
    Public Function indexOf(ByVal Nom As String) As Integer
        Dim Col As MyColonne, I As Integer
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            If Col.Nom.ToUpper = Nom.ToUpper Then Return I
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Insert neither names the column nor sets its Tableau; it renumbers Colindex for every column
    ''' so each index equals its position again.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal C As MyColonne)
        Me.List.Insert(index, C)
        Dim I As Integer
        For I = 0 To Me.Count - 1
            Me.Item(I).Colindex = I
        Next
    End Sub
    ''' <summary>
    ''' Empties the table by removing the head repeatedly; the loop count is fixed when the loop
    ''' starts.
    ''' </summary>
    Public Sub Remove()
        Dim i As Int16
        For i = 0 To Me.List.Count - 1
            Me.List.RemoveAt(0)
        Next
    End Sub
    ''' <summary>
    ''' Sets the title and header heights, each column's width and left edge, and one height per
    ''' row. It then gives every column the same top and every cell its row height, so rows line up
    ''' across columns.
    ''' </summary>
    Public Sub InitLargeurCellules(ByVal g As Graphics)
        If IsTitre Then
            HeightTitreTableau = GetHeightTitre(g)
        Else
            HeightTitreTableau = 0
        End If
        HeightHeader = 0
        HeightLignes.Clear()
        Dim I As Integer, Col As MyColonne, Hcol As Integer, Hcell As MyCellule, ColPred As MyColonne, J As Integer
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            If I > 0 Then ColPred = Me.Item(I - 1)
            Col.WidthCells = WidthCol
            Col.CalculeBoundsCells(g)
            ' The first column starts at OffSet and each next one at the previous left plus width:
            ' with OffSet 5 and widths 60 and 80, the lefts are 5, 65 and 145.
            If I > 0 Then Col.LeftCells = ColPred.LeftCells + ColPred.WidthCells Else Col.LeftCells = OffSet
            ' The header height is the tallest column title.
            If IsEntete Then
                Hcol = Col.GetHeightTitre(g)
                If Hcol > HeightHeader Then HeightHeader = Hcol
            Else
                HeightHeader = 0
            End If
            ' The first column gives the row heights. Later columns raise them, and add the rows
            ' past its end.
            If HeightLignes.Count = 0 Then
                For J = 0 To Col.Count - 1
                    ' Cells are indexed from 1, so HeightLignes(J) holds row J+1.
                    HeightLignes.Add(Col.Item(J + 1).Height)
                Next
            Else
                For J = 0 To Col.Count - 1
                    Hcell = Col.Item(J + 1)
                    If J >= HeightLignes.Count Then
                        HeightLignes.Add(Hcell.Height)
                    ElseIf HeightLignes.Item(J) < Hcell.Height Then
                        HeightLignes.Item(J) = Hcell.Height
                    End If
                Next
            End If
        Next
        Hcol = 0 ' taille de l'entete
        'Redistribution des hauteurs
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            ' Every column's cells start below the title and the header.
            Col.TopCells = HeightHeader + HeightTitreTableau
        Next
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            For J = 0 To Col.Count - 1
                ' With row-1 heights of 20 in one column and 26 in another, both cells become 26.
                Col.Item(J + 1).Height = HeightLignes.Item(J)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Gives the same left edges as InitLargeurCellules: it chains them from 0, then adds OffSet to
    ''' each in a second pass, and also copies OffSet into each column.
    ''' </summary>
    Private Sub InitLeftPosCellules()
        Dim I As Integer, Col As MyColonne, Colpred As MyColonne, _i As Int16
        For I = 0 To Me.Count - 1
            Col = Me.Item(I)
            If I > 0 Then
                Colpred = Me.Item(I - 1)
                Col.LeftCells = Colpred.LeftCells + Colpred.WidthCells
            Else
                Col.LeftCells = 0
            End If
            Col.OffSet = OffSet
        Next
        For _i = 0 To CType(Me.Count - 1, Int16)
            Me.Item(_i).LeftCells = Me.Item(_i).LeftCells + OffSet
        Next
    End Sub
    ''' <summary>
    ''' Only valid after InitLargeurCellules. Width is the right edge of the last column, since W is
    ''' overwritten on each pass. Height is title plus header plus every row: title 0, header 30 and
    ''' rows 20 and 26 give 76. With no column the width is 0.
    ''' </summary>
    Public Function GetSize() As Size
        Dim W As Integer = 0
        Dim H As Integer = HeightHeader + HeightTitreTableau ' taille de l'entete
        Dim I As Integer, col As MyColonne, J As Integer
        For I = 0 To Me.Count - 1
            col = Me.Item(I)
            W = col.LeftCells + col.WidthCells
        Next
        For J = 0 To HeightLignes.Count - 1
            H += HeightLignes.Item(J)
        Next
        Dim T As New Size(W, H)
        Return T
    End Function
    ''' <summary>
    ''' Copies the flags, styles and margins only (not position, data or columns), then pushes them
    ''' down to the columns and cells.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal T As MyTableau)
        IsEntete = T.IsEntete
        IsLabel = T.IsLabel
        IsTitre = T.IsTitre
        mBackground.GetProprietesFromBackground(T.mBackground)
        mTexteTitre.GetProprietesFromOpen(T.mTexteTitre)
        mBackTitre.GetProprietesFromBackground(T.mBackTitre)
        mMargeTitre = T.mMargeTitre
        mTexteColonne.GetProprietesFromOpen(T.mTexteColonne)
        mBackColonne.GetProprietesFromBackground(T.mBackColonne)
        mMargeColonne = T.mMargeColonne
        mTexteCellule.GetProprietesFromOpen(T.mTexteCellule)
        mBackCellule.GetProprietesFromBackground(T.mBackCellule)
        mMargeCellule = T.mMargeCellule
        ChangeProprietesItems()
    End Sub
    ''' <summary>
    ''' Overwrites each column's and each cell's styles with the table's, so any per-column or
    ''' per-cell style is replaced.
    ''' </summary>
    Public Sub ChangeProprietesItems()
        Dim I As Int16, Col As MyColonne
        Dim Cel As MyCellule
        For I = 0 To CType(Me.Count - 1, Int16)
            Col = Me.Item(I)
            Col.mTexteColonne.GetProprietesFromOpen(mTexteColonne)
            Col.mBackColonne.GetProprietesFromBackground(mBackColonne)
            Col.mMargeColonne = mMargeColonne
            Col.mTexteCellule.GetProprietesFromOpen(mTexteCellule)
            Col.mBackCellule.GetProprietesFromBackground(mBackCellule)
            Col.mMargeCellule = mMargeCellule
            Col.OffSet = OffSet
            Col.MaxWidth = MaxWidth
            For Each Cel In Col
                Cel.mTexteCellule.GetProprietesFromOpen(mTexteCellule)
                Cel.mBackCellule.GetProprietesFromBackground(mBackCellule)
                Cel.mMargeCellule = mMargeCellule
            Next
        Next
    End Sub
    ''' <summary>
    ''' Measures the title text, or a single letter when the title is empty so it keeps one line of
    ''' height, then adds the vertical title margin; the Single result is rounded to Integer.
    ''' </summary>
    Public Function GetHeightTitre(ByVal g As Graphics) As Integer
        If mTexteTitre.MacroTexte <> "" Then
            GetHeightTitre = g.MeasureString(mTexteTitre.MacroTexte, _
                                     mTexteTitre.F).Height + mMargeTitre.Height
        Else
            GetHeightTitre = g.MeasureString("a", _
                                     mTexteTitre.F).Height + mMargeTitre.Height
        End If
    End Function
    ''' <summary>
    ''' Grows or trims every column to N cells. A new cell is named Cell(row,column): column 2 at 3
    ''' cells gets "Cell(4,2)" as row 4.
    ''' </summary>
    Public Sub SetLignes(ByVal N As Integer)
        Dim Col As MyColonne, i As Integer, j As Integer, Tx As MyColonne
        If Me.Count > 0 Then
            For i = 0 To Me.Count - 1
                Col = Me.Item(i)
                If Col.Count < N Then
                    For j = 1 To N - Col.Count
                        Col.Add(New MyCellule(Col, "Cell(" & (Col.Count + 1).ToString & "," & _
                                                         (i + 1).ToString & ")", _
                                Col.Count + 1))
                    Next
                Else
                    For j = 1 To Col.Count - N
                        ' Removes from the end, so the leading rows are kept.
                        Col.RemoveAt(Col.Count - 1)
                    Next
                End If
            Next
        Else
            ' With no column, a single column of nLignes cells is created; N is not used in that
            ' case.
            Tx = New MyColonne(Me)
            For i = 1 To nLignes
                Tx.Add("Cell(" & i.ToString & "," & (Me.Count + 1).ToString & ")", i)
            Next
            Me.Add(Tx)
        End If
    End Sub
    ''' <summary>
    ''' Removes columns from the end, or adds columns that take the first column's row count (1 when
    ''' the table is empty).
    ''' </summary>
    Public Sub SetColonnes(ByVal P As Integer)
        Dim Tx As MyColonne, i As Integer, j As Integer, NbLigne As Integer
        If Me.Count > P Then
            For i = 1 To Me.Count - P
                Me.RemoveAt(Me.Count - 1)
            Next
        ElseIf Me.Count < P Then
            NbLigne = 1
            If Me.Count > 0 Then NbLigne = Me.Item(0).Count
            For j = 1 To P - Me.Count
                Tx = New MyColonne(Me)
                For i = 1 To NbLigne
                    ' Me.Count is still the count before Add, so Count+1 is the new column's
                    ' number.
                    Tx.Add("Cell(" & i.ToString & "," & (Me.Count + 1).ToString & ")", i)
                Next
                Me.Add(Tx)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Without oP nothing happens. Otherwise it redraws this table by ID, resets FilesID to this
    ''' table's bounds only, does a partial redraw, then invalidates.
    ''' </summary>
    Public Sub ReDraw()
        If Me.oP IsNot Nothing Then
            oP.oC.RedrawTableaux(Me.ID)
            oP.oC.FilesID.Clear()
            oP.oC.AddFilesID(Me.GetBounds)
            oP.oC.RedrawBMPFinalPartiel()
            oP.oC.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Fits the columns and their cells to the table's rows for the chosen variables, reusing
    ''' existing columns by position. When Connect is true the table is kept as the cache, and the
    ''' table is closed at the end.
    ''' </summary>
    Public Sub InitDatasource(ByVal Ta As MyTable, ByVal Vars As ArrayList, _
                              ByVal Connect As Boolean, ByVal ChangeProprietes As Boolean)
        ' mVars becomes the caller's list itself, so names added or removed below change the
        ' caller's list too.
        mVars = Vars
        Dim I As Integer, J As Integer
        Dim Col As MyColonne, V As MyVariable, ColIndex As ArrayList
        ' An empty list means every variable of the table, in table order.
        If mVars.Count = 0 Then
            For I = 0 To Ta.mVariables.Count - 1
                V = Ta.mVariables.Item(I)
                mVars.Add(V.Nom)
            Next
        End If
        ' Runs backwards so that RemoveAt does not skip the next name; unknown names are dropped.
        For I = mVars.Count - 1 To 0 Step -1
            If Not Ta.mVariables.VariableExiste(mVars.Item(I)) Then
                mVars.RemoveAt(I)
            End If
        Next
        ColIndex = New ArrayList
        For I = 0 To mVars.Count - 1
            ' ColIndex(J) is the field position in each RecupLigneTexte row that feeds column J.
            ColIndex.Add(Ta.mVariables.IndiceVariable(mVars.Item(I)))
        Next
        If Connect Then
            mDataSource = Ta
        Else
            mDataSource = Nothing
        End If
        nLignes = Ta.N
        nCol = mVars.Count
        For I = 0 To Me.nCol - 1
            Col = Me.Item(I)
            ' Item returns Nothing past the end, which is how missing columns are found and
            ' created.
            If Col Is Nothing Then
                Col = New MyColonne(Me) : Me.Add(Col)
            End If
            V = Ta.mVariables.Variable(mVars(I))
            Col.Nom = V.Nom
            Col.Label = V.Label
            Col.Forma = V.mFormat
            Col.Typ = V.mType
            Col.Length = V.Longueur
            ' Trims cells past Ta.N: with 5 cells and N of 3, J runs 5 then 4 and removes indexes
            ' 4 and 3.
            For J = Col.Count To Ta.N + 1 Step -1
                Col.RemoveAt(J - 1)
            Next
        Next
        ' Drops columns beyond the variable count, from the end.
        For I = Me.Count - 1 To nCol Step -1
            Me.RemoveAt(I)
        Next
        Dim Lg As String() 'ligne du datasource
        For I = 1 To Ta.N
            Lg = Ta.RecupLigneTexte(I)
            For J = 0 To Me.nCol - 1
                Col = Me.Item(J)
                'l'index de la colonne dans le tableau de variables du datasource
                Dim Cel As MyCellule = Col.Item(I)
                ' Existing cells keep their style and only get new text; missing rows are added.
                If Cel Is Nothing Then
                    Col.Add(Lg(ColIndex.Item(J)), I)
                Else
                    Cel.mTexteCellule.MacroTexte = Lg(ColIndex.Item(J))
                End If
            Next
        Next
        'La table doit être non verrouillée
        Ta.CloseTable()
        'On commet les changements de propriétés
        If ChangeProprietes Then ChangeProprietesItems()
    End Sub
    ''' <summary>
    ''' Refills mVars with every variable of the table, then delegates with that list.
    ''' </summary>
    Public Sub InitDatasource(ByVal Ta As MyTable, ByVal Connect As Boolean, _
                              ByVal ChangeProprietes As Boolean)
        mVars.Clear()
        For i As Integer = 0 To Ta.mVariables.Count - 1
            Dim V As MyVariable = Ta.mVariables.Item(i)
            mVars.Add(V.Nom)
        Next
        InitDatasource(Ta, mVars, Connect, ChangeProprietes)
    End Sub
    ''' <summary>
    ''' Builds columns from series with a fixed header and cell look. nLignes becomes the length of
    ''' the longest series, and the columns are appended to any already present.
    ''' </summary>
    Public Sub InitDatasource(ByVal Series As MySeries, ByVal ChangeProprietes As Boolean)
        Me.mDataSource = Nothing
        'Mise en place des propriétés
        nCol = Series.Count
        nLignes = 0
        IsLabel = True
        IsEntete = True
        mTexteColonne = New MyTexteSimple("Arial_10_GhostWhite")
        mBackColonne = New MyBackground("Purple")
        With Me
            .mMargeColonne = New Point(10, 40)
            mTexteCellule = New MyTexteSimple("Arial_8_DarkGray")
            mTexteCellule.F = New Font(mTexteCellule.F, FontStyle.Regular)
            mBackCellule = New MyBackground("GhostWhite")
            mBackCellule.Bord = New MyBord("DarkGray")
            Dim e As MySerie, _e As DictionaryEntry
            ' The series are enumerated as DictionaryEntry, so their values are the MySerie
            ' objects.
            For Each _e In Series
                e = _e.Value
                nLignes = Math.Max(e.Count(), nLignes)
                .AddSerie(e)
            Next
            If ChangeProprietes Then .ChangeProprietesItems()
        End With
    End Sub
    ''' <summary>
    ''' One cell per value, rows numbered from 1, with each value's ToString as its text.
    ''' </summary>
    Public Sub AddSerie(ByVal S As MySerie)
        Dim Col As New MyColonne
        Col.Nom = S.Nom
        Col.Label = S.Label
        Col.Forma = S.mFormat
        Col.Typ = S.mT
        Col.Length = S.GetMaxlength
        Me.AddColonne(Col)
        For J As Integer = 0 To S.Count - 1
            Col.Add(S.Item(J).Valeur.ToString, J + 1)
        Next
    End Sub
    ''' <summary>
    ''' Discards all columns and builds nCol columns of nLignes placeholder cells named
    ''' Cell(row,column), then applies the table styles.
    ''' </summary>
    Public Sub InitTableau(ByVal nCol As Integer, ByVal nLignes As Integer)
        Me.Clear()
        Me.nLignes = nLignes
        Me.nCol = nCol
        Me.List.Clear()
        For i As Integer = 0 To nCol - 1
            Dim c As New MyColonne(Me)
            For j As Integer = 1 To nLignes
                c.Add("Cell(" & j.ToString & "," & (i + 1).ToString & ")", j)
            Next
            Me.Add(c)
        Next
        ChangeProprietesItems()
    End Sub
    Private Sub CalculeSize()
        Size = GetSize()
    End Sub
    Public Function IsOnTableau(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return GetBounds().Contains(x, y)
    End Function
    Public Function GetBounds() As Rectangle
        ' "/" yields a Double and the conversion to Integer rounds half to even: Position.X 100
        ' and width 51 give 74.5, stored as 74.
        Dim R As Rectangle = New Rectangle(Position.X - Size.Width / 2, _
                                Position.Y - Size.Height / 2, _
                                Size.Width, _
                                Size.Height)
        Return R
    End Function
    Public Sub Draw(ByVal g As Graphics)
        ' The data refresh does not restyle, so cells added from the data keep the look they were
        ' created with.
        If Me.DataSource IsNot Nothing Then Me.InitDatasource(DataSource, mVars, True, False)
        Me.InitLargeurCellules(g)
        Me.CalculeSize()
        Dim er As New RectangleF(Position.X - Size.Width / 2, _
                                Position.Y - Size.Height / 2, _
                                Size.Width, _
                                Size.Height)
        ' The background is filled first, so the columns and the title paint over it.
        Me.mBackground.Interieur.DrawRectangle(g, Rectangle.Round(er))
        ' The title is drawn before the translation because DrawTitre uses absolute coordinates.
        If Me.IsTitre Then Me.DrawTitre(g)
        ' The columns draw in table-relative coordinates from the top-left corner.
        g.TranslateTransform(Position.X - Size.Width / 2, _
                             Position.Y - Size.Height / 2)
        For I As Integer = 0 To Me.Count - 1
            Dim Colo As MyColonne = Me.Item(I)
            Colo.Draw(g)
        Next
        ' Undoes the translation so the border and the caller's later drawing use the original
        ' coordinates.
        g.TranslateTransform(-Position.X + Size.Width / 2, _
                             -Position.Y + Size.Height / 2)
        ' The border is drawn last, so it stays on top of the cells.
        Me.mBackground.Bord.DrawRectangle(g, Rectangle.Round(er))
    End Sub
    ''' <summary>
    ''' Turns the point into the table-relative coordinates that Draw used, so it depends on the
    ''' layout from the last Draw.
    ''' </summary>
    Public Function IsOnCellule(ByVal x As Int16, ByVal y As Int16) As Boolean
        For Each Col As MyColonne In Me
            If Col.IsOnCell(x - (Position.X - Size.Width / 2), y - (Position.Y - Size.Height / 2)) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the cell from the first column that reports a hit, or Nothing.
    ''' </summary>
    Public Function GetCellule(ByVal x As Int16, ByVal y As Int16) As MyCellule
        For Each Col As MyColonne In Me
            If Col.IsOnCell(x - (Position.X - Size.Width / 2), y - (Position.Y - Size.Height / 2)) Then
                Return Col.GetCell(x - (Position.X - Size.Width / 2), y - (Position.Y - Size.Height / 2))
            End If
        Next
        Return Nothing
    End Function
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim T As New MyTableau
        T.ID = Me.ID
        T.oP = Me.oP
        T.mDataSourceFile = Me.mDataSourceFile
        T.mVars = mVars.Clone
        T.mBackground = mBackground.Clone
        T.Position = Me.Position
        T.Size = Me.Size
        T.nCol = nCol
        T.nLignes = nLignes
        T.HeightHeader = Me.HeightHeader
        T.HeightCell = Me.HeightCell
        ' HeightTitreTableau is not copied, so the copy's title height is zero until its next
        ' layout.
        T.HeightLignes = Me.HeightLignes.Clone
        T.WidthCol = Me.WidthCol
        T.OffSet = Me.OffSet
        T.WidthCol = Me.WidthCol
        T.mTexteTitre = mTexteTitre.Clone
        T.mBackTitre = mBackTitre.Clone
        T.mMargeTitre = Me.mMargeTitre
        T.mTexteColonne = Me.mTexteColonne.Clone
        T.mBackColonne = mBackColonne.Clone
        T.mMargeColonne = mMargeColonne
        T.mTexteCellule = Me.mTexteCellule.Clone
        T.mBackCellule = mBackCellule.Clone
        T.mMargeCellule = Me.mMargeCellule
        T.IsTitre = Me.IsTitre
        T.IsLabel = Me.IsLabel
        T.IsEntete = Me.IsEntete
        T.MaxWidth = Me.MaxWidth
        Dim I As Integer
        ' AddColonne keeps the copied column names, gives new Colindex values and points them at the copy.
        ' The open table is not copied; the copy reloads it through DataSource.
        For I = 0 To Me.Count - 1
            T.AddColonne(Me.Item(I).Clone)
        Next
        Return T
    End Function
    ''' <summary>
    ''' A new table with no column: background, title, header and cell styles from the "Defaut"
    ''' presets, header shown, title hidden, MaxWidth from the data options.
    ''' </summary>
    Public Sub New()
        ' Every style object exists from construction on, so SetXML and the style copies can fill
        ' them in place; the deserializing constructor runs this first as well.
        mVars = New ArrayList
        HeightLignes = New ArrayList
        mBackground = New MyBackground
        mTexteTitre = New MyTexteSimple
        mBackTitre = New MyBackground
        mTexteColonne = New MyTexteSimple
        mBackColonne = New MyBackground
        mTexteCellule = New MyTexteSimple
        mBackCellule = New MyBackground
        IsEntete = True
        ReInitOptions()
    End Sub

    ''' <summary>
    ''' The title across the top of the table, in the title style; its height is HeightTitreTableau.
    ''' </summary>
    Public Sub DrawTitre(ByVal g As Graphics)
        ' The top strip of the table's bounds, placed from the center like Draw;
        ' HeightTitreTableau must come from a prior InitLargeurCellules.
        Dim R As New Rectangle(CInt(Position.X - Size.Width / 2), CInt(Position.Y - Size.Height / 2), Size.Width, HeightTitreTableau)
        mBackTitre.Interieur.DrawRectangle(g, R)
        mTexteTitre.DrawCellule(g, mTexteTitre.MacroTexte, R, StringAlignment.Center)
        mBackTitre.Bord.DrawRectangle(g, R)
    End Sub

    ''' <summary>
    ''' Scales the fonts of the title, the headers and every cell by R; the table keeps its place.
    ''' </summary>
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        mTexteTitre.ChangeRapportObjectsNonMovable(R)
        mTexteColonne.ChangeRapportObjectsNonMovable(R)
        mTexteCellule.ChangeRapportObjectsNonMovable(R)
        ' Columns and cells hold their own style objects, filled by copying, so each one must be
        ' scaled here too.
        For Each Col As MyColonne In Me
            Col.mTexteColonne.ChangeRapportObjectsNonMovable(R)
            Col.mTexteCellule.ChangeRapportObjectsNonMovable(R)
            For Each Cel As MyCellule In Col
                Cel.mTexteCellule.ChangeRapportObjectsNonMovable(R)
            Next
        Next
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' Every field already has an object from the parameterless constructor before
        ' MySerialiseur fills in the values.
        MySerialiseur.SetValues(Me, info, GetType(MyColonne), True, False)
    End Sub
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        'serialize la classe et ses classes dérivées
        MySerialiseur.GetValues(Me, info, GetType(MyColonne), True, False)
    End Sub
End Class
End Namespace
