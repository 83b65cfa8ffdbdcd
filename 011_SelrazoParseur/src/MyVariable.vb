' MyVariable holds one typed variable: its name, type, length, position, format, label and current
' value, kept as a string in which "," marks a missing numeric value. It checks that value against
' the type and writes it as binary: a flag byte (0 present, 1 missing) followed by a fixed-width
' value, a single byte for Boolean, or space-padded text. Every Write* method first calls
' GetTypeValeur, which normalises Valeur in place and turns rejected values into the "," marker,
' so the write then emits the missing flag. It can also describe itself as column-definition text,
' copy itself through XML with SetXML and GetXML, and serialise itself through
' Serialisation.MySerialiseur.
Imports System.IO

<Serializable()> _
Public Class MyVariable
    Implements ICloneable

    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' C is the text type and is written as fixed-length padded text. NonDefini is the default and
    ''' WriteValue writes nothing for it. All other members are numeric, and GetBytes, WriteValue
    ''' and GetTypeValeur each handle them case by case.
    ''' </summary>
    Public Enum TypeDeVariable
        Numeric
        C
        NonDefini
        [Byte]
        Int16
        Int32
        Int64
        [Single]
        [Double]
        [Boolean]
        Datetime
        SmallDatetime
        Time
        [SByte]
        UInt16
        UInt32
        UInt64
        [Decimal] 'Décimal 16 octets
    End Enum

    'EVENEMENT
    Public Event InfoLog(ByVal Info As String)
    'PROPRIETES
    Public Nom As String
    ''' <summary>
    ''' Until SetParams, SetXML or the deserialising constructor sets it, a new variable is
    ''' NonDefini, for which WriteValue writes nothing and GetTypeValeur returns "".
    ''' </summary>
    Public mType As TypeDeVariable = TypeDeVariable.NonDefini
    Public mFormat As String = ""
    Public Label As String = ""
    Public Position As Integer = 0
    ''' <summary>
    ''' For text this is a count of characters: WriteString and GetByteString pad the text to
    ''' NbOctet * Longueur bytes.
    ''' </summary>
    Public Longueur As Integer = 1
    ''' <summary>
    ''' This is always a string, even for numeric types. The "," marker stands for a missing value,
    ''' and GetTypeValeur and the Write* methods overwrite it with the validated form.
    ''' </summary>
    Public Valeur As String
    Public IsDrop As Boolean = False
    Public IsKeep As Boolean = True
    Public IsRetain As Boolean = False
    Public IsSupplementaire As Boolean = False
    ''' <summary>
    ''' When set, GetValue replaces Valeur with the value decoded from B. Clear resets it, and Clone
    ''' does not copy it or B.
    ''' </summary>
    Public IsByte As Boolean = False
    Public B As Byte()
    'METHODES SHARED
    Public Shared Function ToDecimal(ByVal bytes As Byte(), ByVal Pos As Integer) As Decimal
        ' This reads four Int32 values at Pos, Pos+4, Pos+8 and Pos+12, in the lo, mid, hi, flags
        ' order that Decimal(Int32()) expects, so it needs at least 16 bytes from Pos. It reverses
        ' GetBytesFromDecimal.
        Dim a(3) As Integer
        a(0) = BitConverter.ToInt32(bytes, Pos + 0)
        a(1) = BitConverter.ToInt32(bytes, Pos + 4)
        a(2) = BitConverter.ToInt32(bytes, Pos + 8)
        a(3) = BitConverter.ToInt32(bytes, Pos + 12)
        Dim d As New Decimal(a)
        Return d
    End Function
    ''' <summary>
    ''' This decodes a decimal stored in the first 16 bytes of the array.
    ''' </summary>
    Public Shared Function ToDecimal(ByVal bytes() As Byte) As Decimal
        Return ToDecimal(bytes, 0)
    End Function
    ''' <summary>
    ''' This lays out the four Int32 parts from Decimal.GetBits (lo, mid, hi, flags) one after
    ''' another, each in BitConverter byte order, giving 16 bytes that ToDecimal turns back into the
    ''' same decimal.
    ''' </summary>
    Public Shared Function GetBytesFromDecimal(ByVal d As Decimal) As Byte()
        Dim dbits As Integer() = Decimal.GetBits(d)
        Dim dbytes(15) As Byte

        Dim lo As Integer = dbits(0)
        Dim med As Integer = dbits(1)
        Dim hi As Integer = dbits(2)
        Dim flags As Integer = dbits(3)

        Dim lob As Byte() = BitConverter.GetBytes(dbits(0))
        Dim medb As Byte() = BitConverter.GetBytes(dbits(1))
        Dim hib As Byte() = BitConverter.GetBytes(dbits(2))
        Dim flagb As Byte() = BitConverter.GetBytes(dbits(3))

        dbytes(0) = lob(0)
        dbytes(1) = lob(1)
        dbytes(2) = lob(2)
        dbytes(3) = lob(3)
        dbytes(4) = medb(0)
        dbytes(5) = medb(1)
        dbytes(6) = medb(2)
        dbytes(7) = medb(3)
        dbytes(8) = hib(0)
        dbytes(9) = hib(1)
        dbytes(10) = hib(2)
        dbytes(11) = hib(3)
        dbytes(12) = flagb(0)
        dbytes(13) = flagb(1)
        dbytes(14) = flagb(2)
        dbytes(15) = flagb(3)

        Return dbytes

    End Function
    ''' <summary>
    ''' This joins the name, type, length (only for C and NonDefini), format (only for numeric
    ''' types) and value with ", ". For example AGE, Numeric, format "0.00" and value "12" gives
    ''' "AGE, Numeric, 0.00, 12".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim st As New List(Of String)
        If Not String.IsNullOrEmpty(Nom) Then
            st.Add(Nom)
        End If
        st.Add(mType.ToString)
        If Not IsTypeNumeric(mType) Then st.Add(Longueur.ToString)
        If Not String.IsNullOrEmpty(mFormat) And IsTypeNumeric(mType) Then
            st.Add(mFormat)
        End If
        If Not String.IsNullOrEmpty(Valeur) Then
            st.Add(Valeur)
        End If
        Return Join(st.ToArray, ", ")
    End Function
    ''' <summary>
    ''' A retained variable keeps its value across records. Otherwise numeric types are reset to the
    ''' "," missing marker, Boolean to "0" and text to "", and a value read as bytes is dropped.
    ''' </summary>
    Public Sub Clear()
        If IsRetain Then Exit Sub
        ' With IsByte cleared, GetValue returns the reset Valeur instead of decoding the bytes
        ' from the previous record.
        IsByte = False
        If mType = TypeDeVariable.C Then
            Valeur = ""
        ElseIf mType = TypeDeVariable.Boolean Then
            Valeur = "0"
        Else
            Valeur = ","
        End If
    End Sub
    ''' <summary>
    ''' Only the definition is compared: name, type, format, label, length and position. Valeur and
    ''' the Is* flags are ignored. This is an Overloads method, so Object.Equals and GetHashCode are
    ''' unchanged.
    ''' </summary>
    Public Overloads Function Equals(ByVal V As MyVariable) As Boolean
        If V.Nom <> Nom Then Return False
        If V.mType <> mType Then Return False
        If V.mFormat <> mFormat Then Return False
        If V.Label <> Label Then Return False
        If V.Longueur <> Longueur Then Return False
        If V.Position <> Position Then Return False
        Return True
    End Function
    ''' <summary>
    ''' For a byte-backed variable this replaces Valeur with what MyVariables.GetValueFromBytes
    ''' returns for B in the given encoding, so later reads of Valeur see the decoded text.
    ''' </summary>
    Public Function GetValue(ByVal Text As System.Text.Encoding) As String
        If IsByte Then
            Valeur = MyVariables.GetValueFromBytes(Me, B, Text)
        End If
        Return Valeur
    End Function
    ''' <summary>
    ''' This returns 0 for text variables and for any value CDbl rejects. CDbl follows the current
    ''' culture, so whether "3.5" parses depends on the decimal separator.
    ''' </summary>
    Public Function GetDouble() As Double
        If Not mType = TypeDeVariable.C Then
            Try
                Return CDbl(Valeur)
            Catch ex As Exception
                Return 0
            End Try
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The VB Format function is applied only to numeric types that have a format. For example
    ''' "1234" with "0.00" gives 1234 with two decimals in the current culture. Any value CDbl
    ''' cannot read is returned unchanged.
    ''' </summary>
    Public Function GetFormattedValue() As String
        If IsTypeNumeric(mType) Then
            If mFormat <> "" Then
                Dim d As Double
                Try
                    d = CDbl(Valeur)
                    Return Format(d, mFormat)
                Catch ex As Exception
                    Return Valeur
                End Try
            Else
                Return Valeur
            End If
        Else
            Return Valeur
        End If
    End Function
    ''' <summary>
    ''' The name is uppercased first. Nom is assigned only when IsValidNomVariable accepts the
    ''' result; otherwise the previous name stays.
    ''' </summary>
    Public Sub SetName(ByVal Name As String)
        Dim P As String
        Name = Name.ToUpper
        If Name.Length > 3 Then
            P = Name.Substring(0, 1)
            ' A name of more than three characters that starts with a quote loses its first and
            ' last characters, so "'ab1'" becomes "AB1". Shorter names are never unquoted, so
            ' "'A'" fails validation.
            If P = "'" Then Name = Name.Substring(1, Name.Length - 2)
            If IsValidNomVariable(Name) Then Nom = Name
        Else
            If Name.Length > 0 Then
                If IsValidNomVariable(Name) Then Nom = Name
            End If
        End If
    End Sub
    ''' <summary>
    ''' Numeric, Double and the three date types all map to Double. C and NonDefini give Nothing.
    ''' </summary>
    Public Shared Function GetTypeFramework(ByVal T As TypeDeVariable) As Type
        Select Case T
            Case TypeDeVariable.Decimal
                Return GetType(Decimal)
            Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time, TypeDeVariable.Numeric, TypeDeVariable.Double
                Return GetType([Double])
            Case TypeDeVariable.Single
                Return GetType([Single])
            Case TypeDeVariable.[Boolean]
                Return GetType([Boolean])
            Case TypeDeVariable.Int16
                Return GetType(Int16)
            Case TypeDeVariable.UInt16
                Return GetType(UInt16)
            Case TypeDeVariable.Int32
                Return GetType(Int32)
            Case TypeDeVariable.UInt32
                Return GetType(UInt32)
            Case TypeDeVariable.Int64
                Return GetType(Int64)
            Case TypeDeVariable.UInt64
                Return GetType(UInt64)
            Case TypeDeVariable.Byte
                Return GetType([Byte])
            Case TypeDeVariable.SByte
                Return GetType(SByte)
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' This gives the width of the value part that GetBytes and WriteValue use for the type, not
    ''' counting the flag byte. It is 4 for UInt16 because that type is stored as Int32, 8 for
    ''' UInt32 (stored as Int64), and 2 for SByte (stored as Int16). C and NonDefini give 0.
    ''' </summary>
    Public Shared Function GetTypeLongueur(ByVal T As TypeDeVariable) As Integer
        Select Case T
            Case TypeDeVariable.Decimal
                Return 16
            Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time, TypeDeVariable.Numeric, TypeDeVariable.Double
                Return 8
            Case TypeDeVariable.Single
                Return 4
            Case TypeDeVariable.Boolean
                Return 1
            Case TypeDeVariable.Int16
                Return 2
            Case TypeDeVariable.UInt16
                Return 4
            Case TypeDeVariable.Int32
                Return 4
            Case TypeDeVariable.UInt32
                Return 8
            Case TypeDeVariable.Int64
                Return 8
            Case TypeDeVariable.UInt64
                Return 8
            Case TypeDeVariable.Byte
                Return 1
            Case TypeDeVariable.SByte
                Return 2
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' The name is uppercased, then checked one character at a time using its Asc code. An empty
    ''' name passes because the loop never runs.
    ''' </summary>
    Public Shared Function IsValidNomVariable(ByVal Name As String) As Boolean
        Dim Texte As System.Text.Encoding = System.Text.Encoding.GetEncoding(Selrazo.Config.CONFIG.GENERAL.EncodageSELRAZO)

        Dim T As Integer
        Dim C As String
        Name = Name.ToUpper

        For T = 0 To Name.Length - 1
            C = Name.Substring(T, 1)
            Dim CharNum As Integer = Asc(C)
            ' The first character must be A-Z or "_". Later characters may also be 0-9. For
            ' example "_A1" passes, while "1A" and "A-B" fail, as does any accented letter, since
            ' its code is outside these ranges.
            If (CharNum < 65 Or CharNum > 90) And CharNum <> 95 Then
                If T = 0 Then
                    Return False
                Else
                    If CharNum < 48 Or CharNum > 57 Then Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Every type except C and NonDefini counts as numeric, including Boolean and the date types.
    ''' This decides what ToString shows and whether GetFormattedValue applies mFormat.
    ''' </summary>
    Public Shared Function IsTypeNumeric(ByVal T As TypeDeVariable) As Boolean
        Select Case T
            Case TypeDeVariable.C, TypeDeVariable.NonDefini
                Return False
            Case TypeDeVariable.Datetime, TypeDeVariable.SmallDatetime, TypeDeVariable.Time
                Return True
            Case Else
                Return True
        End Select
    End Function
    Public Shared Function IsTypeDate(ByVal T As TypeDeVariable) As Boolean
        Select Case T
            Case TypeDeVariable.Datetime, TypeDeVariable.SmallDatetime, TypeDeVariable.Time
                Return True
            Case Else
                Return False
        End Select
    End Function
    'CONSTRUCTEURS
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The definition is read from the child elements of Node; see SetXML.
    ''' </summary>
    Public Sub New(ByVal Node As System.Xml.XPath.XPathNavigator)
        Me.New()
        SetXML(Node)
    End Sub
    ''' <summary>
    ''' Enum.Parse ignores case here. Any unparseable name falls back to Numeric, whereas SetXML
    ''' falls back to C.
    ''' </summary>
    Public Shared Function GetTypeVariable(ByVal T As String) As TypeDeVariable
        Try
            Return CType([Enum].Parse(GetType(TypeDeVariable), T, True), TypeDeVariable)
        Catch ex As Exception
            Return TypeDeVariable.Numeric
        End Try
    End Function
    ''' <summary>
    ''' Text of three or more characters that starts with a quote loses its first and last
    ''' characters, and any quote left inside becomes "`". For example "'l'a'" becomes "l`a".
    ''' Anything of two characters or fewer sets Label to Nothing.
    ''' </summary>
    Public Sub SetLabel(ByVal Lab As String)
        If Lab.Length > 2 Then
            If Lab.Substring(0, 1) = "'" Then Lab = Lab.Substring(1, Lab.Length - 2)
            Me.Label = Lab.Replace("'", "`")
        Else
            Me.Label = Nothing
        End If

    End Sub
    ''' <summary>
    ''' This unquotes the same way as SetLabel but keeps inner quotes. Text of two characters or
    ''' fewer sets mFormat to Nothing, which ToDatabaseExportString treats like "".
    ''' </summary>
    Public Sub SetFormat(ByVal Form As String)
        If Form.Length > 2 Then
            If Form.Substring(0, 1) = "'" Then Form = Form.Substring(1, Form.Length - 2)
            Me.mFormat = Form
        Else
            Me.mFormat = Nothing
        End If
    End Sub
    ''' <summary>
    ''' An invalid name throws InvalidCastException before any field changes. An unknown type name
    ''' makes Enum.Parse throw after Nom has already been assigned.
    ''' </summary>
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String)
        If IsValidNomVariable(Nom) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")
        ' "N" is a short form for Numeric. Every other type must be spelled as an enum member, in
        ' any case.
        If Typ = "N" Then Typ = "Numeric"
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ, True), TypeDeVariable)
    End Sub
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal F As String)
        If IsValidNomVariable(Nom) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")
        If Typ = "N" Then Typ = "Numeric"
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ, True), TypeDeVariable)
        Me.mFormat = F
    End Sub
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal F As String, ByVal Label As String)
        If IsValidNomVariable(Nom) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")
        If Typ = "N" Then Typ = "Numeric"
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ, True), TypeDeVariable)
        Me.mFormat = F
        Me.Label = Label
    End Sub
    ''' <summary>
    ''' This overload is chosen by its Integer last argument: the third string is the label. In the
    ''' three-string overload with four arguments the third string is the format instead.
    ''' </summary>
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal Label As String, ByVal Longueur As Integer)
        If IsValidNomVariable(Nom) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")
        If Typ = "N" Then Typ = "Numeric"
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ, True), TypeDeVariable)
        Me.Longueur = Longueur
        Me.Label = Label
    End Sub
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal Longueur As Integer)
        If IsValidNomVariable(Nom) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")
        If Typ = "N" Then Typ = "Numeric"
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ, True), TypeDeVariable)
        Me.Longueur = Longueur
    End Sub
    ''' <summary>
    ''' The array holds, in order, name, type, length, position, format and label. Trailing items
    ''' may be missing and then leave their fields unchanged. Unlike the other overloads, "N" is not
    ''' accepted as a type here. CInt throws on a non-numeric length or position.
    ''' </summary>
    Public Sub SetParams(ByVal ChaineBrute As String())

        If IsValidNomVariable(ChaineBrute(0)) = False Then Throw New InvalidCastException("ERREUR:" + Chr(9) + "Nom de variable invalide")

        Nom = ChaineBrute(0)
        If ChaineBrute.Length > 1 Then mType = CType([Enum].Parse(GetType(TypeDeVariable), ChaineBrute(1), True), TypeDeVariable)
        If ChaineBrute.Length > 2 Then Longueur = CInt(ChaineBrute(2))
        If ChaineBrute.Length > 3 Then Position = CInt(ChaineBrute(3))
        If ChaineBrute.Length > 4 Then
            If ChaineBrute(4).Length > 2 Then
                If ChaineBrute(4).Substring(0, 1) = "'" Then ChaineBrute(4) = ChaineBrute(4).Substring(1, ChaineBrute(4).Length - 2)
                mFormat = ChaineBrute(4)
            Else
                mFormat = ""
            End If
        End If
        If ChaineBrute.Length > 5 Then
            If ChaineBrute(5).Length > 2 Then
                If ChaineBrute(5).Substring(0, 1) = "'" Then ChaineBrute(5) = ChaineBrute(5).Substring(1, ChaineBrute(5).Length - 2)
                Label = ChaineBrute(5)
            Else
                Label = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' This builds text such as "AGE Int32 Format '0' Label 'Age'", where text variables show as
    ''' Varchar(Longueur).
    ''' </summary>
    Public Function ToDatabaseExportString() As String
        Dim S As String = Nom + " "
        Select Case mType
            Case TypeDeVariable.C
                S += "Varchar(" + Longueur.ToString + ")"
            Case Else
                S += mType.ToString
        End Select
        ' VB compares Nothing as equal to "", so a format or label set to Nothing by SetFormat or
        ' SetLabel is left out.
        If mFormat <> "" Then S += " Format '" + mFormat + "'"
        If Label <> "" Then S += " Label '" + Label + "'"
        Return S
    End Function
    ''' <summary>
    ''' This gives for example "NOM (Varchar (10))" or "AGE (Double)".
    ''' </summary>
    Public Function ToDatabaseString() As String
        Return Nom + " " + ToTypeDatabaseString()
    End Function

    'ECRITURE
    Public Function ToTypeDatabaseString() As String
        ' Text becomes "(Varchar (n))"; every other type gives its enum name in parentheses.
        Select Case mType
            Case TypeDeVariable.C
                Return "(Varchar (" + Longueur.ToString + "))"
            Case Else
                Return "(" + mType.ToString + ")"
        End Select
    End Function


    ''' <summary>
    ''' The value is encoded without calling GetTypeValeur. Types are stored in wider forms: UInt64
    ''' as Double, SByte as Int16, UInt16 as Int32 and UInt32 as Int64. NonDefini returns Nothing.
    ''' </summary>
    Public Shared Function GetBytes(ByVal Value As String, ByVal Var As MyVariable, ByVal T As TypeDeVariable, ByVal EncodeOUT As System.Text.Encoding) As Byte()
        Select Case T
            Case TypeDeVariable.C
                Return MyVariable.GetByteString(Value, Var, EncodeOUT)
            Case TypeDeVariable.Numeric, TypeDeVariable.Double, TypeDeVariable.UInt64
                Return MyVariable.GetByteDouble(Value)
            Case TypeDeVariable.Decimal
                Return MyVariable.GetByteDecimal(Value)
            Case TypeDeVariable.[Boolean]
                Return MyVariable.GetByteBool(Value)
            Case TypeDeVariable.Int16, TypeDeVariable.SByte
                Return MyVariable.GetByteInt16(Value)
            Case TypeDeVariable.Int32, TypeDeVariable.UInt16
                Return MyVariable.GetByteInt32(Value)
            Case TypeDeVariable.Int64, TypeDeVariable.UInt32
                Return MyVariable.GetByteInt64(Value)
            Case TypeDeVariable.Single
                Return MyVariable.GetByteSingle(Value)
            Case TypeDeVariable.[Byte]
                Return MyVariable.GetByteTinyInt(Value)
            Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time
                Return MyVariable.GetByteDate(Value)
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' The result is a length prefix followed by the text padded with spaces to NbOctet * Longueur
    ''' bytes. For example, with Longueur 5, "AB" and one byte per character, the result is 05 "A"
    ''' "B" and three spaces: 6 bytes.
    ''' </summary>
    Public Shared Function GetByteString(ByVal Value As String, ByVal Var As MyVariable, ByVal EncodeOUT As System.Text.Encoding) As Byte()
        Dim NbOctet As Short = Selrazo.Config.MyEncoding.GetNbOctetEncoding(EncodeOUT)
        If Value = Nothing Then Value = ""

        ' The text is cut by characters, but the padding is counted in encoded bytes, so
        ' multi-byte characters take up some of the space padding would fill.
        If Value.Length > Var.Longueur Then
            Value = Value.Substring(0, Var.Longueur)
            Value += Space(NbOctet * Var.Longueur - EncodeOUT.GetByteCount(Value))
        Else
            Value += Space(NbOctet * Var.Longueur - EncodeOUT.GetByteCount(Value))
        End If

        Dim LenBytes As Byte()
        ' A length of 127 or less is written as one byte; a longer one as a two-byte Int16 in
        ' BitConverter order.
        If Var.Longueur <= 127 Then
            ReDim LenBytes(0)
            LenBytes(0) = CByte(Var.Longueur)
        Else
            LenBytes = BitConverter.GetBytes(CShort(Var.Longueur))
        End If

        Dim ByteString() As Byte = EncodeOUT.GetBytes(Value)
        Dim ByteReturn(LenBytes.Length + ByteString.Length - 1) As Byte
        For i As Integer = 0 To LenBytes.Length - 1
            ByteReturn(i) = LenBytes(i)
        Next
        Buffer.BlockCopy(ByteString, 0, ByteReturn, LenBytes.Length, ByteString.Length)

        Return ByteReturn
    End Function
    ''' <summary>
    ''' ZeroByte(8) holds 9 bytes: a flag followed by 8 bytes of the Double. "2" gives 00 and then
    ''' 2.0. Text that IsNumeric rejects gives 01 and eight zero bytes.
    ''' </summary>
    Public Shared Function GetByteDouble(ByVal Value As String) As Byte()
        Dim ZeroByte(8) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = BitConverter.GetBytes(CDbl(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    ''' <summary>
    ''' Date types are stored exactly like Double values, so the value must already be numeric.
    ''' </summary>
    Public Shared Function GetByteDate(ByVal Value As String) As Byte()
        Return GetByteDouble(Value)
    End Function
    ''' <summary>
    ''' This returns 17 bytes: the flag, then the 16 bytes of GetBytesFromDecimal.
    ''' </summary>
    Public Shared Function GetByteDecimal(ByVal Value As String) As Byte()
        Dim ZeroByte(16) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = MyVariable.GetBytesFromDecimal(CDec(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    ''' <summary>
    ''' A Boolean has no flag byte: one byte holds 1 for "1" or "-1" (VB True) and 0 for non-numeric
    ''' text. Other numbers go through CByte, which throws outside 0-255.
    ''' </summary>
    Public Shared Function GetByteBool(ByVal Value As String) As Byte()
        Dim ZeroByte(0) As Byte
        If IsNumeric(Value) Then
            If Value = "-1" Then Value = "1"
            Dim B As Byte = CByte(Value)
            ZeroByte(0) = B
        Else
            ZeroByte(0) = 0
        End If
        Return ZeroByte
    End Function
    ''' <summary>
    ''' This returns 3 bytes: the flag and then the Int16. CShort throws OverflowException outside
    ''' -32768 to 32767. GetByteSingle (5 bytes), GetByteInt32 (5) and GetByteInt64 (9) follow the
    ''' same pattern.
    ''' </summary>
    Public Shared Function GetByteInt16(ByVal Value As String) As Byte()
        Dim ZeroByte(2) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = BitConverter.GetBytes(CShort(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    Public Shared Function GetByteSingle(ByVal Value As String) As Byte()
        Dim ZeroByte(4) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = BitConverter.GetBytes(CSng(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    Public Shared Function GetByteInt32(ByVal Value As String) As Byte()
        Dim ZeroByte(4) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = BitConverter.GetBytes(CInt(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    Public Shared Function GetByteInt64(ByVal Value As String) As Byte()
        Dim ZeroByte(8) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte() = BitConverter.GetBytes(CLng(Value))
            For i As Integer = 0 To b.Length - 1
                ZeroByte(i + 1) = b(i)
            Next
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function
    ''' <summary>
    ''' This returns 2 bytes: the flag, then the value as a byte.
    ''' </summary>
    Public Shared Function GetByteTinyInt(ByVal Value As String) As Byte()
        Dim ZeroByte(1) As Byte
        If IsNumeric(Value) Then
            ZeroByte(0) = 0
            Dim b As Byte = CByte(Value)
            ZeroByte(1) = b
        Else
            ZeroByte(0) = 1
        End If
        Return ZeroByte
    End Function

    ''' <summary>
    ''' This writes the same layout as GetBytes, but validates through GetTypeValeur first. Any
    ''' exception from conversion or the writer is thrown again as MyTypeVariableException for this
    ''' variable. NonDefini writes nothing.
    ''' </summary>
    Public Sub WriteValue(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Try
            Select Case Me.mType
                Case TypeDeVariable.C
                    WriteString(FWrite, EncodeOUT)
                Case TypeDeVariable.Numeric, TypeDeVariable.Double, TypeDeVariable.UInt64
                    WriteDouble(FWrite, EncodeOUT)
                Case TypeDeVariable.Decimal
                    WriteDecimal(FWrite, EncodeOUT)
                Case TypeDeVariable.[Boolean]
                    WriteBool(FWrite, EncodeOUT)
                Case TypeDeVariable.Int16, TypeDeVariable.SByte
                    WriteInt16(FWrite, EncodeOUT)
                Case TypeDeVariable.Int32, TypeDeVariable.UInt16
                    WriteInt32(FWrite, EncodeOUT)
                Case TypeDeVariable.Int64, TypeDeVariable.UInt32
                    WriteInt64(FWrite, EncodeOUT)
                Case TypeDeVariable.Single
                    WriteSingle(FWrite, EncodeOUT)
                Case TypeDeVariable.[Byte]
                    WriteTinyInt(FWrite, EncodeOUT)
                Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time
                    WriteDate(FWrite, EncodeOUT)
                Case Else
            End Select
        Catch ex As Exception
            Throw New MyTypeVariableException(Me)
        End Try
    End Sub
    ''' <summary>
    ''' GetTypeValeur returns Valeur unchanged for text. The padding rule is the same one
    ''' GetByteString uses.
    ''' </summary>
    Private Sub WriteString(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If Valeur = Nothing Then Valeur = ""
        Dim NbOctet As Short = Selrazo.Config.MyEncoding.GetNbOctetEncoding(EncodeOUT)

        If Valeur.Length > Longueur Then
            Valeur = Valeur.Substring(0, Longueur)
            Valeur += Space(NbOctet * Longueur - EncodeOUT.GetByteCount(Valeur))
            ' BinaryWriter.Write(String) adds its own 7-bit encoded byte-length prefix and uses
            ' the writer's encoding. The padding computed with EncodeOUT only gives Longueur *
            ' NbOctet bytes when the writer uses that encoding.
            FWrite.Write(Valeur)
        Else
            Valeur += Space(NbOctet * Longueur - EncodeOUT.GetByteCount(Valeur))
            FWrite.Write(Valeur)
        End If

    End Sub
    ''' <summary>
    ''' GetTypeValeur turns invalid or out-of-range values into ",", which IsNumeric rejects, so
    ''' those values are written as flag 1 and eight zero bytes.
    ''' </summary>
    Private Sub WriteDouble(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CDbl(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(7) As Byte
            FWrite.Write(b)
        End If
    End Sub
    Private Sub WriteDate(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CDbl(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(7) As Byte
            FWrite.Write(b)
        End If
    End Sub
    ''' <summary>
    ''' A present value is written as flag 0 and the 16-byte layout from GetBytesFromDecimal. A
    ''' missing one is written as flag 1 and 16 zeros.
    ''' </summary>
    Private Sub WriteDecimal(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(GetBytesFromDecimal(CDec(Valeur)))
        Else
            FWrite.Write(CByte(1))
            Dim b(15) As Byte
            FWrite.Write(b)
        End If
    End Sub
    ''' <summary>
    ''' GetTypeValeur only ever returns "0" or "1" for Boolean, so this writes a single byte of 0 or
    ''' 1 with no flag.
    ''' </summary>
    Private Sub WriteBool(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then FWrite.Write(CByte(Valeur)) Else FWrite.Write(CByte(0))
    End Sub
    Private Sub WriteInt16(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CShort(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(1) As Byte
            FWrite.Write(b)
        End If
    End Sub
    Private Sub WriteInt32(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CInt(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(3) As Byte
            FWrite.Write(b)
        End If
    End Sub
    Private Sub WriteInt64(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CLng(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(7) As Byte
            FWrite.Write(b)
        End If
    End Sub
    Private Sub WriteSingle(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CSng(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(3) As Byte
            FWrite.Write(b)
        End If
    End Sub
    Private Sub WriteTinyInt(ByVal FWrite As BinaryWriter, ByVal EncodeOUT As System.Text.Encoding)
        Valeur = GetTypeValeur()
        If IsNumeric(Valeur) Then
            FWrite.Write(CByte(0))
            FWrite.Write(CByte(Valeur))
        Else
            FWrite.Write(CByte(1))
            Dim b(0) As Byte
            FWrite.Write(b)
        End If
    End Sub

    'Verifie si la valeur est compatible avec le type de la variable
    Public Function GetTypeValeur() As String
        ' Calling this rewrites Valeur: "." becomes the culture's separator, and Boolean "-1"
        ' becomes "1". It returns either a value the type's writer can convert, or "," for missing
        ' or rejected values ("0" for Boolean). Warnings are raised through InfoLog.
        Select Case Me.mType
            Case TypeDeVariable.C
                Return Valeur
            Case Else
                ' A value of Nothing is treated as missing and returned as "," without logging.
                ' VB's "=" also treats "" as Nothing here.
                If Valeur = Nothing Then
                    Return ","
                Else
                    ' Converts a decimal point to the current culture's decimal separator before
                    ' the culture-aware IsNumeric and CDbl checks below, so "3.5" is tested as "3,5"
                    ' under a comma culture. This also rewrites Valeur
                    ' itself, and every Write* method calls this function first.
                    Valeur = Valeur.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    ' The bare marker, or a lone "." converted to it, stays missing. For Boolean,
                    ' missing becomes "0", matching what Clear sets.
                    If Valeur = "," Then
                        If Me.mType = TypeDeVariable.Boolean Then
                            Return "0"
                        Else
                            Return ","
                        End If
                    End If
                    Select Case Me.mType
                        ' Dates are only checked with IsNumeric. There is no range check, since
                        ' they are stored as Double.
                        Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time
                            If IsNumeric(Valeur) Then
                                Return Valeur
                            Else
                                onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            End If
                        ' IsNumeric can accept values that Decimal.Parse cannot hold, such as
                        ' numbers beyond the decimal range. Those are caught here, logged and
                        ' turned into ",".
                        Case TypeDeVariable.Decimal
                            If IsNumeric(Valeur) Then
                                Try
                                    Dim d As Decimal = [Decimal].Parse(Valeur)
                                    Return Valeur
                                Catch ex As Exception
                                    onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                    Return ","
                                End Try
                            Else
                                onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            End If
                        Case TypeDeVariable.Numeric, TypeDeVariable.Double
                            If IsNumeric(Valeur) Then
                                Return Valeur
                            Else
                                onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            End If
                        Case TypeDeVariable.Single
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                ' The range test goes through Double, so for example "1E39" is
                                ' logged and rejected, while "1E38" passes.
                                If d >= [Single].MinValue And d <= [Single].MaxValue Then
                                    Return Valeur
                                Else
                                    onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                    Return ","
                                End If
                            Else
                                onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            End If
                        Case TypeDeVariable.[Boolean]
                            ' Only "0", "1" and "-1" are accepted. Anything else is logged, and
                            ' the value becomes false ("0") rather than missing.
                            If Valeur = "0" Or Valeur = "1" Or Valeur = "-1" Then
                                If Valeur = "-1" Then Valeur = "1"
                                Return Valeur
                            Else
                                onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return "0"
                            End If
                        Case TypeDeVariable.[Byte]
                            ' For the integer types, non-numeric text returns "," without a
                            ' warning; only out-of-range numbers are logged. Fractional values
                            ' within range pass, and the CByte, CShort, CInt or CLng in the writer
                            ' then round them.
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                If d >= [Byte].MinValue And d <= [Byte].MaxValue Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.SByte
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                If d >= SByte.MinValue And d <= SByte.MaxValue Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.Int16
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                If d >= Int16.MinValue And d <= Int16.MaxValue Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.UInt16
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                ' The upper bound is 32767 - (-32768) = 65535, the UInt16 maximum.
                                ' UInt16 values are stored as Int32, so they fit.
                                If d >= UInt16.MinValue And d <= Int32.Parse(Int16.MaxValue) - Int32.Parse(Int16.MinValue) Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.Int32
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                If d >= Int32.MinValue And d <= Int32.MaxValue Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.UInt32
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                ' The upper bound is 2147483647 - (-2147483648) = 4294967295, the
                                ' UInt32 maximum. UInt32 values are stored as Int64.
                                If d >= UInt32.MinValue And d <= Int64.Parse(Int32.MaxValue) - Int64.Parse(Int32.MinValue) Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.Int64
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                If d >= Int64.MinValue And d <= Int64.MaxValue Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                        Case TypeDeVariable.UInt64
                            If IsNumeric(Valeur) Then
                                Dim d As Double = CDbl(Valeur)
                                ' The upper bound is worked out in Double, about
                                ' 1.8446744073709552E19. UInt64 is written as a Double, so very
                                ' large values lose precision.
                                If d >= UInt64.MinValue And d <= Double.Parse(Int64.MaxValue) - Double.Parse(Int64.MinValue) Then Return Valeur Else onInfolog("ATTENTION:" + Chr(9) + "Variable = " + Nom + ", Type = " + Me.mType.ToString + ", Valeur = " + Valeur + Chr(13) + Chr(10) + GetPlageType(Me.mType))
                                Return ","
                            Else
                                Return ","
                            End If
                    End Select
                End If
        End Select
        ' This is reached only for NonDefini, which falls through both Select blocks.
        Return ""
    End Function
    ''' <summary>
    ''' This converts a value string to a typed object for type T. Missing or non-numeric values
    ''' give Double.NaN, even for integer and Decimal types, so callers must check the returned
    ''' type. Text is returned unchanged.
    ''' </summary>
    Public Shared Function GetValue(ByVal V As String, ByVal T As TypeDeVariable) As Object
        Select Case T
            Case TypeDeVariable.C
                Return V
            Case Else
                If V = Nothing Then
                    Return Double.NaN
                Else
                    ' Unlike GetTypeValeur, this replaces "." with a literal comma regardless of
                    ' culture. IsNumeric and the Parse calls that follow use the current culture.
                    V = V.Replace(".", ",")
                    If V = "," Then
                        If T = TypeDeVariable.Boolean Then
                            Return False
                        Else
                            Return Double.NaN
                        End If
                    End If
                    Select Case T
                        Case TypeDeVariable.SmallDatetime, TypeDeVariable.Datetime, TypeDeVariable.Time
                            If IsNumeric(V) Then
                                Return [Double].Parse(V)
                            Else
                                Return Double.NaN
                            End If
                        Case TypeDeVariable.Decimal
                            If IsNumeric(V) Then
                                Try
                                    Dim d As Decimal = [Decimal].Parse(V)
                                    Return d
                                Catch ex As Exception
                                    Return Double.NaN
                                End Try
                            Else
                                Return Double.NaN
                            End If
                        Case TypeDeVariable.Numeric, TypeDeVariable.Double
                            If IsNumeric(V) Then
                                Return [Double].Parse(V)
                            Else
                                Return Double.NaN
                            End If
                        Case TypeDeVariable.Single

                            If IsNumeric(V) Then
                                Return [Single].Parse(V)
                            Else
                                Return Single.NaN
                            End If
                        Case TypeDeVariable.[Boolean]
                            ' Only "1" and "-1" are True. Any other value, including non-numeric
                            ' text, is False.
                            If V = "-1" Or V = "1" Then Return True Else Return False
                        Case TypeDeVariable.[Byte]
                            ' CByte rounds fractional values. The Parse calls for the other
                            ' integer types reject a fractional or grouped value that IsNumeric
                            ' accepted, and throw FormatException.
                            If IsNumeric(V) Then Return CByte(V) Else Return Double.NaN
                        Case TypeDeVariable.SByte
                            If IsNumeric(V) Then Return [SByte].Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.Int16
                            If IsNumeric(V) Then Return Int16.Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.UInt16
                            If IsNumeric(V) Then Return UInt16.Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.Int32
                            If IsNumeric(V) Then Return Int32.Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.UInt32
                            If IsNumeric(V) Then Return UInt32.Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.Int64
                            If IsNumeric(V) Then Return Int64.Parse(V) Else Return Double.NaN
                        Case TypeDeVariable.UInt64
                            If IsNumeric(V) Then Return UInt64.Parse(V) Else Return Double.NaN
                    End Select
                End If
        End Select
        Return Double.NaN
    End Function

    ''' <summary>
    ''' This builds the text of the allowed range that GetTypeValeur appends to its warnings. The
    ''' unsigned maximums are calculated the same way as in GetTypeValeur's range tests, so the
    ''' message matches the bounds actually used.
    ''' </summary>
    Public Shared Function GetPlageType(ByVal T As TypeDeVariable) As String
        Dim S As String = Chr(9) & Chr(9) + "Les valeurs possibles doivent être "
        Select Case T
            Case TypeDeVariable.[Boolean]
                Return S + "(0,1)"
            Case TypeDeVariable.Numeric, TypeDeVariable.Double
                Return S + "numériques comprises entre " + Double.MinValue.ToString + " et " + Double.MaxValue.ToString
            Case TypeDeVariable.[Single]
                Return S + "numériques comprises entre " + [Single].MinValue.ToString + " et " + [Single].MaxValue.ToString
            Case TypeDeVariable.[Decimal]
                Return S + "numériques comprises entre " + ([Decimal].MinValue).ToString + " et " + [Decimal].MaxValue.ToString
            Case TypeDeVariable.Byte
                Return S + "comprises entre " + [Byte].MinValue.ToString + " et " + [Byte].MaxValue.ToString
            Case TypeDeVariable.SByte
                Return S + "comprises entre " + SByte.MinValue.ToString + " et " + SByte.MaxValue.ToString
            Case TypeDeVariable.Int16
                Return S + "comprises entre " + Int16.MinValue.ToString + " et " + Int16.MaxValue.ToString
            Case TypeDeVariable.UInt16
                Return S + "comprises entre 0 et " & (Int32.Parse(Int16.MaxValue) - Int32.Parse(Int16.MinValue)).ToString
            Case TypeDeVariable.Int32
                Return S + "comprises entre " + Int32.MinValue.ToString + " et " + Int32.MaxValue.ToString
            Case TypeDeVariable.UInt32
                Return S + "comprises entre 0 et " + (Int64.Parse(Int32.MaxValue) - Int64.Parse(Int32.MinValue)).ToString
            Case TypeDeVariable.Int64
                Return S + "comprises entre " + Int64.MinValue.ToString + " et " + Int64.MaxValue.ToString
            Case TypeDeVariable.UInt64
                Return S + "comprises entre 0 et " + (Double.Parse(Int64.MaxValue) - Double.Parse(Int64.MinValue)).ToString
            Case TypeDeVariable.Datetime, TypeDeVariable.SmallDatetime, TypeDeVariable.Time
                Return S + "numériques"
            Case Else
                Return S
        End Select
    End Function
    'CLONE
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        ' This copies the definition, Valeur and the IsDrop, IsKeep, IsRetain and IsSupplementaire
        ' flags, but not IsByte, B or event handlers. A clone of a byte-backed variable therefore
        ' returns its current Valeur from GetValue instead of decoding bytes.
        Dim DD As New MyVariable
        DD.Nom = Me.Nom
        DD.mType = Me.mType
        DD.mFormat = Me.mFormat
        DD.Label = Me.Label
        DD.Position = Me.Position
        DD.Longueur = Me.Longueur
        DD.Valeur = Me.Valeur
        DD.IsDrop = Me.IsDrop
        DD.IsKeep = Me.IsKeep
        DD.IsRetain = Me.IsRetain
        DD.IsSupplementaire = Me.IsSupplementaire
        Return DD
    End Function
    ''' <summary>
    ''' This reads the first Nom, Label, Type, Longueur, Format and Defaut child elements, the same
    ''' ones GetXML writes. Defaut becomes the starting Valeur.
    ''' </summary>
    Public Sub SetXML(ByVal N As System.Xml.XPath.XPathNavigator)
        Dim Ni As Xml.XPath.XPathNodeIterator
        Ni = N.Select("Nom")
        Ni.MoveNext()
        Nom = Ni.Current.Value
        Ni = N.Select("Label")
        Ni.MoveNext()
        Label = Ni.Current.Value
        Try
            Ni = N.Select("Type")
            Ni.MoveNext()
            ' A Type that Enum.Parse cannot read makes the variable text (C) rather than Numeric.
            mType = CType([Enum].Parse(GetType(TypeDeVariable), Ni.Current.Value, True), TypeDeVariable)
        Catch ex As Exception
            mType = TypeDeVariable.C
        End Try

        Ni = N.Select("Longueur")
        Ni.MoveNext()
        ' Integer.Parse throws when Longueur is not an integer, leaving the fields read so far
        ' already set.
        Longueur = Integer.Parse(Ni.Current.Value)
        Ni = N.Select("Format")
        Ni.MoveNext()
        mFormat = Ni.Current.Value
        Ni = N.Select("Defaut")
        Ni.MoveNext()
        Valeur = Ni.Current.Value
        ' The name is uppercased, as SetName does, but IsValidNomVariable is not checked here.
        If Nom <> Nothing Then Nom = Nom.ToUpper
    End Sub
    ''' <summary>
    ''' This writes the six elements that SetXML reads, each on its own line indented by Niveau tabs
    ''' (none when Niveau is 0). Text values are escaped with SecurityElement.Escape so that "&lt;"
    ''' or "&amp;" in a label stay valid XML.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Dim Indent As String
        Dim Retour As String = ""
        For i As Integer = 1 To Niveau
            Indent += vbTab
        Next
        Retour += Indent + "<Nom>" + System.Security.SecurityElement.Escape(Nom) + "</Nom>" + vbCrLf
        Retour += Indent + "<Label>" + System.Security.SecurityElement.Escape(Label) + "</Label>" + vbCrLf
        Retour += Indent + "<Type>" + Me.mType.ToString + "</Type>" + vbCrLf
        Retour += Indent + "<Longueur>" + Longueur.ToString + "</Longueur>" + vbCrLf
        Retour += Indent + "<Format>" + System.Security.SecurityElement.Escape(mFormat) + "</Format>" + vbCrLf
        Retour += Indent + "<Defaut>" + System.Security.SecurityElement.Escape(Valeur) + "</Defaut>" + vbCrLf
        Return Retour
    End Function
    'METHODES PROTEGEES
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The parameterless constructor runs first so field defaults are in place before
        ' Serialisation.MySerialiseur.SetValues fills the fields from info.
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub
    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        ' Which fields are stored is decided by Serialisation.MySerialiseur.GetValues, which is
        ' paired with SetValues in the deserialising constructor.
        Serialisation.MySerialiseur.GetValues(Me, info)

    End Sub
    ''' <summary>
    ''' This raises InfoLog with the warnings GetTypeValeur builds. When no handler is attached,
    ''' nothing is reported.
    ''' </summary>
    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
End Class
