' Represents one table cell. Its raw text lives in mTexteCellule.MacroTexte, and FormatText turns
' that into the display string mTextF and an alignment, using the owning column's type and format
' string. A cell starts with its column's text, fill and margin styles. The property-copy methods
' push one cell's styles onto a column, the whole table or a row, and GetXML writes only what
' differs from the column. Setting Text reformats at once and Draw reformats again, so mCol must
' be set before either is used.
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin
Imports System.Windows.Forms

Namespace Tableaux
<Serializable()> _
Partial Public Class MyCellule
    Implements ICloneable
    Implements Runtime.Serialization.ISerializable

#Region "Variables privés"

    ''' <summary>
    ''' This is the owning column, which supplies the type, the format and the default styles. Clone
    ''' shares this reference rather than copying the column.
    ''' </summary>
    <NonSerialized()> _
    Public mCol As MyColonne
    Private mTextF As String 'Texte formaté
    Public mNumLigne As Integer
    ''' <summary>
    ''' FormatText sets this: Near for dates and plain text, Far for numbers.
    ''' </summary>
    Public mAlign As Drawing.StringAlignment
    Public mRect As Drawing.Rectangle
    ''' <summary>
    ''' Width and Height mirror mRect when it is set through Rect, but CalculeSize overwrites them
    ''' with the measured size plus the margin.
    ''' </summary>
    Public Height As Integer
    Public Width As Integer
    Public Left As Integer
    Public Top As Integer
    Public mTexteCellule As MyTexteSimple 'les propriétés du texte texte...
    Public mBackCellule As MyBackground 'les propriétés de la cellule...
    Public mMargeCellule As Size
#End Region

#Region "Méthodes"
    ''' <summary>
    ''' A raw value of "," is treated as empty throughout. For date columns, an empty or
    ''' quoted-empty format is replaced on the column itself by dd-MMM-yyyy HH:mm:ss. Numeric text
    ''' is then read as an OLE Automation date, and any other text is shown raw. For numeric
    ''' columns, dots in the stored raw text are rewritten as commas before formatting.
    ''' </summary>
    Public Function FormatText()
        If MyVariable.IsTypeDate(mCol.Typ) Then
            mAlign = Drawing.StringAlignment.Near
            If mTexteCellule.MacroTexte <> "," Then
                If mCol.forma = "" Or mCol.forma = "''" Then mCol.forma = "dd-MMM-yyyy HH:mm:ss"
                If IsNumeric(mTexteCellule.MacroTexte) And mCol.forma <> "" Then
                    mTextF = Format(Date.FromOADate(mTexteCellule.MacroTexte), mCol.forma).ToString
                Else
                    mTextF = mTexteCellule.MacroTexte
                End If
            Else
                mTextF = ""
            End If
        ElseIf MyVariable.IsTypeNumeric(mCol.Typ) Then
            mAlign = Drawing.StringAlignment.Far
            mTexteCellule.MacroTexte = mTexteCellule.MacroTexte.Replace(".", ",")
            If mCol.forma <> Nothing And mCol.forma <> "''" Then
                ' A format starting with M, Y, D, S or H is treated as a date pattern even on a
                ' numeric column. So HH:mm shows the number as a time, while 0.00 goes to the
                ' number branch below.
                If mCol.forma.Substring(0, 1).ToUpper = "M" Or mCol.forma.Substring(0, 1).ToUpper = "Y" Or mCol.forma.Substring(0, 1).ToUpper = "D" Or mCol.forma.Substring(0, 1).ToUpper = "S" Or mCol.forma.Substring(0, 1).ToUpper = "H" Then
                    If mTexteCellule.MacroTexte <> "," And IsNumeric(mTexteCellule.MacroTexte) Then
                        ' If formatting throws, mTextF shows the raw text.
                        Try
                            mTextF = Format(Date.FromOADate(mTexteCellule.MacroTexte), mCol.forma).ToString
                        Catch ex As Exception
                            mTextF = mTexteCellule.MacroTexte
                        End Try
                    Else
                        mTextF = ","
                    End If
                ElseIf mCol.forma <> "" Then
                    If mTexteCellule.MacroTexte <> "," And mTexteCellule.MacroTexte <> "" And IsNumeric(mTexteCellule.MacroTexte) Then
                        mTextF = Format(CDbl(mTexteCellule.MacroTexte), mCol.forma)
                    Else
                        mTextF = ","
                    End If
                End If
            Else
                ' VB compares Nothing as equal to an empty string, so a column with no format
                ' lands here. Numbers then use the standard N pattern, and non-numeric text
                ' becomes ",".
                If IsNumeric(mTexteCellule.MacroTexte) Then
                    mTextF = Format(CDbl(mTexteCellule.MacroTexte), "N")
                Else
                    mTextF = ","
                End If
            End If

        Else
            mAlign = Drawing.StringAlignment.Near
            mTextF = mTexteCellule.MacroTexte
        End If

    End Function

    ''' <summary>
    ''' Each child element is optional: a missing TexteSimple, Background, Marge or Value leaves the
    ''' current setting as it is. Value is stored as raw text without calling FormatText, so mTextF
    ''' is refreshed only by the next Text assignment or Draw.
    ''' </summary>
    Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Dim Iteration As System.Xml.XPath.XPathNodeIterator = It.Current.Select("TexteSimple")
        If Iteration.MoveNext() Then mTexteCellule.SetXML(Iteration)
        Iteration = It.Current.Select("Background")
        If Iteration.MoveNext Then mBackCellule.SetXMLAll(Iteration)
        Iteration = It.Current.Select("Marge")
        If Iteration.MoveNext Then
            mMargeCellule = Config.MyXML.GetSizeFromXML(Iteration.Current.Value)
        End If
        Iteration = It.Current.Select("Value")
        If Iteration.MoveNext Then mTexteCellule.MacroTexte = Iteration.Current.Value
    End Sub

    ''' <summary>
    ''' The Cellule element is indented by niveau tabs and its children by one more, so niveau 2
    ''' gives two and three tabs. Nothing is written when the text style matches the column's and
    ''' the table has a data source. Otherwise only the styles that differ from the column are
    ''' emitted, and the raw value is written only when there is no data source.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

        Dim MyStr As New Text.StringBuilder
        Dim l1 As String = ""
        Dim l2 As String = ""
        'on formate le niveau 1, 2...
        For i As Integer = 1 To niveau
            l1 += vbTab
        Next
        l2 = l1 + vbTab
        'On commence l'écriture du XML...
        If IsHeader Then
            MyStr.Append("<?xml version='1.0' encoding='UTF-8'?>" + vbCrLf + vbCrLf)
        End If
        Dim IsBack, IstxtSimple, IsMarge As Boolean
        IsBack = False : IstxtSimple = False : IsMarge = False


        'Si on a un différent => rendu unique...
        If Not mTexteCellule.Egale(mCol.mTexteCellule) Then IstxtSimple = True
        If Not mBackCellule.Egale(CType(mCol.mBackCellule, IClipBoardable)) Then IsBack = True
        If Not mMargeCellule.Equals(mCol.mMargeCellule) Then IsMarge = True


        If IstxtSimple Or mCol.Tableau.DataSource Is Nothing Then
            MyStr.Append(l1 + "<Cellule Ligne='" + mNumLigne.ToString + "'>" + vbCrLf)
            If IstxtSimple Then
                MyStr.Append(mTexteCellule.GetXML(False, niveau + 1, False))
            End If
            If IsBack Then
                MyStr.Append(mBackCellule.GetXML(False, niveau + 1))
            End If
            If IsMarge Then
                Config.MyXML.SetBalise(MyStr, niveau + 1, "Marge", Config.MyXML.GetXMLSize(mMargeCellule))
            End If
            If mCol.Tableau.DataSource Is Nothing Then
                MyStr.Append(l2 + "<Value>" + Config.MyXML.GetXMLString(mTexteCellule.MacroTexte) + "</Value>" + vbCrLf)
            End If
            MyStr.Append(l1 + "</Cellule>" + vbCrLf)
        End If
        Return MyStr.ToString
    End Function

    ''' <summary>
    ''' Opens the cell property dialog on this cell. Only on OK does it copy the dialog's edited
    ''' cell back into this one.
    ''' </summary>
    Public Function SetProprietes(ByVal Withtext As Boolean) As Boolean
        Dim fr As New Formes.Tableaux.DessinCelluleProprietes(Me)
        If fr.ShowDialog = DialogResult.OK Then
            GetProprietesFrom(fr.mCell, Withtext)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Background and margin are always copied to R; WithText only chooses which of the two
    ''' text-style copy methods is applied.
    ''' </summary>
    Public Sub SetProprietesTo(ByRef R As MyCellule, ByVal WithText As Boolean)
        If WithText Then
            R.mTexteCellule.GetProprietesFrom(Me.mTexteCellule)
            R.mBackCellule.GetProprietesFromBackground(Me.mBackCellule)
            R.mMargeCellule = Me.mMargeCellule
        Else
            R.mTexteCellule.GetProprietesFromOpen(Me.mTexteCellule)
            R.mBackCellule.GetProprietesFromBackground(Me.mBackCellule)
            R.mMargeCellule = Me.mMargeCellule
        End If
    End Sub

    ''' <summary>
    ''' Applies R's styles, without text, to every cell of this cell's column; column items are
    ''' indexed from 1 to Count.
    ''' </summary>
    Public Sub SetProprietesToColonne(ByRef R As MyCellule)
        For Col As Integer = 1 To Me.mCol.Count
            Me.mCol.Item(Col).GetProprietesFrom(R, False)
        Next
    End Sub

    ''' <summary>
    ''' Walks every column of the table, indexed from 0, and every cell in each column, indexed from
    ''' 1, applying R's styles without text.
    ''' </summary>
    Public Sub SetProprietesToTableau(ByRef R As MyCellule)
        Dim tabl As MyColonne
        For IndexT As Integer = 0 To Me.mCol.Tableau.Count - 1
            tabl = Me.mCol.Tableau.Item(IndexT)
            For Col As Integer = 1 To tabl.Count
                tabl(Col).GetProprietesFrom(R, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the same walk as the table version but touches only cells whose NumLigne equals R's, so
    ''' only R's row changes.
    ''' </summary>
    Public Sub SetProprietesToLigne(ByRef R As MyCellule)
        Dim tabl As MyColonne
        For IndexT As Integer = 0 To Me.mCol.Tableau.Count - 1
            tabl = Me.mCol.Tableau.Item(IndexT)
            For Col As Integer = 1 To tabl.Count
                If R.NumLigne = tabl(Col).NumLigne Then
                    tabl(Col).GetProprietesFrom(R, False)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Permet de mettre à jour la cellule en cours...
    ''' </summary>
    ''' <param name="R"></param>
    ''' <param name="WithText"></param>
    ''' <remarks></remarks>
    Public Sub GetProprietesFrom(ByRef R As MyCellule, ByVal WithText As Boolean)
        ' The full text copy happens only when WithText is set and the table has no data source;
        ' in every other case the alternative text copy is used. Background and margin are copied
        ' either way.
        If WithText And mCol.Tableau.DataSource Is Nothing Then
            Me.mTexteCellule.GetProprietesFrom(R.mTexteCellule)
            Me.mBackCellule.GetProprietesFromBackground(R.mBackCellule)
            Me.mMargeCellule = R.mMargeCellule
        Else
            Me.mTexteCellule.GetProprietesFromOpen(R.mTexteCellule)
            Me.mBackCellule.GetProprietesFromBackground(R.mBackCellule)
            Me.mMargeCellule = R.mMargeCellule
        End If

    End Sub


    ''' <summary>
    ''' Permet de retourner la largeur et la longueur réelle de la celluel...
    ''' Prend en compte les marges afin de déterminer...
    ''' </summary>
    ''' <param name="g"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculeSize(ByVal g As Drawing.Graphics) As Drawing.SizeF
        ' Measures the formatted text, or the single letter a when it is empty, so an empty cell
        ' keeps one line of height. Width and Height receive the measurement plus the margin,
        ' converted to Integer implicitly, while the returned size excludes the margin.
        Dim s As SizeF
        If mTextF <> "" Then
            s = g.MeasureString(mTextF, mTexteCellule.F)
            Me.Width = s.Width + mMargeCellule.Width
            Me.Height = s.Height + mMargeCellule.Height
        Else
            s = g.MeasureString("a", mTexteCellule.F)
            Me.Width = s.Width + mMargeCellule.Width
            Me.Height = s.Height + mMargeCellule.Height
        End If
        Return s
    End Function

    Public Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        If IsNothing(mRect) Then Return False
        ' The strict comparisons exclude points that lie exactly on the rectangle's edges. A point
        ' outside reaches the end without a Return, so the function yields False.
        If x > mRect.X And x < mRect.X + mRect.Width And y > mRect.Y And y < mRect.Y + mRect.Height Then
            Return True
        End If


    End Function

#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' An empty cell with the "Defaut" text and fill styles, outside any column.
    ''' </summary>
    Public Sub New()
        mTexteCellule = New MyTexteSimple
        mBackCellule = New MyBackground
    End Sub

    ''' <summary>
    ''' Cell NumLigne of column Col, with the cell styles of that column and the text Text.
    ''' </summary>
    Public Sub New(ByVal Col As MyColonne, ByVal Text As String, ByVal NumLigne As Integer)
        ' mCol must be set before Text, because assigning Text runs FormatText, which reads the
        ' column's type and format.
        Me.New()
        mCol = Col
        mNumLigne = NumLigne
        mTexteCellule.GetProprietesFromOpen(Col.mTexteCellule)
        mBackCellule.GetProprietesFromBackground(Col.mBackCellule)
        mMargeCellule = Col.mMargeCellule
        Me.Text = Text
    End Sub
#End Region

    ''' <summary>
    ''' Fill, formatted text aligned as FormatText decided, then border, in mRect.
    ''' </summary>
    Public Sub Draw(ByVal g As Drawing.Graphics)
        ' Reformats first, so the display follows the current raw text and column format. The fill
        ' is painted first, then the text, and the border last so it stays on top.
        FormatText()
        mBackCellule.Interieur.DrawRectangle(g, mRect)
        mTexteCellule.DrawCellule(g, mTextF, mRect, mAlign)
        mBackCellule.Bord.DrawRectangle(g, mRect)
    End Sub

#Region "Propriétés"
    Public Property Text() As String
        Get
            Return mTexteCellule.MacroTexte
        End Get
        Set(ByVal Value As String)
            ' Every assignment reformats the text, which requires mCol to be set.
            mTexteCellule.MacroTexte = Value
            FormatText()
        End Set
    End Property

    Public Property TextF() As String
        Get
            Return mTextF
        End Get
        Set(ByVal Value As String)
            mTextF = Value
        End Set
    End Property

    Public Property Rect() As Drawing.Rectangle
        Get
            Return mRect
        End Get
        Set(ByVal Value As Drawing.Rectangle)
            ' Keeps the Top, Left, Height and Width fields in step with the rectangle.
            mRect = Value
            Me.Top = mRect.Top
            Me.Left = mRect.Left
            Me.Height = mRect.Height
            Me.Width = mRect.Width
        End Set
    End Property

    Public Property NumLigne() As Integer
        Get
            Return mNumLigne
        End Get
        Set(ByVal Value As Integer)
            mNumLigne = Value
        End Set
    End Property
#End Region

#Region "Constructeur"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Runs the parameterless constructor first, so the text and fill style objects exist
        ' before MySerialiseur fills the fields from info.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
#End Region

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

    ''' <summary>
    ''' Permet de cloner la le contenu de la cellule...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The text and fill styles are deep-copied through Clone, the rectangle and alignment copy
        ' by value, and the column reference is shared with the original.
        Dim R As New MyCellule
        R.mTexteCellule = CType(Me.mTexteCellule.Clone, MyTexteSimple)
        R.mBackCellule = CType(Me.mBackCellule.Clone, MyBackground)
        R.mMargeCellule = Me.mMargeCellule 'Car size est une structure...
        R.mCol = Me.mCol
        R.mTextF = Me.mTextF
        R.mAlign = Me.mAlign
        R.mNumLigne = Me.mNumLigne
        R.mRect = Me.mRect
        R.Height = Me.Height
        R.Width = Me.Width
        R.Left = Me.Left
        R.Top = Me.Top
        Return R
    End Function

End Class
End Namespace
