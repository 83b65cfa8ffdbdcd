' Wraps text encodings and localized UI strings. MyEncodings keeps one Encoding per code page and
' finds entries by code page or by case-insensitive body name. MyEncoding offers static
' conversions between encodings, code pages and four-byte headers, and detects a file's byte-order
' mark. MyLangueManager is a list of MyLangueItem entries loaded from an embedded XML resource
' section chosen by its TypeLang. It then serves strings by key or id, writes them into form and
' control captions, and shows MyAvertissement dialogs whose message and title come from the same
' list.
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.XPath
<Serializable()> Public Class MyEncodings
    Inherits DictionaryBase
    Implements System.Runtime.Serialization.ISerializable
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Lookup by code page returns Nothing instead of throwing when that code page was never added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal CodePage As Integer) As System.Text.Encoding
        Get
            If Dictionary.Contains(CodePage) Then
                Return CType(Dictionary.Item(CodePage), System.Text.Encoding)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Linear scan comparing upper-cased BodyName, so "utf-8" and "UTF-8" match the same entry; the
    ''' first match in dictionary enumeration order wins, and Nothing means no match.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal BodyName As String) As System.Text.Encoding
        Get
            Dim de As DictionaryEntry
            Dim Enc As System.Text.Encoding
            For Each de In Me
                Enc = CType(de.Value, System.Text.Encoding)
                If Enc.BodyName.ToUpper = BodyName.ToUpper Then
                    Return Enc
                End If
            Next
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Nothing is ignored, and a second encoding with an already stored code page is dropped, so
    ''' the first one added for a code page stays.
    ''' </summary>
    Public Sub Add(ByVal Enc As System.Text.Encoding)
        If Not (Enc Is Nothing) Then
            If Not Dictionary.Contains(Enc.CodePage) Then
                Dictionary.Add(Enc.CodePage, Enc)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Encoding.GetEncoding throws for a code page the platform does not support, so this overload
    ''' can fail where the Encoding overload cannot.
    ''' </summary>
    Public Sub Add(ByVal CodePage As Integer)
        Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(CodePage)
        Add(Enc)
    End Sub
    Public Function Contains(ByVal CodePage As Integer) As Boolean
        Return Dictionary.Contains(CodePage)
    End Function
    ''' <summary>
    ''' Uses the same case-insensitive BodyName test as the string indexer, but reports existence
    ''' instead of returning the entry.
    ''' </summary>
    Public Function Contains(ByVal EncName As String) As Boolean
        Dim de As DictionaryEntry
        Dim Enc As System.Text.Encoding
        For Each de In Me
            Enc = CType(de.Value, System.Text.Encoding)
            If Enc.BodyName.ToUpper = EncName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The deserialization constructor and GetObjectData pass the same element type and flags to
    ''' MySerialiseur; keep them identical so the read side mirrors what the write side stored.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info, GetType(System.Text.Encoding), False, True)
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(System.Text.Encoding), False, True)
    End Sub
End Class
<Serializable()> Public Class MyEncoding
    ''' <summary>
    ''' Reads the first four bytes as an Int32 code page in the machine's byte order, which is the
    ''' inverse of GetBytesFromCodePage; the array needs at least four bytes.
    ''' </summary>
    Public Shared Function GetEncodingFromBytes(ByVal B() As Byte) As System.Text.Encoding
        Dim I As Integer = BitConverter.ToInt32(B, 0)
        Return System.Text.Encoding.GetEncoding(I)
    End Function
    Public Shared Function GetBytesFromCodePage(ByVal Enc As System.Text.Encoding) As Byte()
        Return BitConverter.GetBytes(Enc.CodePage)
    End Function
    Public Shared Function GetEncodingFromCodePage(ByVal Code As Integer) As System.Text.Encoding
        Return System.Text.Encoding.GetEncoding(Code)
    End Function
    Public Shared Function GetCodePageFromEncoding(ByVal Enc As System.Text.Encoding) As Integer
        Return Enc.CodePage
    End Function
    ''' <summary>
    ''' Reads indexes 0 to 3 without a length check, so the array must hold at least four bytes; the
    ''' result is true only when all four are 255.
    ''' </summary>
    Public Shared Function IsEncodedFile(ByVal B() As Byte) As Boolean
        If B(0) = 255 And B(1) = 255 And B(2) = 255 And B(3) = 255 Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function GetFileEncoding(ByVal CheminFichier As String) As System.Text.Encoding
        'Lit l'entete du fichier (4 octets)
        'et teste la présence d'une BOM
        Dim Enc As System.Text.Encoding = Nothing
        ' The stream is opened read-only with read sharing, closed before returning, and never
        ' handed to the caller.
        Dim fs As New IO.FileStream(CheminFichier, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        If fs.CanSeek Then
            Dim B(4) As Byte 'Il y a besoin que de 4 Octets pour distinguer les encodings Unicode 32
            fs.Read(B, 0, 4)
            ' Checks run from the longest signature to the shortest; FF FE 00 00 must be tested
            ' before FF FE, or a UTF-32 little-endian file would be taken as UTF-16 little-endian.
            ' Bytes FF FE 41 00 fail the UTF-32 test on byte 2 and fall through to
            ' Encoding.Unicode.
            If B(0) = &HEF And B(1) = &HBB And B(2) = &HBF Then
                Enc = System.Text.Encoding.UTF8
            ElseIf B(0) = &HFF And B(1) = &HFE And B(2) = 0 And B(3) = 0 Then
                Enc = System.Text.Encoding.UTF32
            ElseIf B(0) = 0 And B(1) = 0 And B(2) = &HFE And B(3) = &HFF Then
                ' Big-endian UTF-32 with byte-order mark emission enabled.
                Enc = New System.Text.UTF32Encoding(True, True)
            ElseIf B(0) = &HFF And B(1) = &HFE Then
                Enc = System.Text.Encoding.Unicode
            ElseIf B(0) = &HFE And B(1) = &HFF Then
                Enc = System.Text.Encoding.BigEndianUnicode
            Else
                ' When no mark is recognised, including a UTF-8 file saved without a BOM, the
                ' result is Encoding.Default.
                Enc = System.Text.Encoding.Default
            End If
            fs.Seek(0, IO.SeekOrigin.Begin)
        Else
            Enc = System.Text.Encoding.Default
        End If
        fs.Close()
        Return Enc
    End Function
    ''' <summary>
    ''' Estimates bytes per character from the worst case for 100 characters, so the small fixed
    ''' overhead GetMaxByteCount adds is spread thin and lost when the result becomes a Short: for
    ''' UTF-8, 303 / 100 = 3.03 gives 3.
    ''' </summary>
    Public Shared Function GetNbOctetEncoding(ByVal Enc As System.Text.Encoding) As Short
        Return Enc.GetMaxByteCount(100) / 100
    End Function
End Class
''' <summary>
''' A list of localized entries; mType decides which XML section is read and is set only at
''' construction.
''' </summary>
Public Class MyLangueManager
    Inherits List(Of MyLangueItem)
    Enum TypeLang
        Menu
        Bouton
        Tooltip
        Message
        Form
        Temp
    End Enum
    ''' <summary>
    ''' Parameterless construction keeps Menu, so a later SetXML call reads the Menu section.
    ''' </summary>
    Private mType As TypeLang = TypeLang.Menu
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal t As TypeLang)
        MyBase.New()
        mType = t
        ' Temp skips the embedded resource. The caller must then supply a document through SetXML,
        ' which reads top-level /Items/Item nodes.
        If t <> TypeLang.Temp Then
            Dim myAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
            ' The name must match the embedded resource's manifest name exactly, or
            ' GetManifestResourceStream returns Nothing.
            Dim xdoc As New XPathDocument(myAssembly.GetManifestResourceStream("Selrazo.Config.Langue.xml"))
            Clear()
            SetXML(xdoc)
        End If
    End Sub
    Public Sub SetXML(ByVal xPathDoc As XPathDocument)
        Dim xPNav As XPathNavigator = xPathDoc.CreateNavigator()
        Dim xPNdItr As XPathNodeIterator
        If mType = TypeLang.Temp Then
            xPNdItr = xPNav.Select("/Items/Item")
        Else
            xPNdItr = xPNav.Select("/Items/" & mType.ToString & "/Item")
        End If
        ' Appends without clearing, so calling SetXML twice keeps both sets; duplicate ids resolve
        ' to the first one loaded, because Find returns the first match.
        While xPNdItr.MoveNext
            Me.Add(New MyLangueItem(xPNdItr.Current))
        End While
    End Sub
    ''' <summary>
    ''' Applies only when the form's Name equals the type's short name; the lookup then uses the
    ''' type's full, namespace-qualified name as the id.
    ''' </summary>
    Public Sub SetLangue(ByVal f As Form, ByVal t As Type)
        If t.Name = f.Name Then
            Dim Item As MyLangueItem = GetItemByNumber(t.FullName)
            If Item Is Nothing = False Then
                f.Text = Item.ToString
            End If
        End If
    End Sub
    Public Sub SetLangue(ByVal c As Control, ByVal key As String)
        Dim Item As MyLangueItem = GetItemByNumber(key)
        If Item Is Nothing = False Then
            c.Text = Item.ToString
        End If
    End Sub
    Public Function GetString(ByVal key As String) As String
        ' Matches Key case-insensitively; a missing key is returned as-is, so untranslated text
        ' shows the key instead of failing.
        Dim Item As MyLangueItem = Me.Find(Function(x) x.Key.ToUpper = key.ToUpper)
        If Item Is Nothing Then
            Return key
        Else
            Return Item.ToString
        End If
    End Function
    Public Function GetStringByNumber(ByVal num As String) As String
        ' Same fallback as GetString, but matches on Id and returns the id itself when nothing is
        ' found.
        Dim Item As MyLangueItem = Me.Find(Function(x) x.Id.ToUpper = num.ToUpper)
        If Item Is Nothing Then
            Return num
        Else
            Return Item.ToString
        End If
    End Function
    Public Function GetStringByNumber(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As String
        Dim Item As MyLangueItem = Me.Find(Function(x) x.Id.ToUpper = num.ToUpper)
        If Item Is Nothing Then
            Return num
        Else
            ' The placeholder is built in upper case and Replace compares in binary mode, so the
            ' stored text must hold it in upper case: nameToReplace "file" replaces only
            ' "##FILE##".
            Return Replace(Item.ToString, "##" & nameToReplace.ToUpper & "##", value)
        End If
    End Function
    Public Function GetItemByNumber(ByVal num As String) As MyLangueItem
        If String.IsNullOrEmpty(num) Then
            Return Nothing
        End If

        ' Unlike the other lookups, only the argument is upper-cased here, so an Id stored with
        ' lower-case letters never matches; null or empty input returns Nothing without searching.
        Return Me.Find(Function(x) (x.Id = num.ToUpper))
    End Function
    Overrides Function ToString() As String
        Dim t As String = ""
        For Each item As MyLangueItem In Me
            ' Each entry is also written to the console while the text is built.
            Console.WriteLine(item.ToString)
            t &= item.ToString & vbNewLine
        Next
        Return t
    End Function
    ''' <summary>
    ''' The dialog title is the "Question" entry, or the literal "Question" when that entry is
    ''' absent; Using disposes the form after its modal result is read.
    ''' </summary>
    Public Function GetOkOnly(ByVal num As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.OkOnly)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    ''' <summary>
    ''' The three-argument overloads fill the ##NAME## placeholder before the message reaches the
    ''' dialog.
    ''' </summary>
    Public Function GetOkCancel(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num, nameToReplace, value)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.OkCancel)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetOkCancel(ByVal num As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.OkCancel)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetOuiNon(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num, nameToReplace, value)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.YesNo)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetOuiNon(ByVal num As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.YesNo)
        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetOuiNonAnnuler(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num, nameToReplace, value)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.YesNoCancel)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetOuiNonAnnuler(ByVal num As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Question")
        Av.setType(Mess, MsgBoxStyle.YesNoCancel)

        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    ''' <summary>
    ''' The warning variants take their title from "Avertissement" and use the Exclamation style;
    ''' otherwise they follow the same flow as the question dialogs.
    ''' </summary>
    Public Function GetAvertissement(ByVal num As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Avertissement")
        Av.setType(Mess, MsgBoxStyle.Exclamation)
        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
    Public Function GetAvertissement(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As DialogResult
        Dim Mess As String = GetStringByNumber(num, nameToReplace, value)
        Dim Av As New MyAvertissement
        Av.Text = GetStringByNumber("Avertissement")
        Av.setType(Mess, MsgBoxStyle.Exclamation)
        Using Av
            Return Av.ShowDialog()
        End Using
    End Function
End Class
