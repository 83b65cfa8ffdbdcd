' Describes and stores fixed-layout record fields. MyTypeVariableException builds a multi-line
' error text naming a variable, its type, the rejected value and the accepted range.
' MyVariable_old keeps one field's metadata and its encrypted value, decrypts it lazily, and
' converts to MyVariable. MyVariablesBytesArray cuts a record's byte buffer into one slice per
' MyVariable, using each field's Position, type and Longueur. Those slices can be blanked,
' replaced, decoded back to strings, or joined into one buffer again, always in the order of the
' MyVariables collection. MyVariablesArray adds case-insensitive name lookup to a list of
' MyVariable.
Option Strict On
Option Explicit On

Imports System
Imports System.Text
Imports System.Math

Public Class MyTypeVariableException
    Inherits Exception
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub 'New

    ''' <summary>
    ''' Each line of the message starts with "ERREUR:" and a tab, and the last line is the range
    ''' text from GetPlageType for the variable's type.
    ''' </summary>
    Sub New(ByVal V As MyVariable)
        MyBase.New("ERREUR:" & Chr(9) & "Variable : " & V.Nom & ControlChars.NewLine & _
                   "ERREUR:" & Chr(9) & "Type : " & V.mType.ToString & ControlChars.NewLine & _
                   "ERREUR:" & Chr(9) & V.Valeur & " n'est pas une valeur possible." & ControlChars.NewLine & _
                   GetPlageType(V.mType))
    End Sub 'New

    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub 'New

    ''' <summary>
    ''' Returns the shared "ERREUR:" prefix plus the accepted range for T. Any type without its own
    ''' case, such as C, gets only the prefix.
    ''' </summary>
    Shared Function GetPlageType(ByVal T As MyVariable.TypeDeVariable) As String
        Dim Decalage As String = "ERREUR:" & Chr(9) & "Les valeurs possibles doivent être "
        Dim dTemp As Double

        Select Case T
            Case MyVariable.TypeDeVariable.Boolean
                Return Decalage & "(0,1)"
            Case MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Double
                Return Decalage & "numériques comprises entre " & Double.MinValue.ToString & " et " & Double.MaxValue.ToString
            Case MyVariable.TypeDeVariable.Single
                Return Decalage & "numériques comprises entre " & Single.MinValue.ToString & " et " & Single.MaxValue.ToString
            Case MyVariable.TypeDeVariable.Decimal
                Return Decalage & "numériques comprises entre " & Decimal.MinValue.ToString & " et " & Decimal.MaxValue.ToString
            Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Time
                Return Decalage & "numériques"
            Case MyVariable.TypeDeVariable.Byte
                Return Decalage & "comprises entre " & Byte.MinValue.ToString & " et " & Byte.MaxValue.ToString
            Case MyVariable.TypeDeVariable.SByte
                Return Decalage & "comprises entre -128 et 127"
            Case MyVariable.TypeDeVariable.Int16
                Return Decalage & "comprises entre " & Int16.MinValue.ToString & " et " & Int16.MaxValue.ToString
            Case MyVariable.TypeDeVariable.UInt16
                ' Both bounds are widened to Integer before subtracting, so the text reads "0 et
                ' 65535".
                Return Decalage & "comprises entre 0 et " & (CInt(UInt16.MaxValue) - CInt(UInt16.MinValue)).ToString
            Case MyVariable.TypeDeVariable.UInt32
                Return Decalage & "comprises entre 0 et " & (CLng(UInt32.MaxValue) - CLng(UInt32.MinValue)).ToString
            Case MyVariable.TypeDeVariable.Int32
                Return Decalage & "comprises entre " & Int32.MinValue.ToString & " et " & Int32.MaxValue.ToString
            Case MyVariable.TypeDeVariable.UInt64
                ' UInt64.MaxValue goes through Double, so the upper bound is printed in Double's
                ' format, not as an exact integer.
                dTemp = (CDbl(UInt64.MaxValue) - CDbl(UInt64.MinValue))
                Return Decalage & "comprises entre 0 et " & dTemp.ToString
            Case MyVariable.TypeDeVariable.Int64
                Return Decalage & "comprises entre " & Int64.MinValue.ToString & " et " & Int64.MaxValue.ToString
            Case Else
                Return Decalage
        End Select
    End Function 'GetPlageType
End Class


#Region "OLD : Détecté obsolète"
'Modifs pour la v3 passée en V5
''' <summary>
''' NewboCynoreln 6.2+
''' Ajout des Variables Ascii de longueur > 255 et < 65535
''' </summary>
''' <remarks>
''' INTEGER_2 : de -32 768 à 32 767 , à 0 à 65 535
''' INTEGER_4 : de -2 147 483 648 à 2 147 483 647 , à 0 à 4 294 967 295
''' </remarks>
<Serializable()> Public Class MyVariable_old
    Implements ICloneable

    Public Enum TypeDeVariable
        N 'Numerique
        C 'String
        NonDefini
    End Enum
    Public Nom As String
    ''' <summary>
    ''' Set from a type name by Enum.Parse in SetParams, and copied to MyVariable.TypeDeVariable by
    ''' its integer value in GetMyVariable.
    ''' </summary>
    Public mType As TypeDeVariable = TypeDeVariable.NonDefini
    Public mFormat As String = ""
    Public Label As String = ""
    Public Position As Integer = 0
    Public Longueur As Integer = 0
    Public Valeur As String
    ''' <summary>
    ''' Read back by GetValue, which caches the decrypted text in Valeur and sets IsDecryptee.
    ''' </summary>
    Public ValeurCryptee As String
    Public IsDrop As Boolean = False
    Public IsKeep As Boolean = True
    Public IsRetain As Boolean = False
    Public IsSupplementaire As Boolean = False
    Public IsDecryptee As Boolean = False

#Region "Methodes publiques"
    'Lorsque l'on veut vider les variables
    'Il ne faut pas initialiser les variables, pour les blocs de requetes
    Public Sub Clear()
        ' Resetting the flag makes the next GetValue decrypt ValeurCryptee again instead of
        ' returning the cached Valeur.
        IsDecryptee = False
        ' A retained variable keeps its encrypted value across Clear. Otherwise the value becomes
        ' the encrypted placeholder for its type: "''" for C, "," for N. Valeur itself is not
        ' touched, and NonDefini variables are left as they are.
        If Not IsRetain Then
            If mType = TypeDeVariable.C Then
                ValeurCryptee = Cryptage.Crypt_old("''")
            ElseIf mType = TypeDeVariable.N Then
                ValeurCryptee = Cryptage.Crypt_old(",")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the metadata and plain Valeur into a new MyVariable. ValeurCryptee and IsDecryptee
    ''' are not carried over.
    ''' </summary>
    Public Function GetMyVariable() As MyVariable
        Dim V As New MyVariable
        V.Nom = Me.Nom
        V.mType = CType(Me.mType, MyVariable.TypeDeVariable)
        V.mFormat = Me.mFormat
        V.Label = Me.Label
        V.Position = Me.Position
        V.Longueur = Me.Longueur
        V.Valeur = Me.Valeur
        V.IsDrop = Me.IsDrop
        V.IsKeep = Me.IsKeep
        V.IsRetain = Me.IsRetain
        V.IsSupplementaire = Me.IsSupplementaire
        Return V
    End Function

    ''' <summary>
    ''' Decrypts at most once per Clear. Later calls return the cached Valeur until Clear resets
    ''' IsDecryptee.
    ''' </summary>
    Public Function GetValue() As String
        If Not Me.IsDecryptee Then
            Valeur = Cryptage.DeCrypt_old(ValeurCryptee)
            Me.IsDecryptee = True
            Return Valeur
        Else
            Return Valeur
        End If
    End Function

    Public Sub SetName(ByVal Name As String)
        ' Names are stored in upper case. A name longer than three characters that starts with a
        ' quote loses its first and last characters, so "'age'" becomes "AGE". A name that fails
        ' IsValidNom is silently ignored, and Nom keeps its old value.
        Name = Name.ToUpper
        If Name.Length > 3 Then
            If Name.Substring(0, 1) = "'" Then
                Name = Name.Substring(1, Name.Length - 2)
            End If
            If IsValidNom(Name) Then Nom = Name
        ElseIf Name.Length > 0 Then
            If IsValidNom(Name) Then Nom = Name
        End If
    End Sub
    ''' <summary>
    ''' Accepts A-Z and underscore at any position, and digits only after the first character. "_1A"
    ''' passes and "1A" fails. An empty string passes, because the loop never runs.
    ''' </summary>
    Public Function IsValidNom(ByVal Name As String) As Boolean
        Name = Name.ToUpper
        Dim i, Value As Integer
        Dim V As String
        For i = 0 To Name.Length - 1
            V = Name.Substring(i, 1)
            Value = Asc(V)
            If Value < Asc("A") Or Value > Asc("Z") Then
                'Accepter le underscore
                If Value <> Asc("_") Then
                    If i = 0 Then Return False
                    If Value < Asc("0") Or Value > Asc("9") Then Return False
                End If
            End If
        Next
        Return True
    End Function
    Public Sub SetLabel(ByVal Lab As String)
        ' Only text longer than two characters is kept. A surrounding pair of quotes is stripped,
        ' and inner apostrophes become backticks, so "'l'age'" is stored as "l`age". Shorter text
        ' sets Label to Nothing.
        If Lab.Length > 2 Then
            If Lab.Substring(0, 1) = "'" Then
                Lab = Lab.Substring(1, Lab.Length - 2)
            End If
            Me.Label = Lab.Replace("'", "`")
        Else
            Me.Label = Nothing
        End If
    End Sub
    Public Sub SetFormat(ByVal Form As String)
        ' Follows the same quote-stripping rule as SetLabel, but keeps inner apostrophes. Text of
        ' two characters or fewer sets mFormat to Nothing.
        If Form.Length > 2 Then
            If Form.Substring(0, 1) = "'" Then
                Form = Form.Substring(1, Form.Length - 2)
            End If
            Me.mFormat = Form
        Else
            Me.mFormat = Nothing
        End If
    End Sub

    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String)
        ' The name is checked before anything is assigned. Enum.Parse then throws
        ' ArgumentException for a type text that is not exactly N, C or NonDefini, after Nom has
        ' already been set.
        If Not IsValidNom(Nom) Then Throw New InvalidCastException("ERREUR:" & Chr(9) & "Nom de variable invalide")
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ), TypeDeVariable)
    End Sub
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal F As String)
        If Not IsValidNom(Nom) Then Throw New InvalidCastException("ERREUR:" & Chr(9) & "Nom de variable invalide")
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ), TypeDeVariable)
        Me.mFormat = F
    End Sub
    Public Sub SetParams(ByVal Nom As String, ByVal Typ As String, ByVal F As String, ByVal Label As String)
        If Not IsValidNom(Nom) Then Throw New InvalidCastException("ERREUR:" & Chr(9) & "Nom de variable invalide")
        Me.Nom = Nom
        Me.mType = CType([Enum].Parse(GetType(TypeDeVariable), Typ), TypeDeVariable)
        Me.mFormat = F
        Me.Label = Label
    End Sub
    ''' <summary>
    ''' Reads the fields by position: 0 name, 1 type, 2 length, 3 position, 4 format, 5 label.
    ''' Trailing entries may be left out. Entries 4 and 5 are unquoted in place, so the caller's
    ''' array is changed. CInt throws on non-numeric length or position text.
    ''' </summary>
    Public Sub SetParams(ByVal ChaineBrute() As String)
        If Not IsValidNom(ChaineBrute(0)) Then Throw New InvalidCastException("ERREUR:" & Chr(9) & "Nom de variable invalide")
        Nom = ChaineBrute(0)
        If ChaineBrute.Length > 1 Then mType = CType([Enum].Parse(GetType(TypeDeVariable), ChaineBrute(1)), TypeDeVariable)
        If ChaineBrute.Length > 2 Then Longueur = CInt(ChaineBrute(2))
        If ChaineBrute.Length > 3 Then Position = CInt(ChaineBrute(3))
        If ChaineBrute.Length > 4 Then
            If ChaineBrute(4).Length > 2 Then
                If ChaineBrute(4).Substring(0, 1) = "'" Then
                    ChaineBrute(4) = ChaineBrute(4).Substring(1, ChaineBrute(4).Length - 2)
                End If
                mFormat = ChaineBrute(4)
            Else
                mFormat = ""
            End If
        End If
        If ChaineBrute.Length > 5 Then
            If ChaineBrute(5).Length > 2 Then
                If ChaineBrute(5).Substring(0, 1) = "'" Then
                    ChaineBrute(5) = ChaineBrute(5).Substring(1, ChaineBrute(5).Length - 2)
                End If
                Label = ChaineBrute(5)
            Else
                Label = ""
            End If
        End If
    End Sub
#End Region

#Region "Interface"
    ''' <summary>
    ''' Unlike GetMyVariable, this copies every field, including ValeurCryptee and IsDecryptee, so
    ''' the clone returns the same cached value without decrypting again.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim V As New MyVariable_old
        V.Nom = Me.Nom
        V.mType = Me.mType
        V.mFormat = Me.mFormat
        V.Label = Me.Label
        V.Position = Me.Position
        V.Longueur = Me.Longueur
        V.Valeur = Me.Valeur
        V.ValeurCryptee = Me.ValeurCryptee
        V.IsDrop = Me.IsDrop
        V.IsKeep = Me.IsKeep
        V.IsRetain = Me.IsRetain
        V.IsSupplementaire = Me.IsSupplementaire
        V.IsDecryptee = Me.IsDecryptee
        Return V
    End Function
#End Region
End Class
#End Region

Public Class MyVariablesBytesArray
    Inherits ArrayList

#Region "Constructeur"
    ''' <summary>
    ''' Pre-fills N empty slots so SetBytesArray and the Item setter can assign by index. Every slot
    ''' must hold an array before GetByteCount or GetBytes runs, since both read Length on each one.
    ''' </summary>
    Public Sub New(ByVal N As Integer)
        Dim i As Integer
        For i = 0 To N - 1
            Add(Nothing)
        Next
    End Sub
    ''' <summary>
    ''' Builds one slice per variable, in the order of Vs. Each slice is copied from B starting at
    ''' the variable's Position. With a null B the list stays empty.
    ''' </summary>
    Public Sub New(ByVal Vs As MyVariables, ByVal B() As Byte, ByVal Text As Encoding, ByVal IsVide As Boolean)
        If IsNothing(B) Then Exit Sub
        Dim i As Integer
        Dim TBytes() As Byte
        Dim V As MyVariable
        Dim NbOctet As Short
        For i = 0 To Vs.Count - 1
            V = Vs(i)
            NbOctet = Config.MyEncoding.GetNbOctetEncoding(Text)
            If V.mType = MyVariable.TypeDeVariable.C Then
                'Si C (longeur > 127)
                'si byte1 est le bit de signe (0 ou 1, généralement 0)
                'on utilise 7 bit, 1 +128+64+32+16+8+4+2+1 soit 255: 128,64,32,16,8,4,2,1
                'Ils occupent la position 2 et 3
                If NbOctet * V.Longueur > 127 Then
                    ' ReDim takes an upper bound, so a C slice holds the text bytes plus a
                    ' one-byte header, or a two-byte header above 127 bytes. For example, NbOctet
                    ' 2 and Longueur 70 give 140 > 127, so the slice is 142 bytes.
                    ReDim TBytes(NbOctet * V.Longueur + 1)
                Else
                    ReDim TBytes(NbOctet * V.Longueur)
                End If
            ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
                ReDim TBytes(0)
            Else
                ' Non-text fields use Longueur alone, plus one or two extra bytes on the same 127
                ' threshold. Byte 0 serves as the empty flag that GetValue tests.
                If V.Longueur > 127 Then
                    ReDim TBytes(V.Longueur + 1)
                Else
                    ReDim TBytes(V.Longueur)
                End If
            End If
            ' B must extend to Position plus the slice length for every variable, or BlockCopy
            ' throws.
            Buffer.BlockCopy(B, V.Position, TBytes, 0, TBytes.Length)
            ' When blanking, C bytes from index 2 become spaces. Byte 1 is also blanked only
            ' when the header is one byte, because with two it belongs to the header. Boolean
            ' fields are set to 0. Other types get flag byte 0 set to 1, which GetValue reads
            ' back as ",".
            If IsVide Then
                If V.mType = MyVariable.TypeDeVariable.C Then
                    'Le premier caractere est un byte representant le sense du string, 0
                    Dim iCar As Integer
                    For iCar = 2 To TBytes.Length - 1
                        TBytes(iCar) = CByte(Asc(" "))
                    Next
                    'D'autres valeurs sont possibles, ici, nous prenons la longueur max possible.
                    If NbOctet * V.Longueur <= 127 Then
                        TBytes(1) = CByte(Asc(" "))
                    End If
                ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
                    TBytes(0) = CByte(0)
                Else
                    TBytes(0) = CByte(1)
                End If
            End If
            Add(TBytes)
        Next
    End Sub
#End Region
#Region "Proprietes"
    ''' <summary>
    ''' Typed access to a slice. The cast fails if a slot holds anything but a Byte array or
    ''' Nothing.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Byte()
        Get
            Return CType(MyBase.Item(Index), Byte())
        End Get
        Set(ByVal value As Byte())
            MyBase.Item(Index) = value
        End Set
    End Property
#End Region

#Region "Methodes Publiques"
    Public Overloads Sub Add(ByVal T() As Byte)
        MyBase.Add(T)
    End Sub
    ''' <summary>
    ''' Blanks T in place, using the same rules as the constructor, before appending it. T must
    ''' already have the slice length for V.
    ''' </summary>
    Public Overloads Sub Add(ByVal V As MyVariable, ByVal T() As Byte, ByVal Text As Encoding, ByVal IsVide As Boolean)
        Dim NbOctet As Short = Config.MyEncoding.GetNbOctetEncoding(Text)
        If IsVide Then
            If V.mType = MyVariable.TypeDeVariable.C Then
                'Le premier caractere est un byte representant le sense du string, 0
                Dim iCar As Integer
                For iCar = 2 To T.Length - 1
                    T(iCar) = CByte(Asc(" "))
                Next
                'D'autres valeurs sont possibles, ici, nous prenons la longueur max possible.
                If NbOctet * V.Longueur <= 127 Then
                    T(1) = CByte(Asc(" "))
                End If
            ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
                T(0) = CByte(0)
            Else
                T(0) = CByte(1)
            End If
        End If
        MyBase.Add(T)
    End Sub
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T() As Byte)
        MyBase.Insert(Index, T)
    End Sub
    ''' <summary>
    ''' Entry i of ABytes is stored at position Indices(i). Indices needs at least ABytes.Count
    ''' entries, and each target position must already exist.
    ''' </summary>
    Public Sub SetBytesArray(ByVal ABytes As MyVariablesBytesArray, ByVal Indices As ArrayList)
        Dim i, N As Integer
        For i = 0 To ABytes.Count - 1
            N = CInt(Indices(i))
            Me.Item(N) = ABytes.Item(i)
        Next
    End Sub

    Public Function GetByteCount() As Integer
        Dim NbByte As Integer = 0
        Dim i As Integer
        For i = 0 To Me.Count - 1
            NbByte += Me.Item(i).Length
        Next
        Return NbByte
    End Function
    ''' <summary>
    ''' Joins the slices back into one buffer, in list order. The result equals the source record
    ''' only when the slices were cut contiguously.
    ''' </summary>
    Public Function GetBytes() As Byte()
        Dim Bytes(GetByteCount() - 1) As Byte
        Dim Position As Integer = 0
        Dim i As Integer
        Dim V() As Byte
        For i = 0 To Me.Count - 1
            V = Me.Item(i)
            Buffer.BlockCopy(V, 0, Bytes, Position, V.Length)
            Position += V.Length
        Next
        Return Bytes
    End Function

    ''' <summary>
    ''' The slice is replaced only when the encoded value has exactly the slice's length. Otherwise
    ''' the old bytes stay and nothing signals the mismatch.
    ''' </summary>
    Public Sub SetValue(ByVal Index As Integer, ByVal Var As MyVariable, ByVal Text As Encoding, ByVal Value As String)
        'Ajout d'une specification pour les types ALPHA (C), il faut pre-formatter la valeur. 
        Dim TBytes As Byte() = MyVariable.GetBytes(Value, Var, Var.mType, Text)
        Dim BytesRef As Byte() = Item(Index)
        If TBytes.Length = BytesRef.Length Then
            Item(Index) = TBytes
        End If
    End Sub
    ''' <summary>
    ''' Decodes slice index using the variable at the same index in Vs, so both collections must
    ''' share one order. Types not listed below return an empty string.
    ''' </summary>
    Public Function GetValue(ByVal index As Integer, ByVal Vs As MyVariables, ByVal Text As Encoding) As String
        Dim T() As Byte = Me.Item(index)
        Dim Value As String = ""
        Dim NbOctet As Short
        Dim V As MyVariable
        V = Vs(index)
        Select Case V.mType
            Case MyVariable.TypeDeVariable.C
                NbOctet = Config.MyEncoding.GetNbOctetEncoding(Text)
                ' The text starts after the header, at byte 2 or byte 1. It is then cut to
                ' Longueur characters and trailing spaces are dropped, so a blanked field reads
                ' back as "".
                If NbOctet * V.Longueur > 127 Then
                    Value = Text.GetString(T, 2, NbOctet * V.Longueur)
                Else
                    Value = Text.GetString(T, 1, NbOctet * V.Longueur)
                End If
                Return Value.Substring(0, V.Longueur).TrimEnd()
            Case MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Byte, MyVariable.TypeDeVariable.Int16, MyVariable.TypeDeVariable.Int32, MyVariable.TypeDeVariable.Int64, MyVariable.TypeDeVariable.Single, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.SByte, MyVariable.TypeDeVariable.UInt16, MyVariable.TypeDeVariable.UInt32, MyVariable.TypeDeVariable.UInt64, MyVariable.TypeDeVariable.Decimal
                ' Flag byte 1 marks an empty numeric field, which is reported as ",". Otherwise
                ' the value is read from byte 1 onward.
                If T(0) = 1 Then
                    Return ","
                End If
                Select Case V.mType
                    Case MyVariable.TypeDeVariable.Decimal
                        Return CStr(MyVariable.ToDecimal(T, 1))
                    Case MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Time
                        Return CStr(BitConverter.ToDouble(T, 1))
                    Case MyVariable.TypeDeVariable.Int16
                        Return BitConverter.ToInt16(T, 1).ToString
                    Case MyVariable.TypeDeVariable.UInt16
                        ' UInt16 is read as a four-byte Int32 from offset 1, so the slice needs at
                        ' least five bytes.
                        Return BitConverter.ToInt32(T, 1).ToString
                    Case MyVariable.TypeDeVariable.Int32
                        Return BitConverter.ToInt32(T, 1).ToString
                    Case MyVariable.TypeDeVariable.UInt32
                        ' UInt32 is read as an eight-byte Int64 from offset 1.
                        Return BitConverter.ToInt64(T, 1).ToString
                    Case MyVariable.TypeDeVariable.Int64
                        Return BitConverter.ToInt64(T, 1).ToString
                    Case MyVariable.TypeDeVariable.UInt64
                        Return CStr(BitConverter.ToDouble(T, 1))
                    Case MyVariable.TypeDeVariable.Single
                        Return CStr(BitConverter.ToSingle(T, 1))
                    Case MyVariable.TypeDeVariable.Byte
                        Return T(1).ToString
                    Case MyVariable.TypeDeVariable.SByte
                        Return BitConverter.ToInt16(T, 1).ToString
                End Select
            Case MyVariable.TypeDeVariable.Boolean
                ' A Boolean slice has no flag byte, so its only byte is the value: 0 or 1.
                Return T(0).ToString
        End Select
        Return Value
    End Function
#End Region
End Class


Public Class MyVariablesArray
    Inherits List(Of MyVariable)

#Region "Methodes publiques"
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyVariable)
        MyBase.Insert(Index, T)
    End Sub
    ''' <summary>
    ''' Comparisons upper-case both sides, so "Age" matches "AGE". The first match wins in each of
    ''' these three methods.
    ''' </summary>
    Public Function ContainsName(ByVal Nom As String) As Boolean
        Dim i As Integer
        For i = 0 To Count - 1
            If Me(i).Nom.ToUpper = Nom.ToUpper Then Return True
        Next
        Return False
    End Function

    Public Function IndiceName(ByVal Nom As String) As Integer
        Dim i As Integer
        For i = 0 To Count - 1
            If Me(i).Nom.ToUpper = Nom.ToUpper Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes only the first variable with a matching name.
    ''' </summary>
    Public Function RemoveName(ByVal Nom As String) As Boolean
        Dim i As Integer
        For i = 0 To Count - 1
            If Me(i).Nom.ToUpper = Nom.ToUpper Then
                RemoveAt(i)
                Return True
            End If
        Next
        Return False
    End Function


#End Region
End Class
