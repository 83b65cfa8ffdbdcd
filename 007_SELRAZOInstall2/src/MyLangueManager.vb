''' <summary>
''' Holds localized text entries read from the embedded Langue.xml and answers lookups by key or by
''' id. The typed constructor loads the section named after the TypeLang value; Temp and the
''' parameterless constructor start empty and let the caller supply a document through SetXML. Each
''' lookup compares in upper case and returns the first match, and the text of an item is chosen by
''' Main.Culture in MyLangueItem.ToString. When no entry matches, the requested key or id comes back
''' as the text itself.
''' </summary>
Public Class MyLangueManager
    Inherits List(Of MyLangueItem)

    ''' <summary>
    ''' The parameterless constructor keeps Menu, so a later SetXML call reads /Items/Menu/Item.
    ''' </summary>
    Private mType As TypeLang = TypeLang.Menu

    ''' <summary>
    ''' Each name must match an XML element. For example, Message selects "/Items/Message/Item".
    ''' </summary>
    Public Enum TypeLang
        Menu
        Bouton
        Tooltip
        Message
        Form
        Temp
    End Enum

    Public Sub New()

    End Sub

    Public Sub New(ByVal t As TypeLang)
        mType = t
        If t <> TypeLang.Temp Then
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim xpathDoc As New System.Xml.XPath.XPathDocument(asm.GetManifestResourceStream("SELRAZO.Install2.Langue.xml"))
            Me.Clear()
            SetXML(xpathDoc)
        End If
    End Sub


    Public Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument)
        Dim xpathNav As System.Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()
        Dim _xNodes As System.Xml.XPath.XPathNodeIterator
        ' Temp reads items directly under the root instead of a named section.
        If mType = TypeLang.Temp Then
            _xNodes = xpathNav.Select("/Items/Item")
        Else
            _xNodes = xpathNav.Select("/Items/" & mType.ToString & "/Item")
        End If
        ' Entries are appended, so a second SetXML call adds duplicates. Find returns the earliest
        ' match, so the first loaded entry wins.
        While _xNodes.MoveNext()
            Me.Add(New MyLangueItem(_xNodes.Current))
        End While
    End Sub

    ''' <summary>
    ''' Sets the form title only when the type's short name equals the form's Name, and looks the
    ''' title up with the type's full name as its id.
    ''' </summary>
    Public Sub SetLangue(ByVal f As System.Windows.Forms.Form, ByVal t As Type)
        If t.Name = f.Name Then
            Dim li As MyLangueItem = GetItemByNumber(t.FullName)
            If Not li Is Nothing Then
                f.Text = li.ToString
            End If
        End If
    End Sub

    Public Sub SetLangue(ByVal c As Windows.Forms.Control, ByVal key As String)
        Dim li As MyLangueItem = GetItemByNumber(key)
        If Not li Is Nothing Then
            c.Text = li.ToString
        End If
    End Sub

    Public Function GetString(ByVal key As String) As String
        Dim li As MyLangueItem = Me.Find(Function(x As MyLangueItem) x.Key.ToUpper = key.ToUpper)
        If Not li Is Nothing Then
            Return li.ToString
        End If
        ' Returning the key makes a missing translation show up as its key instead of as empty
        ' text.
        Return key
    End Function

    Public Function GetStringByNumber(ByVal num As String) As String
        Dim li As MyLangueItem = Me.Find(Function(x As MyLangueItem) x.Id.ToUpper = num.ToUpper)
        If Not li Is Nothing Then
            Return li.ToString
        End If
        Return num
    End Function

    ''' <summary>
    ''' The placeholder is the name in upper case between double hashes. For example, with name
    ''' "file" and value "a.txt", "Copie de ##FILE##" becomes "Copie de a.txt".
    ''' </summary>
    Public Function GetStringByNumber(ByVal num As String, ByVal nameToReplace As String, ByVal value As String) As String
        Dim li As MyLangueItem = Me.Find(Function(x As MyLangueItem) x.Id.ToUpper = num.ToUpper)
        If Not li Is Nothing Then
            Return Replace(li.ToString, "##" & nameToReplace.ToUpper & "##", value)
        End If
        Return num
    End Function

    Public Function GetItemByNumber(ByVal num As String) As MyLangueItem
        If String.IsNullOrEmpty(num) Then
            Return Nothing
        End If
        ' Only num is upper-cased here, so the match relies on ids being stored in upper case, as
        ' SetXML does.
        Dim li As MyLangueItem = Me.Find(Function(x As MyLangueItem) x.Id = num.ToUpper)
        Return li

    End Function

    ''' <summary>
    ''' Also echoes each entry to the console while it joins them with newlines.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim st As String = ""
        For Each li As MyLangueItem In Me
            Console.WriteLine(li.ToString())
            st = st & li.ToString() & vbNewLine
        Next
        Return st
    End Function

End Class

''' <summary>
''' One localized entry built from an XML Item node, with French and English text and a mis value.
''' </summary>
Public Class MyLangueItem
    Private mKey As String
    Private mCat As String
    Private mId As String
    Private mFR As String
    Private mEN As String
    Private mMis As String

    Public Sub New(ByVal Node As System.Xml.XPath.XPathNavigator)
        SetXML(Node)
    End Sub
    Private Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)
        Dim s As System.Xml.XPath.XPathNodeIterator
        ' Key, category and id are stored in upper case so that lookups can compare in upper case.
        mKey = Node.GetAttribute("key", "").ToUpper
        mCat = Node.GetAttribute("cat", "").ToUpper
        mId = Node.GetAttribute("id", "").ToUpper
        ' Several EN children are joined with CRLF and the last two characters are removed. For
        ' example, "A" and "B" become "A" CRLF "B".
        s = Node.Select("EN")
        mEN = ""
        While s.MoveNext
            mEN = mEN & s.Current.Value & vbCrLf
        End While
        If mEN.Length >= 2 Then
            mEN = mEN.Remove(mEN.Length - 2, 2)
        End If
        s = Node.Select("FR")
        mFR = ""
        While s.MoveNext
            mFR = mFR & s.Current.Value & vbCrLf
        End While
        If mFR.Length >= 2 Then
            mFR = mFR.Remove(mFR.Length - 2, 2)
        End If
        s = Node.Select("mis")
        s.MoveNext()
        mMis = s.Current.Value
    End Sub

    Public Property Key() As String
        Get
            Return mKey
        End Get
        Set(ByVal value As String)
            mKey = value
        End Set
    End Property
    Public Property Cat() As String
        Get
            Return mCat
        End Get
        Set(ByVal value As String)
            mCat = value
        End Set
    End Property
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property
    Public Property English() As String
        Get
            Return mEN
        End Get
        Set(ByVal value As String)
            mEN = value
        End Set
    End Property
    Public Property Francais() As String
        Get
            Return mFR
        End Get
        Set(ByVal value As String)
            mFR = value
        End Set
    End Property
    Public Property ImageString() As String
        Get
            Return mMis
        End Get
        Set(ByVal value As String)
            mMis = value
        End Set
    End Property

    ''' <summary>
    ''' French is the default; only "en-US" selects English, and any other culture falls back to
    ''' French.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim st As String = mFR
        If Main.Culture = "fr-FR" Then
            st = mFR
        ElseIf Main.Culture = "en-US" Then
            st = mEN
        End If
        Return st
    End Function

End Class
