''' <summary>
''' Holds a chart data source: a table plus the X, Group, Bounds and Labels names and a list of
''' series, editable in a property grid or through the SetProprietes dialog. GetXML/SetXML and
''' WriteBytes/GetFromBytes round-trip the same fields. The binary form writes the table name, X,
''' Group, Bounds, Labels, an Int16 series count, then each series, with every string stored as an
''' Int16 length followed by two bytes per character. Both loaders call Clear first and attach a
''' table only when the .selrazo file they resolve exists. GetProprieteFrom copies the series list,
''' whereas Clone shares the table and the series list.
''' </summary>
Public Class MyDataSource
    Implements ICloneable
    Public mTa As Selrazo.Data.MyTable
    Public mSeries As New ArrayList
    Public mX As String
    Public mGroup As String
    Public mLabel As String
    Public mBounds As String


    Public Sub New()

    End Sub
    Public Sub New(ByVal Ta As Selrazo.Data.MyTable, ByVal X As String, ByVal Series As ArrayList, ByVal group As String, ByVal Label As String, ByVal Bound As String)
        mTa = Ta
        mX = X
        mSeries = Series
        mGroup = group
        mLabel = Label
        mBounds = Bound
    End Sub
    <System.ComponentModel.Category("Source de Données"), _
     System.ComponentModel.Description("Tableau de données"), _
     System.ComponentModel.Editor(GetType(Selrazo.Data.TypeConverters.MyTableUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     System.ComponentModel.TypeConverter(GetType(Selrazo.Data.TypeConverters.MyTableConverter))> _
    Public Property Table() As Selrazo.Data.MyTable
        Get
            Return mTa
        End Get
        Set(ByVal value As Selrazo.Data.MyTable)
            mTa = value
        End Set
    End Property

    <System.ComponentModel.Category("Source de Données"), System.ComponentModel.Description("Valeurs des abscisses")> _
    Public Property X() As String
        Get
            Return mX
        End Get
        Set(ByVal value As String)
            mX = value
        End Set
    End Property
    <System.ComponentModel.Category("Source de Données"), System.ComponentModel.Description("Valeurs des groupes")> _
    Public Property Group() As String
        Get
            Return mGroup
        End Get
        Set(ByVal value As String)
            mGroup = value
        End Set
    End Property
    <System.ComponentModel.Category("Source de Données"), System.ComponentModel.Description("Valeurs des séries")> _
    Public Property Series() As ArrayList
        Get
            Return mSeries
        End Get
        Set(ByVal value As ArrayList)
            mSeries = value
        End Set
    End Property
    <System.ComponentModel.Category("Source de Données"), System.ComponentModel.Description("Valeurs des dimensions")> _
    Public Property Bounds() As String
        Get
            Return mBounds
        End Get
        Set(ByVal value As String)
            mBounds = value
        End Set
    End Property
    <System.ComponentModel.Category("Source de Données"), System.ComponentModel.Description("Valeurs des labels")> _
     Public Property Labels() As String
        Get
            Return mLabel
        End Get
        Set(ByVal value As String)
            mLabel = value
        End Set
    End Property


    Public Sub Clear()
        mTa = Nothing
        mSeries.Clear()
        mX = ""
        mGroup = ""
        mLabel = ""
        mBounds = ""
    End Sub
    Public Function SetProprietes() As Boolean

        Dim frm As Selrazo.Utilities.Formes.Proprietes.DataSource
        frm = New Selrazo.Utilities.Formes.Proprietes.DataSource(Me)
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.GetProprieteFrom(frm.mDataSource)
            Return True
        End If
        Return False
    End Function
    Public Sub GetProprieteFrom(ByVal D As MyDataSource)
        mTa = D.mTa
        mX = D.mX
        mGroup = D.mGroup
        mLabel = D.mLabel
        mBounds = D.mBounds

        mSeries = D.mSeries.Clone
    End Sub

    Public Function ToStringSeries() As String
        Dim i As Integer
        Dim ss As String
        ss = ""
        For i = 0 To mSeries.Count - 1
            ss += mSeries.Item(i)
            If i < mSeries.Count - 1 Then
                ss += ","
            End If
        Next
        Return ss
    End Function
    ''' <summary>
    ''' Starts from a cleared state. X, Bounds, Group, Labels and Series are read only when the
    ''' Table node names a .selrazo file that exists. Otherwise every field stays cleared.
    ''' </summary>
    Public Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)
        Me.Clear()
        Dim X As System.Xml.XPath.XPathNodeIterator
        Dim chemin As String
        Dim Val As String

        X = Node.Select("DataSource/Table")
        If X.MoveNext Then
            Val = X.Current.Value
            chemin = Config.Fonctions.RenvoiFichier(Val, ".selrazo", False)
            If IO.File.Exists(chemin) Then
                mTa = New Selrazo.Data.MyTable
                mTa.Fichier = chemin
                X = Node.Select("DataSource/X")
                X.MoveNext()
                mX = X.Current.Value

                X = Node.Select("DataSource/Bounds")
                X.MoveNext()
                mBounds = X.Current.Value

                X = Node.Select("DataSource/Group")
                X.MoveNext()
                mGroup = X.Current.Value

                X = Node.Select("DataSource/Labels")
                X.MoveNext()
                mLabel = X.Current.Value

                X = Node.Select("DataSource/Series/Serie")
                Dim Serie As String
                While X.MoveNext
                    Serie = X.Current.Value
                    mSeries.Add(Serie)
                End While
            End If
        End If

    End Sub

    Public Function GetXML(ByVal niveau As Integer) As String
        Dim i As Integer
        Dim S As New Text.StringBuilder
        Dim Space1 As String
        Dim Space2 As String
        Space1 = ""
        Space2 = ""
        For i = 1 To niveau
            Space1 += vbTab
        Next
        Space2 = Space1 + vbTab
        Config.MyXML.SetBaliseOuvre(S, niveau, "DataSource")
        If mTa IsNot Nothing Then
            Config.MyXML.SetBalise(S, niveau + 1, "Table", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mTa.Fichier))
            Config.MyXML.SetBalise(S, niveau + 1, "X", mX)
            Config.MyXML.SetBalise(S, niveau + 1, "Bounds", Bounds)
            Config.MyXML.SetBalise(S, niveau + 1, "Group", Group)
            Config.MyXML.SetBalise(S, niveau + 1, "Labels", Labels)
            Config.MyXML.SetBaliseOuvre(S, niveau + 1, "Series")
            For i = 0 To mSeries.Count - 1
                Config.MyXML.SetBalise(S, niveau + 2, "Serie", mSeries(i))
            Next
            Config.MyXML.SetBaliseFerme(S, niveau + 1, "Series")
        Else
            S.Append(Space2 & "<Table/>" & vbCrLf)
            S.Append(Space2 & "<X/>" & vbCrLf)
            S.Append(Space2 & "<Bounds/>" & vbCrLf)
            S.Append(Space2 & "<Group/>" & vbCrLf)
            S.Append(Space2 & "<Labels/>" & vbCrLf)
            S.Append(Space2 & "<Series/>" & vbCrLf)
        End If
        Config.MyXML.SetBaliseFerme(S, niveau, "DataSource")
        Return S.ToString
    End Function
    Public Sub WriteBytes(FW As IO.BinaryWriter)
        If mTa IsNot Nothing Then
            WriteStringBytes(FW, Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mTa.Fichier))
        Else
            WriteStringBytes(FW, "")
        End If
        WriteStringBytes(FW, mX)
        WriteStringBytes(FW, mGroup)
        WriteStringBytes(FW, mBounds)
        WriteStringBytes(FW, mLabel)
        FW.Write(CShort(mSeries.Count))
        For i = 0 To mSeries.Count - 1
            WriteStringBytes(FW, CStr(mSeries(i)))
        Next
    End Sub

    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
        Me.Clear()
        Dim nbSerie As Integer
        Dim str As String = ""
        Index = GetStringFromBytes(B, Index, str)

        If str <> "" Then
            Dim chemin As String
            chemin = Config.Fonctions.RenvoiFichier(str, ".selrazo", False)
            If IO.File.Exists(chemin) Then
                mTa = New Selrazo.Data.MyTable
                mTa.Fichier = chemin
            End If
        End If

        Index = GetStringFromBytes(B, Index, mX)
        Index = GetStringFromBytes(B, Index, mGroup)
        Index = GetStringFromBytes(B, Index, mBounds)
        Index = GetStringFromBytes(B, Index, mLabel)
        nbSerie = BitConverter.ToInt16(B, Index)
        Index += 2
        For i = 0 To nbSerie - 1
            Dim S As String
            Index = GetStringFromBytes(B, Index, S)
            mSeries.Add(S)
        Next

        Return Index
    End Function
    Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
        Dim Count As Int16
        Dim i As Integer

        Count = BitConverter.ToInt16(B, Index)
        Index += 2
        Str = ""
        For i = 1 To Count
            Str += BitConverter.ToChar(B, Index)
            Index += 2
        Next
        Return Index
    End Function

    Public Sub WriteStringBytes(ByVal FW As IO.BinaryWriter, ByVal Str As String)
        FW.Write(BitConverter.GetBytes(CShort(Str.Length)))
        For i = 0 To Str.Length - 1
            Dim T As Byte()
            T = BitConverter.GetBytes(CChar(Str.Substring(i, 1)))
            FW.Write(T)
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim D As New MyDataSource

        D.mTa = mTa
        D.mX = mX
        D.mGroup = mGroup
        D.mBounds = mBounds
        D.mLabel = mLabel
        D.mSeries = mSeries

        Return D
    End Function
End Class
