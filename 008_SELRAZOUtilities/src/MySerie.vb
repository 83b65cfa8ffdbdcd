' Holds one named, typed column of values and moves it between in-memory lists, a table column, a
' length-prefixed binary layout and XML. The type in mT decides how each incoming string becomes a
' MyValue, so it must be set before values are added. It also chooses between numeric statistics
' and text handling in the query methods. A missing value is kept as a flag on MyValue and appears
' as the text "," in labels and in the binary layout. WriteBytes and GetFromBytes read and write
' the same layout, and GetXML and SetXML do the same for XML.
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Utilities.Formes.Proprietes
''' <summary>Représente une serie de données</summary>
''' <remarks>Elle contient un nom, un type, un format et une liste de valeurs (dont le type correspond). Les valeurs sont un objet de type MyValue.</remarks>
Public Class MySerie

    Public mNom As String = ""
    Public mLibelle As String = ""
    ''' <summary>
    ''' Starts undefined, so until a type is set every string added is converted with that undefined
    ''' type.
    ''' </summary>
    Public mT As MyVariable.TypeDeVariable = MyVariable.TypeDeVariable.NonDefini
    Public mFormat As String = ""
    ''' <summary>
    ''' Every value-reading method goes through Item, so values put in by the Values setter are seen
    ''' just like those added one by one.
    ''' </summary>
    Public mValues As New MyValueArray

    Public Sub New()

    End Sub

    Public Sub New(ByVal Nom As String, ByVal Type As MyVariable.TypeDeVariable, ByVal Format As String, ByVal Label As String, ByVal ListeValues As String)
        mNom = Nom
        mLibelle = Label
        ' mT is assigned before AddListe runs, because AddListe converts each piece with the
        ' current mT.
        mT = Type
        mFormat = Format
        AddListe(ListeValues)
    End Sub
    Public Sub New(ByVal Nom As String, ByVal Type As MyVariable.TypeDeVariable, ByVal Format As String, ByVal Label As String, ByVal Items As ArrayList)
        mNom = Nom
        mLibelle = Label
        mT = Type
        mFormat = Format
        ' Items(i) is typed Object, so each element goes to the Add overload that matches its
        ' runtime type.
        For i As Integer = 0 To Items.Count - 1
            Add(Items(i))
        Next
    End Sub

    Public Sub New(ByVal Ta As MyTable, ByVal Var As String, ByVal DistinctValues As Boolean)
        ' If the variable is not found, the series keeps its empty name and no values, and the
        ' table is left open.
        Clear()
        Dim Indice As Integer = Ta.VariablesAttributs.IndiceVariable(Var)
        If Indice > -1 Then
            Dim V As MyVariable = Ta.VariablesAttributs.Variable(Var)
            mNom = Var
            mLibelle = V.Label
            mFormat = V.mFormat
            mT = V.mType
            If DistinctValues Then
                ' Only consecutive repeats are dropped, so a column A, A, B, A gives A, B, A; a
                ' sorted column therefore gives truly distinct values.
                Dim LigPrec As String = ""
                ' Table rows are numbered from 1 to N.
                For i As Integer = 1 To Ta.N
                    Dim TabL() As String = Ta.RecupLigneTexte(i)
                    ' The i = 1 test makes the first row always count, even when its text equals
                    ' the empty starting value of LigPrec.
                    If i = 1 Or LigPrec <> TabL(Indice) Then
                        Add(New MyValue(TabL(Indice), mT))
                    End If
                    LigPrec = TabL(Indice)
                Next i
            Else
                For i As Integer = 1 To Ta.N
                    Dim TabL() As String = Ta.RecupLigneTexte(i)
                    Add(New MyValue(TabL(Indice), mT))
                Next i
            End If
            ' The table is closed only after a successful read.
            Ta.CloseTable()
        End If
    End Sub

    Public Property [Nom]() As String
        Get
            Return mNom
        End Get
        Set(Value As String)
            mNom = Value
        End Set
    End Property

    Public Property [Label]() As String
        Get
            Return mLibelle
        End Get
        Set(ByVal Value As String)
            mLibelle = Value
        End Set
    End Property

    Public Property [Format]() As String
        Get
            Return mFormat
        End Get
        Set(ByVal Value As String)
            mFormat = Value
        End Set
    End Property

    Public Property [Type]() As MyVariable.TypeDeVariable
        Get
            Return mT
        End Get
        Set(ByVal Value As MyVariable.TypeDeVariable)
            mT = Value
        End Set
    End Property
    Public Property [Values]() As MyValueArray
        Get
            Return mValues
        End Get
        Set(ByVal Value As MyValueArray)
            mValues = Value
        End Set
    End Property

    Default Public Property Item(ByVal [Index] As Integer) As MyValue
        Get
            ' Only indices at or past Count return Nothing; callers such as IsMissing and GetValue
            ' rely on this to treat an index past the end as missing.
            If Index < mValues.Count Then
                Return CType(mValues.Item(Index), MyValue)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MyValue)
            mValues.Item(Index) = Value
        End Set
    End Property
    Public Sub Add(ByVal Items As ArrayList)
        For i As Integer = 0 To Items.Count - 1
            Add(Items(i))
        Next
    End Sub

    Public Sub Add(ByVal V As MyValue)
        mValues.Add(V)
    End Sub

    Public Sub Add(ByVal V As String)
        Add(New MyValue(V, mT))
    End Sub
    Public Sub Insert(ByVal Index As Integer, ByVal V As MyValue)
        mValues.Insert(Index, V)
    End Sub

    Public Sub AddListe(ByVal V As String)
        ' Splitting on commas means no value can itself contain a comma, and an empty input string
        ' still gives one empty piece, so one value is added.
        Dim Values() As String = V.Split(","c)
        For i As Integer = 0 To Values.Length - 1
            Add(New MyValue(Values(i), mT))
        Next
    End Sub
    ''' <summary>
    ''' Joins the non-missing values with commas, so values 1, missing, 3 give "1,3"; missing
    ''' entries are dropped rather than kept as empty slots.
    ''' </summary>
    Public Function GetListeValues() As String
        Dim l As String = ""
        Dim Premier As Boolean = True
        For i As Integer = 0 To Count() - 1
            Dim M As MyValue = Item(i)
            If Not M.mIsMissing Then
                If Not Premier Then
                    l += ","
                End If
                l += CType(M.Valeur, String)
                Premier = False
            End If
        Next
        Return l
    End Function

    Public Sub Clear()
        mValues.Clear()
    End Sub

    Public Function IsDate() As Boolean
        Return MyVariable.IsTypeDate(mT)
    End Function
    Public Function IsNumeric() As Boolean
        Return MyVariable.IsTypeNumeric(mT)
    End Function
    Public Function IsString() As Boolean
        ' Any type that is neither a date nor numeric counts as text, including an undefined type.
        Return Not (IsDate() Or IsNumeric())
    End Function
    Public Function IsMissing(ByVal i As Integer) As Boolean
        Dim d As MyValue = Item(i)
        ' An index past the end counts as missing, as well as a value flagged missing.
        Return d Is Nothing OrElse d.mIsMissing
    End Function
    Public Function GetValue(ByVal i As Integer) As Double
        Dim V As MyValue = Item(i)
        ' Text series, missing values and indices past the end all give NaN, so callers can test
        ' with Double.IsNaN instead of calling IsMissing first.
        If (IsDate() Or IsNumeric()) AndAlso Not V Is Nothing AndAlso Not V.mIsMissing Then
            Return CDbl(V.Valeur)
        Else
            Return Double.NaN
        End If
    End Function
    Public Function GetLabel(ByVal i As Integer) As String
        Dim Va As MyValue = Item(i)
        If Not Va Is Nothing Then
            If IsDate() Then
                If Va.mIsMissing Then
                    ' Missing dates and numbers are shown as ",", the same text the binary layout
                    ' uses for a missing value.
                    Return ","
                ElseIf mFormat <> "" Then
                    Dim d As Double
                    Dim da As Date
                    ' A date may be stored either as an OLE Automation number or as date text, so
                    ' the number form is tried first and the text form is the fallback.
                    If Double.TryParse(Va.mValeur.ToString, d) Then
                        da = Date.FromOADate(d)
                    Else
                        da = CDate(Va.mValeur)
                    End If
                    ' DATETIME uses .NET date format strings, while the other date types go
                    ' through the Visual Basic Format function.
                    If mT = MyVariable.TypeDeVariable.DATETIME Then
                        Return da.ToString(mFormat)
                    Else
                        Return Strings.Format(da, mFormat)
                    End If
                Else
                    Dim d As Double
                    If Double.TryParse(Va.mValeur.ToString, d) Then
                        ' With no format set, dates are shown day first, as in 25/12/2023.
                        Return Strings.Format(Date.FromOADate(d), "dd/MM/yyyy")
                    End If
                    Return Strings.Format(CDate(Va.mValeur), "dd/MM/yyyy")
                End If
            ElseIf IsNumeric() Then
                If Va.mIsMissing Then
                    Return ","
                ElseIf mFormat <> "" Then
                    Return Strings.Format(Va.mValeur, mFormat)
                Else
                    Return CStr(Va.mValeur)
                End If
            Else
                ' Text values are returned as stored, missing or not.
                Return CStr(Va.mValeur)
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Starts at 1, so an empty series or one with only missing values reports a width of 1; values
    ''' "ab" and "abcd" give 4.
    ''' </summary>
    Public Function GetMaxlength() As Integer
        Dim Tl As Double = 1
        For i As Integer = 0 To Count() - 1
            Dim v As MyValue = Item(i)
            ' Item(i) cannot be Nothing here because i stays below Count.
            If Not v.mIsMissing AndAlso Tl < CStr(v.Valeur).Length Then
                Tl = CStr(v.Valeur).Length
            End If
        Next
        Return CInt(Tl)
    End Function
    ''' <summary>
    ''' For text series the value count is returned instead of a maximum. With no non-missing values
    ''' the result stays at Double.MinValue.
    ''' </summary>
    Public Function GetMaxValue() As Double
        If IsNumeric() Or IsDate() Then
            Dim Tl As Double = [Double].MinValue
            For i As Integer = 0 To Count() - 1
                Dim v As MyValue = Item(i)
                If Not v.mIsMissing AndAlso Tl < v.Valeur Then
                    Tl = CDbl(v.Valeur)
                End If
            Next
            Return Tl
        Else
            Return Count()
        End If
    End Function
    Public Function GetSomme() As Double
        If IsNumeric() Or IsDate() Then
            Dim Tl As Double = 0
            For i As Integer = 0 To Count() - 1
                Dim v As MyValue = Item(i)
                If Not v.mIsMissing Then
                    ' Missing values are skipped, so the sum covers only the values present; text
                    ' series sum to 0.
                    Tl += v.Valeur
                End If
            Next
            Return Tl
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' With no non-missing values the result stays at Double.MaxValue; text series return 0, unlike
    ''' GetMaxValue, which returns the count.
    ''' </summary>
    Public Function GetMinValue() As Double
        If IsNumeric() Or IsDate() Then
            Dim Tl As Double = [Double].MaxValue
            For i As Integer = 0 To Count() - 1
                Dim v As MyValue = Item(i)
                If Not v.mIsMissing AndAlso Tl > v.Valeur Then
                    Tl = CDbl(v.Valeur)
                End If
            Next
            Return Tl
        Else
            Return 0
        End If
    End Function
    Public Function CountMissing() As Integer
        Dim Cp As Integer = 0
        For i As Integer = 0 To Count() - 1
            Dim v As MyValue = Item(i)
            If v.mIsMissing Then
                Cp += 1
            End If
        Next
        Return Cp
    End Function
    Public Function Count() As Integer
        Return mValues.Count
    End Function

    ''' <summary>
    ''' Reads one series starting at Index and returns the position just after it, so several series
    ''' can be read from one buffer in a row. Values are appended to any already held.
    ''' </summary>
    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
        Index = GetStringFromBytes(B, Index, mNom)
        Index = GetStringFromBytes(B, Index, mLibelle)
        ' The type is read before the format and values because it decides how they are decoded
        ' and converted.
        mT = CType(B(Index), MyVariable.TypeDeVariable) : Index += 1
        Index = GetStringFromBytes(B, Index, mFormat)
        ' This text width sets the buffer size for non-numeric types; for numeric types it is read
        ' only to move past it.
        Dim LongString As Short = BitConverter.ToInt16(B, Index) : Index += 2

        Dim V As New MyVariable
        V.Nom = mNom
        V.Label = mLibelle
        V.mType = mT
        V.mFormat = mFormat
        If Not MyVariable.IsTypeNumeric(mT) Then
            V.Longueur = LongString
        End If

        ' The buffer size comes from the shared encoding setting, which has to match the one
        ' WriteBytes used.
        Dim Longueur As Integer = MyVariables.GetBytesCount(V, System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))

        V.B = New Byte(Longueur - 1) {} : V.IsByte = True

        Dim SizeSerie As Integer = BitConverter.ToInt32(B, Index) : Index += 4
        For i As Int64 = 0 To SizeSerie - 1
            ' Each length sits in a 4-byte slot as WriteBytes writes it, but only its first two
            ' bytes are read, so Index moves by 4 while the length comes from an Int16.
            LongString = BitConverter.ToInt16(B, Index) : Index += 4
            Buffer.BlockCopy(B, Index, V.B, 0, LongString) : Index += LongString
            V.Valeur = MyVariables.GetValueFromBytes(V, V.B, System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))

            Dim Va As New MyValue
            ' The text "," marks a missing value, matching what WriteBytes writes for one.
            If CType(V.Valeur, String) = "," Then
                Va.mIsMissing = True
            Else
                ' Numeric values are stored as Double; dates and text keep whatever
                ' GetValueFromBytes returned.
                If IsNumeric() Then
                    Va.mValeur = CDbl(V.Valeur)
                Else
                    Va.mValeur = V.Valeur
                End If
                Va.mIsMissing = False
            End If

            Add(Va)
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Writes the series in the layout GetFromBytes reads: name, label, type byte, format, text
    ''' width (the longest value), value count, then each value's byte length in a 4-byte slot and
    ''' its bytes. A missing value is written as ",", which GetFromBytes reads back as missing.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As BinaryWriter)
        Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
        WriteStringBytes(FW, mNom)
        WriteStringBytes(FW, mLibelle)
        FW.Write(CByte(mT))
        WriteStringBytes(FW, mFormat)
        Dim V As New MyVariable
        V.mType = mT
        Dim LongString As Short = 0
        ' Numeric series write a width of 0; text and date series write the longest value in
        ' characters, with missing values counting by the length of their stored text.
        If Not MyVariable.IsTypeNumeric(mT) Then
            For i As Integer = 0 To Count() - 1
                LongString = CShort(Math.Max(LongString, CStr(Item(i).mValeur).Length))
            Next
        End If
        V.Longueur = LongString
        FW.Write(BitConverter.GetBytes(LongString))
        FW.Write(BitConverter.GetBytes(Count()))
        For i As Integer = 0 To Count() - 1
            Dim Va As MyValue = Item(i)
            Dim Octets() As Byte = MyVariable.GetBytes(If(Va.mIsMissing, ",", CStr(Va.mValeur)), V, mT, Enc)
            FW.Write(BitConverter.GetBytes(Octets.Length))
            FW.Write(Octets)
        Next
    End Sub

    ''' <summary>
    ''' Writes an Int16 character count and then each character as two UTF-16 bytes, so "AB" takes 6
    ''' bytes. A string longer than Short.MaxValue makes the Short conversion throw
    ''' OverflowException.
    ''' </summary>
    Public Sub WriteStringBytes(ByVal FW As BinaryWriter, ByVal Str As String)
        FW.Write(System.BitConverter.GetBytes(CType(Str.Length, Short)))
        For i As Integer = 0 To Str.Length - 1
            Dim O() As Byte = BitConverter.GetBytes(CChar(Str.Substring(i, 1)))
            FW.Write(O)
        Next
    End Sub
    ''' <summary>
    ''' Reads the layout WriteStringBytes writes: a 2-byte count, then 2 bytes per character,
    ''' returning the index just past the string.
    ''' </summary>
    Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
        Dim LongString As Short = BitConverter.ToInt16(B, Index) : Index += 2
        Str = ""
        For i As Integer = 1 To LongString
            Str = Str & BitConverter.ToChar(B, Index)
            Index += 2
        Next
        Return Index
    End Function

    Public Function GetVariable() As MyVariable
        Dim V As New MyVariable
        V.Nom = mNom
        V.Label = mLibelle
        V.mType = mT
        V.mFormat = mFormat
        ' Numeric variables get no length; others get GetMaxlength, which is at least 1.
        If Not MyVariable.IsTypeNumeric(mT) Then
            V.Longueur = GetMaxlength()
        End If
        Return V
    End Function
    ''' <summary>
    ''' Does nothing unless the element has a non-empty Nom attribute. Values are appended to any
    ''' already held.
    ''' </summary>
    Public Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)
        Dim SerieName As String = Node.GetAttribute("Nom", "")
        Dim SerieFormat As String = Node.GetAttribute("Format", "")
        Dim SerieType As String = Node.GetAttribute("Type", "")
        Dim SerieLabel As String = Node.GetAttribute("Label", "")
        If SerieName <> "" Then
            Nom = SerieName
            mFormat = SerieFormat
            mLibelle = SerieLabel
            ' The type name is matched without regard to case; an empty or unknown name makes
            ' Enum.Parse throw ArgumentException.
            Type = CInt([Enum].Parse(GetType(MyVariable.TypeDeVariable), SerieType, True))

            Dim NodeValues As System.Xml.XPath.XPathNodeIterator = Node.Select("Value")
            While NodeValues.MoveNext
                Dim Missing As String = NodeValues.Current.GetAttribute("Missing", "")
                ' Any non-empty Missing attribute adds a default MyValue instead of converting the
                ' element's text.
                If Missing <> "" Then
                    Add(New MyValue)
                Else
                    Add(New MyValue(NodeValues.Current.Value, Type))
                End If
            End While
        End If
    End Sub
    ''' <summary>renvoie la balise XML de la variable niveau est un entier > 0, Balise est le nom de la balise parente</summary>
    Public Function GetXML(ByVal niveau As Integer, ByVal Balise As String) As String
        Dim Str As New StringBuilder
        Dim Tb As String = ""
        Dim s As String = ""
        ' Each level adds one tab, and the Value children sit one tab deeper than their parent
        ' tag.
        For i As Integer = 1 To niveau
            Tb = Tb & vbTab
        Next
        s = Tb & vbTab
        If Count() > 0 And Nom <> "" Then
            Str.Append(Tb & ("<" & Balise & " Nom=""" & System.Security.SecurityElement.Escape(Nom) & """ Format=""" & System.Security.SecurityElement.Escape(mFormat) & """ Type=""") + mT.ToString + """ Label=""" & System.Security.SecurityElement.Escape(Label) & """>" & vbNewLine)
            For i As Integer = 0 To Count() - 1
                Dim M As MyValue = Item(i)
                If M.mIsMissing Then
                    ' Missing values are written as Missing="True", which SetXML recognises by the
                    ' attribute being non-empty.
                    Str.Append(s & "<Value Missing=""" + M.mIsMissing.ToString + """ />" + vbNewLine)
                Else
                    Config.MyXML.SetBalise(Str, niveau + 1, "Value", M.mValeur.ToString)
                End If
            Next
            Config.MyXML.SetBaliseFerme(Str, niveau, Balise)
        ElseIf Nom <> "" Then
            Str.Append(Tb & ("<" & Balise & " Nom=""" & System.Security.SecurityElement.Escape(Nom) & """ Format=""" & System.Security.SecurityElement.Escape(mFormat) & """ Type=""") + mT.ToString + """ Label=""" & System.Security.SecurityElement.Escape(Label) & """ />" & vbNewLine)
        Else
            Str.Append(Tb & "<" & Balise & " />" & vbNewLine)
        End If
        Return Str.ToString
    End Function


    ''' <summary>
    ''' Copies only the name, label, type and format, and gives an empty series with the same
    ''' layout.
    ''' </summary>
    Function CloneStructure() As MySerie
        Dim s As New MySerie
        s.mNom = mNom
        s.mLibelle = mLibelle
        s.mT = mT
        s.mFormat = mFormat

        Return s
    End Function


    Public Function Clone() As Object
        Dim c As New MySerie
        c.mNom = mNom
        c.mLibelle = mLibelle
        c.mT = mT
        c.mFormat = mFormat
        ' Values are copied through MyValueArray.Clone, so adding to or removing from the copy's
        ' list leaves this series' list unchanged.
        c.mValues = CType(mValues.Clone, MyValueArray)

        Return c
    End Function
End Class
