' Holds an ordered list of field descriptions for a fixed-layout binary record, keyed by integer
' positions, and converts records to and from per-field values. Descriptions come from the Add
' overloads, from a binary structure file read by OpenStructure and written by SaveAsStructure, or
' from XML. Reading or writing a structure gives each field a byte Position inside a record,
' worked out from its type, its Longueur and the bytes per character of EncodeIN. SetValues splits
' a record at those positions, and GetBytes and GetBytesCount rebuild records with the same size
' rules. Offsets therefore agree only while types, lengths and EncodeIN stay the same between the
' two sides.
Imports System.IO
Imports System.IO.Compression
Imports System.Collections.Generic
Imports System.Xml.Serialization

Imports System.Collections

Imports System.Xml
Imports System.Text

''' <summary>
''' Entries live in DictionaryBase under Integer keys, but nearly every loop reads them as Me(0) to
''' Me(Count-1), so the keys must form a dense 0..Count-1 run. The index-free Add overloads key each
''' entry by Count, and Remove shifts entries down, which keeps that run intact.
''' </summary>
<Serializable()>
Public Class MyVariables
    Inherits DictionaryBase
    Implements ICloneable

    ''' <summary>
    ''' The file stream, reader and writer are opened per call by SaveAsStructure and OpenStructure.
    ''' Like the path and the encoding, they are left out of serialization.
    ''' </summary>
    <NonSerialized>
    Dim Fs As FileStream
    <NonSerialized>
    Dim mS As Stream
    <NonSerialized>
    Dim FRead As BinaryReader
    <NonSerialized>
    Dim FWrite As BinaryWriter
    ''' <summary>
    ''' Path of the last structure file that was saved, opened or returned by the structure editor;
    ''' Clone carries it over.
    ''' </summary>
    <NonSerialized>
    Dim mFic As String
    ''' <summary>
    ''' Sets the bytes-per-character factor used in every string offset and decodes the header
    ''' strings. Because it is NonSerialized, it comes back as Nothing after binary deserialization,
    ''' since that does not run this constructor.
    ''' </summary>
    <NonSerialized>
    Public EncodeIN As System.Text.Encoding

    Sub New()
        ' Starts from the configured encoding; OpenStructure and SetVariablesFromHeader replace it
        ' with the encoding recorded in the file.
        EncodeIN = System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    End Sub
    'MODULE VARIABLES DE CYNORELN
    Default Public Property Item(ByVal Index As Integer) As MyVariable
        Get
            ' An absent key gives Nothing instead of an exception; the setter adds the key or
            ' overwrites it.
            If Dictionary.Contains(Index) = True Then
                Return Dictionary(Index)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As MyVariable)
            Dictionary(Index) = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' One entry's ToString per line with CRLF between entries and none after the last; an
        ' empty collection gives "".
        Dim St As String = ""
        For I As Integer = 0 To Me.Count - 1
            St &= Me(I).ToString
            If I < Me.Count - 1 Then St &= vbCrLf
        Next
        Return St
    End Function

    ''' <summary>
    ''' A key that already exists is ignored silently, so the first entry stored under an index
    ''' wins.
    ''' </summary>
    Public Sub Add(ByVal Index As Integer, ByVal V As MyVariable)
        If Dictionary.Contains(Index) Then Exit Sub
        ' Numeric types always get the fixed width from GetTypeLongueur, whatever Longueur was
        ' set. A C length above 32767, the Int16 limit the header stores lengths in, drops to
        ' Int(16383.5) = 16383.
        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Index, V)
        TriVariablesLongueur()
    End Sub
    ''' <summary>
    ''' Appends under key Count with the same width rules as above.
    ''' </summary>
    Public Sub Add(ByVal V As MyVariable)
        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Me.Count, V)
    End Sub
    ''' <summary>
    ''' The name is upper-cased. A C entry keeps Longueur 0 here, so GetBytesCount later takes its
    ''' length from the length of Valeur.
    ''' </summary>
    Public Sub Add(ByVal Nom As String, ByVal Type As MyVariable.TypeDeVariable, ByVal Format As String, ByVal Label As String)
        Dim V As New MyVariable
        V.Nom = Nom.ToUpper
        V.mType = Type
        V.mFormat = Format
        V.Label = Label
        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Me.Count, V)
    End Sub
    ''' <summary>
    ''' "N" is shorthand for Numeric. The parse ignores case, so "double" gives Double. Any text
    ''' that does not parse, such as "xyz", falls back to C.
    ''' </summary>
    Public Sub Add(ByVal Nom As String, ByVal Type As String, ByVal Format As String, ByVal Label As String)
        If Type = "N" Then Type = "Numeric"
        Dim V As New MyVariable
        V.Nom = Nom.ToUpper
        Try
            V.mType = [Enum].Parse(GetType(MyVariable.TypeDeVariable), Type, True)
        Catch ex As Exception
            V.mType = MyVariable.TypeDeVariable.C
        End Try
        V.mFormat = Format
        V.Label = Label
        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Me.Count, V)
    End Sub
    ''' <summary>
    ''' The explicit Longueur survives only for C types, up to the 32767 cap; numeric types
    ''' overwrite it with their fixed width.
    ''' </summary>
    Public Sub Add(ByVal Nom As String, ByVal Type As String, ByVal Format As String, ByVal Label As String, ByVal Longueur As Integer)
        Dim V As New MyVariable
        V.Nom = Nom.ToUpper
        Try
            V.mType = [Enum].Parse(GetType(MyVariable.TypeDeVariable), Type, True)
        Catch ex As Exception
            V.mType = MyVariable.TypeDeVariable.C
        End Try
        V.mFormat = Format
        V.Label = Label
        V.Longueur = Longueur

        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Me.Count, V)
    End Sub
    ''' <summary>
    ''' Same as the overload above, but with the type already given as the enum, so no parsing is
    ''' needed.
    ''' </summary>
    Public Sub Add(ByVal Nom As String, ByVal Type As MyVariable.TypeDeVariable, ByVal Format As String, ByVal Label As String, ByVal Longueur As Integer)
        Dim V As New MyVariable
        V.Nom = Nom.ToUpper
        V.mType = Type
        V.mFormat = Format
        V.Label = Label
        V.Longueur = Longueur
        If MyVariable.IsTypeNumeric(V.mType) Then
            V.Longueur = MyVariable.GetTypeLongueur(V.mType)
        End If
        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur > 32767 Then
            V.Longueur = Int(16383.5)
        End If
        Dictionary.Add(Me.Count, V)
    End Sub
    ''' <summary>
    ''' Compares entry by entry in key order, so the same variables in a different order are not
    ''' equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal Vs As MyVariables) As Boolean
        If Vs.Count <> Count Then Return False
        For I As Integer = 0 To Count - 1
            If Not Me(I).Equals(Vs(I)) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Removes the first entry whose name matches, ignoring case. Each following entry is replaced
    ''' by a clone of its successor and the last key is deleted. For example, removing A from A,B,C
    ''' leaves key 0 = B, key 1 = C and no key 2. An empty or unknown name does nothing.
    ''' </summary>
    Public Sub Remove(ByVal Nom As String)
        If Nom <> "" Then
            If VariableExiste(Nom) Then
                For I As Integer = 0 To Count - 1
                    If Me(I).Nom.ToUpper = Nom.ToUpper Then
                        For J As Integer = I To Count - 2
                            Me.Item(J) = DirectCast(Me.Item(J + 1).Clone, MyVariable)
                        Next
                        Dictionary.Remove(Count - 1)
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' In raw mode the record is cut into consecutive slices, each sized by GetBytesCount, and each
    ''' slice is stored in the variable's B with IsByte set, so that GetBytes can reuse the bytes
    ''' without encoding them again. Otherwise the record is decoded into Valeur by position.
    ''' </summary>
    Public Sub SetValues(ByVal B As Byte(), ByVal Text As System.Text.Encoding, ByVal Brute As Boolean)
        If Brute Then
            Dim Length As Integer
            Dim i As Integer
            For iVar As Integer = 0 To Me.Count - 1
                With Me(iVar)
                    ' For example, a C field of Longueur 10 in a one-byte encoding takes 11 bytes
                    ' (B(0..10)), and a following Int32 takes 5 bytes (B(11..15)); i keeps the
                    ' running offset.
                    Length = GetBytesCount(Me(iVar), Text)
                    .B = New Byte(Length - 1) {}
                    System.Buffer.BlockCopy(B, i, .B, 0, Length)
                    .IsByte = True
                    i = i + .B.Length
                End With
            Next
        Else
            SetValues(B, Text)
        End If

    End Sub
    ''' <summary>
    ''' Fits B to the exact record width of V and marks V as holding raw bytes. Longer input is cut
    ''' off at that width.
    ''' </summary>
    Public Sub SetValue(ByVal V As MyVariable, ByVal B As Byte(), ByVal Text As System.Text.Encoding, ByVal Brute As Boolean)
        Dim Length As Integer
        Length = GetBytesCount(V, Text)
        Dim BL As Integer
        BL = B.Length
        ReDim Preserve B(Length - 1)
        V.B = B
        ' Bytes added to a C field are spaces (code 32); other types keep the zero bytes that
        ' ReDim Preserve adds.
        If V.mType = MyVariable.TypeDeVariable.C Then
            If BL < Length Then
                For J As Integer = BL To Length - 1
                    V.B(J) = AscW(" ")
                Next

            End If
        End If
        V.IsByte = True
    End Sub
    ''' <summary>
    ''' Decodes a single field whose bytes start at index 0 of B and returns the value as a string;
    ''' a null array gives "".
    ''' </summary>
    Public Shared Function GetValueFromBytes(ByVal V As MyVariable, ByVal B As Byte(), ByVal Text As System.Text.Encoding) As String
        If IsNothing(B) Then Return ""
        Select Case V.mType
            Case MyVariable.TypeDeVariable.C
                ' A string field has a one-byte prefix when its byte length is 127 or less and a
                ' two-byte prefix above that. For example, 200 one-byte characters are read from
                ' offset 2, and 60 two-byte characters (120 bytes) are read from offset 1.
                Dim OctetLeng As Int16 = Config.MyEncoding.GetNbOctetEncoding(Text)
                If OctetLeng * V.Longueur > 127 Then
                    V.Valeur = Text.GetString(B, 2, OctetLeng * V.Longueur)
                Else
                    V.Valeur = Text.GetString(B, 1, OctetLeng * V.Longueur)
                End If
                ' Keeps the first Longueur characters and trims the padding; this requires the
                ' decoded text to be at least Longueur characters long.
                Return V.Valeur.Substring(0, V.Longueur).Trim

            Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Numeric, _
                MyVariable.TypeDeVariable.Int16, MyVariable.TypeDeVariable.Int32, MyVariable.TypeDeVariable.Int64, MyVariable.TypeDeVariable.SByte, _
                MyVariable.TypeDeVariable.Single, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Byte, _
            MyVariable.TypeDeVariable.UInt16, MyVariable.TypeDeVariable.UInt32, MyVariable.TypeDeVariable.UInt64, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.Decimal
                'réculperation d'un caractere invalide (null)
                If B(0) = 1 Then
                    ' A first byte of 1 marks a null numeric field, which is reported as a comma;
                    ' with any other first byte, the value starts at offset 1.
                    Return ","
                End If
                ' The record widths set in GetBytesCount decide each read. UInt16 sits in 4 bytes
                ' read as Int32, UInt32 in 8 bytes read as Int64, UInt64 in 8 bytes read as
                ' Double, SByte in 2 bytes read as Int16, date, time and Numeric types as Double,
                ' and Decimal in 16 bytes through MyVariable.ToDecimal.
                Select Case V.mType
                    Case MyVariable.TypeDeVariable.Decimal
                        Return MyVariable.ToDecimal(B, 1)
                    Case MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.Numeric
                        Return BitConverter.ToDouble(B, 1)
                    Case MyVariable.TypeDeVariable.Int16
                        Return CInt(BitConverter.ToInt16(B, 1))
                    Case MyVariable.TypeDeVariable.UInt16
                        Return BitConverter.ToInt32(B, 1)
                    Case MyVariable.TypeDeVariable.Int32
                        Return BitConverter.ToInt32(B, 1)
                    Case MyVariable.TypeDeVariable.UInt32
                        Return BitConverter.ToInt64(B, 1)
                    Case MyVariable.TypeDeVariable.Int64
                        Return BitConverter.ToInt64(B, 1)
                    Case MyVariable.TypeDeVariable.UInt64
                        Return BitConverter.ToDouble(B, 1)
                    Case MyVariable.TypeDeVariable.Single
                        Return BitConverter.ToSingle(B, 1)
                    Case MyVariable.TypeDeVariable.Byte
                        Return B(1)
                    Case MyVariable.TypeDeVariable.SByte
                        Return CInt(BitConverter.ToInt16(B, 1))

                End Select

            ' A Boolean field is a single byte with no null flag.
            Case MyVariable.TypeDeVariable.Boolean

                Return B(0)
        End Select
        ' Types not listed above give Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Decodes a whole record into each Valeur, using the Position that SetVariablesFromHeader or
    ''' SetVariablesHeader assigned; Position is the first byte of the field, prefix or flag
    ''' included. A null record leaves all values unchanged.
    ''' </summary>
    Public Sub SetValues(ByVal B As Byte(), ByVal Text As System.Text.Encoding)
        If IsNothing(B) Then Exit Sub
        'réculperation des valeurs
        Dim Oleng As Short
        For IV As Integer = 0 To Me.Count - 1
            Select Case Me(IV).mType
                Case MyVariable.TypeDeVariable.C

                    Oleng = Config.MyEncoding.GetNbOctetEncoding(Text)
                    ' Uses the same one- or two-byte prefix rule as GetValueFromBytes, measured
                    ' from the field's Position.
                    If Oleng * Me(IV).Longueur > 127 Then
                        Me(IV).Valeur = Text.GetString(B, Me(IV).Position + 2, Oleng * Me(IV).Longueur)
                    Else
                        Me(IV).Valeur = Text.GetString(B, Me(IV).Position + 1, Oleng * Me(IV).Longueur)
                    End If

                    ' Unlike GetValueFromBytes, this keeps the trailing padding and does not trim
                    ' it.
                    Me(IV).Valeur = Me(IV).Valeur.Substring(0, Me(IV).Longueur)


                Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Numeric, _
                    MyVariable.TypeDeVariable.Int16, MyVariable.TypeDeVariable.Int32, MyVariable.TypeDeVariable.Int64, MyVariable.TypeDeVariable.Single, _
                    MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Byte, MyVariable.TypeDeVariable.UInt16, MyVariable.TypeDeVariable.UInt32, MyVariable.TypeDeVariable.UInt64, MyVariable.TypeDeVariable.Time, _
                    MyVariable.TypeDeVariable.SByte, MyVariable.TypeDeVariable.Decimal
                    'réculperation d'un caractere invalide (null)
                    If B(Me(IV).Position) = 1 Then
                        ' A null numeric field is stored as a comma, the same marker that
                        ' GetValueFromBytes returns.
                        Me(IV).Valeur = ","

                    Else
                        ' Uses the same per-type widths as GetValueFromBytes, with the value read
                        ' from Position + 1, just after the flag byte.
                        Select Case Me(IV).mType
                            Case MyVariable.TypeDeVariable.Decimal
                                Me(IV).Valeur = MyVariable.ToDecimal(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.Numeric
                                Me(IV).Valeur = BitConverter.ToDouble(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Int16
                                Me(IV).Valeur = CInt(BitConverter.ToInt16(B, Me(IV).Position + 1))
                            Case MyVariable.TypeDeVariable.UInt16
                                Me(IV).Valeur = BitConverter.ToInt32(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Int32
                                Me(IV).Valeur = BitConverter.ToInt32(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.UInt32
                                Me(IV).Valeur = BitConverter.ToInt64(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Int64
                                Me(IV).Valeur = BitConverter.ToInt64(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.UInt64
                                Me(IV).Valeur = BitConverter.ToDouble(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Single
                                Me(IV).Valeur = BitConverter.ToSingle(B, Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.Byte
                                Me(IV).Valeur = B(Me(IV).Position + 1)
                            Case MyVariable.TypeDeVariable.SByte
                                Me(IV).Valeur = CInt(BitConverter.ToInt16(B, Me(IV).Position + 1))

                        End Select
                    End If
                Case MyVariable.TypeDeVariable.Boolean

                    ' A Boolean field is the single byte at Position, with no flag.
                    Me(IV).Valeur = B(Me(IV).Position)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Copies values by name, ignoring case; names that are missing here are skipped, and entries
    ''' not named in Vars keep their values.
    ''' </summary>
    Public Sub SetValues(ByVal Vars As MyVariables)
        For iVar As Integer = 0 To Vars.Count - 1
            Dim V As MyVariable = Vars(iVar)
            If VariableExiste(V.Nom) Then
                Dim Variable As MyVariable = Me.Variable(V.Nom)
                Variable.Valeur = V.Valeur
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copies values by position; extra entries in Vars are ignored, and entries here beyond
    ''' Vars.Count keep their values.
    ''' </summary>
    Public Sub SetValuesBrute(ByVal Vars As MyVariables)
        For I As Integer = 0 To Me.Count - 1
            If I < Vars.Count Then
                Me(I).Valeur = Vars(I).Valeur
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copies values by position; entries with no matching string are set to Nothing, and extra
    ''' strings are ignored.
    ''' </summary>
    Public Sub SetValues(ByVal St As String())
        For I As Integer = 0 To Me.Count - 1
            If I < St.Length Then
                Me(I).Valeur = St(I)
            Else
                Me(I).Valeur = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Indices(I) gives the target entry for St(I), so Indices must hold at least St.Length keys;
    ''' entries not named in Indices are left unchanged.
    ''' </summary>
    Public Sub SetValues(ByVal St As String(), ByVal Indices As ArrayList)
        For I As Integer = 0 To St.Length - 1
            Dim K As Integer = Indices(I)
            If I < St.Length Then
                Me(K).Valeur = St(I)
            Else
                Me(K).Valeur = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Case-insensitive linear scan that returns False as soon as a name matches. Unlike Variable,
    ''' it does not treat an empty name specially.
    ''' </summary>
    Public Function IsNouvelleVariable(ByVal Nom As String) As Boolean
        For I As Integer = 0 To Count - 1
            With Me(I)
                If .Nom.ToUpper = Nom.ToUpper Then
                    Return False
                End If
            End With
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns the stored entry itself, so changes through the result change this collection. An
    ''' empty or unknown name gives Nothing.
    ''' </summary>
    Public Function Variable(ByVal Nom As String) As MyVariable
        If Nom <> "" Then
            For I As Integer = 0 To Count - 1
                With Me(I)
                    If .Nom.ToUpper = Nom.ToUpper Then
                        Return Me(I)
                    End If
                End With
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same case-insensitive scan as Variable; an empty name always gives False.
    ''' </summary>
    Public Function VariableExiste(ByVal Nom As String) As Boolean
        If Nom <> "" Then
            For I As Integer = 0 To Count - 1
                With Me(I)
                    If .Nom.ToUpper = Nom.ToUpper Then
                        Return True
                    End If
                End With
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Gives the key of the first match, or -1 for an empty or unknown name.
    ''' </summary>
    Public Function IndiceVariable(ByVal Nom As String) As Integer
        If Nom <> "" Then
            For I As Integer = 0 To Count - 1


                If Me(I).Nom.ToUpper = Nom.ToUpper Then
                    Return I
                End If

            Next
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Builds a new collection of clones in the order of the index array filled by
    ''' Cryptage.TriLongueurDecroissante. Itrad(I) is read as the source key of the I-th new entry,
    ''' and this collection stays as it was.
    ''' </summary>
    Public Function TriVariablesLongueur() As MyVariables
        Dim St(Count - 1) As String
        For I As Integer = 0 To Count - 1
            St(I) = Me(I).Nom
        Next
        Dim Itrad() As Integer
        Cryptage.TriLongueurDecroissante(St, Itrad)
        Dim Vn As New MyVariables
        For I As Integer = 0 To Count - 1
            Vn.Add(CType(Me(Itrad(I)).Clone, MyVariable))
        Next
        Return Vn
    End Function
    ''' <summary>
    ''' Reads lines of the form NAME=label separated by CR. Trim drops the LF left over from CRLF
    ''' text, so "AGE = Age in years" sets the label of AGE. Only the text between the first and
    ''' second "=" is used, and lines without "=" or with unknown names are skipped.
    ''' </summary>
    Public Sub SetLabels(ByVal Labels As String)
        Dim Ll As String() = Labels.Split(vbCr)
        For I As Integer = 0 To Ll.Length - 1
            Dim S As String() = Ll(I).Split("=")
            If S.Length > 1 AndAlso VariableExiste(S(0).Trim) Then
                Variable(S(0).Trim).SetLabel(S(1).Trim)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same NAME=value line rules as SetLabels, applied to formats.
    ''' </summary>
    Public Sub SetFormats(ByVal Formats As String)
        Dim Ll As String() = Formats.Split(vbCr)
        For I As Integer = 0 To Ll.Length - 1
            Dim S As String() = Ll(I).Split("=")
            If S.Length > 1 AndAlso VariableExiste(S(0).Trim) Then
                Variable(S(0).Trim).SetFormat(S(1).Trim)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same NAME=value line rules, where the value is the new name passed to SetName.
    ''' </summary>
    Public Sub SetRenames(ByVal Renames As String)
        Dim Ll As String() = Renames.Split(vbCr)
        For I As Integer = 0 To Ll.Length - 1
            Dim S As String() = Ll(I).Split("=")
            If S.Length > 1 AndAlso VariableExiste(S(0).Trim) Then
                Variable(S(0).Trim).SetName(S(1).Trim)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears the value of each entry through MyVariable.Clear; the descriptions stay.
    ''' </summary>
    Public Sub ClearValeurs()
        For I As Integer = 0 To Count - 1
            With Me(I)
                .Clear()
            End With
        Next
    End Sub
    ''' <summary>
    ''' Delegates the text of the first entry whose name matches, ignoring case, to
    ''' MyVariable.GetValue; an unknown name gives "".
    ''' </summary>
    Public Function GetValue(ByVal Nom As String, ByVal Text As System.Text.Encoding) As String
        For I As Integer = 0 To Count - 1
            With Me(I)
                If .Nom.ToUpper = Nom.ToUpper Then
                    Return .GetValue(Text)
                End If
            End With
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns clones of the entries marked keep and not marked drop, re-keyed from 0 in their
    ''' original order.
    ''' </summary>
    Public Function GetKeepVars() As MyVariables
        Dim VN As New MyVariables()
        For I As Integer = 0 To Count - 1
            With Me(I)
                If .IsKeep And Not .IsDrop Then VN.Add(CType(.Clone(), MyVariable))
            End With
        Next
        Return VN
    End Function
    ''' <summary>
    ''' Returns Name unchanged only if it is valid and not already used; otherwise returns a free
    ''' name built from Prefix.
    ''' </summary>
    Public Function GetValideVarName(ByVal Prefix As String, ByVal Name As String) As String
        If Not MyVariable.IsValidNomVariable(Name) Then
            Return GetFreeName(Prefix)
        ElseIf VariableExiste(Name) Then
            Return GetFreeName(Prefix)
        Else
            Return Name
        End If
    End Function

    Public Function GetValideVarName(ByVal Name As String) As String
        If Not MyVariable.IsValidNomVariable(Name) Then
            Return GetFreeName()
        ElseIf VariableExiste(Name) Then
            Return GetFreeName()
        Else
            Return Name
        End If
    End Function
    ''' <summary>
    ''' Counts from 0, so the first free name is VAR0, then VAR1, and so on.
    ''' </summary>
    Private Function GetFreeName() As String
        Dim L As Integer = 0
        While VariableExiste("VAR" & L.ToString)
            L += 1
        End While
        Return "VAR" & L.ToString
    End Function
    ''' <summary>
    ''' Counts from 1. For example, with prefix X and X1 already used, the result is X2. An invalid
    ''' prefix falls back to the VARn form.
    ''' </summary>
    Public Function GetFreeName(ByVal Prefix As String) As String
        If MyVariable.IsValidNomVariable(Prefix) Then
            Dim L As Integer = 1

            While VariableExiste(Prefix & L.ToString)
                L += 1
            End While

            Return Prefix & L.ToString
        Else
            Return GetFreeName()
        End If
    End Function
    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is cancelled or the file cannot be created.
    ''' </summary>
    Public Function SaveStructure() As String
        Dim SF As New Windows.Forms.Librairies.SaveFile()
        SF.Filter = "Structure Cynorel (*.miv)|*.miv"
        If SF.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            SaveAsStructure(SF.FileName)
            ' SaveAsStructure leaves Fs as Nothing when it cannot create the file.
            If Fs Is Nothing Then Return ""
            mFic = SF.FileName
            Return mFic
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Writes only the structure header, no records, and records Path in mFic even when creation
    ''' fails.
    ''' </summary>
    Public Sub SaveAsStructure(ByVal Path As String)
        mFic = Path
        Try
            ' CreateNew fails on an existing file, so an existing structure is never overwritten;
            ' the failure ends the call quietly with Fs set to Nothing.
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            Fs = Nothing
            Exit Sub
        End Try
        FWrite = New BinaryWriter(Fs, EncodeIN)
        ' Write
        SetVariablesHeader()
        If Not FWrite Is Nothing Then FWrite.Close()
        Fs.Close()
    End Sub
    ''' <summary>
    ''' Reads the file twice. The first pass reads the leading bytes in ISO-8859-1 to learn the
    ''' stored encoding, and the second pass reopens the file with that encoding so the header
    ''' strings decode correctly. Exceptions reach the caller after the Finally closes the handles.
    ''' </summary>
    Public Sub OpenStructure(ByVal Path As String)
        mFic = Path
        ' Read
        Try
        ' The first four bytes decide the layout; in the encoded layout, the next four bytes give
        ' the encoding.
        SetStream()
        SetStreamReader(System.Text.Encoding.GetEncoding("iso-8859-1"))

        Dim B As Byte() = FRead.ReadBytes(4)
        If Config.MyEncoding.IsEncodedFile(B) Then
            B = FRead.ReadBytes(4)
            EncodeIN = Config.MyEncoding.GetEncodingFromBytes(B)
        Else
            EncodeIN = System.Text.Encoding.GetEncoding("iso-8859-1")
        End If
        FRead.Close()
        ' Reopening starts again at byte 0, because SetVariablesFromHeader reads the header from
        ' the very start.
        SetStream()
        SetStreamReader(EncodeIN)

        SetVariablesFromHeader()
        FRead.Close()
        Fs.Close()
        Finally
            ' These closes also run after a failure part-way through. Closing a reader or stream a
            ' second time has no effect.
            If FRead IsNot Nothing Then FRead.Close()
            If Fs IsNot Nothing Then Fs.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Shows the structure editor on this collection. Only after OK does it rebuild the entries
    ''' from the editor's list, re-keyed from 0, and take the editor's path.
    ''' </summary>
    Public Sub EditStructure()
        Dim SVf As New Formes.Variables.StructureVars(Me)
        SVf.mFic = mFic

        If SVf.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Clear()
            For I As Integer = 0 To SVf.Vars.Count - 1
                Me.Add(SVf.Vars(I))
            Next
            mFic = SVf.mFic
        End If

    End Sub
#Region "Variables Header"
    ''' <summary>
    ''' Opens the file read-only and positioned at its start.
    ''' </summary>
    Private Sub SetStream()
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read)
    End Sub
    Private Sub SetStreamReader(ByVal Enc As System.Text.Encoding)
        FRead = New BinaryReader(Fs, Enc)
    End Sub


    ''' <summary>
    ''' In the encoded layout, four marker bytes are followed by four bytes of encoding, a four-byte
    ''' header length and the header body of length minus 11. In the plain layout, the first four
    ''' bytes are the length itself and the body is length minus 3.
    ''' </summary>
    Sub SetVariablesFromHeader()
        Dim B As Byte() = FRead.ReadBytes(4)
        Dim BOption As Byte()
        Dim EntLen As Integer

        If Config.MyEncoding.IsEncodedFile(B) Then
            B = FRead.ReadBytes(4)

            EncodeIN = Config.MyEncoding.GetEncodingFromBytes(B)
            B = FRead.ReadBytes(4)
            EntLen = BitConverter.ToInt32(B, 0)
            BOption = FRead.ReadBytes(EntLen - 11)
        Else
            ' Files without the marker take the encoding from code page 0 through
            ' GetEncodingFromCodePage.
            EncodeIN = Config.MyEncoding.GetEncodingFromCodePage(0)
            EntLen = BitConverter.ToInt32(B, 0)
            BOption = FRead.ReadBytes(EntLen - 3)
        End If
        SetVariablesFromHeader(BOption)
    End Sub

    ''' <summary>
    ''' Parses the header body and replaces every entry; B must start at the Double written from
    ''' Now.ToOADate.
    ''' </summary>
    Sub SetVariablesFromHeader(ByVal B() As Byte)
        Dim IRead As Integer
        Dim FLen As Double = BitConverter.ToDouble(B, IRead)
        IRead += 8
        Dim NbCol As Short = BitConverter.ToInt16(B, IRead)
        IRead += 2

        Clear()
        ' The offset table is read only to step past it; its Count drives the loop below.
        Dim Offsets(NbCol - 1) As Integer
        For I As Short = 0 To NbCol - 1
            Offsets(I) = BitConverter.ToInt32(B, IRead)
            IRead += 4
        Next
        Dim OffsetBytes As Integer = 0
        For J As Integer = 0 To Offsets.Length - 1
            ' Long(0) to Long(3) are the four Int16 length fields written by SetVariablesHeader
            ' (name, 2, format, label), and Long(4) is the trailing byte.
            Dim [Long](4) As Short
            For I1 As Integer = 0 To [Long].Length - 1 - 1
                [Long](I1) = BitConverter.ToInt16(B, IRead)
                IRead += 2
            Next
            [Long](4) = CShort(B(IRead))
            IRead += 1
            Dim V As New MyVariable

            ' Skips the length prefix that BinaryWriter puts in front of a string. It is one byte
            ' only for strings under 128 bytes, which this step assumes.
            IRead += 1
            V.Nom = EncodeIN.GetString(B, IRead, [Long](0))
            IRead += [Long](0)
            V.Longueur = BitConverter.ToInt16(B, IRead)
            ' Skips the two Longueur bytes plus the one-byte prefix of the format string.
            IRead += 3
            V.mFormat = EncodeIN.GetString(B, IRead, [Long](2))
            IRead += [Long](2) + 1
            V.Label = EncodeIN.GetString(B, IRead, [Long](3))
            IRead += [Long](3)
            ' The stored byte is cast straight to TypeDeVariable.
            V.mType = B(IRead)
            IRead += 1
            ' Offsets grow with the same rules as SetVariablesHeader. For example, a C field of 10
            ' one-byte characters gets Position 0, an Int32 gets Position 11, and a Boolean after
            ' it gets Position 16.
            V.Position = OffsetBytes
            Add(V)
            If V.mType = MyVariable.TypeDeVariable.C Then
                Dim NbOctetCar As Short = Config.MyEncoding.GetNbOctetEncoding(EncodeIN)
                OffsetBytes += NbOctetCar * V.Longueur + 1
                If NbOctetCar * V.Longueur > 127 Then OffsetBytes += 1
            ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
                OffsetBytes += 1
            Else
                OffsetBytes += V.Longueur + 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Works out the header length for the length field, and stores in each Position the header
    ''' offset of that variable's entry, which SetVariablesHeader then writes as the offset table.
    ''' The base is 22 + 13 bytes per variable. For example, one variable named AGE with an empty
    ''' format and label gives 35, then 35 + 4 + 2 + 1 + 1 + 1 = 44.
    ''' </summary>
    Function GetVariablesHeaderLength() As Integer
        'Récupération des variables
        Dim LengthVar As Integer = 22 + Count * 4 + Count * 9 'Taille initialsiatio
        For J As Integer = 0 To Count - 1
            With Me(J)
                .Position = LengthVar
                LengthVar += EncodeIN.GetByteCount(.Nom) + 1
                LengthVar += 2
                LengthVar += EncodeIN.GetByteCount(.mFormat) + 1
                LengthVar += EncodeIN.GetByteCount(.Label) + 1
                LengthVar += 1
            End With
        Next
        Return LengthVar
    End Function
    ''' <summary>
    ''' Must be called with FWrite open. It writes the header and then reuses each Position as the
    ''' field's byte offset inside a record.
    ''' </summary>
    Sub SetVariablesHeader()
        Dim LengthVar As Integer = GetVariablesHeaderLength

        ' The four leading bytes are what OpenStructure and SetVariablesFromHeader test to choose
        ' the encoded layout.
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))


        FWrite.Write(Config.MyEncoding.GetCodePageFromEncoding(EncodeIN))

        ' The length from GetVariablesHeaderLength; the reader sizes the header body from this
        ' value.
        FWrite.Write(LengthVar)
        FWrite.Write(Now.ToOADate) 'DMI


        FWrite.Write(CShort(Me.Count))
        For J As Integer = 0 To Me.Count - 1
            ' Each Position still holds the header offset from GetVariablesHeaderLength at this
            ' point.
            FWrite.Write(Me(J).Position)
        Next
        Dim II As Integer = 0
        For J As Integer = 0 To Me.Count - 1
            With Me(J)
                ' From here on, Position is the record offset II, the same value
                ' SetVariablesFromHeader assigns on reading.
                .Position = II
                FWrite.Write(CShort(EncodeIN.GetByteCount(.Nom)))
                FWrite.Write(CShort(2))
                FWrite.Write(CShort(EncodeIN.GetByteCount(.mFormat)))
                FWrite.Write(CShort(EncodeIN.GetByteCount(.Label)))
                FWrite.Write(CByte(1))

                ' BinaryWriter writes the string with its own length prefix, which the reader
                ' skips as one byte.
                FWrite.Write(.Nom)
                Dim NbOctetCar As Short = Config.MyEncoding.GetNbOctetEncoding(EncodeIN)
                If .mType = MyVariable.TypeDeVariable.C Then
                    ' A C field with no length takes the length of its current value; this changes
                    ' the entry itself.
                    If .Longueur = 0 Then
                        If .Valeur <> Nothing Then
                            .Longueur = .Valeur.Length
                        Else
                            .Longueur = 0
                        End If
                    End If
                    ' Long strings get a second prefix byte. Because Position was set before this
                    ' step, it points at the first prefix byte.
                    If NbOctetCar * .Longueur > 127 Then II += 1
                Else
                    Select Case .mType
                        Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.SmallDatetime
                            .Longueur = 8
                        Case MyVariable.TypeDeVariable.Boolean
                            .Longueur = 1
                        Case MyVariable.TypeDeVariable.Int16, MyVariable.TypeDeVariable.SByte
                            .Longueur = 2
                        Case MyVariable.TypeDeVariable.Int32, MyVariable.TypeDeVariable.UInt16
                            .Longueur = 4
                        Case MyVariable.TypeDeVariable.Int64, MyVariable.TypeDeVariable.UInt32, MyVariable.TypeDeVariable.UInt64
                            .Longueur = 8
                        Case MyVariable.TypeDeVariable.Byte
                            .Longueur = 1
                        Case MyVariable.TypeDeVariable.Single
                            .Longueur = 4

                        Case MyVariable.TypeDeVariable.Decimal
                            .Longueur = 16
                    End Select

                End If

                ' Advances by the same field widths that GetBytesCount returns, so header offsets
                ' and record layout agree.
                If .mType = MyVariable.TypeDeVariable.C Then
                    II = II + NbOctetCar * .Longueur + 1

                ElseIf .mType = MyVariable.TypeDeVariable.Boolean Then
                    II += .Longueur
                Else
                    II += .Longueur + 1
                End If


                ' Longueur is stored as Int16, which is why Add caps C lengths at 32767.
                FWrite.Write(CShort(.Longueur))
                FWrite.Write(.mFormat)
                FWrite.Write(.Label)
                FWrite.Write(CByte(.mType))
            End With
        Next
    End Sub
#End Region

#Region "GET SET BYTES"

    ''' <summary>
    ''' Joins the fields named by AKeepIndices, in that order, into a buffer of the size the caller
    ''' gives; a size smaller than the sum of the field widths makes BlockCopy throw. Fields holding
    ''' raw bytes are copied as they are, and the others are encoded with Text.
    ''' </summary>
    Public Shared Function GetBytes(ByVal Vs As MyVariables, ByVal ByteCount As Integer, ByVal AKeepIndices As Selrazo.Config.Index.MyRowIDArray, ByVal Text As Encoding, ByVal CheckDrop As Boolean) As Byte()
        Dim Bn As Byte()
        Dim BAll(ByteCount - 1) As Byte
        Dim iBAll As Integer = 0
        For iK As Integer = 0 To AKeepIndices.Count - 1
            Dim V As MyVariable = Vs(AKeepIndices(iK))

            'Obtenir les bytes dans l'encodage de sortie (si changement)
            If V.IsByte Then Bn = V.B Else Bn = MyVariable.GetBytes(V.Valeur, V, V.mType, Text)

            System.Buffer.BlockCopy(Bn, 0, BAll, iBAll, Bn.Length)
            iBAll += Bn.Length

        Next


        Return BAll

    End Function
    ''' <summary>
    ''' Same as the overload above, but sizes the buffer itself through GetBytesCount, so each field
    ''' fits exactly.
    ''' </summary>
    Public Shared Function GetBytes(ByVal Vs As MyVariables, ByVal AKeepIndices As Selrazo.Config.Index.MyRowIDArray, ByVal Text As Encoding, ByVal CheckDrop As Boolean) As Byte()
        Dim Bn As Byte()
        Dim ByteCount As Integer = GetBytesCount(Vs, AKeepIndices, Text, CheckDrop)
        Dim BAll(ByteCount - 1) As Byte
        Dim iBAll As Integer = 0
        For iK As Integer = 0 To AKeepIndices.Count - 1
            Dim V As MyVariable = Vs(AKeepIndices(iK))

            'Obtenir les bytes dans l'encodage de sortie (si changement)
            If V.IsByte Then Bn = V.B Else Bn = MyVariable.GetBytes(V.Valeur, V, V.mType, Text)

            System.Buffer.BlockCopy(Bn, 0, BAll, iBAll, Bn.Length)
            iBAll += Bn.Length

        Next


        Return BAll

    End Function

    ''' <summary>
    ''' Adds up the width of each listed field; an index listed twice counts twice.
    ''' </summary>
    Public Shared Function GetBytesCount(ByVal Vs As MyVariables, ByVal AKeepIndices As Selrazo.Config.Index.MyRowIDArray, ByVal Text As Encoding, ByVal CheckDrop As Boolean) As Integer

        Dim LengthAll As Integer = 0

        For iK As Integer = 0 To AKeepIndices.Count - 1
            Dim V As MyVariable = Vs(AKeepIndices(iK))
            LengthAll += GetBytesCount(V, Text)

        Next


        Return LengthAll

    End Function
    ''' <summary>
    ''' Returns the record width of one field. It also fixes V.Longueur: numeric types get their
    ''' fixed width, and a C field with length 0 takes the length of its value, which changes V.
    ''' </summary>
    Public Shared Function GetBytesCount(ByVal V As MyVariable, ByVal Text As Encoding) As Integer
        Dim NbOCar As Short = Config.MyEncoding.GetNbOctetEncoding(Text)
        Dim LengthAll As Integer = 0
        If V.mType = MyVariable.TypeDeVariable.C Then
            If V.Longueur = 0 Then
                If V.Valeur <> Nothing Then
                    V.Longueur = V.Valeur.Length
                Else
                    V.Longueur = 0
                End If
            End If
            ' Adds the second prefix byte for strings over 127 bytes, as in the read paths.
            If NbOCar * V.Longueur > 127 Then LengthAll += 1
        Else
            Select Case V.mType
                Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.SmallDatetime
                    V.Longueur = 8
                Case MyVariable.TypeDeVariable.Boolean
                    V.Longueur = 1
                Case MyVariable.TypeDeVariable.Int16, MyVariable.TypeDeVariable.SByte
                    V.Longueur = 2
                Case MyVariable.TypeDeVariable.Int32, MyVariable.TypeDeVariable.UInt16
                    V.Longueur = 4
                Case MyVariable.TypeDeVariable.Int64, MyVariable.TypeDeVariable.UInt32, MyVariable.TypeDeVariable.UInt64
                    V.Longueur = 8
                Case MyVariable.TypeDeVariable.Byte
                    V.Longueur = 1
                Case MyVariable.TypeDeVariable.Single
                    V.Longueur = 4
                Case MyVariable.TypeDeVariable.Decimal
                    V.Longueur = 16
            End Select
        End If

        ' For example, a C field of Longueur 200 in a one-byte encoding takes 1 + 200 + 1 = 202
        ' bytes, Double takes 9 (flag plus 8) and Boolean takes 1.
        If V.mType = MyVariable.TypeDeVariable.C Then
            LengthAll = LengthAll + NbOCar * V.Longueur + 1
        ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
            LengthAll += V.Longueur
        Else
            LengthAll += V.Longueur + 1
        End If

        Return LengthAll
    End Function

#End Region

#Region "XML"
    ''' <summary>
    ''' Adds one entry per /Variables/Variable node without clearing first; nodes whose name is not
    ''' valid are dropped.
    ''' </summary>
    Public Sub SetXML(ByVal xPathDoc As XPath.XPathDocument)
        Dim xNav As XPath.XPathNavigator = xPathDoc.CreateNavigator
        Dim XIt As XPath.XPathNodeIterator = xNav.Select("/Variables/Variable")

        While XIt.MoveNext
            Dim V As New MyVariable(XIt.Current)
            If MyVariable.IsValidNomVariable(V.Nom) Then Add(V)
        End While
    End Sub

    ''' <summary>
    ''' Builds the document as text, with each variable's own XML from MyVariable.GetXML(4) between
    ''' tags indented by two tabs.
    ''' </summary>
    Public Function GetXML() As String
        Dim Tab As String = ""
        For I As Integer = 1 To 2
            Tab &= vbTab
        Next
        ' The declaration says UTF-8, which matches the StreamWriter default used in
        ' SaveStructureXML.
        Dim S As String = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
        S &= "<Variables>" & vbCrLf
        For iv As Integer = 0 To Count - 1
            Dim V As MyVariable = Me(iv)
            S &= Tab & "<Variable>" & vbCrLf
            S &= V.GetXML(4)
            S &= Tab & "</Variable>" & vbCrLf
        Next
        S &= "</Variables>" & vbCrLf
        Return S
    End Function

    Public Sub SaveStructureXML()
        Dim SF As New Windows.Forms.Librairies.SaveFile()
        SF.Filter = "Structure Cynorel (*.xml)|*.xml"
        SF.InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs("WORK")
        If SF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.SaveStructureXML(SF.FileName)
        End If
    End Sub
    ''' <summary>
    ''' FileMode.Create overwrites an existing file, unlike the binary save, which refuses to.
    ''' </summary>
    Public Sub SaveStructureXML(ByVal Path As String)

        Dim Fs As New FileStream(Path, FileMode.Create)
        Dim Sw As New StreamWriter(Fs)
        Sw.Write(GetXML())
        Sw.Close()
        Fs.Close()

    End Sub

    ''' <summary>
    ''' Returns Nothing when the dialog is cancelled.
    ''' </summary>
    Public Shared Function LoadStructureXML() As MyVariables
        Dim [OF] As New Windows.Forms.Librairies.OpenFile
        [OF].Filter = "Structure Cynorel (*.xml)|*.xml"
        [OF].InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs("WORK")
        If [OF].ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return LoadStructureXML([OF].FileName)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Gives Nothing for a missing file or for any read or parse error; the stream is closed on
    ''' both paths.
    ''' </summary>
    Public Shared Function LoadStructureXML(ByVal Path As String) As MyVariables
        If File.Exists(Path) Then

            Dim Fs As New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim VS As New MyVariables
            Try
                Dim Settings As New XmlReaderSettings()
                ' A document that contains a DTD fails to load and so returns Nothing; no resolver
                ' is set, so no outside resources are fetched.
                Settings.DtdProcessing = DtdProcessing.Prohibit
                Settings.XmlResolver = Nothing
                Dim xDoc As New XPath.XPathDocument(XmlReader.Create(Fs, Settings))
                VS.SetXML(xDoc)
                Fs.Close()
                Return VS
            Catch ex As Exception
                Fs.Close()
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "Copies"
    ''' <summary>
    ''' Clones each entry in key order, and copies the encoding and path. The file handles are not
    ''' carried over.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim V As New MyVariables
        For I As Integer = 0 To Count - 1
            V.Add(CType(Me(I).Clone, MyVariable))
        Next
        V.EncodeIN = EncodeIN
        V.mFic = mFic
        Return V
    End Function
#End Region


    ''' <summary>
    ''' Returns the names in key order.
    ''' </summary>
    Public Function ToArrayNames() As ArrayList
        Dim Al As New ArrayList
        For I As Integer = 0 To Count - 1
            Al.Add(Me(I).Nom)
        Next
        Return Al
    End Function

    'Tri décroissant des variables par longueur de nom
    Function ToArraySortByLength() As MyVariablesArray
        Dim St(Count - 1) As String
        For I As Integer = 0 To Count - 1
            St(I) = Me(I).Nom
        Next
        Dim Itrad() As Integer
        Cryptage.TriLongueurDecroissante(St, Itrad)
        Dim Vn As New MyVariablesArray
        For I As Integer = 0 To Count - 1
            ' The stored entries themselves are passed here, unlike ToArray, which passes clones.
            Vn.Add(CType(Me(Itrad(I)), MyVariable))
        Next
        Return Vn
    End Function

    ''' <summary>
    ''' Returns clones in key order, so changes to the array leave this collection alone.
    ''' </summary>
    Public Function [ToArray]() As MyVariablesArray
        Dim Va As New MyVariablesArray
        For I As Integer = 0 To Count - 1
            Va.Add(CType(Me(I).Clone, MyVariable))
        Next
        Return Va
    End Function


End Class
