' Models one table column: an ordered set of cells looked up by row number, plus a header style
' and a default cell style, each made of text, background and margin. SetXML rebuilds the cells
' and styles from a Colonne node. GetXML writes that node back, keeping only what differs from the
' owning table, and writes label, format and type only when the table has no DataSource. For
' display, CalculeBoundsCells and GetHeightTitre size the column first, then Draw places the
' header and the stacked cells. GetXML, the sizing methods and Draw all read Tableau, which the
' parameterless constructor leaves unset.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Utilities.Serialisation
Imports System.Runtime.Serialization
Namespace Tableaux
<Serializable()> Partial Public Class MyColonne
    Inherits CollectionBase
    Implements ICloneable
    Implements ISerializable
    ''' <summary>
    ''' Owning table, read for its defaults, heights and flags; it is not serialized and Clone does
    ''' not copy it, so it is Nothing after either until assigned.
    ''' </summary>
    <NonSerializedAttribute()> Public Tableau As MyTableau


    ''' <summary>
    ''' Header style: text font, background and margin used by GetHeightTitre, CalculeBoundsCells
    ''' and DrawTitre.
    ''' </summary>
    Public mTexteColonne As MyTexteSimple
    Public mBackColonne As MyBackground
    Public mMargeColonne As Size

    ''' <summary>
    ''' Column-wide cell style, copied into every cell when SetXML builds or restyles the cells.
    ''' </summary>
    Public mTexteCellule As MyTexteSimple
    Public mBackCellule As MyBackground
    Public mMargeCellule As Size
    ''' <summary>
    ''' Reads a Colonne node in a fixed order: create N cells, read the simple fields, then the
    ''' header style, then the Cellules section. New cells are appended to any the column already
    ''' holds.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim It2 As XPathNodeIterator
        Me.Nom = It.Current.GetAttribute("Nom", "")
        ' A missing or non-numeric N makes Integer.Parse throw; zero or a negative count creates
        ' no cells, and cells are numbered 1 to N.
        Dim n As Integer = Integer.Parse(It.Current.GetAttribute("N", ""))
        Dim C As MyCellule
        For K As Integer = 1 To n
            C = New MyCellule
            C.mCol = Me
            ' Cells take the cell style the column holds at this point; it is applied again once
            ' the Cellules section below is read, and Cellule nodes further down change single cells.
            C.mTexteCellule.GetProprietesFromOpen(Me.mTexteCellule)
            C.mBackCellule.GetProprietesFromBackground(mBackCellule)
            C.mMargeCellule = Me.mMargeCellule
            C.NumLigne = K
            Add(C)
        Next

        ' A Nom child element, when present, replaces the value taken from the Nom attribute
        ' above.
        It2 = It.Current.Select("Nom")
        If It2.MoveNext Then
            Nom = It2.Current.Value
        End If


        It2 = It.Current.Select("Label")
        If It2.MoveNext Then
            Label = It2.Current.Value
        End If

        It2 = It.Current.Select("Format")
        If It2.MoveNext Then
            Forma = It2.Current.Value
        End If

        It2 = It.Current.Select("Type")
        If It2.MoveNext Then
            ' Text that names no TypeDeVariable member makes Enum.Parse throw.
            Typ = CType([Enum].Parse(GetType(Selrazo.Parseur.MyVariable.TypeDeVariable), It2.Current.Value), Selrazo.Parseur.MyVariable.TypeDeVariable)
        End If

        It2 = It.Current.Select("TexteSimple")
        If It2.MoveNext Then mTexteColonne.SetXML(It2)


        It2 = It.Current.Select("Background")
        If It2.MoveNext Then Me.mBackColonne.SetXMLAll(It2)


        It2 = It.Current.Select("Marge")
        If It2.MoveNext Then Me.mMargeColonne = MyXML.GetSizeFromXML(It2.Current.Value)


        It2 = It.Current.Select("Cellules")

        If It2.MoveNext Then

            Dim XP As XPathNodeIterator
            XP = It2.Current.Select("TexteSimple")
            If XP.MoveNext Then Me.mTexteCellule.SetXML(XP)


            XP = It2.Current.Select("Background")
            If XP.MoveNext Then Me.mBackCellule.SetXMLAll(XP)


            XP = It2.Current.Select("Marge")
            If XP.MoveNext Then Me.mMargeCellule = MyXML.GetSizeFromXML(XP.Current.Value)

            ' Must run before the Cellule loop below, or it would overwrite the per-cell settings
            ' read there.
            For Each C In List
                C.mTexteCellule.GetProprietesFromOpen(Me.mTexteCellule)
                C.mBackCellule.GetProprietesFromBackground(mBackCellule)
                C.mMargeCellule = Me.mMargeCellule
            Next

            Dim I As Integer
            XP = It2.Current.Select("Cellule")
            While XP.MoveNext
                ' Ligne is matched against NumLigne through Item, not list position; a row number
                ' with no cell is skipped.
                I = Integer.Parse(XP.Current.GetAttribute("Ligne", ""))
                C = Me(I)
                If C IsNot Nothing Then C.SetXML(XP)
            End While


        End If
    End Sub
    ''' <summary>
    ''' Builds one Colonne element indented by niveau tabs, with its children at niveau+1 and cell
    ''' content at niveau+2. For niveau 1 the Colonne tag has one tab, Label two, and a cell-style
    ''' Marge three. Styles equal to the table's defaults are left out.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

        Dim S, T As String
        S = ""
        Dim Tab As String
        Tab = ""
        Dim TexteDebutVar, TexteCession As String
        '-----------------Tags Tabulation------------------------------
        Dim Tabulation As String = ""
        Dim TabulationOnly As String = ""
        '-------------------------------------------------------------


        For K As Integer = 1 To niveau
            Tabulation &= vbTab
        Next
        TabulationOnly = Tabulation & vbTab

        '------------------------------------------------------
        ' On ecrit le Header XML
        '------------------------------------------------------
        If IsHeader Then S = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf


        TexteCession = ""

        ' Label, Format and Type are written only when the table has no DataSource.
        If Me.Tableau.DataSource Is Nothing Then
            TexteCession &= TabulationOnly & "<Label>" & MyXML.GetXMLString(Me.Label) & "</Label>" & vbCrLf
            TexteCession &= TabulationOnly & "<Format>" & MyXML.GetXMLString(Me.Forma) & "</Format>" & vbCrLf
            TexteCession &= TabulationOnly & "<Type>" & Me.Typ.ToString & "</Type>" & vbCrLf
        End If

        ' Each header style part is written only when it differs from the table's column default,
        ' so SetXML keeps the default when the element is absent.
        If Not mTexteColonne.Egale(Tableau.mTexteColonne) Then TexteCession &= mTexteColonne.GetXML(False, niveau + 1, False)
        If Not mBackColonne.Egale(Tableau.mBackColonne) Then TexteCession &= mBackColonne.GetXML(False, niveau + 1)
        If Not mMargeColonne.Equals(Tableau.mMargeColonne) Then TexteCession &= Tabulation & vbTab & "<Marge>" & MyXML.GetXMLSize(mMargeColonne) & "</Marge>" & vbCrLf


        TexteDebutVar = ""



        '-------------------------------------------
        ' Affichage spécifique de la Cellule vars
        '---------------------------------------------
        Dim CellSearch As MyCellule


        ' Same rule for the cell style, compared with the table's cell defaults and nested one
        ' level deeper inside Cellules.
        If Not mTexteCellule.Egale(Tableau.mTexteCellule) Then TexteDebutVar = TexteDebutVar & mTexteCellule.GetXML(False, niveau + 2, False)
        If Not mBackCellule.Egale(Tableau.mBackCellule) Then TexteDebutVar = TexteDebutVar & mBackCellule.GetXML(False, niveau + 2)
        If Not mMargeCellule.Equals(Tableau.mMargeCellule) Then TexteDebutVar = TexteDebutVar & TabulationOnly & vbTab & "<Marge>" & MyXML.GetXMLSize(mMargeCellule) & "</Marge>" & vbCrLf

        ' Cells are written in row-number order from 1 to Count through Item, not in list order; a
        ' cell numbered outside that range is not reached.
        For K As Integer = 1 To Count
            CellSearch = Me(K)

            If CellSearch IsNot Nothing Then
                TexteDebutVar = TexteDebutVar & CellSearch.GetXML(False, niveau + 2)
            End If
        Next
        '--------------------------------------------------------------

        If TexteDebutVar <> "" Then
            ' The Cellules wrapper appears only when a cell style differs or some cell produced
            ' output.
            TexteCession = TexteCession & TabulationOnly & "<Cellules>" & vbCrLf
            TexteCession = TexteCession & TexteDebutVar
            TexteCession = TexteCession & TabulationOnly & "</Cellules>" & vbCrLf
        End If


        'Écriture de la Cession
        If TexteCession <> "" Then
            ' N records the cell count so SetXML can recreate the same rows;
            ' SecurityElement.Escape keeps quotes and angle brackets in Nom from breaking the
            ' single-quoted attribute.
            S = S & Tabulation & "<Colonne Nom='" & System.Security.SecurityElement.Escape(Me.Nom) & "' N='" & Count.ToString & "'>" & vbCrLf
            S = S & TexteCession
            S = S & Tabulation & "</Colonne>" & vbCrLf
        Else
            ' With nothing to write inside, the column collapses to a self-closing element that
            ' still carries Nom and N.
            S = S & Tabulation & "<Colonne Nom='" & System.Security.SecurityElement.Escape(Me.Nom) & "' N='" & Count.ToString & "' />" & vbCrLf
        End If


        Return S
    End Function
    ''' <summary>
    ''' Linear search by row number rather than index; returns the first cell with that NumLigne, or
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal NumLigne As Integer) As MyCellule
        Get
            Dim C As MyCellule
            For Each C In List
                If C.NumLigne = NumLigne Then
                    Return C
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Colindex As Integer
    Public Nom As String
    Public Forma As String
    Public Typ As Parseur.MyVariable.TypeDeVariable
    Public Label As String
    Public Length As Integer
    ''' <summary>
    ''' Header rectangle, set by Draw and then used by DrawTitre.
    ''' </summary>
    Dim mRect As Rectangle

    Private mMaxWidth As Integer
    Property MaxWidth() As Integer
        Get
            Return mMaxWidth
        End Get
        Set(ByVal value As Integer)
            mMaxWidth = value
        End Set
    End Property
    Private mOffSet As Short
    ''' <summary>
    ''' TopCells comes from GetHeightTitre and WidthCells from CalculeBoundsCells; LeftCells is only
    ''' read here and must be assigned before Draw.
    ''' </summary>
    Public TopCells, WidthCells, LeftCells, OffSet As Short

    ''' <summary>
    ''' Nothing is ignored; no check is made for a repeated row number.
    ''' </summary>
    Public Sub Add(ByVal C As MyCellule)
        If C IsNot Nothing Then
            List.Add(C)
        End If
    End Sub
    Public Sub Add(ByVal Text As String, ByVal NumLigne As Integer)
        List.Add(New MyCellule(Me, Text, NumLigne))
    End Sub
    ''' <summary>
    ''' Removes the first cell with that row number; the remaining cells keep their numbers, leaving
    ''' a gap.
    ''' </summary>
    Public Sub Remove(ByVal NumLigne As Integer)
        Dim C As MyCellule
        C = Item(NumLigne)
        If C IsNot Nothing Then
            List.Remove(C)
        End If
    End Sub
    ''' <summary>
    ''' Pushes the shared column width into every cell.
    ''' </summary>
    Public Function SetWidthCellule() As Object
        For Each C As MyCellule In List
            C.Width = WidthCells
        Next
    End Function
    Public Function SetLeftCellules() As Object
        For Each C As MyCellule In List
            C.Left = LeftCells
        Next
    End Function

    ''' <summary>
    ''' Column width is the widest of the header text plus the header margin and each cell's
    ''' measured size plus that cell's margin. With a header of 40.3 + 10 = 50.3 (stored as 50) and
    ''' a cell of 62.6 + 4 = 66.6, WidthCells becomes 67. A result over 32767 makes the Short
    ''' conversion throw.
    ''' </summary>
    Public Sub CalculeBoundsCells(ByVal g As Graphics)

        Dim Size As SizeF
        Dim C As MyCellule
        Dim Str As String
        Str = Nom
        ' The header shows Label instead of Nom only when the table uses labels and Label is not
        ' empty; GetHeightTitre and DrawTitre make the same choice.
        If Tableau.IsLabel AndAlso Label <> "" Then Str = Label
        WidthCells = CType((g.MeasureString(Str, Me.mTexteColonne.F).Width + mMargeColonne.Width), Short)

        For Each C In Me
            Size = C.CalculeSize(g)
            ' The test and the stored width both add that cell's margin.
            If WidthCells < Size.Width + C.mMargeCellule.Width Then WidthCells = CType((Size.Width + C.mMargeCellule.Width), Short)
        Next
        ' A second pass is needed because the final width is known only after every cell is
        ' measured.
        For Each C In Me
            C.Width = WidthCells
        Next
    End Sub
    ''' <summary>
    ''' Header height is the text height plus the header margin, never below 24. A height of 14.5 +
    ''' 6 = 20.5 rounds to 20 and is raised to 24; an empty caption gives 24.
    ''' </summary>
    Public Function GetHeightTitre(ByVal g As Graphics) As Integer
        Dim Str As String
        Dim Size As SizeF
        TopCells = 24

        Str = Nom
        If Tableau.IsLabel AndAlso Label <> "" Then Str = Label

        If Str <> "" Then
            Size = g.MeasureString(Str, Me.mTexteColonne.F)
            TopCells = CType((Size.Height + mMargeColonne.Height), Short)
            If TopCells < 24 Then TopCells = 24
        End If
        Return TopCells
    End Function
    ''' <summary>
    ''' Paints the background, then the centred caption, then the border last so the fill does not
    ''' cover it. It relies on mRect, so it runs only after Draw has set it.
    ''' </summary>
    Private Sub DrawTitre(ByVal g As Graphics)
        Dim r As Rectangle
        r = New Rectangle(LeftCells, Tableau.HeightTitreTableau, mRect.Width, mRect.Height)
        mBackColonne.Interieur.DrawRectangle(g, mRect)
        If Tableau.IsLabel Then
            If Label <> "" Then
                mTexteColonne.DrawCellule(g, Label, mRect, StringAlignment.Center)
            Else
                mTexteColonne.DrawCellule(g, Nom, mRect, StringAlignment.Center)
            End If
        Else
            mTexteColonne.DrawCellule(g, Nom, mRect, StringAlignment.Center)
        End If
        mBackColonne.Bord.DrawRectangle(g, mRect)
    End Sub
    ''' <summary>
    ''' True as soon as any cell reports the point inside its bounds.
    ''' </summary>
    Public Function IsOnCell(ByVal x As Short, ByVal y As Short) As Boolean
        Dim C As MyCellule
        For Each C In List
            If C.IsOnObject(x, y) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the first cell, in list order, that reports the point inside it.
    ''' </summary>
    Public Function GetCell(ByVal x As Short, ByVal y As Short) As MyCellule
        Dim C As MyCellule
        For Each C In List
            If C.IsOnObject(x, y) Then
                Return C
            End If
        Next


    End Function
    ''' <summary>
    ''' Stacks the cells in list order below the table title and header: with a title of 30 and a
    ''' header of 24, the first cell's top is 54, and a 20-high cell puts the next at 74.
    ''' </summary>
    Public Sub DrawCells(ByVal g As Graphics)
        Dim C As MyCellule
        Dim R As Integer
        R = CType(Tableau.HeightHeader + Tableau.HeightTitreTableau, Short)
        For Each C In List
            ' Each cell is linked back to this column before it draws.
            C.mCol = Me
            C.Top = R
            C.Rect = New Rectangle(LeftCells, R, WidthCells, C.Height)
            C.Draw(g)
            R = R + C.Height
        Next
    End Sub

    ''' <summary>
    ''' An empty column with the "Defaut" header and cell styles, outside any table.
    ''' </summary>
    Public Sub New()
        mTexteColonne = New MyTexteSimple
        mBackColonne = New MyBackground
        mTexteCellule = New MyTexteSimple
        mBackCellule = New MyBackground
    End Sub

    ''' <summary>
    ''' An empty column of table T, with the styles of that table.
    ''' </summary>
    Public Sub New(ByVal T As MyTableau)
        ' Calls the parameterless constructor first so the four style objects exist before the
        ' table's styles are copied into them.
        Me.New()
        Tableau = T
        mTexteColonne.GetProprietesFromOpen(T.mTexteColonne)
        mBackColonne.GetProprietesFromBackground(T.mBackColonne)
        mMargeColonne = T.mMargeColonne
        mTexteCellule.GetProprietesFromOpen(T.mTexteCellule)
        mBackCellule.GetProprietesFromBackground(T.mBackCellule)
        mMargeCellule = T.mMargeCellule
        OffSet = T.OffSet
        MaxWidth = T.MaxWidth
    End Sub

    ''' <summary>
    ''' The header cell when the table shows headers, then the cells below it, in table-local
    ''' coordinates (the table translates g to its top-left corner).
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        ' The cells start at HeightTitreTableau + HeightHeader even when IsEntete is False, so the
        ' header band stays reserved.
        mRect = New Rectangle(LeftCells, Tableau.HeightTitreTableau, WidthCells, Tableau.HeightHeader)
        If Tableau.IsEntete Then DrawTitre(g)
        DrawCells(g)
    End Sub
#Region "Serialisation"

    ''' <summary>
    ''' Internal constructor that actually does the work of deserialization
    ''' </summary>
    ''' <param name="info">Serialization info</param>
    ''' <param name="context">Streaming context</param>
    ''' <remarks>Note both parameters are by value, NOT by reference</remarks>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' Me.New() runs first so the style objects exist before MySerialiseur fills the fields.
        MySerialiseur.SetValues(Me, info, GetType(MyCellule), True, False)
    End Sub

    ''' <summary>
    ''' Implements the gettings the data for serializing the calling object
    ''' </summary>
    ''' <param name="info">Serialization info</param>
    ''' <param name="context">Streaming context</param>
    ''' <remarks>Note both parameters are by value, NOT by reference</remarks>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyCellule), True, False)
    End Sub
#End Region
    ''' <summary>
    ''' The copy gets cloned styles, both margins, MaxWidth and clones of every cell. Nom, Label,
    ''' Forma, Typ, Tableau and the layout fields keep their defaults.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim C As MyColonne
        C = New MyColonne
        C.mTexteColonne = CType(Me.mTexteColonne.Clone(), Dessin.MyTexteSimple)
        C.mBackColonne = CType(Me.mBackColonne.Clone(), Dessin.MyBackground)
        C.mMargeColonne = Me.mMargeColonne

        C.mTexteCellule = CType(Me.mTexteCellule.Clone(), Dessin.MyTexteSimple)
        C.mBackCellule = CType(Me.mBackCellule.Clone(), Dessin.MyBackground)
        C.mMargeCellule = Me.mMargeCellule

        C.MaxWidth = Me.MaxWidth
        For Each Cel As MyCellule In List
            C.Add(CType(Cel.Clone(), MyCellule))
        Next
        Return C

    End Function

End Class
End Namespace
