' Holds the data for one graph item: an abscissa series, a collection of value series, and group,
' label and bounds series. The object can be filled from a data source, from built-in sample
' values chosen by item type, from an XML node or from a byte buffer, and it can be written back
' out as XML or as bytes. Each format has a fixed order of parts. The byte reader must read the
' parts in the same order the writer emits them: group, X, bounds, label, then a series count and
' each series. Clear empties all five parts, and the XML loader calls it before reading.
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.TypeConverters
Imports SELRAZO.Parseur
Imports System.Drawing.Design
Imports System.ComponentModel
Imports SELRAZO.Config

Public Class MyGraphSerie
    Implements ICloneable

    ''' <summary>
    ''' Each field starts as an empty object, so a default-constructed instance can be cleared,
    ''' serialised or loaded without assigning anything first.
    ''' </summary>
    Public mSeries As New MySeries
    Public mX As New MySerie
    Public mGroup As New MySerie
    Public mLabel As New MySerie
    Public mBounds As New MySerie

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The arguments are assigned as given, with no checks. Clear, GetXML, WriteBytes and Clone all
    ''' call members on every part, so they expect none of these to be Nothing.
    ''' </summary>
    Public Sub New(ByVal X As MySerie, ByVal Series As MySeries, ByVal group As MySerie, ByVal Label As MySerie, ByVal Bound As MySerie)
        Me.mX = X
        Me.mSeries = Series
        Me.mGroup = group
        Me.mLabel = Label
        Me.mBounds = Bound
    End Sub

    ''' <summary>
    ''' The attributes place each property under the "Données" category in a property grid, with a
    ''' custom converter and a drop-down editor.
    ''' </summary>
    <Category("Données"), Description("Valeurs des abscisses")> _
    <TypeConverter(GetType(MySerieConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property X() As MySerie
        Get
            Return mX
        End Get
        Set(ByVal value As MySerie)
            mX = value
        End Set
    End Property

    <Category("Données"), Description("Valeurs des groupes")> _
    <TypeConverter(GetType(MySerieConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property Group() As MySerie
        Get
            Return mGroup
        End Get
        Set(ByVal value As MySerie)
            mGroup = value
        End Set
    End Property

    ''' <summary>
    ''' The collection uses its own converter, MySeriesConverter, but the same editor type as the
    ''' single series.
    ''' </summary>
    <Category("Données"), Description("Valeurs des séries")> _
    <TypeConverter(GetType(MySeriesConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property Series() As MySeries
        Get
            Return mSeries
        End Get
        Set(ByVal value As MySeries)
            mSeries = value
        End Set
    End Property

    <Category("Données"), Description("Valeurs des dimensions")> _
    <TypeConverter(GetType(MySerieConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property Bounds() As MySerie
        Get
            Return mBounds
        End Get
        Set(ByVal value As MySerie)
            mBounds = value
        End Set
    End Property


    <Category("Données"), Description("Valeurs des labels")> _
    <TypeConverter(GetType(MySerieConverter)), Editor(GetType(MySerieUITypeEditor), GetType(UITypeEditor))> _
    Public Property Labels() As MySerie
        Get
            Return mLabel
        End Get
        Set(ByVal value As MySerie)
            mLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Empties each existing part in place rather than creating new objects.
    ''' </summary>
    Public Sub Clear()
        mSeries.Clear()
        mX.Clear()
        mGroup.Clear()
        mLabel.Clear()
        mBounds.Clear()
    End Sub

    ''' <summary>
    ''' If the source has no table, the method returns before changing anything, so the current data
    ''' stays intact. Otherwise X, group, label and bounds are replaced by new series built from the
    ''' table and the names held in D, each with False as the third argument. The series collection
    ''' is cleared and refilled with one series per entry of D.mSeries, in order.
    ''' </summary>
    Public Sub GetDataFromDataSource(ByVal D As MyDataSource)
        If D.Table Is Nothing Then
            Exit Sub
        End If
        Me.mX = New MySerie(D.Table, D.mX, False)
        Me.mGroup = New MySerie(D.Table, D.mGroup, False)
        Me.mLabel = New MySerie(D.Table, D.mLabel, False)
        Me.mBounds = New MySerie(D.Table, D.mBounds, False)
        mSeries.Clear()
        For i As Integer = 0 To D.mSeries.Count - 1
            Dim M As MySerie = New MySerie(D.Table, CStr(D.mSeries(i)), False)
            mSeries.Add(M)
        Next

    End Sub


    ''' <summary>
    ''' Clears everything, then loads sample data for the given item type. A type not matched by any
    ''' case leaves every part empty. Within a case, every list has as many values as X. For
    ''' example, Ligne and Spline get six X values and two series of six values each.
    ''' </summary>
    Public Sub SetDefaultSerie(ByVal T As IGraphItem.TypeItem)
        Me.Clear()
        Select Case T
            Case IGraphItem.TypeItem.Ligne, IGraphItem.TypeItem.Spline
                mX.Nom = "X"
                mX.mT = MyVariable.TypeDeVariable.Numerique
                mX.AddListe("-10,-6,-2,2,6,10")
                Dim M As New MySerie
                M.Nom = "Serie1"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.AddListe("0,-6,2,-2,6,10")
                mSeries.Add(M)
                M = New MySerie
                M.Nom = "Serie2"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.AddListe("10,5,7,-2,-4,0")
                mSeries.Add(M)

            ' Slice gets three string items on X, two numeric series of three values each, and
            ' three values in Bounds.
            Case IGraphItem.TypeItem.Slice
                mSeries.Clear()
                mX.Nom = "Abscisse"
                mX.mT = MyVariable.TypeDeVariable.Chaine
                mX.AddListe("Item 1,Item 2,Item 3")

                Dim M As New MySerie
                M.Nom = "ANGLE_1"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.mLibelle = "Serie fictive"
                M.AddListe("0,60,180")

                mSeries.Add(M)

                Dim M2 As New MySerie
                M2.Nom = "ANGLE_2"
                M2.mT = MyVariable.TypeDeVariable.Numerique
                M2.mLibelle = "Serie fictive 2"
                M2.AddListe("60,180,270")

                mSeries.Add(M2)

                mBounds.Nom = "RAYONS"
                mBounds.mT = MyVariable.TypeDeVariable.Numerique
                mBounds.mLibelle = "Rayons des slices"
                mBounds.AddListe("10,5,7")

            Case IGraphItem.TypeItem.Pie
                mX.Nom = "Abscisse"
                mX.mT = MyVariable.TypeDeVariable.Chaine
                mX.AddListe("Item 1,Item 2,Item 3")

                Dim M As New MySerie
                M.Nom = "SERIE"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.mLibelle = "Serie fictive"
                M.AddListe("10,30,20")

                mSeries.Add(M)

                ' Here Bounds is replaced by a new series rather than filled in place like the
                ' other parts.
                mBounds = New MySerie()
                mBounds.Nom = "RAYONS"
                mBounds.mT = MyVariable.TypeDeVariable.Numerique
                mBounds.mLibelle = "Rayons des Pie"
                mBounds.AddListe("10,10,10")

            Case IGraphItem.TypeItem.Radar
                mX.Nom = "ITEMS"
                mX.mT = MyVariable.TypeDeVariable.Chaine
                mX.AddListe("Item 1,Item 2,Item 3,Item 4,Item 5")
                mGroup.Nom = "GRILLE"
                mGroup.mT = MyVariable.TypeDeVariable.Numerique
                mGroup.AddListe("2,4,6,8,10")
                ' The Radar series is built with the five-argument constructor instead of setting
                ' its members one by one. Its five values line up with the five items in X and the
                ' five values in Group.
                Dim M As New MySerie("SERIE_1", MyVariable.TypeDeVariable.Numerique, "0", "", "5,8,2,7,9")
                mSeries.Add(M)
            ' Axis and axis-label items need only the X values; they get no series.
            Case IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Ordonnee, IGraphItem.TypeItem.LabelAbscisse, IGraphItem.TypeItem.LabelOrdonnee
                mX.Nom = "VALUES"
                mX.mT = MyVariable.TypeDeVariable.Numerique
                mX.AddListe("-8,-4,0,4,8")
            Case IGraphItem.TypeItem.Label
                mX.Nom = "ABSCISSES"
                mX.mT = MyVariable.TypeDeVariable.Numerique
                mX.AddListe("-8,-4,0,4,8")

                Dim M As New MySerie
                M.Nom = "Serie1"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.AddListe("-6,-3,0,3,6")
                Me.mSeries.Add(M)

                ' The five label strings pair with the five X values and the five series values.
                ' The format is set to an empty string.
                mLabel.mT = MyVariable.TypeDeVariable.Chaine
                mLabel.Nom = "LABELS"
                mLabel.mFormat = ""
                mLabel.AddListe("Label 1,Label 2,Label 3,Label 4,Label 5")

            ' Circle and point items share the same X and series values and differ only in the
            ' Bounds list chosen by the inner Select.
            Case IGraphItem.TypeItem.Cercle, IGraphItem.TypeItem.Point

                mX.Nom = "X"
                mX.mT = MyVariable.TypeDeVariable.Numerique
                mX.AddListe("-10,-6,-2,2,6,10")

                Dim M As New MySerie
                M.Nom = "Serie1"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.AddListe("0,4,8,-5,5,1")
                mSeries.Add(M)

                M = New MySerie
                M.Nom = "Serie2"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.AddListe("8,4,-8,0,-5,7")
                mSeries.Add(M)

                mBounds.Nom = "RAYONS"
                mBounds.mT = MyVariable.TypeDeVariable.Numerique

                Select Case T
                    Case IGraphItem.TypeItem.Point
                        mBounds.AddListe("4,8,2,4,6,10")
                    Case IGraphItem.TypeItem.Cercle
                        mBounds.AddListe("1,0.5,0.3,2,0.4,1.5")

                End Select

            ' Barre uses eleven X values from -10 to 10 in steps of 2, and two series of eleven
            ' values each.
            Case IGraphItem.TypeItem.Barre

                mX.Nom = "Abscisse"
                mX.mT = MyVariable.TypeDeVariable.Numerique
                mX.AddListe("-10,-8,-6,-4,-2,0,2,4,6,8,10")

                Dim M As New MySerie()
                M.Nom = "SERIE1"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.mLibelle = "Serie fictive 1"
                M.AddListe("0,5,-6,-4,2,5,-2,8,6,3,10")
                mSeries.Add(M)

                M = New MySerie()
                M.Nom = "SERIE2"
                M.mT = MyVariable.TypeDeVariable.Numerique
                M.mLibelle = "Serie fictive 2"
                M.AddListe("10,4,5,2,7,2,-2,-5,-4,-8,0")
                mSeries.Add(M)

        End Select
    End Sub

    ''' <summary>
    ''' Clears first, so any child element missing from the XML leaves that part empty. Paths are
    ''' relative to Node, so Node must be the parent of the Data element. Only the first match for
    ''' each path is read.
    ''' </summary>
    Public Sub SetXML(ByVal Node As Xml.XPath.XPathNavigator)
        Me.Clear()
        Dim ListeNode As Xml.XPath.XPathNodeIterator
        ListeNode = Node.Select("Data/X")
        If ListeNode.MoveNext Then
            mX.SetXML(ListeNode.Current)
        End If
        ListeNode = Node.Select("Data/Bounds")
        If ListeNode.MoveNext Then
            mBounds.SetXML(ListeNode.Current)
        End If
        ListeNode = Node.Select("Data/Group")
        If ListeNode.MoveNext Then
            mGroup.SetXML(ListeNode.Current)
        End If
        ListeNode = Node.Select("Data/Labels")
        If ListeNode.MoveNext Then
            mLabel.SetXML(ListeNode.Current)
        End If

        ListeNode = Node.Select("Data/Series")
        If ListeNode.MoveNext Then
            mSeries.SetXML(ListeNode.Current)
        End If


    End Sub

    ''' <summary>
    ''' Writes a Data element, with each part nested one level deeper. The child tag names match the
    ''' paths SetXML reads. The series collection chooses its own tag name, which SetXML expects to
    ''' be Series.
    ''' </summary>
    Public Function GetXML(ByVal niveau As Integer) As String
        Dim S As New Text.StringBuilder
        MyXML.SetBaliseOuvre(S, niveau, "Data")
        S.Append(mX.GetXML(niveau + 1, "X"))
        S.Append(mBounds.GetXML(niveau + 1, "Bounds"))
        S.Append(mGroup.GetXML(niveau + 1, "Group"))
        S.Append(mLabel.GetXML(niveau + 1, "Labels"))
        S.Append(mSeries.GetXML(niveau + 1))
        MyXML.SetBaliseFerme(S, niveau, "Data")
        Return S.ToString
    End Function

    ''' <summary>
    ''' The order here (group, X, bounds, label, count, series) is the contract GetFromBytes relies
    ''' on.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As System.IO.BinaryWriter)
        Me.mGroup.WriteBytes(FW)
        Me.mX.WriteBytes(FW)
        Me.mBounds.WriteBytes(FW)
        Me.mLabel.WriteBytes(FW)
        ' The count is written as a 16-bit value. More than Short.MaxValue series would make
        ' CShort throw an OverflowException.
        FW.Write(CShort(mSeries.Count))
        Dim D As DictionaryEntry
        ' Enumerating the collection yields DictionaryEntry items, and each Value is cast to
        ' MySerie. The write order follows the collection's enumeration order.
        For Each D In mSeries
            CType(D.Value, MySerie).WriteBytes(FW)
        Next
    End Sub

    ''' <summary>
    ''' Index is the offset where this object's data starts in B. The return value is the offset
    ''' just past it, so a caller can chain reads. Each part's GetFromBytes follows the same
    ''' convention.
    ''' </summary>
    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
        Me.mGroup.Clear()
        Me.mX.Clear()
        Me.mLabel.Clear()
        Me.mBounds.Clear()

        Me.mSeries.Clear()
        Index = mGroup.GetFromBytes(B, Index)
        Index = mX.GetFromBytes(B, Index)
        Index = mBounds.GetFromBytes(B, Index)
        Index = mLabel.GetFromBytes(B, Index)
        ' Reads back the 16-bit count written by WriteBytes and skips its two bytes. A count of
        ' zero or less leaves the collection empty.
        Dim Nb As Integer = BitConverter.ToInt16(B, Index)
        Index += 2
        For i As Integer = 0 To Nb - 1
            Dim serie As New MySerie
            Index = serie.GetFromBytes(B, Index)
            mSeries.Add(serie)
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Each single part is copied through its own Clone, and the collection through its clone
    ''' method. The new object therefore does not reuse this instance's part objects.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim G As New MyGraphSerie
        G.mX = CType(mX.Clone, MySerie)
        G.mGroup = CType(mGroup.Clone, MySerie)
        G.mBounds = CType(mBounds.Clone, MySerie)
        G.mLabel = CType(mLabel.Clone, MySerie)
        G.mSeries = mSeries.clone
        Return G

    End Function

End Class
