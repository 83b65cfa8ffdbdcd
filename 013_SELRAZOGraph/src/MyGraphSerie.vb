' Holds the data behind one graph item: an abscissa column, a collection of value series, and
' group, label and bound columns. These can be filled from a data source table, from sample values
' chosen by item type, from an XML node or from a byte buffer, and written back out as XML or
' bytes. WriteBytes and GetFromBytes must walk the members in the same order: group, X, bounds,
' labels, then a 16-bit series count followed by each series. Clone builds a new instance from
' each member's own Clone.
Imports System.ComponentModel

#Region "MyGraphSerie"
Public Class MyGraphSerie
    Implements ICloneable
    ''' <summary>
    ''' The fields are public and also exposed through the properties below, so both paths reach the
    ''' same objects; property setters and the loaders below replace whole objects rather than
    ''' filling them.
    ''' </summary>
    Public mSeries As New Utilities.MySeries
    Public mX As New Utilities.MySerie
    Public mGroup As New Utilities.MySerie
    Public mLabel As New Utilities.MySerie
    Public mBounds As New Utilities.MySerie
    ''' <summary>
    ''' Leaves all five members as the empty instances created by the field initializers.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Arguments are stored as given, with no check for Nothing.
    ''' </summary>
    Public Sub New(ByVal X As Utilities.MySerie, ByVal Series As Utilities.MySeries, ByVal group As Utilities.MySerie, ByVal Label As Utilities.MySerie, ByVal Bound As Utilities.MySerie)
        mX = X
        mSeries = Series
        mGroup = group
        mLabel = Label
        mBounds = Bound
    End Sub

#Region "MyGraphSerie Properties"

    ''' <summary>
    ''' Category groups these properties under "Données" in a property grid, and the TypeConverter
    ''' and Editor attributes control how each column is shown and edited there.
    ''' </summary>
    <Category("Données"), Description("Valeurs des abscisses"), _
     TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter)), Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property X() As Utilities.MySerie
        Get
            Return mX
        End Get
        Set(ByVal value As Utilities.MySerie)
            mX = value
        End Set
    End Property

    <Category("Données"), Description("Valeurs des groupes"), _
     TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter)), Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Group() As Utilities.MySerie
        Get
            Return mGroup
        End Get
        Set(ByVal value As Utilities.MySerie)
            mGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Series uses the collection converter but the same UI editor as the single columns.
    ''' </summary>
    <Category("Données"), Description("Valeurs des séries"), _
     TypeConverter(GetType(Utilities.TypeConverters.MySeriesConverter)), _
     Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Series() As Utilities.MySeries
        Get
            Return mSeries
        End Get
        Set(ByVal value As Utilities.MySeries)
            mSeries = value
        End Set
    End Property

    <Category("Données"), Description("Valeurs des dimensions"), _
     TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter)), Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Bounds() As Utilities.MySerie
        Get
            Return mBounds
        End Get
        Set(ByVal value As Utilities.MySerie)
            mBounds = value
        End Set
    End Property

    <Category("Données"), Description("Valeurs des labels"), _
     TypeConverter(GetType(Utilities.TypeConverters.MySerieConverter)), Editor(GetType(Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Labels() As Utilities.MySerie
        Get
            Return mLabel
        End Get
        Set(ByVal value As Utilities.MySerie)
            mLabel = value
        End Set
    End Property

#End Region

    '*** Methodes d'instance de MyGraphSerie
    Public Sub Clear()
        '*** Description: Vide les serries de donneés
        mSeries.Clear()
        mX.Clear()
        mGroup.Clear()
        mLabel.Clear()
        mBounds.Clear()
    End Sub
    ''' <summary>
    ''' Each column is rebuilt from D.Table using the column names held in D, so mLabel and mBounds
    ''' are refreshed as well; a Nothing table returns at once and keeps the current data.
    ''' </summary>
    Public Sub GetDataFromDataSource(ByVal D As Utilities.MyDataSource)
        '*** Description: Met à jour mX, mGroup, et mSeries depuis une source de données
        If D.Table Is Nothing Then Return
        ' New objects replace the old ones, so any reference taken earlier through a property no
        ' longer points at this instance's data.
        mX = New Utilities.MySerie(D.Table, D.mX, False)
        mGroup = New Utilities.MySerie(D.Table, D.mGroup, False)
        mLabel = New Utilities.MySerie(D.Table, D.mLabel, False)
        mBounds = New Utilities.MySerie(D.Table, D.mBounds, False)
        ' The series collection itself is kept and only emptied, unlike the single columns.
        mSeries.Clear()
        Dim MyS As Utilities.MySerie
        For I As Integer = 0 To D.mSeries.Count - 1
            ' Each entry of D.mSeries is turned into a column name with CStr, giving one series
            ' per entry in the same order.
            MyS = New Utilities.MySerie(D.Table, CStr(D.mSeries(I)), False)
            mSeries.Add(MyS)
        Next
    End Sub
    ''' <summary>
    ''' Fills the columns with sample values for the given item type, after Clear so nothing old
    ''' remains; a type with no case leaves everything empty. AddListe takes comma-separated values,
    ''' and within a case the lists have equal lengths, e.g. six X values and six per series for
    ''' Ligne and Spline.
    ''' </summary>
    Public Sub SetDefaultSerie(ByVal T As IGraphItem.TypeItem)
        Me.Clear()
        Select Case T
            Case IGraphItem.TypeItem.Ligne, IGraphItem.TypeItem.Spline
                mX.Nom = "X"
                mX.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                mX.AddListe("-10,-6,-2,2,6,10")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "Serie1"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.AddListe("0,-6,2,-2,6,10")
                mSeries.Add(MyS)
                MyS = New Utilities.MySerie
                MyS.Nom = "Serie2"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.AddListe("10,5,7,-2,-4,0")
                mSeries.Add(MyS)
            ' Three items, each with one value in ANGLE_1, one in ANGLE_2 and one radius in
            ' mBounds.
            Case IGraphItem.TypeItem.Slice
                Me.mSeries.Clear()
                Me.mX.Nom = "Abscisse"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.C
                Me.mX.AddListe("Item 1,Item 2,Item 3")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "ANGLE_1"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.mLibelle = "Serie fictive"
                MyS.AddListe("0,60,180")
                Me.mSeries.Add(MyS)
                MyS = New Utilities.MySerie
                MyS.Nom = "ANGLE_2"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.mLibelle = "Serie fictive 2"
                MyS.AddListe("60,180,270")
                Me.mSeries.Add(MyS)
                Me.mBounds.Nom = "RAYONS"
                Me.mBounds.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mBounds.mLibelle = "Rayons des slices"
                mBounds.AddListe("10,5,7")
            Case IGraphItem.TypeItem.Pie
                Me.mX.Nom = "Abscisse"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.C
                Me.mX.AddListe("Item 1,Item 2,Item 3")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "SERIE"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.mLibelle = "Serie fictive"
                MyS.AddListe("10,30,20")
                Me.mSeries.Add(MyS)
                ' Unlike the other cases, Pie replaces mBounds with a new object instead of
                ' filling the cleared one.
                Me.mBounds = New Utilities.MySerie
                Me.mBounds.Nom = "RAYONS"
                Me.mBounds.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mBounds.mLibelle = "Rayons des Pie"
                mBounds.AddListe("10,10,10")
            ' Radar puts five values named GRILLE in mGroup, one per item in mX.
            Case IGraphItem.TypeItem.Radar
                Me.mX.Nom = "ITEMS"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.C
                Me.mX.AddListe("Item 1,Item 2,Item 3,Item 4,Item 5")
                Me.mGroup.Nom = "GRILLE"
                Me.mGroup.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mGroup.AddListe("2,4,6,8,10")
                ' This series is built through the five-argument constructor rather than by
                ' setting its fields.
                Dim MySerieRadar As New Utilities.MySerie("SERIE_1", Parseur.MyVariable.TypeDeVariable.Decimal, "0", "", "5,8,2,7,9")
                Me.mSeries.Add(MySerieRadar)
            ' Axis and axis-label items only need the X values; series, bounds and labels stay
            ' empty.
            Case IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Ordonnee, IGraphItem.TypeItem.LabelAbscisse, IGraphItem.TypeItem.LabelOrdonnee
                Me.mX.Nom = "VALUES"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mX.AddListe("-8,-4,0,4,8")
            Case IGraphItem.TypeItem.Label
                Me.mX.Nom = "ABSCISSES"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mX.AddListe("-8,-4,0,4,8")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "Serie1"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.AddListe("-6,-3,0,3,6")
                Me.mSeries.Add(MyS)
                ' Labels are text, typed C like the item names in other cases, with an empty
                ' format.
                Me.mLabel.mT = Parseur.MyVariable.TypeDeVariable.C
                Me.mLabel.Nom = "LABELS"
                Me.mLabel.mFormat = ""
                Me.mLabel.AddListe("Label 1,Label 2,Label 3,Label 4,Label 5")
            Case IGraphItem.TypeItem.Cercle, IGraphItem.TypeItem.Point

                Me.mX.Nom = "X"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mX.AddListe("-10,-6,-2,2,6,10")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "Serie1"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.AddListe("0,4,8,-5,5,1")
                Me.mSeries.Add(MyS)
                MyS = New Utilities.MySerie
                MyS.Nom = "Serie2"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.AddListe("8,4,-8,0,-5,7")
                Me.mSeries.Add(MyS)
                Me.mBounds.Nom = "RAYONS"
                Me.mBounds.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                ' The two types share the X and series samples and differ only in bounds: whole
                ' numbers from 2 to 10 for Point, values from 0.3 to 2 for Cercle.
                Select Case T
                    Case IGraphItem.TypeItem.Point
                        Me.mBounds.AddListe("4,8,2,4,6,10")
                    Case IGraphItem.TypeItem.Cercle
                        Me.mBounds.AddListe("1,0.5,0.3,2,0.4,1.5")
                End Select

            ' Bar sample with eleven abscissa values and eleven values in each of two series.
            Case IGraphItem.TypeItem.Barre
                Me.mX.Nom = "Abscisse"
                Me.mX.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                Me.mX.AddListe("-10,-8,-6,-4,-2,0,2,4,6,8,10")
                Dim MyS As New Utilities.MySerie
                MyS.Nom = "SERIE1"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.mLibelle = "Serie fictive 1"
                MyS.AddListe("0,5,-6,-4,2,5,-2,8,6,3,10")
                Me.mSeries.Add(MyS)
                MyS = New Utilities.MySerie
                MyS.Nom = "SERIE2"
                MyS.mT = Parseur.MyVariable.TypeDeVariable.Decimal
                MyS.mLibelle = "Serie fictive 2"
                MyS.AddListe("10,4,5,2,7,2,-2,-5,-4,-8,0")
                Me.mSeries.Add(MyS)
        End Select
    End Sub

    ''' <summary>
    ''' Clear comes first, so a child element missing from the XML leaves that column empty instead
    ''' of keeping old values. Paths are relative to Node, and only the first match of each is read.
    ''' </summary>
    Public Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)
        Clear()
        Dim N As Xml.XPath.XPathNodeIterator
        ' X, Bounds, Group and Labels match the tags GetXML writes for these columns.
        N = Node.Select("Data/X")
        If N.MoveNext Then
            mX.SetXML(N.Current)
        End If
        N = Node.Select("Data/Bounds")
        If N.MoveNext Then
            mBounds.SetXML(N.Current)
        End If
        N = Node.Select("Data/Group")
        If N.MoveNext Then
            mGroup.SetXML(N.Current)
        End If
        N = Node.Select("Data/Labels")
        If N.MoveNext Then
            mLabel.SetXML(N.Current)
        End If
        N = Node.Select("Data/Series")
        If N.MoveNext Then
            mSeries.SetXML(N.Current)
        End If
    End Sub


    ''' <summary>
    ''' Wraps all members in a Data element at level niveau, writing each child at niveau + 1 in the
    ''' order X, Bounds, Group, Labels, Series.
    ''' </summary>
    Public Function GetXML(ByVal niveau As Integer) As String
        Dim T As New Text.StringBuilder
        Config.MyXML.SetBaliseOuvre(T, niveau, "Data")
        T.Append(mX.GetXML(niveau + 1, "X"))
        T.Append(mBounds.GetXML(niveau + 1, "Bounds"))
        T.Append(mGroup.GetXML(niveau + 1, "Group"))
        T.Append(mLabel.GetXML(niveau + 1, "Labels"))
        T.Append(mSeries.GetXML(niveau + 1))
        Config.MyXML.SetBaliseFerme(T, niveau, "Data")
        Return T.ToString
    End Function
    ''' <summary>
    ''' The binary order here differs from the XML order and is the exact order GetFromBytes reads,
    ''' so changing one requires changing the other.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As IO.BinaryWriter)
        mGroup.WriteBytes(FW)
        mX.WriteBytes(FW)
        mBounds.WriteBytes(FW)
        mLabel.WriteBytes(FW)
        With mSeries
            ' The count is written as a 16-bit value; CShort raises an OverflowException above
            ' 32767 series.
            FW.Write(CShort(.Count))
            Dim MyEnum1 As IDictionaryEnumerator
            Dim MyEntree1 As DictionaryEntry
            ' Series are written in the collection's dictionary enumeration order, each entry's
            ' Value cast to MySerie.
            MyEnum1 = (.GetEnumerator)
            While MyEnum1.MoveNext
                MyEntree1 = MyEnum1.Current
                DirectCast(MyEntree1.Value, Utilities.MySerie).WriteBytes(FW)
            End While
        End With

    End Sub

    ''' <summary>
    ''' Reads from B starting at Index and returns the index just past the last byte consumed, so a
    ''' caller can go on reading the next object from the same buffer.
    ''' </summary>
    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer

        ' All members are emptied first so the loaded data does not mix with what was there
        ' before.
        mGroup.Clear()
        mX.Clear()
        mLabel.Clear()
        mBounds.Clear()
        mSeries.Clear()
        Index = mGroup.GetFromBytes(B, Index)
        Index = mX.GetFromBytes(B, Index)
        Index = mBounds.GetFromBytes(B, Index)
        Index = mLabel.GetFromBytes(B, Index)
        With mSeries
            Dim MyC As Integer
            ' Reads the 16-bit count written by WriteBytes, e.g. bytes 03 00 give 3 on a
            ' little-endian machine, then steps past those two bytes; a count of zero or less
            ' loads no series.
            MyC = BitConverter.ToInt16(B, Index)
            Index += 2
            Dim MyS1 As Utilities.MySerie
            For I As Integer = 0 To MyC - 1
                MyS1 = New Utilities.MySerie
                ' Each series reads its own bytes and returns where the next one starts.
                Index = MyS1.GetFromBytes(B, Index)
                .Add(MyS1)
            Next
        End With
        Return Index
    End Function
    ''' <summary>
    ''' The copy is built from each member's own Clone, one column at a time, plus the series
    ''' collection.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New MyGraphSerie
        M.mX = CType(mX.Clone, Utilities.MySerie)
        M.mGroup = CType(mGroup.Clone, Utilities.MySerie)
        M.mBounds = CType(mBounds.Clone, Utilities.MySerie)
        M.mLabel = CType(mLabel.Clone, Utilities.MySerie)
        M.mSeries = mSeries.clone
        Return M
    End Function


End Class
#End Region
